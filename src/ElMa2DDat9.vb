Public Class ElMa2DDat9
    Inherits System.Windows.Forms.Form
End Class
