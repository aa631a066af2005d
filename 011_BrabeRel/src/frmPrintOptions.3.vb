Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

End Class
