Partial Class frmGSTR2
    Inherits System.Windows.Forms.Form

End Class
