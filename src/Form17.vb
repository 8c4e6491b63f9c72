''' <summary>
''' The answer sheet of Form15: its monkotas drawn with Form15.gyou23 on Form15.kotacan1.
''' </summary>
Public Class Form17
    Private Sub Form17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kaku(Form15.kotacan1, Form15.monkotas, AddressOf Form15.gyou23, Form15.img3, Form15.RadioButton1.Checked, "")
    End Sub
End Class
