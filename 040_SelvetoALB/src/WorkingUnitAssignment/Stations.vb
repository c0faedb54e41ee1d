' Models assembly stations as tree-view nodes that hold ordered lists of working units. There are
' three kinds: a single station, a master, and the slave stations that run in parallel under a
' master. Each station builds one cached TreeNode whose children come from its working units, and
' the Update methods later rebind those children by list position, so list order and node order
' must stay aligned. A master checks that every slave has an assigned or unassigned unit at the
' same positions as itself. It writes the result into IsOK on itself and on each slave, then
' restyles all their nodes, and a slave hands that check to its master.
Imports System.Windows.Forms

Namespace WorkingUnitAssignment

Public MustInherit Class Station

    Private m_Name As String = Nothing
    Private m_ID As String = Nothing
    Private m_ListWorkingUnits As New List(Of WorkingUnit)
    ''' <summary>
    ''' Parallel stations of a master, filled only by StationMaster.Create; the list stays empty for
    ''' other kinds.
    ''' </summary>
    Protected m_Stations As New List(Of Station)
    ''' <summary>
    ''' Built once by GetTreeNode. SetNodeAppearance and the subclass styling use it directly, so it
    ''' must exist and, for the font step, be placed inside a TreeView.
    ''' </summary>
    Protected m_treeNode As TreeNode
    Protected Const ERRORINDEX As Integer = 4
    ''' <summary>
    ''' Set by the master's pattern check. It drives ForeColor and, in the master and slave
    ''' subclasses, the image, font and tooltip.
    ''' </summary>
    Protected m_isOK As Boolean = True
    Protected ReadOnly Property MSG_SameAssignmentPattern() As String
        Get
            Return TT("The assignment positions in parallel stations must be identical.")
        End Get
    End Property
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            m_ID = Value
        End Set
    End Property
    Public Property ListWorkingUnits() As List(Of WorkingUnit)
        Get
            Return m_ListWorkingUnits
        End Get
        Set(ByVal Value As List(Of WorkingUnit))
            m_ListWorkingUnits = Value
        End Set
    End Property
    Public Overridable ReadOnly Property Stations() As List(Of Station)
        Get
            Return m_Stations
        End Get
    End Property
    ''' <summary>
    ''' The node and its children are built only on the first call, so units added later are not
    ''' picked up here; GetTreeNodeAfterAddingWorkUnit appends them instead. Each wu.TreeNode read
    ''' creates a fresh node tagged with that unit.
    ''' </summary>
    Public Function GetTreeNode() As TreeNode
        If m_treeNode Is Nothing Then
            m_treeNode = New TreeNode(Name)
            m_treeNode.ImageIndex = ImageIndex
            m_treeNode.SelectedImageIndex = ImageIndex
            m_treeNode.Tag = Me
            For Each wu As WorkingUnit In m_ListWorkingUnits
                Dim wuNode As TreeNode = wu.TreeNode
                m_treeNode.Nodes.Add(wuNode)
            Next
        End If
        Return m_treeNode
    End Function

    ''' <summary>
    ''' Needs GetTreeNode to have run first, because m_treeNode is used without a check.
    ''' </summary>
    Public Sub SetNodeAppearance()
        m_treeNode.ImageIndex = ImageIndex
        m_treeNode.SelectedImageIndex = ImageIndex
        m_treeNode.ForeColor = ForeColor
        SetNodeAppearanceAdditions()
    End Sub
    ''' <summary>
    ''' Reapplies each unit's text, tag, image and colour onto the existing child node at the same
    ''' index through the WorkingUnit.TreeNode setter, rather than rebuilding the nodes.
    ''' </summary>
    Public Sub UpdateChildrenGraphic()

        Dim node As TreeNode = GetTreeNode()

        Try
            For index As Integer = 0 To m_ListWorkingUnits.Count - 1
                Dim wuNode As TreeNode = node.Nodes(index)
                Dim wu As WorkingUnit = m_ListWorkingUnits(index)
                wu.TreeNode = wuNode
            Next
        Catch ex As IndexOutOfRangeException
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Call this right after appending a unit to ListWorkingUnits, and only once GetTreeNode has
    ''' built the node. The last unit gets a new child node, which is then initialised again through
    ''' the setter.
    ''' </summary>
    Public Sub UpdateChildrenGraphicAfterAddingWorkingUnit()

        Dim node As TreeNode = GetTreeNodeAfterAddingWorkUnit()

        Try
            Dim index As Integer = m_ListWorkingUnits.Count - 1
            Dim wuNode As TreeNode = node.Nodes(index)
            Dim wu As WorkingUnit = m_ListWorkingUnits(index)
            wu.TreeNode = wuNode
        Catch ex As IndexOutOfRangeException
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Assumes the new unit is the last list entry and that m_treeNode already exists. It adds
    ''' exactly one child per call, so calling it twice for one unit adds two nodes.
    ''' </summary>
    Public Function GetTreeNodeAfterAddingWorkUnit() As TreeNode
        Dim index As Integer = m_ListWorkingUnits.Count - 1
        Dim wu As WorkingUnit = m_ListWorkingUnits(index)
        Dim wuNode As TreeNode = wu.TreeNode
        m_treeNode.Nodes.Add(wuNode)
        Return m_treeNode
    End Function

    ''' <summary>
    ''' Counts only real units and skips placeholders, whose GroupIndex is -1. For a Worker, a
    ''' DummyWU and a Machine it returns 2.
    ''' </summary>
    Public ReadOnly Property CountWorkingUnits() As Integer
        Get
            Dim i As Integer = 0
            For Each wu As WorkingUnit In m_ListWorkingUnits
                If wu.GroupIndex > -1 Then
                    i += 1
                End If
            Next

            Return i
        End Get
    End Property
    Public Property IsOK() As Boolean
        Get
            Return m_isOK
        End Get
        Set(ByVal Value As Boolean)
            m_isOK = Value
        End Set
    End Property
    Public ReadOnly Property ForeColor() As Drawing.Color
        Get
            If m_isOK Then
                Return Color.FromKnownColor(KnownColor.ControlText)
            Else
                Return Color.FromKnownColor(KnownColor.Firebrick)
            End If
        End Get
    End Property
    Protected MustOverride Sub SetNodeAppearanceAdditions()
    Public MustOverride ReadOnly Property ImageIndex() As Integer
    Public MustOverride Function IsAssignmentPatternOK() As Boolean

End Class

''' <summary>
''' Uses image 0. A single station has no parallel partners, so its pattern check always passes and
''' it adds no extra node styling.
''' </summary>
Public Class StationSingle : Inherits Station

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides Function IsAssignmentPatternOK() As Boolean
        Return True
    End Function

    Protected Overrides Sub SetNodeAppearanceAdditions()

    End Sub
End Class
Public Class StationMaster : Inherits Station

    Private m_ParallelStations As New List(Of StationSlave)

    Public Property ParallelStations() As List(Of StationSlave)
        Get
            Return m_ParallelStations
        End Get
        Set(ByVal Value As List(Of StationSlave))
            m_ParallelStations = Value
        End Set
    End Property

    ''' <summary>
    ''' Image 3 when the pattern is consistent and 4 when it is not; slaves use the same pair.
    ''' </summary>
    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            If m_isOK Then
                Return 3
            Else
                Return 4
            End If
        End Get
    End Property

    ''' <summary>
    ''' Compares, position by position, only whether each slot is assigned (GroupIndex &gt;= 0) or
    ''' not; the unit type does not matter. A master [Worker, Dummy] with a slave [Machine, Dummy]
    ''' passes, while a slave [Dummy, Worker] fails at index 0. A mismatch ends only the scan of
    ''' that slave. If a slave holds more units than the master, indexing throws, the error goes to
    ''' gReportErrorEx and False is returned without touching IsOK or the nodes.
    ''' </summary>
    Public Overrides Function IsAssignmentPatternOK() As Boolean
        Try
            Dim isOK As Boolean = True
            For Each station As Station In m_Stations
                For index As Integer = 0 To station.ListWorkingUnits.Count - 1
                    If (ListWorkingUnits(index).GroupIndex < 0 And station.ListWorkingUnits(index).GroupIndex >= 0) _
                    Or (station.ListWorkingUnits(index).GroupIndex < 0 And ListWorkingUnits(index).GroupIndex >= 0) Then
                        isOK = False
                        Exit For
                    End If
                Next
            Next
            ' The single result is written to the master and to every slave, so all their nodes
            ' show the same state.
            m_isOK = isOK
            SetNodeAppearance()
            For Each station As Station In m_Stations
                station.IsOK = isOK
                station.SetNodeAppearance()
            Next

            Return isOK
        Catch ex As ArgumentOutOfRangeException
            gReportErrorEx(ex, False, 16)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Create is the only way to build a master, since the constructor is private. The list object
    ''' passed in becomes the master's Stations itself. Every entry must be a StationSlave, because
    ''' the loop casts each one.
    ''' </summary>
    Public Shared Function Create(ByVal slaveStations As List(Of Station)) As Station

        Dim stationMaster As New StationMaster()
        stationMaster.m_Stations = slaveStations

        For Each station As StationSlave In slaveStations
            station.Master = stationMaster
        Next

        Return stationMaster
    End Function

    Private Sub New()
    End Sub


    Private m_nodeFont As Font

    ''' <summary>
    ''' The node must sit in a TreeView, because its font is the base for the new font. The previous
    ''' font is disposed only after the node holds the new one, so the node never refers to a
    ''' disposed font.
    ''' </summary>
    Protected Overrides Sub SetNodeAppearanceAdditions()
        Dim oldFont As Font = m_nodeFont
        If m_isOK Then
            m_treeNode.ToolTipText = ""
            m_nodeFont = New Font(m_treeNode.TreeView.Font, FontStyle.Regular)
        Else
            m_treeNode.ToolTipText = MSG_SameAssignmentPattern
            m_nodeFont = New Font(m_treeNode.TreeView.Font, FontStyle.Bold)
        End If
        m_treeNode.NodeFont = m_nodeFont
        If oldFont IsNot Nothing Then oldFont.Dispose()
    End Sub

End Class

Public Class StationSlave : Inherits Station

    Private m_master As StationMaster

    Public Property Master() As StationMaster
        Get
            Return m_master
        End Get
        Set(ByVal Value As StationMaster)
            m_master = Value
        End Set
    End Property

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            If m_isOK Then
                Return 3
            Else
                Return 4
            End If
        End Get
    End Property

    ''' <summary>
    ''' Master must be set, as StationMaster.Create does. The check then updates the master and all
    ''' its slaves, not just this station.
    ''' </summary>
    Public Overrides Function IsAssignmentPatternOK() As Boolean
        Return Master.IsAssignmentPatternOK()
    End Function

    Private m_nodeFont As Font

    Protected Overrides Sub SetNodeAppearanceAdditions()
        Dim oldFont As Font = m_nodeFont
        If m_isOK Then
            m_treeNode.ToolTipText = ""
            m_nodeFont = New Font(m_treeNode.TreeView.Font, FontStyle.Regular)
        Else
            m_treeNode.ToolTipText = MSG_SameAssignmentPattern
            m_nodeFont = New Font(m_treeNode.TreeView.Font, FontStyle.Bold)
        End If
        m_treeNode.NodeFont = m_nodeFont
        If oldFont IsNot Nothing Then oldFont.Dispose()
    End Sub

End Class


End Namespace
