Partial Class frmMDIMain
    Inherits System.Windows.Forms.Form

End Class
