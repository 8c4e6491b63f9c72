Partial Class Form17
    Inherits InsatsuForm
End Class
