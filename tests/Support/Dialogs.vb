' Test helper: answers the modal dialogs that a desktop program's path opens inside a test.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms

''' <summary>
''' While it lives, a Timer looks at the open forms every 50 ms. A message box is noted in Messages
''' (its text) and answered with Answer; a form of a type given to OnShown gets the test's action
''' (queued on the form, so the action may open further dialogs). An exception in an action closes
''' that form and is thrown again by Dispose, so is a modal dialog still open after 30 seconds.
''' Use: Using d As New Dialogs() ... End Using, on the thread that makes the forms.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly timer As New Timer With {.Interval = 50}
    Private ReadOnly seen As New HashSet(Of Form)
    Private ReadOnly actions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly deadline As DateTime = DateTime.Now.AddSeconds(30)
    Private failure As Exception
    ' Only the newest one answers: one left undisposed by a failed test stays quiet.
    Private Shared newest As Dialogs

    Public Sub New()
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        newest = Me
    End Sub

    Public Sub OnShown(Of T As Form)(ByVal action As Action(Of T))
        actions(GetType(T)) = Sub(f) action(DirectCast(f, T))
    End Sub

    ''' <summary>The control of the form with this name (designer fields are Friend).</summary>
    Public Shared Function Ctl(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The last message box text that contains the given part, or Nothing.</summary>
    Public Function Message(ByVal part As String) As String
        Return Messages.LastOrDefault(Function(m) m.Contains(part))
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If newest IsNot Me Then Return
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If DateTime.Now > deadline AndAlso f.Modal Then
                failure = If(failure, New TimeoutException("dialog still open: " & f.Text))
                f.Close()
            End If
            If seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                seen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)))
                f.DialogResult = Answer
            ElseIf actions.ContainsKey(f.GetType()) Then
                seen.Add(f)
                Dim act As Action(Of Form) = actions(f.GetType())
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        act(f)
                                                    Catch ex As Exception
                                                        failure = If(failure, ex)
                                                        f.Close()
                                                    End Try
                                                End Sub))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        ' The forms it saw are disposed now, message boxes first: left to the finalizer, a form whose owner is
        ' disposed already fails in Mono (a GDI+ error on the finalizer thread ends the test run).
        For Each f In seen.OrderBy(Function(x) If(x.GetType().Name = "MessageBoxForm", 0, 1)).ToList()
            f.Dispose()
        Next
        If failure IsNot Nothing Then Throw New Exception("in a dialog: " & failure.Message, failure)
    End Sub
End Class
