Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

End Class
