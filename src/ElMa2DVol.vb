Public Class ElMa2DVol
    Inherits System.Windows.Forms.Form
End Class
