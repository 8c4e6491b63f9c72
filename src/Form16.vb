''' <summary>
''' The problem sheet of Form15: the title and its mondai drawn with Form15.gyou2 on Form15.canvas.
''' </summary>
Public Class Form16
    Private Sub Form16_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kaku(Form15.canvas, Form15.mondai, AddressOf Form15.gyou2, Form15.img, Form15.RadioButton1.Checked, "因数分解")
    End Sub
End Class
