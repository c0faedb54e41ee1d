<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMDIMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents timTimer As System.Windows.Forms.Timer
    Public WithEvents lblActivePV As System.Windows.Forms.Label
    Public WithEvents lblAVOBereich As System.Windows.Forms.Label
    Public WithEvents lblAVOMaxZeit As System.Windows.Forms.Label
    Public WithEvents lblAVOZeit As System.Windows.Forms.Label
    Public WithEvents lblAVOName As System.Windows.Forms.Label
    Public WithEvents lblAVONummer As System.Windows.Forms.Label
    Public WithEvents picInfoLeiste As System.Windows.Forms.Panel
    Public WithEvents rtfText As System.Windows.Forms.RichTextBox
    Public WithEvents cmdUpdateFromE5 As System.Windows.Forms.Button
    Public WithEvents cmbDisplayValue As System.Windows.Forms.ComboBox
    Public WithEvents cmbModel As System.Windows.Forms.ComboBox
    Public WithEvents cmdMode As System.Windows.Forms.Button
    Public WithEvents cmdProcessColor As System.Windows.Forms.Button
    Public WithEvents cmdAVOBreite As System.Windows.Forms.Button
    Public WithEvents lstSorted As System.Windows.Forms.ListBox
    Public WithEvents cmdDrucken As System.Windows.Forms.Button
    Public WithEvents cmbzoom As System.Windows.Forms.ComboBox
    Public WithEvents cmdSpeichern As System.Windows.Forms.Button
    Public WithEvents cmdKnoten_suchen As System.Windows.Forms.Button
    Public WithEvents cmdAnsicht As System.Windows.Forms.Button
    Public WithEvents picKontrollLeiste As System.Windows.Forms.Panel
    Public cdgProjektColor As System.Windows.Forms.ColorDialog
    Public WithEvents mnuTestSub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuProjekt_speichern As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuProjekt_speichern_unter As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuProjekt_Delete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents trenn3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuProjectUpdateFromE5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents trenn2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuProjektDrucken As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents trenn1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuBeenden As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDatei As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuB_Redo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuB_Undo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuKnoten_suchen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuB_Suchen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuB_Kopieren As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuBearbeiten As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsVRG As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsUebersicht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuAnsAlb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuListBalancing As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsStatistik As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsLauf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsWPList As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsGruppeGuD As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsicht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBNeuBerechnen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuBodyDirection As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuBaseDataSet As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBStatVerw As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBSep2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuAddProductVariant As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuRemoveProductVariant As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBPVSeparator As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuProcessGraphData As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuProductVariants As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBSep3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuAnsALBVor As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsALBZeit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsALBMaxZeit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBAnsicht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsAlbWorkArea As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnsALBHeight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALBProcColor As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuALB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasExcelStaBel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasExcelVorgangliste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasExcelGruppe As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasExcel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasOptionenEinstellungen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasOptionenLaufwege As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasOptionen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExtrasConsistencyCheck As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnu_extra As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWindowNebeneinander As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWindowUebereinander As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDokumentation As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHilfe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _mnuTestSub_1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents _mnuTestSub_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTest As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPopUpListAlb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPopUpListAlbSub As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuPopUpWPList As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuBarGraph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuALBMerge As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cmbzoomBarChart As System.Windows.Forms.ComboBox
    Public WithEvents tsmiWorkerMachineAssignment As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuWpToolList As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents mnuAnsResourceBarChart As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmbzoomResourceBarChart As System.Windows.Forms.ComboBox
    Public WithEvents DadsaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents LeftSideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RightSideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Public WithEvents mnuALBUnbalance As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
