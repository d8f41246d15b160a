Public Class ElMa2DCal2
    Inherits System.Windows.Forms.Form
End Class
