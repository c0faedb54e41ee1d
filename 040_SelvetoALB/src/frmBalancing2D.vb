' Declares a form's controls, a window-bounds persistence component and its instance and shared
' state fields, along with construction and disposal. The constructor sets IsInitializing around
' InitializeComponent and then makes the form an MDI child of the application's main form. Dispose
' releases the components container before the base form is disposed.
Imports System.Windows.Forms
Imports System.Convert
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports Lassalle.Flow
Imports Router.Serialize
Imports Router.Persistence.Facade
Imports Router.Facade

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmBalancing2D
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' True only while InitializeComponent runs inside the constructor, and False once construction
    ''' finishes.
    ''' </summary>
    Private IsInitializing As Boolean

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblCalcPeriod As System.Windows.Forms.Label
    Public WithEvents lblALBCalcPeriod As System.Windows.Forms.Label
    Public WithEvents lblALBIdleTime As System.Windows.Forms.Label
    Public WithEvents lblIdleTime As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblOFI As System.Windows.Forms.Label
    Public WithEvents lblUtilization As System.Windows.Forms.Label
    Public WithEvents lblALBUtiliyation As System.Windows.Forms.Label
    Public WithEvents lblVA As System.Windows.Forms.Label
    Public WithEvents lblALBOFI As System.Windows.Forms.Label
    Public WithEvents lblWork As System.Windows.Forms.Label
    Public WithEvents lblALBWork As System.Windows.Forms.Label
    Public WithEvents imgCarbodyDirection As System.Windows.Forms.PictureBox
    Public WithEvents LblFahrzeugrichtung As System.Windows.Forms.Label
    Public WithEvents lblALBAnzSTA As System.Windows.Forms.Label
    Public WithEvents lblAnzSTA As System.Windows.Forms.Label
    Public WithEvents lblALBAuslastung As System.Windows.Forms.Label
    Public WithEvents lblALBAnzAP As System.Windows.Forms.Label
    Public WithEvents lblALBWegezeit As System.Windows.Forms.Label
    Public WithEvents lblALBTaktzeit As System.Windows.Forms.Label
    Public WithEvents lblWegezeit As System.Windows.Forms.Label
    Public WithEvents lblTaktzeit As System.Windows.Forms.Label
    Public WithEvents lblAuslastung As System.Windows.Forms.Label
    Public WithEvents lblAnzAP As System.Windows.Forms.Label
    Public WithEvents picSTALeiste As System.Windows.Forms.Panel
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList

    Friend WithEvents ProcessPopUpToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpProcHighlightProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowBoundsPersistency1 As WindowBoundsPersistency
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuContainerAreaPopUpRotatePartbins As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuReArrangeMaterialArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSnapContainers As ToolStripMenuItem
    ''' <summary>
    ''' These fields are Shared, so they belong to the class rather than to a window. Every open
    ''' instance of this form reads and writes the same snap flags, temporary node and area
    ''' references and item list.
    ''' </summary>
    Private Shared m_SnapOn As Boolean
    Private Shared m_Snapped As Boolean
    Private Shared m_oTempMatRelation As CD_MaterialRelation
    Private Shared m_oTempContArea As CD_ContainerArea
    Private Shared m_oTempLockedArea As CD_LockedArea
    Private Shared m_bIsContainer As Boolean
    Private Shared m_bIsContainerarea As Boolean
    Private Shared m_oTempNode As Node
    Private Shared m_bIsLockedArea As Boolean
    Private Shared m_bRotatePBinMA As Boolean
    Private Shared m_ListOfItems As ArrayList

    Private oSelectedNode As Node
    Private oTargetNode As Node
    ''' <summary>
    ''' This constant is fixed at 0. m_SnapDist starts at 20 for each instance and is not Const, so
    ''' it can be changed at run time.
    ''' </summary>
    Private Const m_DefaultDist As Integer = 0
    Private m_SnapDist As Integer = 20
    ''' <summary>
    ''' The collection is created when the form is created, so it is never Nothing at the start.
    ''' </summary>
    Private m_collHighlightedNodes As New Collection
    Private m_pAVO_OID As String
    Private m_pAVOPos As typeLPoint
    Private m_pContainerPos As typeLPoint
    Private m_ZoomFaktor As Double
    Private m_MouseButtonPressed As Integer
    ''' <summary>
    ''' A new dlgParallel_Station is built for every form instance. Field initializers run after
    ''' MyBase.New, so this happens before InitializeComponent.
    ''' </summary>
    Dim parallelStn As New dlgParallel_Station
    Private m_DragDropExtender As DragDropExtender
    Private m_bIsDoubleClick As Boolean
    Private m_bIsProcessSelect As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        Me.IsInitializing = True

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.IsInitializing = False
        ' This assignment requires modMain.oCApp and its frmmain to exist and frmmain to be an MDI
        ' container. Otherwise the constructor throws.
        MdiParent = modMain.oCApp.frmmain

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are disposed only on the explicit Dispose path, where Disposing is
        ' True. On the finalizer path, only the base class cleanup runs.
        If Disposing Then
            ' components stays Nothing unless something was added to the container, so the check
            ' prevents a null dereference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
