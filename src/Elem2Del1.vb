Public Class Elem2Del1
    Inherits System.Windows.Forms.Form
End Class
