''' <summary>
''' The answer sheet of Form25: its monkotas drawn with Form25.gyou23 on Form25.kotacan1.
''' </summary>
Public Class Form27
    Private Sub Form27_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kaku(Form25.kotacan1, Form25.monkotas, AddressOf Form25.gyou23, Form25.img3, Form25.RadioButton1.Checked, "")
    End Sub
End Class
