''' <summary>
''' The start: Sub Main shows both selection windows and ends once the user has closed both.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainShowsBothSelectionWindowsAndEndsWhenBothAreClosed()
        ui(Sub()
               ' While Main runs, a timer plays the user: it counts the selection windows shown and
               ' closes one at each tick. Should Main go on after both are closed, it ends it.
               Dim seen As New List(Of Integer)
               Dim tokei As New Timer With {.Interval = 300}
               AddHandler tokei.Tick, Sub()
                                          Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso (TypeOf f Is Form15 OrElse TypeOf f Is Form25)).ToList()
                                          seen.Add(shown.Count)
                                          If shown.Count > 0 Then shown(0).Close() Else Application.ExitThread()
                                      End Sub
               tokei.Start()
               Program.Main()
               tokei.Stop()
               Assert.Equal({2, 1}, seen)
           End Sub)
    End Sub
End Class
