Imports System.Windows.Forms
Imports System.Linq
Imports W3_VK
Public Class ZzDebug
    <Fact>
    Public Sub Dbg()
        Dim f As New FrmMain()
        Console.WriteLine("items: " & String.Join(",", f.MenuItem6.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text)))
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   Console.WriteLine("open: " & o.GetType().Name & " " & o.Visible & " modal " & o.Modal)
                               Next
                               t.Stop()
                               For Each o As Form In Application.OpenForms
                                   If TypeOf o Is FrmCalendar Then o.Close()
                               Next
                           End Sub
        t.Start()
        Console.WriteLine("click")
        f.Show()
        f.MnuCalendar.PerformClick()
        Console.WriteLine("direct")
        t.Start()
        Dim c As New FrmCalendar()
        c.ShowDialog()
        Console.WriteLine("after click")
    End Sub
End Class
