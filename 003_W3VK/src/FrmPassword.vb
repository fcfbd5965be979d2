' A sign-in form that collects a user name and password and hands control to AppMain. It keeps the
' last user name in an INI file in the Windows directory. Each time the form becomes active, it
' reads the stored name into the name box and moves focus to the password box when a name is
' present. Enter in the name box moves to the password box. Enter in the password box signs in, or
' returns to the name box if that is blank. Signing in trims both values into the shared globals
' gAppUserName and gAppUserPassword, hides the form and saves the name back before AppMain runs.
Option Strict On

Public Class FrmPassword
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub tbUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserName.TextChanged

    End Sub

    Private Sub tbUserName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserName.GotFocus

    End Sub

    Private Sub tbUserName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbUserName.KeyPress

    End Sub

    Private Sub tbUserName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserName.DoubleClick

    End Sub

    Private Sub tbUserPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserPassword.TextChanged

    End Sub

    Private Sub tbUserPassword_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserPassword.DoubleClick

    End Sub

    Private Sub tbNewPW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNewPW.TextChanged

    End Sub

    Private Sub tbNewPW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNewPW.DoubleClick

    End Sub

    Private Sub tbNewPWConfirm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNewPWConfirm.TextChanged

    End Sub

    Private Sub tbNewPWConfirm_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNewPWConfirm.DoubleClick

    End Sub

    Private Sub tbUserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbUserName.KeyDown
        ' Enter in the name box only moves focus; sign-in itself starts only from the Go button or
        ' the password box.
        If e.KeyCode = Keys.Enter Then
            tbUserPassword.Focus()
        End If
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        EnterSystem()
    End Sub

    ''' <summary>
    ''' This is the shared sign-in path for the Go button and for Enter in the password box. The
    ''' globals are filled before the form is hidden, so code reached from AppMain sees the trimmed
    ''' user name and password.
    ''' </summary>
    Private Sub EnterSystem()

        ' The height is forced to 144 only while btnNewPW is disabled; otherwise the current
        ' height is kept.
        If Not btnNewPW.Enabled Then
            Me.Height = 144
        End If

        gAppUserName = Trim(Me.tbUserName.Text)
        gAppUserPassword = Trim(Me.tbUserPassword.Text)
        Me.Hide()


        ' The INI path is rebuilt here as well as in Activated, so both places must name the same
        ' file for the saved name to be read back.
        gBCCASINIFileName = INIFILES.WindowsDirectory() & "\SOLTENOR.INI"

        ' A failed write shows the message and the form again, and returns before AppMain, so
        ' sign-in does not proceed.
        On Error GoTo ErrHand
        Call INIFILES.SetPrivateIni(gAppName, "LastUserName", Trim(gAppUserName), gBCCASINIFileName)

        On Error GoTo 0

        Call AppMain()

        Exit Sub

ErrHand:
        Beep()
        MsgBox("Ошибка записи информации в файл " & vbCrLf & gBCCASINIFileName & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, "Сообщение об ошибке")
        ' Showing the form again makes it active, so Activated runs and replaces the name box with
        ' the stored name and resets the height to 144.
        Me.Show()
        Exit Sub

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Disposing the form ends it without reaching AppMain, so no sign-in happens and nothing
        ' is written to the INI file.
        Me.Dispose()
    End Sub

    Private Sub btnGo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnGo.KeyDown

    End Sub

    Private Sub FrmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' This runs every time the form becomes active, not only on first display. Each time, it
    ''' re-reads the stored name and overwrites whatever is in the name box.
    ''' </summary>
    Private Sub FrmPassword_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim sUserName As String

        gBCCASINIFileName = INIFILES.WindowsDirectory() & "\SOLTENOR.INI"

        ' A failed read leaves sUserName as Nothing. Len and Trim treat that as empty, so the name
        ' box is cleared rather than an error being raised.
        On Error Resume Next
        sUserName = INIFILES.GetPrivateIni(gAppName, "LastUserName", gBCCASINIFileName)

        On Error GoTo 0
        If Len(Trim(sUserName)) > 0 Then
            tbUserName.Text = Trim(sUserName)
        Else
            tbUserName.Text = ""
        End If

        ' Focus jumps to the password box only when a non-blank name was loaded; otherwise focus
        ' stays where the form puts it.
        If Len(Trim(tbUserName.Text)) > 0 Then
            tbUserPassword.Focus()
        End If


        Me.Height = 144

    End Sub

    Private Sub tbUserPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbUserPassword.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' A blank or whitespace-only name sends the user back to the name box. The password is
            ' not checked here and may be empty.
            If Len(Trim(tbUserName.Text)) = 0 Then
                tbUserName.Focus()
            Else
                ' Calling the click handler directly reuses the same EnterSystem path as pressing
                ' Go.
                btnGo_Click(Me, System.EventArgs.Empty)
            End If
        End If

    End Sub

    Private Sub tbUserName_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tbUserName.DragDrop

    End Sub

    Private Sub tbUserPassword_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles tbUserPassword.ControlAdded

    End Sub

    Private Sub FrmPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' A carriage return is marked handled so the form does no default processing of Enter
        ' itself. Navigation and sign-in on Enter come from the KeyDown handlers.
        If e.KeyChar = vbCr Then
            e.Handled = True
        End If
    End Sub
End Class
