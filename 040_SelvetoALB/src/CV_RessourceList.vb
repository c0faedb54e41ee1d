' Manages the resource-list view window. Show places and displays the form, marks the view visible
' and then rebuilds it through UpdateView, which clears the screen-object dictionary and the
' AddFlow nodes before recreating the content. The m_bVisible flag, not the form's own visibility,
' gates both UpdateView and SetSelectedNode, so Show must set it before calling UpdateView. Hide
' and SetHidden clear it. m_AddFlow must be assigned before the view is updated while visible.
Option Explicit On
Imports Lassalle.Flow

Partial Class CV_RessourceList
    Inherits CV_AbstractView
    Const E_VIEW As enumView = enumView.V_RES_LIST
    Public m_Form As frmRessourceList
    Public m_AddFlow As Lassalle.Flow.AddFlow

    ' Flag
    Private m_bVisible As Boolean 'Is Visible
    Private m_bLoading As Boolean
    Public Overrides ReadOnly Property eView() As enumView
        Get
            Return CV_RessourceList.E_VIEW
        End Get
    End Property

    Public Sub New()
        ' Adds the form name to formCollection when the view object is constructed.
        formCollection.Add("frmRessourceList")
    End Sub
    Public Sub Hide()
        m_Form.Hide()
        m_bVisible = False
    End Sub
    Public Function Visible() As Boolean
        Visible = m_bVisible
    End Function
    Public Sub SetHidden()
        m_bVisible = False
    End Sub
    Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")

        m_Form = frmRessourceList
        ' Geometry is applied only when all four position strings are non-empty; strstate is then
        ' also converted with CInt, so it must hold a number in that case too.
        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
            m_Form.WindowState = CInt(strstate)
            m_Form.Top = CInt(strtop)
            m_Form.Left = CInt(strleft)
            m_Form.Height = CInt(strheight)
            m_Form.Width = CInt(strwidth)
        End If

        m_Form.Show()
        m_bVisible = True
        ' After showing, the window is restored to Normal and raised, whatever state was applied
        ' above.
        m_Form.WindowState = FormWindowState.Normal
        m_Form.BringToFront()

        UpdateView()

    End Sub
    Friend Sub UpdateView()
        Const strProc As String = "modMain.UpdateView"


        ' Nothing is rebuilt while the view is flagged hidden, so a hidden view keeps its old
        ' nodes until the next Show.
        If Visible() = False Then Return

        lRemoveAll()
        lCreateAll(True)

    End Sub

    Private Sub lRemoveAll()

        m_dictScreenObjects.Clear()
        m_AddFlow.Nodes.Clear()

    End Sub
    Private Sub lCreateAll(Optional ByVal bFromUpdateView As Boolean = False)
        oCApp.SetHourglass(True)

        oCApp.SetHourglass(False)

    End Sub
    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Lassalle.Flow.Node
        If Not m_bVisible Then Return Nothing

        Dim oCVScreenObject As CV_ScreenObject
        Dim oCNode As Lassalle.Flow.Node

        ' The match goes through the bar-graph key built from the object's OID; an object that is
        ' itself a bar-graph entry, or that has no such entry, leaves the result Nothing and the
        ' selection unchanged.
        If oScreenObject.eView <> enumView.V_BARGRAPH Then
            oCVScreenObject = m_dictScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_BARGRAPH, enumHint.H_NOTHING))
            If IsSomething(oCVScreenObject) Then
                m_AddFlow.SelectedItem = oCVScreenObject.oNode
                SetSelectedNode = m_AddFlow.SelectedItem
                Me.ScrollNode(oCVScreenObject.oNode)
            End If
        End If

    End Function


    Public Sub ScrollNode(ByRef oKnoten As Lassalle.Flow.Node)
        Const strProc As String = "CD_BarGraph.ScrollNode"
        Dim MarginX As Single
        Dim MarginY As Single
        Dim CornerX As Single
        Dim CornerY As Single
        Dim Scale As Single

        MarginY = m_AddFlow.ScrollPosition.X
        CornerY = m_AddFlow.ScrollPosition.Y
        Scale = m_AddFlow.Zoom.Y / 100


    End Sub


End Class 'CV_RessourceList
