' Builds and lays out the diagram nodes of the 2D balancing view: container nodes for material
' relations and shelves, process nodes, station nodes and the direction arrows at outside corners.
' Each create routine follows the same order. It adds a node to the form's flow control at a
' placeholder spot, wraps it in a CV_ScreenObject registered in m_dictScreenObjects, and drops the
' data object from m_dictChanges. Only then does it format the node and position it. Link
' visibility is decided from the view's time mode (eViewModeALBZeit) together with the multi-mode
' and mix-mode settings, so changing those modes needs the format routines run again to take
' effect.
Option Strict Off
Option Explicit On

Imports Selveto.ALB.CV_DataObjectDict
Imports Selveto.ALB.modConst
Imports Selveto.ALB.modGlobalConst
Imports Selveto.ALB.modS_HelperFunctions
Imports Lassalle.Flow
Imports System.Drawing

Partial Class CV_Balancing2D
    Inherits CV_AbstractView

    '-----------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------

    Private Sub lDirectionPosition(ByRef oNode As Node,
                                 ByRef oOutsideCorner As CD_OutsideCorner,
                                 ByRef DirectionArrow As enumDirection)
        ' Sizes and places a direction arrow inside an outside corner. Only the SD_TOP and S_LEFT
        ' sides are handled; for SD_BOTTOM, S_RIGHT or a direction other than left/right, the node
        ' keeps the size and location it already had.
        With oNode
            ' Both values start as copies of the node's current geometry, so the unhandled
            ' branches write back unchanged values at the end.
            Dim oNewSize As New SizeF(.Size.Width, .Size.Height)
            Dim oNewPoint As New PointF(oNode.Location.X, oNode.Location.Y)
            Select Case oOutsideCorner.oContainerArea.eSide
                '===========================================================================
                Case enumSide.SD_BOTTOM
                Case enumSide.SD_TOP
                    Select Case DirectionArrow
                        Case enumDirection.DT_RIGHT
                            ' The width is 350 units scaled to the corner, but the height stays a
                            ' fixed 20 without scaling.
                            oNewSize.Width = lScaleViewLength(350, oOutsideCorner)
                            oNewSize.Height = 20
                            ' A right arrow is right-aligned to the container area: scaled corner
                            ' X plus scaled area length minus the arrow width. For example, X
                            ' scaling to 100, length to 800 and a width of 70 gives X = 830, so
                            ' the arrow ends at 900.
                            oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner) + lScaleViewLength(oOutsideCorner.oContainerArea.pGeometry.Length, oOutsideCorner.oContainerArea) - oNewSize.Width
                            oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner)
                        Case enumDirection.DT_LEFT
                            oNewSize.Width = lScaleViewLength(350, oOutsideCorner)
                            oNewSize.Height = 20
                            oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner)
                            oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner)
                    End Select
                    '===========================================================================
                Case enumSide.S_LEFT
                    Select Case DirectionArrow
                        Case enumDirection.DT_RIGHT
                            oNewSize.Width = lScaleViewLength(350, oOutsideCorner)
                            oNewSize.Height = 20
                            oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner) + lScaleViewLength(oOutsideCorner.oContainerArea.pGeometry.Length, oOutsideCorner.oContainerArea) - oNewSize.Width
                            ' On the left side both arrows sit at the bottom edge: scaled corner Y
                            ' plus scaled area width minus the 20-unit height.
                            oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner) + lScaleViewWidth(oOutsideCorner.oContainerArea.pGeometry.Width, oOutsideCorner.oContainerArea) - oNewSize.Height
                        Case enumDirection.DT_LEFT
                            oNewSize.Width = lScaleViewLength(350, oOutsideCorner)
                            oNewSize.Height = 20
                            oNewPoint.X = lScaleViewXCoordinate(oOutsideCorner.pGeometry.X, oOutsideCorner)
                            oNewPoint.Y = lScaleViewYCoordinate(oOutsideCorner.pGeometry.Y, oOutsideCorner) + lScaleViewWidth(oOutsideCorner.oContainerArea.pGeometry.Width, oOutsideCorner.oContainerArea) - oNewSize.Height
                    End Select
                    '===========================================================================
                Case enumSide.S_RIGHT
            End Select
            .Size = oNewSize
            .Location = oNewPoint
        End With
    End Sub

    Public Sub lDirectionFormat(ByRef oNode As Node,
                         ByRef oOutsideCorner As CD_OutsideCorner,
                         ByRef DirectionArrow As enumDirection)
        ' The Key property and the Tag both get "LEFTARROW@" or "RIGHTARROW@" followed by the
        ' corner's sOID, so the direction and its corner can be recovered from the node. The left
        ' arrow is drawn at 90 degrees and the right one at 270. Any other direction gets no key,
        ' tag or orientation, but still receives the common formatting below.
        With oNode
            Select Case DirectionArrow
                Case enumDirection.DT_LEFT
                    oNode.Properties("Key").Value = "LEFTARROW@" & oOutsideCorner.sOID
                    oNode.Tag = "LEFTARROW@" & oOutsideCorner.sOID
                    oNode.Alignment = Alignment.LeftJustifyMIDDLE
                    oNode.Shape.Orientation = ShapeOrientation.so_90

                Case enumDirection.DT_RIGHT
                    oNode.Properties("Key").Value = "RIGHTARROW@" & oOutsideCorner.sOID
                    oNode.Tag = "RIGHTARROW@" & oOutsideCorner.sOID
                    oNode.Alignment = Alignment.LeftJustifyMIDDLE
                    oNode.Shape.Orientation = ShapeOrientation.so_270
            End Select
            oNode.Tooltip = TT("Use the arrows to see more containers")
            ' UserData carries the class type CT_DIRECTION, which marks this node as an arrow
            ' rather than a container or process.
            oNode.Properties("UserData").Value = enumClassType.CT_DIRECTION
            oNode.DrawWidth = 1
            oNode.FillColor = ColorTranslator.FromWin32(GREY)
            oNode.Hidden = False
            ' The arrow cannot be dragged in either axis but stays selectable, so the user can
            ' still pick it.
            oNode.XMoveable = False
            oNode.YMoveable = False
            oNode.Selectable = True
            oNode.Selected = False
            oNode.Shape.Style = ShapeStyle.Arrow
        End With
    End Sub

    Private Function lCreateContainers() As Boolean
        Const PROCNAME As String = "CV_Balancing2D.lCreateContainers"


        ' Step one: every unlocked material relation is attached to its container areas. The
        ' advanced material-planning feature uses the newer variant of that call.
        For Each oMatRel As CD_MaterialRelation In oCDAta.colMaterialRelations
            If oMatRel.bIsLockedArea = False Then
                If oFeature.IsAdvMatPlan Then
                    oMatRel.addToContainerAreasNew()
                Else
                    oMatRel.addToContainerAreas()
                End If
            End If
        Next

        ' Step two walks station, workplace, relation list and process-workplace. For balanced
        ' processes only, it draws each material relation that is not inside a shelf and is
        ' visible in a container area.
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            For Each oWorkPlace As CD_Workplace In oStation.collWorkPlace
                For Each oRelPWL As CD_RelPWList In oWorkPlace.colRelRWList
                    For Each oProcWork As CDR_ProcessWorkplace In oRelPWL.colProcessWorkplace
                        If oProcWork.oProcess.IsBalanced Then
                            For Each oMatRel As CD_MaterialRelation In oProcWork.oProcess.oContainerBunch.collMaterialRelation
                                If oMatRel.bIsInShelf = False And oMatRel.bIsVisibleInContainerArea Then
                                    If oFeature.IsAdvMatPlan Then
                                        ' With advanced planning, And binds tighter than Or, so
                                        ' the relation is skipped when it has neither area nor
                                        ' corner, when its corner hides the container, or when it
                                        ' has both. It is drawn only with an area and no corner,
                                        ' or with a corner, no area and the container visible
                                        ' there.
                                        If (oMatRel.oContainerArea Is Nothing And oMatRel.oOutsideCorner Is Nothing) Or
                                            (Not oMatRel.oOutsideCorner Is Nothing And oMatRel.bContainerIsVisibleInOC = False) Or
                                            Not oMatRel.oContainerArea Is Nothing And Not oMatRel.oOutsideCorner Is Nothing Then
                                            ' A log entry is written only if the shelf or the
                                            ' material's container exists to be named; either way
                                            ' the relation is skipped and gets no node.
                                            If oMatRel.bIsShelf Then
                                                If Not oMatRel.oShelf Is Nothing Then
                                                    oCApp.Log(
                                                        TT("Shelf ") & oMatRel.oShelf.sName & TT(" appears to have no parent container area. It will be removed from view."),
                                                        TT("Huge Part Bin encountered: "))
                                                End If

                                            Else

                                                If Not oMatRel.oMaterial Is Nothing Then
                                                    If Not oMatRel.oMaterial.oContainer Is Nothing Then
                                                        oCApp.Log(
                                                            TT("Container ") &
                                                            oMatRel.oMaterial.oContainer.sName &
                                                            TT(" appears to have no parent container area. It will be removed from view."),
                                                            TT("Huge Part Bin encountered: "))
                                                    End If
                                                End If
                                            End If
                                            Continue For
                                        End If

                                    Else
                                        ' Without advanced planning, the only requirement is a
                                        ' container area; the outside corner is not checked.
                                        If oMatRel.oContainerArea Is Nothing Then
                                            If oMatRel.bIsShelf Then
                                                If Not oMatRel.oShelf Is Nothing Then
                                                    oCApp.Log(
                                                        TT("Shelf ") & oMatRel.oShelf.sName & TT(" appears to have no parent container area. It will be removed from view."),
                                                        TT("Huge Part Bin encountered: "))
                                                End If
                                            Else
                                                If Not oMatRel.oMaterial Is Nothing Then
                                                    If Not oMatRel.oMaterial.oContainer Is Nothing Then
                                                        oCApp.Log(
                                                            TT("Container ") &
                                                            oMatRel.oMaterial.oContainer.sName &
                                                            TT(" appears to have no parent container area. It will be removed from view."),
                                                            TT("Huge Part Bin encountered: "))
                                                    End If
                                                End If

                                            End If
                                            Continue For
                                        End If
                                    End If

                                    ' The node is created at a placeholder location and registered
                                    ' before formatting, then positioned last.
                                    Dim nodContainer As Node = lContainerCreate(oMatRel)

                                    Dim oScreenObj As New CV_ScreenObject
                                    ' -1 and H_NOTHING are passed as the screen object's extra
                                    ' data; the key is the relation's sOID.
                                    oScreenObj.SetData_NET(nodContainer, -1, oMatRel.sOID, oMatRel, enumView.V_ALB, enumHint.H_NOTHING)
                                    m_dictScreenObjects.Add(oScreenObj)
                                    ' Once its node exists, the relation is removed from the
                                    ' pending changes dictionary.
                                    m_dictChanges.RemoveObject(oScreenObj.oDataObject)

                                    lContainerFormat(nodContainer, oMatRel, True)
                                    ' Relations that belong to an outside corner use the
                                    ' corner-specific placement; all others are placed in their
                                    ' container area.
                                    If IsSomething(oMatRel.oOutsideCorner) Then
                                        lContainerPositionInOC(nodContainer, oMatRel)
                                    Else
                                        lContainerPosition(nodContainer, oMatRel)
                                    End If

                                End If
                            Next
                        End If
                    Next
                Next
            Next
        Next

        ' Step three: the shelves collection is read by a 1-based index up to Count. Each shelf is
        ' drawn through its father material relation, which is used without a Nothing check.
        For i As Integer = 1 To CType(oCDAta.collShelves.Count, Integer)
            Dim oShelf As CD_Shelf = oCDAta.collShelves.Item(i)
            If oFeature.IsAdvMatPlan Then
                ' With advanced planning, the father relation is drawn when it has an area and is
                ' visible there, or has a corner and the container is visible in that corner (And
                ' binds before Or).
                If Not oShelf.oFatherMatRel.oContainerArea Is Nothing And oShelf.oFatherMatRel.bIsVisibleInContainerArea() Or
                    Not oShelf.oFatherMatRel.oOutsideCorner Is Nothing And oShelf.oFatherMatRel.bContainerIsVisibleInOC Then
                    Dim nodContainer As Node = lContainerCreate(oShelf.oFatherMatRel)

                    Dim oScreenObj As New CV_ScreenObject
                    oScreenObj.SetData_NET(nodContainer, -1, oShelf.oFatherMatRel.sOID, oShelf.oFatherMatRel, enumView.V_ALB, enumHint.H_NOTHING)
                    m_dictScreenObjects.Add(oScreenObj)
                    m_dictChanges.RemoveObject(oScreenObj.oDataObject)

                    lContainerFormat(nodContainer, oShelf.oFatherMatRel, True)
                    If IsSomething(oShelf.oFatherMatRel.oOutsideCorner) Then
                        lContainerPositionInOC(nodContainer, oShelf.oFatherMatRel)
                    Else
                        lContainerPosition(nodContainer, oShelf.oFatherMatRel)
                    End If
                End If

            Else

                ' Without advanced planning, every shelf's father relation is drawn and always
                ' positioned within its container area, never in an outside corner.
                Dim nodContainer As Node = lContainerCreate(oShelf.oFatherMatRel)

                Dim oScreenObj As New CV_ScreenObject
                oScreenObj.SetData_NET(nodContainer, -1, oShelf.oFatherMatRel.sOID, oShelf.oFatherMatRel, enumView.V_ALB, enumHint.H_NOTHING)
                m_dictScreenObjects.Add(oScreenObj)
                m_dictChanges.RemoveObject(oScreenObj.oDataObject)

                lContainerFormat(nodContainer, oShelf.oFatherMatRel, True)
                lContainerPosition(nodContainer, oShelf.oFatherMatRel)

            End If

        Next i


    End Function


    Private Function lCreateProcesses() As Boolean
        ' The multi-mode view is adjusted first, before any process node is created.
        AdjustViewMultimode()
        For Each oProdVariant As CD_ProductVariant In oCDAta.colProductVariant
            If oProdVariant.bVisible Then
                For Each oProc As CD_Process In oProdVariant.collProcessGraph
                    ' Standard processes are created only when the global setting asks to show
                    ' them; all other processes of visible variants always are.
                    If Not oProc.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then
                        lCreateProcess(oProc)

                    End If
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the new process node, or Nothing when the process or its workplace is missing. In
    ''' that case nothing is registered and m_dictChanges is untouched.
    ''' </summary>
    Private Function lCreateProcess(ByRef oProcess As CD_Process) As Node
        If Not oProcess Is Nothing Then
            If Not oProcess.oWorkplace Is Nothing Then
                Dim nodProcess As Node = lProcessCreate(oProcess)
                Dim oScreenObj As New CV_ScreenObject
                oScreenObj.SetData_NET(nodProcess, -1, oProcess.sOID, oProcess, enumView.V_ALB, enumHint.H_NOTHING)
                m_dictScreenObjects.Add(oScreenObj)
                ' The change entry is removed before formatting, keyed by the process object
                ' itself.
                m_dictChanges.RemoveObject(oProcess)
                lProcessFormat(nodProcess, oProcess)
                lProcessPosition(nodProcess, oProcess)
                lCreateProcess = nodProcess
            Else
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Uses the same filter as lCreateProcesses (visible variant, standard processes only if
    ''' enabled), so links are only built for processes that received nodes. Always returns True.
    ''' </summary>
    Private Function lCreateProcessLinks() As Boolean
        For Each oProdVariant As CD_ProductVariant In oCDAta.colProductVariant
            If oProdVariant.bVisible Then
                For Each oProcess As CD_Process In oProdVariant.collProcessGraph
                    If Not oProcess.bIsStandardProcess Or oGlobalSettings.bShowStandardProcesses Then
                        lCreateRelationLinksForProcess(oProcess)
                    End If
                Next
            End If
        Next

        Return True

    End Function

    Sub lLinkFormat(ByVal oLink As Link, ByVal bHidden As Boolean)

        ' The link is hidden when requested or when either end node is hidden.
        oLink.Hidden = bHidden


        If Not bHidden Then
            Dim nodOrg As Node = oLink.Org
            Dim nodDst As Node = oLink.Dst

            If nodOrg.Hidden Or nodDst.Hidden Then
                oLink.Hidden = True
            End If

        End If

        ' In fixed-length mode the earlier result is overridden. The link is hidden unless the
        ' balancing view shows all modes or the mix mode is average, and in those two cases it is
        ' shown even if bHidden was True or an end node is hidden.
        If Me.eViewModeALBZeit = enumViewMode.VM_FIXEDLENGTH Then
            If Not oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE And Not eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE Then
                oLink.Hidden = True

            Else
                oLink.Hidden = False
            End If
        End If

        ' Links are never selectable, whatever their visibility.
        oLink.Selectable = False

    End Sub

    Private Sub lCreateStations()
        For Each oStation As CD_Station In oCDAta.oLine.collStations
            ' The station's position is recalculated before its node is created, so the create
            ' call works with current coordinates.
            oStation.CalcPosition(False, 0, False)
            lStationCreate(oStation)
        Next

    End Sub

    ''' <summary>
    ''' Recomputes and repositions stations from the given sequence number up to the last one,
    ''' reading the collection by that number. Stations before it are left where they are.
    ''' </summary>
    Private Sub lMoveFollowingStations(ByVal lStartSequenceNumber As Integer)
        For i As Integer = lStartSequenceNumber To oCDAta.oLine.collStations.Count
            Dim oStation As CD_Station = oCDAta.oLine.collStations(i)
            oStation.CalcPosition(False, 0, False)
            lStationPosition(oStation)
        Next

    End Sub

    Private Function lContainerCreate(ByRef oMatRelation As CD_MaterialRelation) As Node
        ' The node starts at (100, 100), sized to the relation's total length and total width; the
        ' position routines move it afterwards.
        lContainerCreate = oForm.AddFlowALB.Nodes.Add(100, 100, oMatRelation.GetTotalLength, oMatRelation.GetTotalWidth)
    End Function


    Private Function lProcessCreate(ByRef oProcess As CD_Process) As Node
        ' Process nodes start at (100, 100) with the default node size from the global settings,
        ' until lProcessFormat and lProcessPosition adjust them.
        lProcessCreate = oForm.AddFlowALB.Nodes.Add(100, 100, oGlobalSettings.dDefaultNodeWidth, oGlobalSettings.dDefaultNodeHeight)
    End Function

    Private Function lProcessRemove(ByRef oProcess As CD_Process) As Node
        ' The screen object is found by the process's sOID. When none exists, nothing is removed
        ' from the diagram and the return value is Nothing.
        Dim oScreenObj As CV_ScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)
        Dim nodExtNode As Node = Nothing

        If Not oScreenObj Is Nothing Then
            Dim nodNode As Node = oScreenObj.oNode_NET

            ' Both in and out link collections are cleared before the node leaves the flow
            ' control.
            nodNode.InLinks.Clear()
            nodNode.OutLinks.Clear()

            oForm.AddFlowALB.Nodes.Remove(oScreenObj.oNode_NET)
            m_dictScreenObjects.RemoveByKey(oScreenObj.sKey)
            nodExtNode = nodNode
        End If

        ' The pending change entry is dropped whether or not a node was found.
        m_dictChanges.RemoveObject(oProcess)

        Return nodExtNode
    End Function

    Private Sub lProcessFormat(ByRef oNode As Node, ByRef oProcess As CD_Process)
        ' Shared formatting comes first; the settings below then override its shape and
        ' visibility.
        oCAddFlowView.ProcessFormat_NET(oNode, oProcess, enumView.V_ALB, True, False)

        ' Processes with a station linkage are set apart by a 3D rectangle shape.
        If oProcess.HasStationLinkeage Then
            oNode.Shape.Style = ShapeStyle.Rectangle3D
        End If

        ' A hidden process also gets width 0, so it takes no horizontal space; its height is kept.
        If bHideProcess(oProcess) Then
            oNode.Hidden = True
            Dim oSize As New Drawing.SizeF(CType(oNode.Size, Drawing.SizeF).Width, CType(oNode.Size, Drawing.SizeF).Height)
            oSize.Width = 0
            oNode.Size = oSize
        Else
            oNode.Hidden = False
        End If

        ' Incoming link visibility depends on the time mode. In max-time mode links of an active
        ' variant are shown, while inactive variants show them only in show-all multi-mode or
        ' average mix mode. Time and fixed-length modes hide them, and any other mode leaves
        ' Hidden as it was.
        For Each oLink As Link In oNode.InLinks
            Select Case Me.eViewModeALBZeit
                Case enumViewMode.VM_MAXTIME
                    If oProcess.oProductVariant.bActive Then
                        oLink.Hidden = False
                    Else
                        If Not eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE And Not eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE Then
                            oLink.Hidden = True
                        Else
                            oLink.Hidden = False
                        End If
                    End If

                Case enumViewMode.VM_TIME
                    oLink.Hidden = True

                Case enumViewMode.VM_FIXEDLENGTH
                    oLink.Hidden = True

            End Select

            ' Every incoming link is deselected and made unselectable, whatever the mode.
            oLink.Selected = False
            oLink.Selectable = False
        Next


        ' Outgoing links follow the same visibility rule as the incoming ones, so both ends of a
        ' process match.
        For Each oLink As Link In oNode.OutLinks

            Select Case Me.eViewModeALBZeit

                Case enumViewMode.VM_MAXTIME
                    If oProcess.oProductVariant.bActive Then
                        oLink.Hidden = False
                    Else
                        If Not eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE And Not eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE Then
                            oLink.Hidden = True
                        Else
                            oLink.Hidden = False
                        End If
                    End If

                Case enumViewMode.VM_TIME
                    oLink.Hidden = True

                Case enumViewMode.VM_FIXEDLENGTH
                    oLink.Hidden = True

            End Select

            ' Outgoing links likewise end up deselected and unselectable.
            oLink.Selected = False
            oLink.Selectable = False

        Next

    End Sub

End Class
