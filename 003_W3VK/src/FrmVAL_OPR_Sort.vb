' Sort-order dialog: three combo boxes pick up to three sort fields, the form sets any box with no
' selection to its first item on load, and the print button rejects any non-first choice that is
' repeated in another box. Closing only hides the form, so one instance and its selections persist
' between showings.
Option Strict On
Option Explicit On 

Imports System.data.SqlClient
Imports System.ComponentModel

Partial Public Class FrmVAL_OPR_Sort

    Dim ArrayFields() As String = {"", "1", "2", "3", "4", "5", "6", "7", "8", "9"}

    Public Sub New()
        MyBase.New()

        'Этот вызов является обязательным для конструктора форм Windows.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load fires before the form is first shown; forcing index 0 gives every box a selection, so
    ''' the checks in btnPrint_Click do not see -1 after a load.
    ''' </summary>
    Private Sub FrmVAL_OPR_Sort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cmbFieldFoSort1.SelectedIndex < 0 Then
            cmbFieldFoSort1.SelectedIndex = 0
        End If
        If cmbFieldFoSort2.SelectedIndex < 0 Then
            cmbFieldFoSort2.SelectedIndex = 0
        End If
        If cmbFieldFoSort3.SelectedIndex < 0 Then
            cmbFieldFoSort3.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is exempt from the duplicate check, so several boxes may stay on it; for example,
    ''' indexes 3, 3, 0 fail the first test, beep, show the 'Сортировать по' message and focus
    ''' cmbFieldFoSort1, while 3, 0, 0 passes all three.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If cmbFieldFoSort1.SelectedIndex >= 0 Then
            If cmbFieldFoSort1.SelectedIndex > 0 Then
                If (cmbFieldFoSort1.SelectedIndex = cmbFieldFoSort2.SelectedIndex) Or (cmbFieldFoSort1.SelectedIndex = cmbFieldFoSort3.SelectedIndex) Then
                    Beep()
                    MsgBox("Проверьте, что поле 'Сортировать по' не является тем же.", MsgBoxStyle.Exclamation, Me.Text)
                    cmbFieldFoSort1.Focus()
                    Exit Sub
                End If
            End If
        End If
        If cmbFieldFoSort2.SelectedIndex >= 0 Then
            If cmbFieldFoSort2.SelectedIndex > 0 Then
                If (cmbFieldFoSort2.SelectedIndex = cmbFieldFoSort1.SelectedIndex) Or (cmbFieldFoSort2.SelectedIndex = cmbFieldFoSort3.SelectedIndex) Then
                    Beep()
                    MsgBox("Проверьте, что поле 'Затем по' не является тем же.", MsgBoxStyle.Exclamation, Me.Text)
                    cmbFieldFoSort2.Focus()
                    Exit Sub
                End If
            End If
        End If
        If cmbFieldFoSort3.SelectedIndex >= 0 Then
            If cmbFieldFoSort3.SelectedIndex > 0 Then
                If (cmbFieldFoSort3.SelectedIndex = cmbFieldFoSort1.SelectedIndex) Or (cmbFieldFoSort3.SelectedIndex = cmbFieldFoSort2.SelectedIndex) Then
                    Beep()
                    MsgBox("Проверьте, что поле 'В последнюю очередь, по' не является тем же.", MsgBoxStyle.Exclamation, Me.Text)
                    cmbFieldFoSort3.Focus()
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the close and hiding keeps this instance alive, and Load does not run again on
    ''' later showings.
    ''' </summary>
    Private Sub FrmVAL_OPR_Sort_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

End Class
