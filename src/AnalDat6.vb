Public Class AnalDat6
    Inherits System.Windows.Forms.Form
End Class
