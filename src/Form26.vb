''' <summary>
''' The problem sheet of Form25: the title and its mondai drawn with Form25.gyou2 on Form25.canvas.
''' </summary>
Public Class Form26
    Private Sub Form26_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kaku(Form25.canvas, Form25.mondai, AddressOf Form25.gyou2, Form25.img, Form25.RadioButton1.Checked, "因数分解")
    End Sub
End Class
