Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MnuDocuments As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAllInform As System.Windows.Forms.MenuItem
    Friend WithEvents MnuInfoPayment As System.Windows.Forms.MenuItem
    Friend WithEvents MnuReceiptCurrency As System.Windows.Forms.MenuItem
    Friend WithEvents MnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents TollBarSpace1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarView As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents TollBarSpace2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents TollBarSpace3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFind As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolBarResidents As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarUpolnomR As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarScheta As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarIn_Partners As System.Windows.Forms.ToolBarButton
    Friend WithEvents MnuSPR_CONFIRM As System.Windows.Forms.MenuItem
    Friend WithEvents WindowCascade As System.Windows.Forms.MenuItem
    Friend WithEvents WindowArrange As System.Windows.Forms.MenuItem
    Friend WithEvents WindowHorizontal As System.Windows.Forms.MenuItem
    Friend WithEvents WindowVertical As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolBarPS_Contr As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarCredit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarOplata As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarVAL_OPR As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarCONFIRM As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarRUB As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarOBESPECH As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarREZERV As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFiltr As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarSpace4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarPerenos As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarKREDIT As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmbResidents As System.Windows.Forms.ComboBox
    Friend WithEvents GrpResidents As System.Windows.Forms.GroupBox
    Friend WithEvents MnuTuner As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUpolnomb As System.Windows.Forms.MenuItem
    Friend WithEvents CntMnuFiltr As System.Windows.Forms.ContextMenu
    Friend WithEvents AllProject As System.Windows.Forms.MenuItem
    Friend WithEvents FirstProject As System.Windows.Forms.MenuItem
    Friend WithEvents SecProject As System.Windows.Forms.MenuItem
    Friend WithEvents AgrProject As System.Windows.Forms.MenuItem
    Friend WithEvents UnAgrProject As System.Windows.Forms.MenuItem
    Friend WithEvents FirstWorkProject As System.Windows.Forms.MenuItem
    Friend WithEvents SecWorkProject As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnFindInCol, MenuFindGTD, MnuConnection, MnuSort, MnuCalendar As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MnuDocuments = New System.Windows.Forms.MenuItem
        Me.MnuAllInform = New System.Windows.Forms.MenuItem
        Me.MnuInfoPayment = New System.Windows.Forms.MenuItem
        Me.MnuSPR_CONFIRM = New System.Windows.Forms.MenuItem
        Me.MnuReceiptCurrency = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnFindInCol = New System.Windows.Forms.MenuItem
        Me.MenuFindGTD = New System.Windows.Forms.MenuItem
        Me.MnuConnection = New System.Windows.Forms.MenuItem
        Me.MnuSort = New System.Windows.Forms.MenuItem
        Me.MnuCalendar = New System.Windows.Forms.MenuItem
        Me.MnuExit = New System.Windows.Forms.MenuItem
        Me.MnuTuner = New System.Windows.Forms.MenuItem
        Me.MnuUpolnomb = New System.Windows.Forms.MenuItem
        Me.MnuWindow = New System.Windows.Forms.MenuItem
        Me.WindowCascade = New System.Windows.Forms.MenuItem
        Me.WindowArrange = New System.Windows.Forms.MenuItem
        Me.WindowHorizontal = New System.Windows.Forms.MenuItem
        Me.WindowVertical = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarResidents = New System.Windows.Forms.ToolBarButton
        Me.ToolBarUpolnomR = New System.Windows.Forms.ToolBarButton
        Me.ToolBarScheta = New System.Windows.Forms.ToolBarButton
        Me.ToolBarIn_Partners = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarPS_Contr = New System.Windows.Forms.ToolBarButton
        Me.ToolBarCredit = New System.Windows.Forms.ToolBarButton
        Me.ToolBarOplata = New System.Windows.Forms.ToolBarButton
        Me.ToolBarVAL_OPR = New System.Windows.Forms.ToolBarButton
        Me.ToolBarCONFIRM = New System.Windows.Forms.ToolBarButton
        Me.ToolBarRUB = New System.Windows.Forms.ToolBarButton
        Me.ToolBarOBESPECH = New System.Windows.Forms.ToolBarButton
        Me.ToolBarREZERV = New System.Windows.Forms.ToolBarButton
        Me.ToolBarKREDIT = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar2 = New System.Windows.Forms.ToolBar
        Me.ToolBarAdd = New System.Windows.Forms.ToolBarButton
        Me.ToolBarEdit = New System.Windows.Forms.ToolBarButton
        Me.ToolBarDelete = New System.Windows.Forms.ToolBarButton
        Me.ToolBarRefresh = New System.Windows.Forms.ToolBarButton
        Me.TollBarSpace1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarView = New System.Windows.Forms.ToolBarButton
        Me.ToolBarPrint = New System.Windows.Forms.ToolBarButton
        Me.TollBarSpace2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarFind = New System.Windows.Forms.ToolBarButton
        Me.TollBarSpace3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarFiltr = New System.Windows.Forms.ToolBarButton
        Me.CntMnuFiltr = New System.Windows.Forms.ContextMenu
        Me.AllProject = New System.Windows.Forms.MenuItem
        Me.FirstProject = New System.Windows.Forms.MenuItem
        Me.FirstWorkProject = New System.Windows.Forms.MenuItem
        Me.SecProject = New System.Windows.Forms.MenuItem
        Me.SecWorkProject = New System.Windows.Forms.MenuItem
        Me.AgrProject = New System.Windows.Forms.MenuItem
        Me.UnAgrProject = New System.Windows.Forms.MenuItem
        Me.ToolBarPerenos = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSpace4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarExit = New System.Windows.Forms.ToolBarButton
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GrpResidents = New System.Windows.Forms.GroupBox
        Me.CmbResidents = New System.Windows.Forms.ComboBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GrpResidents.SuspendLayout()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuDocuments, Me.MnuTuner, Me.MnuWindow, Me.MenuItem6})
        '
        'MnuDocuments
        '
        Me.MnuDocuments.Index = 0
        Me.MnuDocuments.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAllInform, Me.MnFindInCol, Me.MenuFindGTD, Me.MenuItem1, Me.MnuExit})
        Me.MnuDocuments.Text = "Проекты документов"
        '
        'MnuAllInform
        '
        Me.MnuAllInform.Index = 0
        Me.MnuAllInform.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuInfoPayment, Me.MnuSPR_CONFIRM, Me.MnuReceiptCurrency})
        Me.MnuAllInform.Text = "Проекты справок"
        '
        'MnuInfoPayment
        '
        Me.MnuInfoPayment.Index = 0
        Me.MnuInfoPayment.Text = "Проекты справок о валютных операциях"
        '
        'MnuSPR_CONFIRM
        '
        Me.MnuSPR_CONFIRM.Index = 1
        Me.MnuSPR_CONFIRM.Text = "Проекты справок о подтверждающих документах"
        '
        'MnuReceiptCurrency
        '
        Me.MnuReceiptCurrency.Index = 2
        Me.MnuReceiptCurrency.Text = "Проекты справок о поступлении валюты РФ"
        Me.MnFindInCol.Text = "Поиск по контексту в текущей колонке"
        Me.MenuFindGTD.Text = "Глобальный поиск проекта Подтверждающего документа"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'MnuExit
        '
        Me.MnuExit.Index = 4
        Me.MnuExit.Text = "Выход"
        '
        'MnuTuner
        '
        Me.MnuTuner.Index = 1
        Me.MnuTuner.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuUpolnomb, Me.MnuConnection, Me.MnuSort})
        Me.MnuTuner.Text = "Настройка"
        '
        'MnuUpolnomb
        '
        Me.MnuUpolnomb.Index = 0
        Me.MnuUpolnomb.Text = "Учетная информация"
        Me.MnuConnection.Text = "Параметры для соединения с базой данных"
        Me.MnuSort.Text = "Критерии сортировки"
        '
        'MnuWindow
        '
        Me.MnuWindow.Index = 2
        Me.MnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WindowCascade, Me.WindowArrange, Me.WindowHorizontal, Me.WindowVertical})
        Me.MnuWindow.Text = "Окно"
        '
        'WindowCascade
        '
        Me.WindowCascade.Index = 0
        Me.WindowCascade.Text = "Каскадом"
        '
        'WindowArrange
        '
        Me.WindowArrange.Index = 1
        Me.WindowArrange.Text = "Упорядочить значки"
        '
        'WindowHorizontal
        '
        Me.WindowHorizontal.Index = 2
        Me.WindowHorizontal.Text = "Горизонтально"
        '
        'WindowVertical
        '
        Me.WindowVertical.Index = 3
        Me.WindowVertical.Text = "Вертикально"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuCalendar, Me.mnuAbout})
        Me.MenuItem6.Text = "Справка"
        Me.MnuCalendar.Text = "Календарь"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 1
        Me.mnuAbout.Text = "О программе"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarResidents, Me.ToolBarUpolnomR, Me.ToolBarScheta, Me.ToolBarIn_Partners, Me.ToolBarButton1, Me.ToolBarPS_Contr, Me.ToolBarCredit, Me.ToolBarOplata, Me.ToolBarVAL_OPR, Me.ToolBarCONFIRM, Me.ToolBarRUB, Me.ToolBarOBESPECH, Me.ToolBarREZERV, Me.ToolBarKREDIT})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(664, 37)
        Me.ToolBar1.TabIndex = 1
        '
        'ToolBarResidents
        '
        Me.ToolBarResidents.ImageIndex = 0
        Me.ToolBarResidents.ToolTipText = "Клиенты Банка "
        Me.ToolBarResidents.Visible = False
        '
        'ToolBarUpolnomR
        '
        Me.ToolBarUpolnomR.ImageIndex = 1
        Me.ToolBarUpolnomR.ToolTipText = "Уполномоченные лица Клиента Банка"
        Me.ToolBarUpolnomR.Visible = False
        '
        'ToolBarScheta
        '
        Me.ToolBarScheta.ImageIndex = 2
        Me.ToolBarScheta.ToolTipText = "Счета"
        Me.ToolBarScheta.Visible = False
        '
        'ToolBarIn_Partners
        '
        Me.ToolBarIn_Partners.ImageIndex = 3
        Me.ToolBarIn_Partners.ToolTipText = "Иностранные контрагенты"
        Me.ToolBarIn_Partners.Visible = False
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Enabled = False
        Me.ToolBarButton1.Visible = False
        '
        'ToolBarPS_Contr
        '
        Me.ToolBarPS_Contr.ImageIndex = 4
        Me.ToolBarPS_Contr.ToolTipText = "Паспорта сделок (контракты)"
        Me.ToolBarPS_Contr.Visible = False
        '
        'ToolBarCredit
        '
        Me.ToolBarCredit.ImageIndex = 5
        Me.ToolBarCredit.ToolTipText = "Паспорта сделок (кредиты)"
        Me.ToolBarCredit.Visible = False
        '
        'ToolBarOplata
        '
        Me.ToolBarOplata.ImageIndex = 6
        Me.ToolBarOplata.ToolTipText = "Платежи"
        Me.ToolBarOplata.Visible = False
        '
        'ToolBarVAL_OPR
        '
        Me.ToolBarVAL_OPR.ImageIndex = 7
        Me.ToolBarVAL_OPR.ToolTipText = "Справки о валютных операциях"
        '
        'ToolBarCONFIRM
        '
        Me.ToolBarCONFIRM.ImageIndex = 8
        Me.ToolBarCONFIRM.ToolTipText = "Справки о подтверждающих документах"
        '
        'ToolBarRUB
        '
        Me.ToolBarRUB.ImageIndex = 9
        Me.ToolBarRUB.ToolTipText = "Справки о поступлении валюты РФ"
        '
        'ToolBarOBESPECH
        '
        Me.ToolBarOBESPECH.ImageIndex = 10
        Me.ToolBarOBESPECH.ToolTipText = "Обеспечение исполнения обязательств"
        Me.ToolBarOBESPECH.Visible = False
        '
        'ToolBarREZERV
        '
        Me.ToolBarREZERV.ImageIndex = 11
        Me.ToolBarREZERV.ToolTipText = "Реестр внесения и возврата сумм резервирования"
        Me.ToolBarREZERV.Visible = False
        '
        'ToolBarKREDIT
        '
        Me.ToolBarKREDIT.ImageIndex = 12
        Me.ToolBarKREDIT.ToolTipText = "Предоставленный кредит"
        Me.ToolBarKREDIT.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(25, 25)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarAdd, Me.ToolBarEdit, Me.ToolBarDelete, Me.ToolBarRefresh, Me.TollBarSpace1, Me.ToolBarView, Me.ToolBarPrint, Me.TollBarSpace2, Me.ToolBarFind, Me.TollBarSpace3, Me.ToolBarFiltr, Me.ToolBarPerenos, Me.ToolBarSpace4, Me.ToolBarExit})
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.ImageList = Me.ImageList2
        Me.ToolBar2.Location = New System.Drawing.Point(0, 37)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(664, 34)
        Me.ToolBar2.TabIndex = 4
        '
        'ToolBarAdd
        '
        Me.ToolBarAdd.Enabled = False
        Me.ToolBarAdd.ImageIndex = 0
        Me.ToolBarAdd.ToolTipText = "Принять проект"
        '
        'ToolBarEdit
        '
        Me.ToolBarEdit.Enabled = False
        Me.ToolBarEdit.ImageIndex = 1
        Me.ToolBarEdit.ToolTipText = "Изменить"
        '
        'ToolBarDelete
        '
        Me.ToolBarDelete.Enabled = False
        Me.ToolBarDelete.ImageIndex = 2
        Me.ToolBarDelete.ToolTipText = "Отклонить проект"
        '
        'ToolBarRefresh
        '
        Me.ToolBarRefresh.Enabled = False
        Me.ToolBarRefresh.ImageIndex = 3
        Me.ToolBarRefresh.ToolTipText = "Обновить информацию в текущем окне"
        '
        'TollBarSpace1
        '
        Me.TollBarSpace1.Enabled = False
        '
        'ToolBarView
        '
        Me.ToolBarView.Enabled = False
        Me.ToolBarView.ImageIndex = 4
        Me.ToolBarView.ToolTipText = "Просмотр"
        Me.ToolBarView.Visible = False
        '
        'ToolBarPrint
        '
        Me.ToolBarPrint.Enabled = False
        Me.ToolBarPrint.ImageIndex = 5
        Me.ToolBarPrint.ToolTipText = "Печать"
        Me.ToolBarPrint.Visible = False
        '
        'TollBarSpace2
        '
        Me.TollBarSpace2.Enabled = False
        Me.TollBarSpace2.Visible = False
        '
        'ToolBarFind
        '
        Me.ToolBarFind.Enabled = False
        Me.ToolBarFind.ImageIndex = 6
        Me.ToolBarFind.ToolTipText = "Локальный поиск по значению в текущей колонке"
        Me.ToolBarFind.Visible = False
        '
        'TollBarSpace3
        '
        Me.TollBarSpace3.Enabled = False
        Me.TollBarSpace3.Visible = False
        '
        'ToolBarFiltr
        '
        Me.ToolBarFiltr.DropDownMenu = Me.CntMnuFiltr
        Me.ToolBarFiltr.Enabled = False
        Me.ToolBarFiltr.ImageIndex = 8
        Me.ToolBarFiltr.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ToolBarFiltr.ToolTipText = "Фильтр"
        '
        'CntMnuFiltr
        '
        Me.CntMnuFiltr.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AllProject, Me.FirstProject, Me.FirstWorkProject, Me.SecProject, Me.SecWorkProject, Me.AgrProject, Me.UnAgrProject})
        '
        'AllProject
        '
        Me.AllProject.Checked = True
        Me.AllProject.DefaultItem = True
        Me.AllProject.Index = 0
        Me.AllProject.Text = "Все проекты"
        '
        'FirstProject
        '
        Me.FirstProject.Index = 1
        Me.FirstProject.Text = "Проекты, представленные впервые"
        '
        'FirstWorkProject
        '
        Me.FirstWorkProject.Index = 2
        Me.FirstWorkProject.Text = "Проекты, представленные впервые (корректируются)"
        '
        'SecProject
        '
        Me.SecProject.Index = 3
        Me.SecProject.Text = "Проекты, представленные повторно"
        '
        'SecWorkProject
        '
        Me.SecWorkProject.Index = 4
        Me.SecWorkProject.Text = "Проекты, представленные повторно (корректируются)"
        '
        'AgrProject
        '
        Me.AgrProject.Index = 5
        Me.AgrProject.Text = "Принятые проекты"
        '
        'UnAgrProject
        '
        Me.UnAgrProject.Index = 6
        Me.UnAgrProject.Text = "Отклоненные проекты"
        '
        'ToolBarPerenos
        '
        Me.ToolBarPerenos.Enabled = False
        Me.ToolBarPerenos.ImageIndex = 9
        Me.ToolBarPerenos.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ToolBarPerenos.ToolTipText = "Перенос данных"
        Me.ToolBarPerenos.Visible = False
        '
        'ToolBarSpace4
        '
        Me.ToolBarSpace4.Enabled = False
        '
        'ToolBarExit
        '
        Me.ToolBarExit.ImageIndex = 7
        Me.ToolBarExit.ToolTipText = "Выход"
        '
        'ImageList2
        '
        Me.ImageList2.ImageSize = New System.Drawing.Size(22, 22)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.MinWidth = 0
        Me.StatusBarPanel1.Width = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GrpResidents)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 71)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(664, 57)
        Me.Panel1.TabIndex = 8
        '
        'GrpResidents
        '
        Me.GrpResidents.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GrpResidents.Controls.Add(Me.CmbResidents)
        Me.GrpResidents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GrpResidents.Location = New System.Drawing.Point(24, 0)
        Me.GrpResidents.Name = "GrpResidents"
        Me.GrpResidents.Size = New System.Drawing.Size(280, 48)
        Me.GrpResidents.TabIndex = 0
        Me.GrpResidents.TabStop = False
        Me.GrpResidents.Text = "Клиенты Банка"
        '
        'CmbResidents
        '
        Me.CmbResidents.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CmbResidents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbResidents.ItemHeight = 13
        Me.CmbResidents.Location = New System.Drawing.Point(-181, 17)
        Me.CmbResidents.Name = "CmbResidents"
        Me.CmbResidents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbResidents.Size = New System.Drawing.Size(429, 21)
        Me.CmbResidents.TabIndex = 0
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VK.CHM"
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Text = "     ппппппппп                        "
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 507)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel4})
        Me.StatusBar1.Size = New System.Drawing.Size(664, 22)
        Me.StatusBar1.TabIndex = 10
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Text = "rrrrrrrrrrrrrrrr"
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(664, 529)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar2)
        Me.Controls.Add(Me.ToolBar1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Операционист Клиент-Банк"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GrpResidents.ResumeLayout(False)
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
