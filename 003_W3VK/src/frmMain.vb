''' <summary>
''' Hosts the application's MDI main window, which opens the FrmSPR_VAL_OPR, FrmSPR_CONFIRM and
''' FrmSPR_RUB list windows as children from the menu or ToolBar1. ToolBar2 acts on whichever child
''' is active, choosing the target by the child's Tag string and setting shared flags before it
''' calls the matching routine or opens a modal detail dialog. Load copies the designer toolbar
''' buttons, the resident combo and a status panel into Shared fields, so other code can reach them
''' only after that point. Changing the resident combo and choosing a filter item both reload data
''' for gCurID.RESIDENT_ID.
''' </summary>
Public Class FrmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each list window is created once and kept for the life of the main form, so every later menu
    ''' or toolbar click shows this same instance with its state intact rather than building a new
    ''' one.
    ''' </summary>
    Private FFrmSPR_VAL_OPR As New FrmSPR_VAL_OPR
    Private FFrmSPR_CONFIRM As New FrmSPR_CONFIRM
    Private FFrmSPR_RUB As New FrmSPR_RUB

    Private FFrmFindInCol As New FrmFindInCol
    Private FFrmVAL_OPR_Sort As New FrmVAL_OPR_Sort

    ''' <summary>
    ''' These Shared fields start as throwaway instances. FrmMain_Load replaces each of them with
    ''' the real designer control, so code outside this form sees the live toolbar only after Load
    ''' has run.
    ''' </summary>
    Public Shared FToolBarAdd As New ToolBarButton()
    Public Shared FToolBarEdit As New ToolBarButton()
    Public Shared FToolBarDelete As New ToolBarButton()
    Public Shared FToolBarRefresh As New ToolBarButton()

    Public Shared FToolBarPrint As New ToolBarButton()
    Public Shared FToolBarView As New ToolBarButton()
    Public Shared FToolBarFind As New ToolBarButton()
    Public Shared FToolBarFiltr As New ToolBarButton()
    Public Shared FToolBarPerenos As New ToolBarButton()
    Public Shared FCmbResidents As New ComboBox()
    Public Shared FCmbPS As New ComboBox()
    Public Shared FStatusBarPanel1 As New StatusBarPanel
    Public Shared FStatusBarPanel2 As New StatusBarPanel

    Public Shared FbtnFindPS As New Button()

    ''' <summary>
    ''' End stops the whole process at once, so the Closing or FormClosing handlers of the open
    ''' child windows do not get a chance to run.
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        End
    End Sub
    Private Sub MnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End
    End Sub

    Private Sub MnuInfoPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuInfoPayment.Click

        ' Setting MdiParent before Show makes the window open inside the main client area. The Add
        ' button is enabled here, but the toolbar path in ToolBar1_ButtonClick does not enable it.
        FFrmSPR_VAL_OPR.MdiParent = Me
        ToolBarAdd.Enabled = True
        FFrmSPR_VAL_OPR.Show()

    End Sub

    Private Sub MnuSPR_CONFIRM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSPR_CONFIRM.Click
        FFrmSPR_CONFIRM.MdiParent = Me
        ToolBarAdd.Enabled = True
        FFrmSPR_CONFIRM.Show()

    End Sub

    Private Sub MnuReceiptCurrency_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReceiptCurrency.Click

        FFrmSPR_RUB.MdiParent = Me
        ToolBarAdd.Enabled = True
        FFrmSPR_RUB.Show()

    End Sub

    ''' <summary>
    ''' The action is chosen by the button's ImageIndex rather than by the button object. Changing a
    ''' button's image therefore changes what it does, and only indexes 7, 8 and 9 have any effect.
    ''' </summary>
    Public Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.ImageIndex
            Case 0
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
            Case 6
            Case 7
                FFrmSPR_VAL_OPR.MdiParent = Me
                FFrmSPR_VAL_OPR.Show()
            Case 8
                FFrmSPR_CONFIRM.MdiParent = Me
                FFrmSPR_CONFIRM.Show()
            Case 9
                FFrmSPR_RUB.MdiParent = Me
                FFrmSPR_RUB.Show()
            Case 10
            Case 11
            Case 12
        End Select
    End Sub

    Public Sub ToolBar2_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick

        ' ImageIndex here: 0 accept, 1 edit, 2 reject, 3 refresh, 6 find, 7 exit, 8 the filter
        ' drop-down, whose menu items do the work. Cases 0, 1 and 2 read ActiveMdiChild.Tag, and
        ' do nothing without an open child window.
        Select Case e.Button.ImageIndex
            Case 0
                ' Each branch sets the list's delete flag to 0 before calling its Agr routine, so
                ' that routine always runs with the flag in its non-delete state.
                Select Case ActiveMdiChild?.Tag
                    Case "FrmSPR_VAL_OPR"
                        SPR_VAL_OPRDel = 0
                        AgrSpr_Val_Opr()

                    Case "FrmSPR_CONFIRM"
                        CONFIRM_DEL = 0
                        AgrSpr_Confirm()
                    Case "FrmSPR_RUB"
                        RUB_DEL = 0
                        AgrSpr_Rub()
                End Select

            Case 1
                ' The delete flag and both add flags are cleared before the detail dialog opens
                ' modally, so the dialog starts in the mode where none of them is set, unlike the
                ' menu handlers below, which set add flags to -1.
                Select Case ActiveMdiChild?.Tag
                    Case "FrmSPR_VAL_OPR"
                        SPR_VAL_OPRDel = 0
                        SPRAdd = 0
                        VAL_OPRAdd = 0
                        Dim frm_val As New FrmSPR_VAL_OPRD
                        frm_val.ShowDialog()
                    Case "FrmSPR_CONFIRM"
                        CONFIRM_DEL = 0
                        SPR_CONFIRM_ADD = 0
                        SPR_DOC_ADD = 0
                        Dim frmConfirm As New FrmSPR_CONFIRMD
                        frmConfirm.ShowDialog()
                    Case "FrmSPR_RUB"
                        RUB_DEL = 0
                        SPR_RUB_ADD = 0
                        SPR_OPR_ADD = 0
                        Dim frmRub As New FrmSPR_RUBD
                        frmRub.ShowDialog()
                End Select
            Case 2
                ' Only this branch trims the Tag. A Tag with trailing spaces therefore matches
                ' here but not in cases 0 and 1.
                Select Case Trim(ActiveMdiChild?.Tag)
                    Case "FrmSPR_VAL_OPR"

                        ' The delete flag is -1 here, against 0 in the accept branch, and it is
                        ' set before the UnAgr routine is called.
                        SPR_VAL_OPRDel = -1
                        UnAgrSpr_Val_Opr()
                    Case "FrmSPR_CONFIRM"
                        CONFIRM_DEL = -1
                        UnAgrSpr_Confirm()
                    Case "FrmSPR_RUB"
                        RUB_DEL = -1
                        UnAgrSpr_Rub()

                End Select

            Case 3

                ' Refresh reloads the resident that is already current instead of reading the
                ' combo, so it works even if the combo selection has drifted.
                Call ChangeResidentFromComboBox(gCurID.RESIDENT_ID)

            Case 4
            Case 5

            Case 6
                Dim frm As New FrmFindInCol
                frm.ShowDialog()
            Case 8

            Case 7
                End
        End Select

    End Sub

    ''' <summary>
    ''' This method only ever enables FToolBarAdd. It does so for five of the listed window names,
    ''' and only when that window's stored state equals gWinStateNormal. The other names match a
    ''' case but change nothing, and the method never disables the button, so any reset must happen
    ''' before it is called.
    ''' </summary>
    Public Sub DefEnabledToolBar2(ByVal strActiveMdiChild As String)

        Select Case Trim(strActiveMdiChild)
            Case "FrmResidents"
                If intStateFrmResidents = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
            Case "FrmUpolnomR"
                If intStateFrmUpolnomR = gWinStateNormal Then

                End If
            Case "FrmScheta"
                If intStateFrmScheta = gWinStateNormal Then

                End If
            Case "FrmIn_Partner"
                If intStateFrmIn_Partner = gWinStateNormal Then

                End If
            Case "FrmListPS_Contract"
                If intStateFrmListPS_Contract = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
            Case "FrmListPS_Credit"
                If intStateFrmListPS_Credit = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
            Case "FrmOplata"
                If intStateFrmOplata = gWinStateNormal Then

                End If
            Case "FrmSPR_VAL_OPR"
                If intStateFrmSPR_VAL_OPR = gWinStateNormal Then

                End If
            Case "FrmSPR_CONFIRM"
                If intStateFrmSPR_CONFIRM = gWinStateNormal Then

                End If
            Case "FrmSPR_RUB"
                If intStateFrmSPR_RUB = gWinStateNormal Then

                End If
            Case "FrmOBESPECH"
                If intStateFrmOBESPECH = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
            Case "FrmREZERV"
                If intStateFrmREZERV = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
            Case "FrmKREDIT"
                If intStateFrmKREDIT = gWinStateNormal Then
                    FToolBarAdd.Enabled = True
                End If
        End Select
    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The check is case-insensitive because UCase is applied, so both "z" and "Z" add the
        ' suffix to the caption.
        If UCase(gChkType) = "Z" Then

            Me.Text = Me.Text & " ( Демонстрационная версия )"
        End If

        ' The Shared fields are bound before the combo is filled and selected, because setting
        ' SelectedIndex raises a change event, and that event may reach code which uses these
        ' fields.
        FToolBarAdd = ToolBarAdd
        FToolBarEdit = ToolBarEdit
        FToolBarDelete = ToolBarDelete
        FToolBarRefresh = ToolBarRefresh

        FToolBarPrint = ToolBarPrint
        FToolBarView = ToolBarView
        FToolBarFind = ToolBarFind
        FToolBarFiltr = ToolBarFiltr
        FToolBarPerenos = ToolBarPerenos

        FCmbResidents = CmbResidents

        FStatusBarPanel1 = StatusBarPanel1

        StatusBar1.Text = "Фильтр отключен "
        Call FillCmbResidents()
        ' UBound > 0 needs at least two elements in a zero-based array. With one resident, UBound
        ' is 0, so nothing is selected. With four residents, UBound is 3, index 0 is selected, and
        ' CmbResidents_SelectedIndexChanged loads aRESIDENT_ID(0).
        If IsArray(aRESIDENT_ID) Then

            If UBound(aRESIDENT_ID, 1) > 0 Then
                CmbResidents.SelectedIndex = 0
            End If
        End If
        ' Shrinking the width by one pixel raises Resize, which runs the layout in FrmMain_Resize
        ' once at startup.
        Me.Width = Me.Width - 1
        ' A value of 1 matches the unfiltered state shown in the status bar text set above and by
        ' AllProject_Click.
        FiltrProject = 1
    End Sub
    Private Sub FrmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MdiChildActivate

        ' A snapshot of the child list and the active child is kept in shared variables each time
        ' the active child changes, so code outside this form can read them without holding a
        ' reference to FrmMain.
        MDIArray = MdiChildren
        MDIActive = ActiveMdiChild
    End Sub
    Private Sub FrmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' For a form 800 wide, the group box becomes 780 wide at left 5 and the combo 760 wide at
        ' left 6, which keeps fixed margins as the form is resized.
        StatusBarPanel1.Width = Me.Width
        GrpResidents.Width = Me.Width - 20
        GrpResidents.Left = 5
        CmbResidents.Width = GrpResidents.Width - 20
        CmbResidents.Left = 6
    End Sub

    Private Sub CmbResidents_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbResidents.SelectedIndexChanged
        ' The combo index is used directly as an index into aRESIDENT_ID. The combo items and the
        ' array must therefore be filled in the same order, or the wrong resident is loaded.
        If UBound(aRESIDENT_ID, 1) > 0 And CmbResidents.SelectedIndex >= 0 Then
            Call ChangeResidentFromComboBox(aRESIDENT_ID(CmbResidents.SelectedIndex))
        End If

    End Sub

    Private Sub WindowCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowCascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub WindowArrange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowArrange.Click
        Me.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    Private Sub WindowHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)

    End Sub

    Private Sub WindowVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shell starts the help viewer without giving it focus. The file name is relative, so it
        ' is resolved against the process's current directory.
        Shell("hh.exe VK.CHM", AppWinStyle.NormalNoFocus)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Dim frm As New FrmAboutProgramm
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' This is the "existing" combination: both delete flags and SPRAdd are 0 and VAL_OPRAdd is -1.
    ''' Owner is set to the active child so the modal dialog stays above it.
    ''' </summary>
    Private Sub MnuEXIST_SPR_VAL_OPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_VAL_OPRD
        SPR_DEL = 0
        SPR_VAL_OPRDel = 0
        SPRAdd = 0
        VAL_OPRAdd = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' This is the "new" combination, with both add flags set to -1. The delete flags are left at
    ''' whatever earlier code set them to.
    ''' </summary>
    Private Sub MnuNew_SPR_VAL_OPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_VAL_OPRD
        SPRAdd = -1
        VAL_OPRAdd = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Both add flags for the FrmSPR_RUBD dialog are set to -1 here, whereas the "existing" variant
    ''' below sets SPR_RUB_ADD to 0.
    ''' </summary>
    Private Sub MnuNEW_SPR_RUB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_RUBD
        SPR_RUB_ADD = -1
        SPR_OPR_ADD = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    Private Sub MnuEXIST_SPR_RUB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_RUBD
        SPR_RUB_ADD = 0
        SPR_OPR_ADD = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' This handler uses the same flag combination and owner as MnuEXIST_SPR_VAL_OPR_Click, and the
    ''' three handlers after it mirror their Mnu counterparts in the same way.
    ''' </summary>
    Private Sub EXIST_SPR_VAL_OPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_VAL_OPRD
        SPR_DEL = 0
        SPR_VAL_OPRDel = 0
        SPRAdd = 0
        VAL_OPRAdd = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    Private Sub New_SPR_VAL_OPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_VAL_OPRD
        SPRAdd = -1
        VAL_OPRAdd = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    Private Sub NEW_SPR_RUB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_RUBD
        SPR_RUB_ADD = -1
        SPR_OPR_ADD = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    Private Sub EXIST_SPR_RUB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New FrmSPR_RUBD
        SPR_RUB_ADD = 0
        SPR_OPR_ADD = -1
        frm.Owner = ActiveMdiChild
        frm.ShowDialog()
    End Sub

    Private Sub MnFindInCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnFindInCol.Click
        Dim frm As New FrmFindInCol
        frm.ShowDialog()
    End Sub

    Private Sub MnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MnuFiltr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MenuFindGTD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFindGTD.Click
        Dim frm As New FrmFindConfirm
        frm.ShowDialog()
    End Sub

    Private Sub MnuPerenos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MnuDocuments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDocuments.Click

    End Sub

    Private Sub MnuUpolnomb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUpolnomb.Click
        Dim frm As New FrmUpolnomb
        frm.ShowDialog()
    End Sub

    Private Sub MnuConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuConnection.Click
        Dim frm As New FrmConnection
        frm.ShowDialog()
    End Sub

    Private Sub MnuSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSort.Click
        ' The sort window is one kept instance shown modelessly with no MdiParent, so it opens as
        ' a separate top-level window and keeps its state between uses.
        FFrmVAL_OPR_Sort.Show()
    End Sub

    Private Sub MnuCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCalendar.Click
        Dim frm As New FrmCalendar
        frm.ShowDialog()
    End Sub

    Private Sub CntMnuFiltr_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntMnuFiltr.Popup

    End Sub

    ''' <summary>
    ''' The seven filter items map to FiltrProject values as follows: AllProject 1, FirstProject 2,
    ''' SecProject 3, AgrProject 4, UnAgrProject 5, FirstWorkProject 6 and SecWorkProject 7. Each
    ''' handler checks only its own item and sets the status text before refreshing, so a new item
    ''' must be unchecked in all of them.
    ''' </summary>
    Private Sub AllProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllProject.Click

        AllProject.Checked = True
        FirstProject.Checked = False
        FirstWorkProject.Checked = False
        SecProject.Checked = False
        SecWorkProject.Checked = False
        AgrProject.Checked = False
        UnAgrProject.Checked = False
        FiltrProject = 1
        StatusBar1.Text = "Фильтр отключен "

        ' The filter value is stored before All_SPR_Refresh runs, so the refresh for the current
        ' resident sees the new setting.
        All_SPR_Refresh(gCurID.RESIDENT_ID)

    End Sub

    Private Sub FirstProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstProject.Click


        AllProject.Checked = False
        FirstProject.Checked = True
        FirstWorkProject.Checked = False
        SecProject.Checked = False
        SecWorkProject.Checked = False
        AgrProject.Checked = False
        UnAgrProject.Checked = False
        ' Setting the value to 2 and refreshing reloads the lists with the "first-time projects"
        ' filter for the current resident.
        FiltrProject = 2
        StatusBar1.Text = "Включен фильтр : Проекты, представленные впервые "

        All_SPR_Refresh(gCurID.RESIDENT_ID)

    End Sub

    Private Sub SecProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecProject.Click

        AllProject.Checked = False
        FirstProject.Checked = False
        FirstWorkProject.Checked = False
        SecProject.Checked = True
        SecWorkProject.Checked = False
        AgrProject.Checked = False
        UnAgrProject.Checked = False
        FiltrProject = 3
        StatusBar1.Text = "Включен фильтр: Проекты, представленные повторно "

        All_SPR_Refresh(gCurID.RESIDENT_ID)

    End Sub

    Private Sub AgrProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgrProject.Click


        AllProject.Checked = False
        FirstProject.Checked = False
        FirstWorkProject.Checked = False
        SecProject.Checked = False
        SecWorkProject.Checked = False
        AgrProject.Checked = True
        UnAgrProject.Checked = False
        ' Setting the value to 4 and refreshing reloads the lists showing only accepted projects.
        FiltrProject = 4
        StatusBar1.Text = "Включен фильтр: Принятые проекты"

        All_SPR_Refresh(gCurID.RESIDENT_ID)
    End Sub

    Private Sub UnAgrProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnAgrProject.Click

        AllProject.Checked = False
        FirstProject.Checked = False
        FirstWorkProject.Checked = False
        SecProject.Checked = False
        SecWorkProject.Checked = False
        AgrProject.Checked = False
        UnAgrProject.Checked = True
        FiltrProject = 5
        StatusBar1.Text = "Включен фильтр: Отклоненные проекты"

        All_SPR_Refresh(gCurID.RESIDENT_ID)
    End Sub

    Private Sub FirstWorkProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstWorkProject.Click
        AllProject.Checked = False
        FirstProject.Checked = False
        FirstWorkProject.Checked = True
        SecProject.Checked = False
        SecWorkProject.Checked = False
        AgrProject.Checked = False
        UnAgrProject.Checked = False
        ' Value 6 is the corrected counterpart of value 2, and SecWorkProject_Click uses 7 in the
        ' same way as the counterpart of 3.
        FiltrProject = 6
        StatusBar1.Text = "Включен фильтр: Проекты, представленные впервые (корректируются) "
        All_SPR_Refresh(gCurID.RESIDENT_ID)
    End Sub

    Private Sub SecWorkProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecWorkProject.Click
        AllProject.Checked = False
        FirstProject.Checked = False
        FirstWorkProject.Checked = False
        SecProject.Checked = False
        SecWorkProject.Checked = True
        AgrProject.Checked = False
        UnAgrProject.Checked = False
        FiltrProject = 7
        StatusBar1.Text = "Включен фильтр: Проекты, представленные повторно (корректируются) "
        All_SPR_Refresh(gCurID.RESIDENT_ID)
    End Sub

    ''' <summary>
    ''' Like the Closing handler, this ends the process immediately instead of closing the forms one
    ''' by one.
    ''' </summary>
    Private Sub MnuExit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExit.Click
        End
    End Sub

    Private Sub MnuAllInform_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAllInform.Select

    End Sub

End Class
