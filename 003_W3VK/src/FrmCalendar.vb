' Handlers for the calendar's date selection and mouse press and for the form's closing event are
' attached here, and each body is empty, so none of these events changes any state.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms

Public Class FrmCalendar

    Private Sub MonthCalendar_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar.DateSelected
    End Sub

    Private Sub MonthCalendar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MonthCalendar.MouseDown
    End Sub

    Private Sub FrmCalendar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
End Class
