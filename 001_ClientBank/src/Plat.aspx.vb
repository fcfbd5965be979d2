' Lists payments for the signed-in user's bank and resident in a paged grid, filtered and sorted
' by criteria kept in session. Page_Load checks the session, puts the saved criteria back into the
' form controls on the first request, and loads the grid through GetListPlat, which turns each
' non-empty session criterion into a stored procedure parameter. Both buttons go through BtnClick,
' which validates the form, writes it to session with SaveFltPlat, resets the grid to its first
' page and reloads. The FltPlat session keys are the shared state: SaveFltPlat writes them, and
' Page_Load, GetListPlat, IsFiltr and grdPS_ItemDataBound read them.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class Plat
	Inherits System.Web.UI.Page
	''' <summary>
	''' Created again on each GetListPlat call and disposed in its Finally block, so neither the
	''' connection nor the command outlives one query.
	''' </summary>
	Protected WithEvents con1 As System.Data.SqlClient.SqlConnection
	Protected WithEvents cmd1 As System.Data.SqlClient.SqlCommand
	Protected WithEvents Txt As System.Web.UI.WebControls.Label
	Protected WithEvents ErrTxt As System.Web.UI.WebControls.Label
	Protected WithEvents grdPS As System.Web.UI.WebControls.DataGrid
	Protected WithEvents BtFlt As System.Web.UI.WebControls.Button
	Protected WithEvents ErrFlt As System.Web.UI.WebControls.Label
	Protected WithEvents KodVal As System.Web.UI.WebControls.TextBox
	Protected WithEvents DDSortName1 As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ASC1 As System.Web.UI.WebControls.RadioButton
	Protected WithEvents DESC1 As System.Web.UI.WebControls.RadioButton
	Protected WithEvents DDSortName2 As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ASC2 As System.Web.UI.WebControls.RadioButton
	Protected WithEvents DESC2 As System.Web.UI.WebControls.RadioButton
	Protected WithEvents Frm As System.Web.UI.HtmlControls.HtmlForm
	Protected WithEvents DataPlatS As System.Web.UI.WebControls.TextBox
	Protected WithEvents DataPlatPo As System.Web.UI.WebControls.TextBox
	Protected WithEvents KodVVO As System.Web.UI.WebControls.TextBox
	Protected WithEvents KodStr As System.Web.UI.WebControls.TextBox
	Protected WithEvents sAll As System.Web.UI.WebControls.RadioButton
	Protected WithEvents sSel As System.Web.UI.WebControls.RadioButton
	Protected WithEvents sPS As System.Web.UI.WebControls.RadioButton
	Protected WithEvents sWPS As System.Web.UI.WebControls.RadioButton
	Protected WithEvents DDTip As System.Web.UI.WebControls.DropDownList
	Protected WithEvents BtnSrt As System.Web.UI.WebControls.Button
	Protected WithEvents ErrSrt As System.Web.UI.WebControls.Label
	Protected WithEvents HLHelp As System.Web.UI.WebControls.HyperLink
	Protected WithEvents HLCloseHelp As System.Web.UI.WebControls.HyperLink
	Protected WithEvents PGeneral As System.Web.UI.HtmlControls.HtmlGenericControl
	Protected WithEvents PHelp As System.Web.UI.HtmlControls.HtmlGenericControl
	''' <summary>
	''' Read again from the DBconn application setting on every GetListPlat call.
	''' </summary>
	Protected conn_str As String

#Region " Код, автоматически создаваемый конструктором Web Form "

	'Этот вызов является обязательным для конструктора веб-форм.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	End Sub
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'Введите здесь пользовательский код для инициализации страницы
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Zero expiry, an absolute expiry one day in the past and the no-cache headers make the
		' browser request the list again instead of showing a cached copy.
		Response.Expires = 0
		Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
		Response.AddHeader("pragma", "no-cache")
		Response.AddHeader("cache-control", "private")
		Response.CacheControl = "no-cache"

		' Redirect with True ends the response, so none of the session reads below run once NAMER
		' is gone.
		If (Session("NAMER") Is Nothing) Then
			Response.Redirect("EndSession.aspx", True)
		End If

		Session("ActPage") = "Plat.aspx"
		' Without a PS_ID the "A" option has nothing to refer to, so its radio button is hidden
		' and a saved "A" is cleared before any query uses it.
		If Session("PS_ID") = Nothing Then
			sSel.Visible = 0
			' The FltPlat keys are read with ToString and Trim throughout, so they must already
			' hold values before this page runs, because calling a member on Nothing throws.
			If Session("FltPlatPl").ToString = "A" Then
				Session("FltPlatPl") = ""
			End If
		Else
			sSel.Visible = 1
		End If

		' Called on every request, including postbacks, because it rebuilds the hint text in Txt
		' each time.
		Dim FF As Boolean = IsFiltr()
		' On postbacks the user's entries stay as posted, and the buttons and pager reload the
		' grid themselves.
		If Not IsPostBack Then

			' GetListPlat reads only session values and no controls, so loading before the
			' controls are filled gives the same result.
			GetListPlat()

			DataPlatS.Text = Session("FltPlatDataPlS").ToString
			DataPlatPo.Text = Session("FltPlatDataPlPo").ToString

			If Session("FltPlatTipPl").trim.tostring = "" Then
				DDTip.SelectedIndex = 0
			Else
				' FindByValue returns Nothing when no item has the saved value, and IndexOf then
				' gives -1.
				DDTip.SelectedIndex = DDTip.Items.IndexOf(DDTip.Items.FindByValue(Session("FltPlatTipPl").trim.tostring))
			End If

			KodVVO.Text = Session("FltPlatKodVVO").ToString

			KodVal.Text = Session("FltPlatKodVal").ToString

			KodStr.Text = Session("FltPlatKodStr").ToString

			' Mirrors the mapping in SaveFltPlat: "A" checks sSel, "P" checks sPS, "W" checks
			' sWPS, and any other value, including empty, checks sAll.
			If Session("FltPlatPl").ToString = "A" Then
				sAll.Checked = False
				sSel.Checked = True
				sPS.Checked = False
				sWPS.Checked = False
			ElseIf Session("FltPlatPl").ToString = "P" Then
				sAll.Checked = False
				sSel.Checked = False
				sPS.Checked = True
				sWPS.Checked = False
			ElseIf Session("FltPlatPl").ToString = "W" Then
				sAll.Checked = False
				sSel.Checked = False
				sPS.Checked = False
				sWPS.Checked = True
			Else
				sAll.Checked = True
				sSel.Checked = False
				sPS.Checked = False
				sWPS.Checked = False
			End If
			DDSortName1.SelectedIndex = DDSortName1.Items.IndexOf(DDSortName1.Items.FindByValue(Session("FltPlatSortName1").trim.tostring))
			DDSortName2.SelectedIndex = DDSortName2.Items.IndexOf(DDSortName2.Items.FindByValue(Session("FltPlatSortName2").trim.tostring))
			' Any saved direction other than "ASC", including an empty one, selects descending.
			If Session("FltPlatSortDir1").ToString = "ASC" Then
				ASC1.Checked = True
				DESC1.Checked = False
			Else
				ASC1.Checked = False
				DESC1.Checked = True
			End If
			If Session("FltPlatSortDir2").ToString = "ASC" Then
				ASC2.Checked = True
				DESC2.Checked = False
			Else
				ASC2.Checked = False
				DESC2.Checked = True
			End If

		End If
	End Sub

	''' <summary>
	''' Runs W3_OPLATA_SELECT and binds the rows to grdPS. BANK_ID, RESIDENT_ID and the four sort
	''' values are always sent, while each filter parameter is added only when its session value is
	''' non-empty, so an unused filter is left out of the call entirely.
	''' </summary>
	Private Sub GetListPlat()
		conn_str = ConfigurationSettings.AppSettings("DBconn")
		con1 = New SqlConnection(conn_str)
		cmd1 = New SqlCommand()
		cmd1.CommandType = CommandType.StoredProcedure
		cmd1.CommandText = "W3_OPLATA_SELECT"
		cmd1.Connection = con1

		' The bank and resident come from the rUser session object and are passed as strings,
		' which SqlClient converts to Int when the command runs.
		cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
		cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))

		' PS_ID narrows the list only when the session holds one, which matches the sSel
		' visibility rule in Page_Load.
		If Session("PS_ID") <> Nothing Then
			cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, Session("PS_ID").ToString))
		End If

		If Session("FltPlatTipPl").ToString <> "" Then
			cmd1.Parameters.Add(New SqlParameter("@DIRECTION", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "DIRECTION", DataRowVersion.Current, Session("FltPlatTipPl").ToString))
		End If

		If Session("FltPlatDataPlS").ToString <> "" Then
			' The stored text is six digits: two for the day, two for the month and two for the
			' year. This parse runs before the Try below, so a malformed value would not be caught
			' there. BtnClick saves only dates that pass CheckDate, which uses the same format.
			Dim wDateNewB As DateTime = DateTime.ParseExact(Session("FltPlatDataPlS").ToString, "ddMMyy", Nothing)
			cmd1.Parameters.Add(New SqlParameter("@D_PLAT_BEG", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_PLAT_BEG", DataRowVersion.Current, wDateNewB))
		End If

		If Session("FltPlatDataPlPo").ToString <> "" Then
			Dim wDateNewE As DateTime = DateTime.ParseExact(Session("FltPlatDataPlPo").ToString, "ddMMyy", Nothing)
			cmd1.Parameters.Add(New SqlParameter("@D_PLAT_END", SqlDbType.SmallDateTime, 4, ParameterDirection.Input, True, 0, 0, "D_PLAT_END", DataRowVersion.Current, wDateNewE))
		End If

		If Session("FltPlatKodVVO").ToString <> "" Then
			cmd1.Parameters.Add(New SqlParameter("@KODOP", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "KODOP", DataRowVersion.Current, Session("FltPlatKodVVO").ToString))
		End If

		If Session("FltPlatKodVal").ToString <> "" Then
			cmd1.Parameters.Add(New SqlParameter("@VALP", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "VALP", DataRowVersion.Current, Session("FltPlatKodVal").ToString))
		End If

		If Session("FltPlatKodStr").ToString <> "" Then
			cmd1.Parameters.Add(New SqlParameter("@KODS", SqlDbType.Char, 3, ParameterDirection.Input, True, 0, 0, "KODS", DataRowVersion.Current, Session("FltPlatKodStr").ToString))
		End If

		' One-letter code written by SaveFltPlat: "A", "P" or "W". An empty value means the sAll
		' option, and no parameter is sent.
		If Session("FltPlatPl").ToString <> "" Then
			cmd1.Parameters.Add(New SqlParameter("@PLAT_BY_PS", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "PLAT_BY_PS", DataRowVersion.Current, Session("FltPlatPl").ToString))
		End If

		' Sort names and directions are sent even when empty.
		cmd1.Parameters.Add(New SqlParameter("@SORT_NAME1", SqlDbType.Char, 30, ParameterDirection.Input, True, 0, 0, "SORT_NAME1", DataRowVersion.Current, Session("FltPlatSortName1").ToString))
		cmd1.Parameters.Add(New SqlParameter("@SORT_NAME2", SqlDbType.Char, 30, ParameterDirection.Input, True, 0, 0, "SORT_NAME2", DataRowVersion.Current, Session("FltPlatSortName2").ToString))
		cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION1", SqlDbType.Char, 4, ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION1", DataRowVersion.Current, Session("FltPlatSortDir1").ToString))
		cmd1.Parameters.Add(New SqlParameter("@SORT_DIRECTION2", SqlDbType.Char, 4, ParameterDirection.Input, True, 0, 0, "SORT_DIRECTION2", DataRowVersion.Current, Session("FltPlatSortDir2").ToString))

		Dim da As New SqlDataAdapter(cmd1)
		Dim dt As New DataTable()
		Try
			' Fill opens the closed connection itself and closes it again when done.
			da.Fill(dt)
			' With no rows the grid is hidden and a message asks the user to refine the criteria.
			' Otherwise the total row count is shown and the whole table is bound, and the grid
			' pages it using the CurrentPageIndex the caller set.
			If (dt.Rows.Count <= 0) Then
				ErrTxt.Text = "Данных не найдено! Уточните критерии отбора и повторите запрос"
				ErrTxt.CssClass = "TextRedN"
				grdPS.Visible = 0
			Else
				ErrTxt.Text = "Найдено всего Платежей: " & dt.Rows.Count.ToString()
				ErrTxt.CssClass = "TextB"
				grdPS.DataSource = dt.DefaultView
				' Clears any earlier row selection so it does not carry over to the new result.
				grdPS.SelectedIndex = -1
				grdPS.DataBind()
				grdPS.Visible = 1
			End If
		Catch e As Exception
			' The exception text goes into ErrTxt and the grid's visibility is left as it was.
			ErrTxt.CssClass = "TextRed"
			ErrTxt.Text = e.Message.ToString + "<BR>"
		Finally
			da.Dispose()
			dt.Dispose()
			con1.Close()
			cmd1.Dispose()
			con1.Dispose()
		End Try

	End Sub

	''' <summary>
	''' Resets Txt to the hint with anchors to the filter and sort sections, then adds a "filter
	''' enabled" note and returns True when any filter key is non-empty. Sort settings are not
	''' considered. FltPlatPl is compared without Trim, unlike the other keys.
	''' </summary>
	Private Function IsFiltr() As Boolean
		'Установка текста для фильтров
		Txt.Text = "Для отбора списка Платежей воспользуйтесь <A href=#1><i><u>Фильтром</u></i></A> и <A href=#2><i><u>Сортировкой</u></i></A>"
		If (Session("FltPlatDataPlS").trim.tostring <> "" Or _
		Session("FltPlatDataPlPo").trim.tostring <> "" Or _
		Session("FltPlatTipPl").trim.tostring <> "" Or _
		Session("FltPlatKodVVO").trim.tostring <> "" Or _
		Session("FltPlatKodVal").trim.tostring <> "" Or _
		Session("FltPlatKodStr").trim.tostring <> "" Or _
		Session("FltPlatPl").ToString <> "") Then
			Txt.Text = Txt.Text & "<br><font class=TextRedB>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;Фильтр включен</font>"
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Copies the form into the FltPlat session keys that GetListPlat, IsFiltr and Page_Load read.
	''' Text values are trimmed first.
	''' </summary>
	Private Sub SaveFltPlat()
		Session("FltPlatDataPlS") = DataPlatS.Text.Trim.ToString
		Session("FltPlatDataPlPo") = DataPlatPo.Text.Trim.ToString
		Session("FltPlatTipPl") = DDTip.SelectedValue.ToString
		Session("FltPlatKodVVO") = KodVVO.Text.Trim.ToString
		Session("FltPlatKodVal") = KodVal.Text.Trim.ToString
		Session("FltPlatKodStr") = KodStr.Text.Trim.ToString
		' Checked in the order sSel, sPS, sWPS, so the first checked option wins. With none of
		' them checked the value is empty, which stands for sAll.
		If sSel.Checked = True Then
			Session("FltPlatPl") = "A"
		ElseIf sPS.Checked = True Then
			Session("FltPlatPl") = "P"
		ElseIf sWPS.Checked = True Then
			Session("FltPlatPl") = "W"
		Else
			Session("FltPlatPl") = ""
		End If
		Session("FltPlatSortName1") = DDSortName1.SelectedValue.ToString
		Session("FltPlatSortName2") = DDSortName2.SelectedValue.ToString
		If ASC1.Checked Then Session("FltPlatSortDir1") = "ASC" Else Session("FltPlatSortDir1") = "DESC"
		If ASC2.Checked Then Session("FltPlatSortDir2") = "ASC" Else Session("FltPlatSortDir2") = "DESC"
	End Sub

	''' <summary>
	''' BtFlt and BtnSrt both run BtnClick, so filter and sort values are always validated and saved
	''' together.
	''' </summary>
	Private Sub BtFlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFlt.Click
		BtnClick()
	End Sub

	''' <summary>
	''' Clears the three message labels, collects every validation error, and saves and reloads only
	''' when none are found. For example, if both sort lists hold the same value, ErrSrt is set, the
	''' session stays unchanged and the grid is not requeried.
	''' </summary>
	Private Sub BtnClick()
		Dim F As Boolean
		ErrFlt.Text = ""
		ErrTxt.Text = ""
		ErrSrt.Text = ""

		' VB's And does not short-circuit, so CheckDate also runs on empty text, but its result
		' then has no effect.
		If Len(DataPlatS.Text.Trim) > 0 And CheckDate(DataPlatS) = False Then
			ErrFlt.Text = ErrFlt.Text & "Ошибка! Дата платежа ''с'' должна быть по формату ДДММГГ !<br>"
		End If
		If Len(DataPlatPo.Text.Trim) > 0 And CheckDate(DataPlatPo) = False Then
			ErrFlt.Text = ErrFlt.Text & "Ошибка! Дата платежа ''по'' должна быть по формату ДДММГГ !<br>"
		End If
		If DDSortName1.SelectedValue.ToString = DDSortName2.SelectedValue.ToString Then
			ErrSrt.Text = ErrSrt.Text & "Ошибка! Для сортировки необходимо выбрать разные поля !<br>"
		End If
		If ErrFlt.Text.ToString = "" And ErrSrt.Text.ToString = "" Then
			SaveFltPlat()
			F = IsFiltr()
			' A new result always opens on its first page, so the old page index cannot point past
			' the end of a shorter list.
			grdPS.CurrentPageIndex = 0
			GetListPlat()
		Else
			ErrTxt.Text = "Ошибка при задании значений фильтра и(или) сортировки!"
			ErrTxt.CssClass = "TextRedN"
		End If
	End Sub

	''' <summary>
	''' The parameter is untyped, so txtBox.text is resolved at run time. Returns True only when the
	''' trimmed text parses exactly as ddMMyy under the current culture. Empty or partial text, such
	''' as five digits, returns False.
	''' </summary>
	Function CheckDate(ByVal txtBox) As Boolean
		Dim wDateStr As String = Trim(txtBox.text)
		Try
			Dim wDateNew As DateTime = DateTime.ParseExact(wDateStr, "ddMMyy", Nothing)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' The grid keeps no data between requests, so after the new page index is set the whole list
	''' is queried again.
	''' </summary>
	Private Sub grdPS_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdPS.PageIndexChanged
		grdPS.CurrentPageIndex = e.NewPageIndex
		GetListPlat()
	End Sub

	''' <summary>
	''' Marks the sort columns in the header row. The first sort field's cell gets one direction
	''' image and the second gets two, and both are made bold. Cells 1 to 9 are mapped by field
	''' name, and a name not listed leaves the header unchanged. Pager and footer rows are left
	''' alone.
	''' </summary>
	Private Sub grdPS_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdPS.ItemDataBound
		Select Case e.Item.ItemType
			Case ListItemType.Pager, ListItemType.Footer
			Case ListItemType.Header
				Dim FieldN As String = Session("FltPlatSortName1").ToString
				Dim FieldN2 As String
				Dim RRD As String
				' The image is tr22.gif for "ASC" and tr11.gif for any other direction. The same
				' choice is made for the second field below.
				If Session("FltPlatSortDir1").ToString = "ASC" Then
					RRD = "<img src='img/tr22.gif' align=bottom width='5' height='5'>"
				Else
					RRD = "<img src='img/tr11.gif' align=bottom width='5' height='5'>"
				End If

				' The first sort field puts its marker on cell 2 for D_REFER, while the second
				' sort field does so for D_PLAT.
				Select Case FieldN
					Case "N_PS"
						e.Item.Cells(1).Text = RRD & "<br>" & e.Item.Cells(1).Text.ToString
						e.Item.Cells(1).Font.Bold = True
					Case "D_REFER"
						e.Item.Cells(2).Text = RRD & "<br>" & e.Item.Cells(2).Text.ToString
						e.Item.Cells(2).Font.Bold = True
					Case "DIRECTION"
						e.Item.Cells(3).Text = RRD & "<br>" & e.Item.Cells(3).Text.ToString
						e.Item.Cells(3).Font.Bold = True
					Case "KODOP"
						e.Item.Cells(4).Text = RRD & "<br>" & e.Item.Cells(4).Text.ToString
						e.Item.Cells(4).Font.Bold = True
					Case "VALP"
						e.Item.Cells(5).Text = RRD & "<br>" & e.Item.Cells(5).Text.ToString
						e.Item.Cells(5).Font.Bold = True
					Case "SUMP"
						e.Item.Cells(6).Text = RRD & "<br>" & e.Item.Cells(6).Text.ToString
						e.Item.Cells(6).Font.Bold = True
					Case "VALK"
						e.Item.Cells(7).Text = RRD & "<br>" & e.Item.Cells(7).Text.ToString
						e.Item.Cells(7).Font.Bold = True
					Case "SUMK"
						e.Item.Cells(8).Text = RRD & "<br>" & e.Item.Cells(8).Text.ToString
						e.Item.Cells(8).Font.Bold = True
					Case "KODS"
						e.Item.Cells(9).Text = RRD & "<br>" & e.Item.Cells(9).Text.ToString
						e.Item.Cells(9).Font.Bold = True
				End Select

				FieldN2 = Session("FltPlatSortName2").ToString
				If Session("FltPlatSortDir2").ToString = "ASC" Then
					RRD = "<img src='img/tr22.gif' align=bottom width='5' height='5'><img src='img/tr22.gif' align=bottom width='5' height='5'>"
				Else
					RRD = "<img src='img/tr11.gif' align=bottom width='5' height='5'><img src='img/tr11.gif' align=bottom width='5' height='5'>"
				End If

				Select Case FieldN2
					Case "N_PS"
						e.Item.Cells(1).Text = RRD & "<br>" & e.Item.Cells(1).Text.ToString
						e.Item.Cells(1).Font.Bold = True
					Case "D_PLAT"
						e.Item.Cells(2).Text = RRD & "<br>" & e.Item.Cells(2).Text.ToString
						e.Item.Cells(2).Font.Bold = True
					Case "DIRECTION"
						e.Item.Cells(3).Text = RRD & "<br>" & e.Item.Cells(3).Text.ToString
						e.Item.Cells(3).Font.Bold = True
					Case "KODOP"
						e.Item.Cells(4).Text = RRD & "<br>" & e.Item.Cells(4).Text.ToString
						e.Item.Cells(4).Font.Bold = True
					Case "VALP"
						e.Item.Cells(5).Text = RRD & "<br>" & e.Item.Cells(5).Text.ToString
						e.Item.Cells(5).Font.Bold = True
					Case "SUMP"
						e.Item.Cells(6).Text = RRD & "<br>" & e.Item.Cells(6).Text.ToString
						e.Item.Cells(6).Font.Bold = True
					Case "VALK"
						e.Item.Cells(7).Text = RRD & "<br>" & e.Item.Cells(7).Text.ToString
						e.Item.Cells(7).Font.Bold = True
					Case "SUMK"
						e.Item.Cells(8).Text = RRD & "<br>" & e.Item.Cells(8).Text.ToString
						e.Item.Cells(8).Font.Bold = True
					Case "KODS"
						e.Item.Cells(9).Text = RRD & "<br>" & e.Item.Cells(9).Text.ToString
						e.Item.Cells(9).Font.Bold = True
				End Select

			' Every data row type lands here: items, alternating, selected and edit rows.
			Case Else
				' An empty cell renders as "&nbsp;", which is replaced with the marker "б\н".
				If e.Item.Cells(1).Text.Trim.ToString = "&nbsp;" Then
					e.Item.Cells(1).Text = "б\н"
				End If

		End Select

	End Sub

	''' <summary>
	''' Same handler as BtFlt, so changing the sort also validates and saves the filter.
	''' </summary>
	Private Sub BtnSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSrt.Click
		BtnClick()
	End Sub
End Class
