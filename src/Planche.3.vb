Partial Public Class Planche
    Inherits System.Windows.Forms.Form


End Class
