Partial Friend Class frmMDIMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
End Class
