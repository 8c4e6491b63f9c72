''' <summary>
''' Start of the program: shows both selection windows and runs until the user has closed them.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim hiraite As Integer = 2
        For Each f As Form In New Form() {Form15, Form25}
            AddHandler f.FormClosed, Sub()
                                         hiraite -= 1
                                         If hiraite = 0 Then Application.ExitThread()
                                     End Sub
            f.Show()
        Next
        Application.Run()
    End Sub
End Module
