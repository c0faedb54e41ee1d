' Defines the units that can be placed on a station: workers, machines and an "unassigned"
' placeholder. Each kind fixes an image index and a group index, which pick its icon, its ListView
' group and its place in the sort order. The placeholder's group index is -1, which the station
' code reads as an empty slot. Tree nodes are created or refreshed from the unit, and
' CreateCorrespondingWorkingUnit builds the matching CD_WorkingUnit and takes its ID from it.
Imports System.Windows.Forms

Namespace WorkingUnitAssignment

Public MustInherit Class WorkingUnit : Implements IComparable

    Private m_Name As String = Nothing
    Private m_ID As String = Nothing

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

    ''' <summary>
    ''' The getter returns a new node on every read, so keep the returned node instead of reading
    ''' the property again. The setter restyles the node it is given rather than storing it.
    ''' </summary>
    Public Property TreeNode() As TreeNode
        Get
            Dim node As TreeNode = New TreeNode(Name)
            InitializeTreeNode(node)
            Return node
        End Get
        Set(ByVal Value As TreeNode)
            InitializeTreeNode(Value)
        End Set

    End Property

    Protected Sub InitializeTreeNode(ByVal node As TreeNode)
        node.Tag = Me
        node.Text = Name
        node.ImageIndex = ImageIndex()
        node.SelectedImageIndex = ImageIndex()
        SetGraphics(node)
    End Sub

    ''' <summary>
    ''' The ListView must have groups at indexes 0 and 1, because GroupIndex selects the group
    ''' directly.
    ''' </summary>
    Public Overridable Function GetListViewItem(ByVal lv As ListView) As ListViewItem

        Dim item As ListViewItem = New ListViewItem(Name)
        item.ImageIndex = ImageIndex()
        item.Tag = Me
        item.Group = lv.Groups(GroupIndex)
        Return item
    End Function

    Protected Overridable Sub SetGraphics(ByVal node As TreeNode)
        node.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
    End Sub

    Protected MustOverride Function CreateWU() As CD_WorkingUnit

    Public MustOverride ReadOnly Property ImageIndex() As Integer

    Public MustOverride ReadOnly Property GroupIndex() As Integer

    Public Overridable Function IsValid() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' After this call, ID holds the value returned by sOID of the new object, replacing any
    ''' earlier ID.
    ''' </summary>
    Public Function CreateCorrespondingWorkingUnit() As CD_WorkingUnit

        Dim wu As CD_WorkingUnit = CreateWU()
        wu.Init()
        wu.Name = Name
        ID = wu.sOID()

        Return wu
    End Function

    ''' <summary>
    ''' Orders by GroupIndex first and then by Name. Placeholders (-1) come before workers (0), and
    ''' workers come before machines (1), while two workers compare by name. obj must be a
    ''' WorkingUnit.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim otherWorkingUnit As WorkingUnit = CType(obj, WorkingUnit)
        If Me.GroupIndex > otherWorkingUnit.GroupIndex Then
            Return 1
        ElseIf Me.GroupIndex = otherWorkingUnit.GroupIndex Then
            Return Name.CompareTo(otherWorkingUnit.Name)
        Else
            Return -1
        End If
    End Function


End Class


Public Class Worker : Inherits WorkingUnit

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            Return 1
        End Get
    End Property

    Public Overrides ReadOnly Property GroupIndex() As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides Function CreateWU() As CD_WorkingUnit
        Return CD_Worker.Create()
    End Function

End Class

Public Class Machine : Inherits WorkingUnit

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            Return 2
        End Get
    End Property

    Public Overrides ReadOnly Property GroupIndex() As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overrides Function CreateWU() As CD_WorkingUnit
        Return CD_Machine.Create()
    End Function


End Class

Public Class DummyWU : Inherits WorkingUnit
    ''' <summary>
    ''' Shared counter that gives each placeholder made by Create a distinct ID (1, 2, 3 and so on)
    ''' within the running process.
    ''' </summary>
    Private Shared mID As Integer = 0
    Public Shared ReadOnly UNASSIGNED As String = TT("unassigned")

    Public Shared Function Create() As DummyWU
        Dim dwu As New DummyWU
        mID += 1
        dwu.ID = mID.ToString()
        dwu.Name = UNASSIGNED
        Return dwu
    End Function

    Public Overrides ReadOnly Property GroupIndex() As Integer
        Get
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Placeholders are left out of list views: this returns Nothing, and callers must skip it.
    ''' </summary>
    Public Overrides Function GetListViewItem(ByVal lv As System.Windows.Forms.ListView) As System.Windows.Forms.ListViewItem
        Return Nothing
    End Function

    Protected Overrides Sub SetGraphics(ByVal node As System.Windows.Forms.TreeNode)
        node.ForeColor = Color.FromKnownColor(KnownColor.LightGray)
    End Sub

    Protected Overrides Function CreateWU() As CD_WorkingUnit
        Return Nothing
    End Function

    ''' <summary>
    ''' False marks the placeholder as not a real unit.
    ''' </summary>
    Public Overrides Function IsValid() As Boolean
        Return False
    End Function

End Class

End Namespace
