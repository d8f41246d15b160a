Public Class ElMa2DPos1
    Inherits System.Windows.Forms.Form
End Class
