' Lists trade-deal passports for the logged-in user's bank and resident in a paged DataGrid,
' filtered and sorted by criteria the user enters. Filter and sort settings live in Session under
' FltPS* keys. BtnClick validates the inputs and SaveFltPS copies them into Session. GetListPS
' builds the stored procedure call from those Session values only, so the grid always reflects
' what was last saved rather than what is currently typed. Page_Load restores the controls from
' Session on first load, IsFiltr refreshes the filter notice and grdPS_ItemDataBound decorates
' headers and rows, while a selected row's N_PS and PS_ID, kept in Session, let GetListPS reopen
' the grid on that row's page and highlight it.
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class PS
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by GetListPS, GetTipKontr and GetKodVal. Each of them replaces these with new objects
    ''' and disposes them in its Finally block, so they hold nothing usable between calls.
    ''' </summary>
    Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
    Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
    Protected WithEvents grdPS As System.Web.UI.WebControls.DataGrid

    Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label

    Protected WithEvents Txt As System.Web.UI.WebControls.Label

    Protected WithEvents NPSS As System.Web.UI.WebControls.TextBox
    Protected WithEvents NPSPo As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataKonS As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataKonPo As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataObS As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataObPo As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDKodval As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DDTipKontr As System.Web.UI.WebControls.DropDownList
    Protected WithEvents sO As System.Web.UI.WebControls.RadioButton
    Protected WithEvents sZ As System.Web.UI.WebControls.RadioButton
    Protected WithEvents sOZ As System.Web.UI.WebControls.RadioButton
    Protected WithEvents BtFlt As System.Web.UI.WebControls.Button
    Protected WithEvents KodVal As System.Web.UI.WebControls.TextBox
    Protected WithEvents DDSortName1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DDSortName2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ASC1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DESC1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents ASC2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DESC2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents BtnSrt As System.Web.UI.WebControls.Button
    Protected WithEvents ErrSrt As System.Web.UI.WebControls.Label
    Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
    Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl


    Protected WithEvents Rb117 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rb11713 As System.Web.UI.WebControls.RadioButton
    ''' <summary>
    ''' conn_str is re-read from the DBconn app setting by every data method. post_back is "N" only
    ''' once Page_Load has entered its first-load branch; it tells GetListPS to jump to the page of
    ''' the remembered row.
    ''' </summary>
    Protected conn_str, post_back As String

    '--------------------------------------------------------------------------------

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '---------------- убираем запрос в history при использовании кнопки назад--------------

        Response.Expires = 0
        ' Together with the headers below, this marks the response as already expired and not
        ' cacheable, so the browser's Back button requests the page again instead of showing a
        ' stored copy.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        '---------------------------------------------------------------------------------------'
        If Session("NAMER") Is Nothing Then ' лишняя кнопка "назад" после выхода из системы
            ' The True argument ends the response at once, so nothing below runs for a session
            ' without NAMER.
            Response.Redirect("EndSession.aspx", True)
        End If
        Session("ActPage") = "PS.aspx"

        ' IsFiltr is called here for its side effect of building the Txt notice. After a filter
        ' button click, BtnClick calls it again once the new values have been saved.
        Dim Filtr_On As Boolean = IsFiltr()


        ' Assume a postback. Only the first-load branch below switches this to "N", and it stays
        ' so for the rest of that request.
        post_back = "Y"
        If Not IsPostBack Then
            ' Must run before DDTipKontr's selection is restored below, because that selection is
            ' looked up among the items this call binds.
            GetTipKontr()
            post_back = "N"
            ' Runs before the controls are restored, which works because GetListPS reads the
            ' filter only from Session, not from the controls. On the first request the Session
            ' keys read here and below must already hold strings, since calling Trim or ToString
            ' on an absent key throws.
            GetListPS()
            ' "NEW" selects Rb11713 and any other value selects Rb117. The two CheckedChanged
            ' handlers at the end write the choice back to PrintPS.
            If Session.Item("PrintPS").TRIM.ToString = "NEW" Then
                Rb117.Checked = False
                Rb11713.Checked = True
            Else
                Rb11713.Checked = False
                Rb117.Checked = True
            End If

            '-----------------Фильтр PS.aspx FltPS FltTemplate grdListPS-----------------

            If (Session.Item("FltPSTipPS").trim.ToString = "") Then
                DDTipKontr.SelectedIndex = 0
            Else
                ' FindByValue returns Nothing when the stored code is not among the bound items.
                ' IndexOf then gives -1, which leaves no item selected.
                DDTipKontr.SelectedIndex = DDTipKontr. _
                                           Items.IndexOf(DDTipKontr.Items. _
                                           FindByValue(Session.Item("FltPSTipPS").trim.ToString))

            End If

            NPSS.Text = Session.Item("FltPSNPSS").ToString
            NPSPo.Text = Session.Item("FltPSNPSPo").ToString
            DataKonS.Text = Session.Item("FltPSDataKonS").ToString
            DataKonPo.Text = Session.Item("FltPSDataKonPo").ToString
            DataObS.Text = Session.Item("FltPSDataObS").ToString
            DataObPo.Text = Session.Item("FltPSDataObPo").ToString
            KodVal.Text = Session.Item("FltPSKodVal").ToString
            ' "O" and "Z" restore the two specific radio buttons. Any other value, including the
            ' empty string that SaveFltPS writes for the third choice, selects sOZ.
            If Session.Item("FltPSot").ToString = "O" Then
                sO.Checked = True
                sZ.Checked = False
                sOZ.Checked = False
            ElseIf Session.Item("FltPSot").ToString = "Z" Then
                sO.Checked = False
                sZ.Checked = True
                sOZ.Checked = False
            Else
                sO.Checked = False
                sZ.Checked = False
                sOZ.Checked = True
            End If

            '-----------------------------Сортировка-------------------------------------------------
            DDSortName1.SelectedIndex = DDSortName1. _
                                            Items.IndexOf(DDSortName1.Items. _
                                            FindByValue(Session.Item("FltPSSortName1").trim.ToString))
            DDSortName2.SelectedIndex = DDSortName2. _
                                            Items.IndexOf(DDSortName2.Items. _
                                            FindByValue(Session.Item("FltPSSortName2").trim.ToString))
            ' Any stored direction other than "ASC" is shown as descending, which matches
            ' SaveFltPS writing only "ASC" or "DESC".
            If Session.Item("FltPSSortDir1").ToString = "ASC" Then
                ASC1.Checked = True
                DESC1.Checked = False
            Else
                ASC1.Checked = False
                DESC1.Checked = True
            End If
            If Session.Item("FltPSSortDir2").ToString = "ASC" Then
                ASC2.Checked = True
                DESC2.Checked = False
            Else
                ASC2.Checked = False
                DESC2.Checked = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Calls W3_PS_SELECT with the user's BANK_ID and RESIDENT_ID from the rUser session row, plus
    ''' one parameter for each non-empty filter value. It then binds the result to grdPS and reports
    ''' the row count in ErrTxt. A filter whose Session value is empty is not added at all, so an
    ''' empty filter sends only the two identity and four sort parameters.
    ''' </summary>
    Private Sub GetListPS()
        'Заполняем grdPS списком паспортов сделок
        conn_str = ConfigurationSettings.AppSettings("DBconn")
        con1 = New System.Data.SqlClient.SqlConnection(conn_str)
        cmd1 = New System.Data.SqlClient.SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_PS_SELECT"

        cmd1.Connection = con1
        ' rUser is read late-bound as a row with BANK_ID and RESIDENT_ID columns. The string value
        ' is converted to Int when the command executes.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@BANK_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session.Item("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@RESIDENT_ID", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session.Item("rUser").item("RESIDENT_ID").ToString))


        If Not Session.Item("FltPSTipPS").ToString = "" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@TYPE", System.Data.SqlDbType.Char, 1, System.Data.ParameterDirection.Input, True, 0, 0, "TYPE", DataRowVersion.Current, Session.Item("FltPSTipPS").ToString))
        End If
        If Not Session.Item("FltPSNPSS").ToString = "" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@N_PS_BEG", System.Data.SqlDbType.VarChar, 8, System.Data.ParameterDirection.Input, True, 0, 0, "N_PS_BEG", DataRowVersion.Current, Session.Item("FltPSNPSS").ToString))
        End If
        If Not Session.Item("FltPSNPSPo").ToString = "" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@N_PS_END", System.Data.SqlDbType.VarChar, 8, System.Data.ParameterDirection.Input, True, 0, 0, "N_PS_END", DataRowVersion.Current, Session.Item("FltPSNPSPo").ToString))
        End If
        If Not Session.Item("FltPSDataKonS").ToString = "" Then
            ' Dates are stored as typed: six digits giving day, month and two-digit year. BtnClick
            ' has already checked them with the same ParseExact pattern, so values saved through
            ' that path parse here. Nothing as the provider means the current culture.
            Dim D As DateTime = DateTime.ParseExact(Session.Item("FltPSDataKonS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_KONTR_BEG", System.Data.SqlDbType.SmallDateTime, 4, System.Data.ParameterDirection.Input, True, 0, 0, "D_KONTR_BEG", DataRowVersion.Current, D))
        End If
        If Not Session.Item("FltPSDataKonPo").ToString = "" Then
            Dim D As DateTime = DateTime.ParseExact(Session.Item("FltPSDataKonPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_KONTR_END", System.Data.SqlDbType.SmallDateTime, 4, System.Data.ParameterDirection.Input, True, 0, 0, "D_KONTR_END", DataRowVersion.Current, D))
        End If

        If Not Session.Item("FltPSDataObS").ToString = "" Then
            Dim D As DateTime = DateTime.ParseExact(Session.Item("FltPSDataObS").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_END_BEG", System.Data.SqlDbType.SmallDateTime, 4, System.Data.ParameterDirection.Input, True, 0, 0, "D_END_BEG", DataRowVersion.Current, D))
        End If
        If Not Session.Item("FltPSDataObPo").ToString = "" Then
            Dim D As DateTime = DateTime.ParseExact(Session.Item("FltPSDataObPo").ToString, "ddMMyy", Nothing)
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@D_END_END", System.Data.SqlDbType.SmallDateTime, 4, System.Data.ParameterDirection.Input, True, 0, 0, "D_END_END", DataRowVersion.Current, D))
        End If

        If Not Session.Item("FltPSKodVal").ToString = "" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@KVALK", System.Data.SqlDbType.Char, 3, System.Data.ParameterDirection.Input, True, 0, 0, "KVALK", DataRowVersion.Current, Session.Item("FltPSKodVal").ToString))
        End If
        ' Session "O" is sent as "O" and "Z" is translated to "C". The empty value of the third
        ' radio button sends no @TYPE_CLOSE parameter.
        If Session.Item("FltPSot").ToString = "O" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@TYPE_CLOSE", System.Data.SqlDbType.VarChar, 2, System.Data.ParameterDirection.Input, True, 0, 0, "TYPE_CLOSE", DataRowVersion.Current, "O"))
        ElseIf Session.Item("FltPSot").ToString = "Z" Then
            cmd1.Parameters.Add(New SqlClient.SqlParameter("@TYPE_CLOSE", System.Data.SqlDbType.VarChar, 2, System.Data.ParameterDirection.Input, True, 0, 0, "TYPE_CLOSE", DataRowVersion.Current, "C"))
        End If

        'SORT_NAME1, SORT_NAME2, SORT_DIRECTION1, SORT_DIRECTION2
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SORT_NAME1", System.Data.SqlDbType.Char, 30, System.Data.ParameterDirection.Input, True, 0, 0, "SORT_NAME1", DataRowVersion.Current, Session.Item("FltPSSortName1").ToString))
        ' Unlike the filter parameters, the sort names and directions are always sent, even when
        ' their Session value is empty.
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SORT_NAME2", System.Data.SqlDbType.Char, 30, System.Data.ParameterDirection.Input, True, 0, 0, "SORT_NAME2", DataRowVersion.Current, Session.Item("FltPSSortName2").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SORT_DIRECTION1", System.Data.SqlDbType.Char, 4, System.Data.ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION1", DataRowVersion.Current, Session.Item("FltPSSortDir1").ToString))
        cmd1.Parameters.Add(New SqlClient.SqlParameter("@SORT_DIRECTION2", System.Data.SqlDbType.Char, 4, System.Data.ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION2", DataRowVersion.Current, Session.Item("FltPSSortDir2").ToString))


        Dim da1 As New SqlClient.SqlDataAdapter(cmd1)
        Dim dt As New System.Data.DataTable

        Try
            ' Fill opens the connection itself and closes it again afterwards, since con1 is never
            ' opened here.
            da1.Fill(dt)
            ' An empty result hides the grid instead of binding it, so no header decorations from
            ' grdPS_ItemDataBound are rendered.
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text = "Данных не найдено! Уточните критерии отбора и повторите запрос"
                ErrTxt.CssClass = "TextRedN"
                grdPS.Visible = False
            Else
                ErrTxt.Text = "Найдено всего ПС: " + dt.Rows.Count.ToString()
                ErrTxt.CssClass = "TextB"
                grdPS.DataSource = dt.DefaultView

                ' Cleared before binding, so the highlight is set again only by the loop further
                ' down, from Session PS_ID.
                grdPS.SelectedIndex = -1
                grdPS.DataBind()
                grdPS.Visible = True
                ' On first load only, this finds the remembered PS_ID in the full result and moves
                ' the grid to the page that contains it. For example, with PageSize 10 and the
                ' match at row index 23, 23 \ 10 gives page index 2, the third page; rows 0 to 9
                ' stay on page 0. The guard tests N_PS, but the match is made on PS_ID.
                If Not (Session.Item("N_PS") Is Nothing) And post_back = "N" Then
                    Dim i As Integer
                    For i = 0 To dt.Rows.Count - 1
                        If dt.Rows(i).Item("PS_ID").ToString = Session.Item("PS_ID").ToString Then
                            If i < grdPS.PageSize Then
                                grdPS.CurrentPageIndex = 0
                            Else
                                grdPS.CurrentPageIndex = i \ grdPS.PageSize
                            End If
                            ' Setting the counter past the upper bound ends the For loop after
                            ' this pass, so only the first matching row decides the page.
                            i = dt.Rows.Count + 1
                        End If

                    Next

                    ' Binds again because CurrentPageIndex changed after the first DataBind.
                    grdPS.DataBind()
                End If
                ' Runs on every bind, not only on first load. grdPS.Items holds only the rows of
                ' the current page, so the highlight appears only when the remembered row is on
                ' the page shown. Cell 10 carries PS_ID and cell 4 carries N_PS; Session N_PS is
                ' updated to the grid's text when the two differ.
                If Not Session.Item("N_PS") Is Nothing Then
                    Dim currentItem As DataGridItem
                    For Each currentItem In grdPS.Items
                        If currentItem.Cells(10).Text.ToString = Session.Item("PS_ID").ToString Then 'PS_ID
                            grdPS.SelectedIndex = currentItem.ItemIndex
                            If Not (currentItem.Cells(4).Text.ToString = Session.Item("N_PS").ToString) Then 'N_PS
                                Session.Item("N_PS") = currentItem.Cells(4).Text.ToString 'N_PS
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' The exception text replaces the row count message. The Finally block below still
            ' runs after Exit Sub.
            ErrTxt.CssClass = "TextRed"
            ErrTxt.Text = ex.Message.ToString + "<BR>"
            Exit Sub
        Finally
            ' Runs on success, on an empty result and on error alike, so every call leaves con1
            ' and cmd1 disposed and the next data method creates new ones.
            da1.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub
    Private Sub GetTipKontr()

        'заполняем комбобокс DDTipKontr
        'W3_VID_KONTR_SELECT
        conn_str = ConfigurationSettings.AppSettings("DBconn")
        con1 = New System.Data.SqlClient.SqlConnection(conn_str)
        cmd1 = New System.Data.SqlClient.SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_VID_KONTR_SELECT"
        cmd1.Connection = con1

        Dim da As New SqlClient.SqlDataAdapter(cmd1)
        Dim dt As New System.Data.DataTable

        Try
            da.Fill(dt)
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text += "В базе данных не найдены Типы контрактов!<BR>"
                Exit Sub
            End If
            DDTipKontr.DataValueField = "KOD"
            DDTipKontr.DataTextField = "NAMEVID"
            DDTipKontr.DataSource = dt
            DDTipKontr.DataBind()
            ' Selects the first bound item. On first load, Page_Load then replaces this with the
            ' stored filter value when there is one.
            DDTipKontr.SelectedIndex = 0

        Catch ex As Exception
            ErrTxt.Text += ex.Message.ToString + "<BR>"
            Exit Sub
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Binds DDKodval from W3_VALW_SELECT the same way GetTipKontr binds its list, here with NAMEV
    ''' as each item's value and KOD as its shown text. The currency filter that GetListPS sends is
    ''' taken from the KodVal text box, not from this list.
    ''' </summary>
    Private Sub GetKodVal()
        'формируем комбобокс DDKodval
        'W3_VALW_SELECT
        conn_str = ConfigurationSettings.AppSettings("DBconn")
        con1 = New System.Data.SqlClient.SqlConnection(conn_str)
        cmd1 = New System.Data.SqlClient.SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_VALW_SELECT"
        cmd1.Connection = con1

        Dim da As New SqlClient.SqlDataAdapter(cmd1)
        Dim dt As New System.Data.DataTable

        Try
            da.Fill(dt)
            If dt.Rows.Count <= 0 Then
                ErrTxt.Text += "В базе данных не найдены Коды валют!<BR>"
                Exit Sub
            End If
            DDKodval.DataValueField = "NAMEV"
            DDKodval.DataTextField = "KOD"
            DDKodval.DataSource = dt
            DDKodval.DataBind()
            DDKodval.SelectedIndex = 0

        Catch ex As Exception
            ErrTxt.Text += ex.Message.ToString + "<BR>"
            Exit Sub
        Finally
            da.Dispose()
            dt.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current filter and sort controls into the FltPS* Session keys read by GetListPS,
    ''' IsFiltr, Page_Load and the header decoration. Text boxes are trimmed first, so blank input
    ''' is stored as an empty string and later treated as no filter.
    ''' </summary>
    Private Sub SaveFltPS()
        'Сохраняем в сессии фильтр и сортировку
        'Фильтр PS
        Session.Item("FltPSTipPS") = DDTipKontr.SelectedValue.ToString
        Session.Item("FltPSNPSS") = NPSS.Text.Trim.ToString
        Session.Item("FltPSNPSPo") = NPSPo.Text.Trim.ToString
        Session.Item("FltPSDataKonS") = DataKonS.Text.Trim.ToString
        Session.Item("FltPSDataKonPo") = DataKonPo.Text.Trim.ToString
        Session.Item("FltPSDataObS") = DataObS.Text.Trim.ToString
        Session.Item("FltPSDataObPo") = DataObPo.Text.Trim.ToString
        Session.Item("FltPSKodVal") = KodVal.Text.Trim.ToString
        ' sO stores "O" and sZ stores "Z". sOZ, or no button checked, stores an empty string,
        ' which means no status filter.
        If sO.Checked = True Then
            Session.Item("FltPSot") = "O"
        ElseIf sZ.Checked = True Then
            Session.Item("FltPSot") = "Z"
        Else
            Session.Item("FltPSot") = ""
        End If
        'Сортировка PS
        Session.Item("FltPSSortName1") = DDSortName1.SelectedValue.ToString
        Session.Item("FltPSSortName2") = DDSortName2.SelectedValue.ToString
        ' Only ASC or DESC is ever stored: an unchecked ASC button counts as descending.
        If ASC1.Checked = True Then
            Session.Item("FltPSSortDir1") = "ASC"
        Else
            Session.Item("FltPSSortDir1") = "DESC"
        End If
        If ASC2.Checked = True Then
            Session.Item("FltPSSortDir2") = "ASC"
        Else
            Session.Item("FltPSSortDir2") = "DESC"
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the Txt prompt from scratch on each call, so the red notice is never doubled. It
    ''' appends the notice and returns True when any filter key in Session is non-empty. Sort keys
    ''' are not checked, so sorting alone does not count as an active filter.
    ''' </summary>
    Private Function IsFiltr() As Boolean
        Txt.Text = "Для отбора списка Паспортов сделок воспользуйтесь " + _
                    "<A href=#1><i><u>Фильтром</u></i></A> и <A href=#2><i><u>Сортировкой</u></i></A>"
        ' FltPSot is compared without Trim, unlike the others. SaveFltPS only ever stores "O", "Z"
        ' or an empty string there.
        If (Session.Item("FltPSTipPS").trim.ToString <> "") Or _
            (Session.Item("FltPSNPSS").trim.ToString <> "") Or _
            (Session.Item("FltPSNPSPo").trim.ToString <> "") Or _
            (Session.Item("FltPSDataKonS").trim.ToString <> "") Or _
            (Session.Item("FltPSDataKonPo").trim.ToString <> "") Or _
            (Session.Item("FltPSDataObS").trim.ToString <> "") Or _
            (Session.Item("FltPSDataObPo").trim.ToString <> "") Or _
            (Session.Item("FltPSKodVal").trim.ToString <> "") Or _
            (Session.Item("FltPSot").ToString <> "") Then
            Txt.Text += "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
            IsFiltr = True
        Else
            IsFiltr = False
        End If

    End Function

    ''' <summary>
    ''' In the header, marks the sort columns with arrow images taken from the Session sort
    ''' settings. In data rows, relabels zero sums, sets the detail link and makes the whole row
    ''' clickable. Cells are addressed by fixed index, as the Select below shows: 4 N_PS, 5 N_KONTR,
    ''' 6 D_KONTR, 7 KVALK, 8 SUMK, 9 D_END, 10 PS_ID and 11 D_CLOSE. Reordering the grid columns
    ''' therefore means changing these indexes here and in GetListPS and SaveSelectedPS.
    ''' </summary>
    Private Sub grdPS_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdPS.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Pager, ListItemType.Footer
                'ничего не делаем 
            Case ListItemType.Header

                ' Cell 4 always gets an extra line break, whichever columns are sorted.
                e.Item.Cells(4).Text = e.Item.Cells(4).Text.ToString + "<br>"
                Dim OrderName1 As String = Session.Item("FltPSSortName1").ToString
                Dim DirectionIMG As String
                ' tr22 marks ascending and tr11 descending. The first sort field gets one arrow
                ' image and the second gets two, so the two sort levels can be told apart.
                If Session.Item("FltPSSortDir1").ToString = "ASC" Then
                    DirectionIMG = "<img src='img/tr22.gif' align=bottom width='5' height='5'>"
                Else
                    DirectionIMG = "<img src='img/tr11.gif' align=bottom width='5' height='5'>"
                End If

                ' TYPE has no column of its own, so its marker goes in parentheses under the N_PS
                ' header in cell 4. Every other field puts its arrows above its own header. A sort
                ' name not listed here, including an empty one, adds no marker.
                Select Case OrderName1
                    Case "TYPE" ' тип контракта
                        e.Item.Cells(4).Text = e.Item.Cells(4).Text.ToString + "<br>" + "(тип контракта " + DirectionIMG + ")"
                        e.Item.Cells(4).Font.Bold = True
                    Case "N_PS" ' номер паспорта сделки
                        e.Item.Cells(4).Text = DirectionIMG + "<br>" + e.Item.Cells(4).Text.ToString
                        e.Item.Cells(4).Font.Bold = True
                    Case "N_KONTR" ' номер контракта
                        e.Item.Cells(5).Text = DirectionIMG + "<br>" + e.Item.Cells(5).Text.ToString
                        e.Item.Cells(5).Font.Bold = True
                    Case "D_KONTR" ' дата подписания контракта int 8
                        e.Item.Cells(6).Text = DirectionIMG + "<br>" + e.Item.Cells(6).Text.ToString
                        e.Item.Cells(6).Font.Bold = True
                    Case "KVALK" ' код иностранной валюты int 8
                        e.Item.Cells(7).Text = DirectionIMG + "<br>" + e.Item.Cells(7).Text.ToString
                        e.Item.Cells(7).Font.Bold = True
                    Case "SUMK" ' сумма контакта int 8
                        e.Item.Cells(8).Text = DirectionIMG + "<br>" + e.Item.Cells(8).Text.ToString
                        e.Item.Cells(8).Font.Bold = True
                    Case "D_END" ' дата завершения исполнения обязательств int 8
                        e.Item.Cells(9).Text = DirectionIMG + "<br>" + e.Item.Cells(9).Text.ToString
                        e.Item.Cells(9).Font.Bold = True
                    Case "D_CLOSE" ' дата закрытия паспорта сделки int 8
                        e.Item.Cells(11).Text = DirectionIMG + "<br>" + e.Item.Cells(11).Text.ToString
                        e.Item.Cells(11).Font.Bold = True
                End Select

                Dim OrderName2 As String = Session.Item("FltPSSortName2").ToString
                If Session.Item("FltPSSortDir2").ToString = "ASC" Then
                    DirectionIMG = "<img src='img/tr22.gif' align=bottom width='5' height='5'>" _
                                    + "<img src='img/tr22.gif' align=bottom width='5' height='5'>"
                Else
                    DirectionIMG = "<img src='img/tr11.gif' align=bottom width='5' height='5'>" _
                                    + "<img src='img/tr11.gif' align=bottom width='5' height='5'>"
                End If


                ' Both arms cover the pair TYPE and N_PS, whose markers share cell 4. Because
                ' these arms come first, the generic Select below handles the second sort field
                ' only for every other pair.
                If OrderName1 = "TYPE" And OrderName2 = "N_PS" Then
                    e.Item.Cells(4).Text = DirectionIMG + "<br>" + e.Item.Cells(4).Text.ToString
                    e.Item.Cells(4).Font.Bold = True
                ElseIf OrderName2 = "TYPE" And OrderName1 = "N_PS" Then
                    e.Item.Cells(4).Text = e.Item.Cells(4).Text.ToString + "<br>" + "(тип контракта " + DirectionIMG + ")"
                    e.Item.Cells(4).Font.Bold = True
                Else
                    Select Case OrderName2
                        Case "TYPE" ' тип контракта
                            e.Item.Cells(4).Text = e.Item.Cells(4).Text.ToString + "<br>" + "(тип контракта " + DirectionIMG + ")"
                            e.Item.Cells(4).Font.Bold = True
                        Case "N_PS" ' номер паспорта сделки
                            e.Item.Cells(4).Text = DirectionIMG + "<br>" + e.Item.Cells(4).Text.ToString
                            e.Item.Cells(4).Font.Bold = True
                        Case "N_KONTR" ' номер контракта
                            e.Item.Cells(5).Text = DirectionIMG + "<br>" + e.Item.Cells(5).Text.ToString
                            e.Item.Cells(5).Font.Bold = True
                        Case "D_KONTR" ' дата подписания контракта int 8
                            e.Item.Cells(6).Text = DirectionIMG + "<br>" + e.Item.Cells(6).Text.ToString
                            e.Item.Cells(6).Font.Bold = True
                        Case "KVALK" ' код иностранной валюты int 8
                            e.Item.Cells(7).Text = DirectionIMG + "<br>" + e.Item.Cells(7).Text.ToString
                            e.Item.Cells(7).Font.Bold = True
                        Case "SUMK" ' сумма контакта int 8
                            e.Item.Cells(8).Text = DirectionIMG + "<br>" + e.Item.Cells(8).Text.ToString
                            e.Item.Cells(8).Font.Bold = True
                        Case "D_END" ' дата завершения исполнения обязательств int 8
                            e.Item.Cells(9).Text = DirectionIMG + "<br>" + e.Item.Cells(9).Text.ToString
                            e.Item.Cells(9).Font.Bold = True
                        Case "D_CLOSE" ' дата закрытия паспорта сделки int 8
                            e.Item.Cells(11).Text = DirectionIMG + "<br>" + e.Item.Cells(11).Text.ToString
                            e.Item.Cells(11).Font.Bold = True
                    End Select
                End If

            Case Else
                ' Both "0.00" and "0,00" are matched, covering either decimal separator in the
                ' rendered sum, as well as a plain "0". Each of them is replaced by a fixed text
                ' label.
                If (e.Item.Cells(8).Text.Trim.ToString = "0.00" Or e.Item.Cells(8).Text.Trim.ToString = "0,00") Or _
                    (e.Item.Cells(8).Text.Trim.ToString = "0") Then
                    e.Item.Cells(8).Text = "б/с "
                End If
                ' Mid is 1-based, so this reads the 20th character of the N_PS cell text. A
                ' shorter text yields an empty string and takes the Else branch. For "5" or "6"
                ' the detail link gets a placeholder image and no NavigateUrl.
                If Mid(e.Item.Cells(4).Text.ToString, 20, 1) = "5" Or _
                    Mid(e.Item.Cells(4).Text.ToString, 20, 1) = "6" Then
                    e.Item.Cells(1).ToolTip = "Детальный просмотр ПС данного типа в процессе разработки"
                    CType(e.Item.Cells(1).FindControl("HLDetail"), HyperLink).ImageUrl = ""

                    CType(e.Item.Cells(1).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/DetailNull.gif"
                Else
                    ' The detail page receives the row's PS_ID, taken from cell 10, in the query
                    ' string.
                    CType(e.Item.Cells(1).FindControl("HLDetail"), HyperLink).NavigateUrl _
                                = "PSDetail.aspx?PS_ID=" + e.Item.Cells(10).Text.ToString ' PS_ID

                    CType(e.Item.Cells(1).FindControl("HLDetail"), HyperLink).ImageUrl = "IMG/Detail2.gif"
                    e.Item.Cells(1).ToolTip = "Детальный просмотр Паспорта Сделки"
                End If

                Dim linkbutton As LinkButton

                ' Cell 0 must hold the grid's select LinkButton as its first control. Wiring that
                ' button's postback script to the row's onclick lets a click anywhere on the row
                ' select it, which raises SelectedIndexChanged and runs SaveSelectedPS.
                linkbutton = e.Item.Cells(0).Controls(0)
                e.Item.Attributes("onclick") = Page.GetPostBackClientEvent(linkbutton, "")
        End Select

    End Sub

    ''' <summary>
    ''' Paging rebinds from Session, so the filter in force is the one last saved, not any unsaved
    ''' edits in the filter boxes. post_back is "Y" here, so GetListPS keeps the new page instead of
    ''' jumping to the remembered row.
    ''' </summary>
    Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
        grdPS.CurrentPageIndex = e.NewPageIndex 'At DataGridPageChangedEventArgs e tell the DataGrid what the current page is. Does all the page number handling for you. and then re-load your data.
        grdPS.SelectedIndex = -1
        GetListPS()
    End Sub

    ''' <summary>
    ''' Stores the selected row's N_PS from cell 4 and PS_ID from cell 10, which GetListPS later
    ''' uses to find and highlight the row. SelectedItem must exist, so this is meant to run only
    ''' after a selection. SprPD_ID and SprPDPro_ID are reset whenever the selected passport
    ''' changes, just as BtnClick resets them when a new filter is applied.
    ''' </summary>
    Public Sub SaveSelectedPS()
        'Сохраняем в сессии номер и ID выбранного ПС
        Session.Item("N_PS") = grdPS.SelectedItem.Cells(4).Text.ToString
        Session.Item("PS_ID") = grdPS.SelectedItem.Cells(10).Text.ToString
        Session.Item("SprPD_ID") = Nothing
        Session.Item("SprPDPro_ID") = Nothing
    End Sub

    ''' <summary>
    ''' The filter and sort buttons both run BtnClick, so either one validates and applies both the
    ''' filter and the sort settings.
    ''' </summary>
    Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
        BtnClick()
    End Sub

    ''' <summary>
    ''' Collects every validation message first, then applies the settings only if both ErrFlt and
    ''' ErrSrt are still empty. Applying means saving to Session, forgetting the selected passport
    ''' and reloading from page 0.
    ''' </summary>
    Private Sub BtnClick()
        'отбираем ПС на основе фильтра
        ErrFlt.Text = ""
        ErrTxt.Text = ""
        ErrSrt.Text = ""
        'проверка полей ввода

        If (Len(DataKonS.Text.Trim) > 0) And (Not (CheckDate(DataKonS))) Then 'Дата подписания контракта C должна быть в формате ДДММГГ
            ErrFlt.Text += "Ошибка! Дата подписания контракта ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If (Len(DataKonPo.Text.Trim) > 0) And (Not (CheckDate(DataKonPo))) Then 'Дата подписания контракта По должна быть в формате ДДММГГ
            ErrFlt.Text += "Ошибка! Дата подписания контракта ''по'' должна быть по формату ДДММГГ !<br>"
        End If
        If (Len(DataObS.Text.Trim) > 0) And (Not (CheckDate(DataObS))) Then '"Дата завершения исполнения обязательств C должна быть в формате ДДММГГ
            ErrFlt.Text += "Ошибка! Дата завершения исполнения обязательств ''с'' должна быть по формату ДДММГГ !<br>"
        End If
        If (Len(DataObPo.Text.Trim) > 0) And (Not (CheckDate(DataObPo))) Then '"Дата завершения исполнения обязательств По должна быть в формате ДДММГГ
            ErrFlt.Text += "Ошибка! Дата завершения исполнения обязательств ''по'' должна быть по формату ДДММГГ !<br>"
        End If
        ' Choosing the same field in both sort lists is rejected, whatever the field.
        If DDSortName1.SelectedValue.ToString = DDSortName2.SelectedValue.ToString Then 'Для сортировки необходимо выбрать разные поля
            ErrSrt.Text += "Ошибка! Для сортировки необходимо выбрать разные поля !<br>"
        End If
        'проверка 
        If ErrFlt.Text.ToString = "" And ErrSrt.Text.ToString = "" Then
            SaveFltPS()
            ' The selection is cleared so that GetListPS neither jumps to nor highlights a
            ' passport from the previous result.
            Session.Item("N_PS") = Nothing
            Session.Item("PS_ID") = Nothing
            Session.Item("SprPD_ID") = Nothing
            Session.Item("SprPDPro_ID") = Nothing
            ' Called again so the notice reflects the values just saved; the call in Page_Load ran
            ' before they changed.
            Dim Filtr_On As Boolean = IsFiltr()
            ' Reset to the first page because the new result may have fewer pages than the current
            ' page index.
            grdPS.CurrentPageIndex = 0
            GetListPS()
        Else
            ' On error nothing is saved to Session and GetListPS is not called, so the stored
            ' filter stays as it was.
            ErrTxt.Text = "Ошибка при задании значений фильтра и(или) сортировки!"
            ErrTxt.CssClass = "TextRedN"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Takes an untyped argument and reads its text member late-bound. It returns True only when
    ''' the trimmed text parses exactly with the six-digit ddMMyy pattern that GetListPS uses later.
    ''' For example "5" or "1/2/03" fail. Callers test only non-empty fields.
    ''' </summary>
    Public Function CheckDate(ByVal txt) As Boolean
        'Проверка неправильного задания данных в некоторых полях
        Dim stxt As String
        stxt = Trim(CStr(txt.text))

        Try
            Dim D As DateTime = DateTime.ParseExact(stxt, "ddMMyy", Nothing)
            CheckDate = True
        Catch ex As Exception
            CheckDate = False
        End Try

    End Function

    ''' <summary>
    ''' Fires on the postback produced by the row onclick script set in grdPS_ItemDataBound.
    ''' </summary>
    Private Sub grdPS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPS.SelectedIndexChanged
        SaveSelectedPS()
    End Sub

    Private Sub BtnSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSrt.Click
        BtnClick()
    End Sub

    ''' <summary>
    ''' Both handlers check both buttons, so whichever handler fires, Session PrintPS ends up
    ''' matching the checked button. If neither button is checked, PrintPS keeps its previous value.
    ''' </summary>
    Private Sub Rb117_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb117.CheckedChanged
        If Rb117.Checked = True Then
            Session.Item("PrintPS") = "OLD"
        End If
        If Rb11713.Checked = True Then
            Session.Item("PrintPS") = "NEW"
        End If
    End Sub

    ''' <summary>
    ''' Same logic as Rb117_CheckedChanged, so either event alone is enough to store the print form
    ''' choice.
    ''' </summary>
    Private Sub Rb11713_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb11713.CheckedChanged
        If Rb117.Checked = True Then
            Session.Item("PrintPS") = "OLD"
        End If
        If Rb11713.Checked = True Then
            Session.Item("PrintPS") = "NEW"
        End If
    End Sub
End Class
