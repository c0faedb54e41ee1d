<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMaterialPlanning
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents imglistDefaultIcon As System.Windows.Forms.ImageList
    Public WithEvents lblMat As System.Windows.Forms.Label
    Public WithEvents lblTTNR As System.Windows.Forms.Label
    Public WithEvents lblAnzText As System.Windows.Forms.Label
    Public WithEvents lblAnz As System.Windows.Forms.Label
    Public WithEvents fraMaterial As System.Windows.Forms.GroupBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents lblPlatz As System.Windows.Forms.Label
    Public WithEvents lblBandText As System.Windows.Forms.Label
    Public WithEvents lblBand As System.Windows.Forms.Label
    Public WithEvents lblPlatzMtr As System.Windows.Forms.Label
    Public WithEvents lblstreifenmtr As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents frmErgebnis As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblHaeuf As System.Windows.Forms.Label
    Public WithEvents lblAVOHaeuf As System.Windows.Forms.Label
    Public WithEvents lblAVO As System.Windows.Forms.Label
    Public WithEvents fraAVO As System.Windows.Forms.GroupBox
    Public WithEvents _optFixLength_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optFixLength_1 As System.Windows.Forms.RadioButton
    Public WithEvents _fraPlanung_0 As System.Windows.Forms.Panel
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents _fraPlanung_3 As System.Windows.Forms.Panel
    Public WithEvents fraPlanung As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents optFixLength As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Friend WithEvents tabPartbins As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabInputData As System.Windows.Forms.TabControl
    Friend WithEvents TPMontage1 As System.Windows.Forms.TabPage
    Friend WithEvents TPMontage2 As System.Windows.Forms.TabPage
    Friend WithEvents TPLogistik As System.Windows.Forms.TabPage
    Friend WithEvents TPFesteFlaeche As System.Windows.Forms.TabPage
    Friend WithEvents lvLogistikData As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents panelPartBinView As System.Windows.Forms.Panel
    Friend WithEvents panelMontage1 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Private m_oMatRelation As CD_MaterialRelation
    Private m_oProcess As CD_Process
    Private IsInitializing As Boolean
    Private m_iMPSelTab As Short
    Private m_iPreviousTab As Short
    Private m_iTabLoadCounter As Integer
    Private m_bObjectHasContainer As Boolean
    Private m_lSelTabPos As Integer
    Private m_strContainerSOID As String
    Private m_colWalkToValues As C_Collection
    Private m_ChangedVars As typeChangedVars
    Private m_lContainersAlongBand As Integer
    Private m_lContainersPerRow As Integer
    Private m_sSelContainer As String
    Private m_sPreviousContainer As String
    Private m_lFastChange As Integer
    Private m_bFirstTime As Boolean
    Private m_eOldSide As modMain.enumSide
    Private m_oSamePBsColl As CD_MaterialRelationColl
    Private m_StrOrgSnapData As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
