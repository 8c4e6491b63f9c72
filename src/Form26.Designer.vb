Partial Class Form26
    Inherits InsatsuForm
End Class
