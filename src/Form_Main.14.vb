Partial Public Class Form_Main
    Inherits System.Windows.Forms.Form

End Class
