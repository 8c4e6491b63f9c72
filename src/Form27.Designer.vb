Partial Class Form27
    Inherits InsatsuForm
End Class
