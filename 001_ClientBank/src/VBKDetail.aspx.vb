Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.Common

Public Class VBKDetail
    Inherits System.Web.UI.Page
    Protected conn_str As String
    Protected i As Integer
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Expires = 0
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, System.DateTime.Now)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        If Session("NAMER") Is Nothing Then
            Response.Redirect("EndSession.aspx", True)
        End If

        Session("ActPage") = "VBKDetail.aspx"

        ' Without a chosen passport the page points to PS.aspx, as VBK.aspx does.
        If Session("PS_ID") Is Nothing Then
            ErrTxt.Text = "Необходимо выбрать Паспорт сделки! &nbsp;&nbsp;&nbsp;<i><a href='PS.aspx'><u>Перейти к списку ПС</u></a></i>"
            ErrTxt.CssClass = "TextRedN"
        Else
            GetDetailVBK()
        End If
    End Sub

    Private Sub GetDetailVBK()

        ' This conversion sits outside the Try below; Page_Load calls this only with a passport chosen.
        Dim ID_PS As Integer = CInt(Session("PS_ID").ToString)

        conn_str = System.Configuration.ConfigurationSettings.AppSettings("DBconn")
        con1 = New SqlConnection(conn_str)

        cmd1 = New SqlCommand
        cmd1.CommandType = CommandType.StoredProcedure
        cmd1.CommandText = "W3_VBK_SELECT_BY_ID"
        cmd1.Connection = con1

        ' The values are passed as strings and converted to Int when the command runs.
        cmd1.Parameters.Add(New SqlParameter("@BANK_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "BANK_ID", DataRowVersion.Current, Session("rUser").item("BANK_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@RESIDENT_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "RESIDENT_ID", DataRowVersion.Current, Session("rUser").item("RESIDENT_ID").ToString))
        cmd1.Parameters.Add(New SqlParameter("@PS_ID", SqlDbType.Int, 4, ParameterDirection.Input, True, 0, 0, "PS_ID", DataRowVersion.Current, ID_PS))

        Dim adp1 As New SqlDataAdapter(cmd1)

        Try
            ' Fill opens and closes the connection itself. The procedure must return at least four
            ' result sets, because the fourth is read below.
            adp1.Fill(ds)

            ' An empty first result set means nothing was found, and the later sets are not read.
            If ds.Tables(0).Rows.Count <= 0 Then
                ErrTxt.Text = "Данных не найдено!"
                ErrTxt.CssClass = "TextRedN"

                ' Exit Sub inside the Try still runs the Finally block.
                Exit Sub
            End If

            BrPage1.Visible = True
            ' Fewer than 18 rows in the fourth result set hide BrPage; 18 or more show it. BrPage2
            ' is not changed here.
            If ds.Tables(3).Rows.Count < 18 Then
                BrPage.Visible = False
            Else
                BrPage.Visible = True
            End If

        Catch ex As Exception
            ErrTxt.Text = ex.Message.ToString & "<BR>"
            ErrTxt.CssClass = "TextRedN"

        Finally
            ' This runs on every path. Close on an already closed connection does nothing.
            adp1.Dispose()
            ds.Dispose()
            con1.Close()
            cmd1.Dispose()
            con1.Dispose()
        End Try

    End Sub

End Class
