Public Class ElMa2DDraw
    Inherits System.Windows.Forms.Form
End Class
