Partial Class Form16
    Inherits InsatsuForm
End Class
