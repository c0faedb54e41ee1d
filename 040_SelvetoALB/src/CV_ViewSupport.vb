' Formats nodes and links of a Lassalle.Flow diagram for processes, process relations and product
' variants, and moves selected processes to another process or workplace. CreateRelationLink_NET
' looks up both endpoint nodes of a relation in a view, adds the link and hands it to
' FormatLink_NET on the global oCAddFlowView instance. ProcessFormat_NET and
' ProductVariantFormat_NET style existing nodes in place. GetAllProcessesToHighlightForMatRelation
' collects the processes that share a material relation, according to the logistics planning mode
' in the global settings. ShowMoveToDlg asks the user for a target and runs MoveProcessTO with the
' IsProcessMoved flag raised during the move.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class CV_ViewSupport
     ''' <summary>
     ''' Backing field for IsProcessMoved. It is held as Object, so the getter converts it with
     ''' CBool. ShowMoveToDlg sets it True just around the move call and back to False afterwards.
     ''' </summary>
     Dim m_IsProcessMoved As Object = False
    ' --------------------------------------------------------------------------------------------------
    ' CV_ViewSupport - CLASS
    ' --------------------------------------------------------------------------------------------------

    Public Property IsProcessMoved() As Boolean
        Get
            Return CBool(m_IsProcessMoved)
        End Get
        Set(ByVal Value As Boolean)
            m_IsProcessMoved = Value
        End Set
    End Property

    ''' <summary>
    ''' Styles a link by its relation type. A type without a Case keeps every property except Tag as
    ''' the link already had it. The normal and buffer cases also leave DrawColor untouched, so
    ''' those links keep their existing colour.
    ''' </summary>
    Sub FormatLink_NET(ByRef oLink As Lassalle.Flow.Link, ByRef oRelation As CDR_Process, ByRef eView As enumView)
        '############################################################################################
        ' %Function: FormatLink_NET
        ' %Desc: Sets the graphical link properties according to the selected view.
        ' %Precond: ShowView() has to be called before.
        '############################################################################################
        With oLink

            ' Store the relationship type in the link's tag property.
            ' By comparing its value you are able to set the specific link properties of individual link.
            .Tag = CStr(oRelation.eRelationType)

            Select Case oRelation.eRelationType

            ' Plain one-pixel solid line with a filled head at the destination end only.
            Case enumRelation.REL_Normalrelation
                ' Visible Process dependencies
                .DrawWidth = 1
                .DashStyle = Drawing.Drawing2D.DashStyle.Solid
                .ArrowOrg.Style = Lassalle.Flow.ArrowStyle.None
                .ArrowDst.Style = Lassalle.Flow.ArrowStyle.Head
                .ArrowDst.Size = Lassalle.Flow.ArrowSize.Normal
                .ArrowDst.Filled = True

            ' Dotted red line with filled arrows at both ends.
            Case enumRelation.REL_SameProcessInVariant
                ' Not visible process dependencies
                .DrawWidth = 1
                .DashStyle = Drawing.Drawing2D.DashStyle.Dot
                .ArrowOrg.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowOrg.Filled = True
                .ArrowDst.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowDst.Filled = True
                .DrawColor = Color.Red

            ' Same as a normal relation except for the three-pixel width and the big destination
            ' head.
            Case enumRelation.BUFFER_PROC
                .DrawWidth = 3
                .DashStyle = Drawing.Drawing2D.DashStyle.Solid
                .ArrowOrg.Style = Lassalle.Flow.ArrowStyle.None
                .ArrowDst.Style = Lassalle.Flow.ArrowStyle.Head
                .ArrowDst.Filled = True
                .ArrowDst.Size = Lassalle.Flow.ArrowSize.Big

            ' INVENT_PROC and BS_PROCESS are both blue with arrows at both ends. INVENT_PROC is
            ' solid with filled arrows; BS_PROCESS is dash-dot with hollow arrows.
            Case enumRelation.INVENT_PROC
                .DrawWidth = 1
                .DashStyle = Drawing.Drawing2D.DashStyle.Solid
                .ArrowOrg.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowOrg.Filled = True
                .ArrowDst.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowDst.Filled = True
                .DrawColor = Color.Blue
 
            Case enumRelation.BS_PROCESS
                .DrawWidth = 1
                .DashStyle = Drawing.Drawing2D.DashStyle.DashDot
                .ArrowOrg.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowOrg.Filled = False
                .ArrowDst.Style = Lassalle.Flow.ArrowStyle.Arrow
                .ArrowDst.Filled = False
                .DrawColor = Color.Blue

             End Select

        End With
        
    End Sub


    ''' <summary>
    ''' Styles one process node: identity properties, tooltip, fill and text colours, border, label
    ''' and shape. Only a missing node is tolerated. oProc and its oProductVariant must not be
    ''' Nothing, because both are read without a check.
    ''' </summary>
    Sub ProcessFormat_NET(ByRef oNode As Lassalle.Flow.Node, ByRef oProc As CD_Process, ByVal eViewType As enumView, ByRef bShowProcessNumber As Boolean, Optional ByRef bShowProcessName As Boolean = False)
        '############################################################################################
        ' %Function: ProcessFormat_NET
        ' %Desc: Sets the graphical Node properties according to the selected view.
        ' %Precond: ShowView() has to be called before.
        ' %Parameter:
        '   - oNode         process node which properties are to set
        '   - oProc         corresponding process data
        '   - eViewType     type of view displayed by the according view  CV_... view
        '   - bShowProcessNumber        show process number in Node
        '   - bShowProcessName          show process name in Node
        '############################################################################################
        If oNode Is Nothing Then Exit Sub


        With oNode


            ' Tag and the Key property both carry the process OID, and UserData carries the class
            ' type, so the node can be mapped back to its data object.
            .Tag = oProc.sOID
            .Properties.Item("Key").Value = oProc.sOID
            .Properties.Item("UserData").Value = enumClassType.CT_PROCESS

            .Alignment = Lassalle.Flow.Alignment.BottomCenter
            .Font = New Font(C_Font.ArialNarrow, 10, FontStyle.Regular, GraphicsUnit.Pixel)
            ' This first label is temporary: it is cleared and rebuilt from the show flags further
            ' down.
            .Text = oProc.sNR

            ' The time is formatted with three decimals, so a dTime of 2.5 shows as 2.500 in the
            ' tooltip; the name is trimmed first.
            .Tooltip = gFPrint(TT("%1 [time:%2min][PV:%3]"), Trim(oProc.sName), VB6.Format(oProc.dTime, "0.000"), oProc.oProductVariant.sName)


            ' And binds tighter than Or, so this reads: variant active, or view is neither ALB nor
            ' bar graph. Only an inactive variant shown in the ALB or bar-graph view is greyed and
            ' locked against moving in both directions.
            If oProc.oProductVariant.bActive _
                Or eViewType <> enumView.V_ALB And eViewType <> enumView.V_BARGRAPH Then
                ' If eProcessModeALBZeit matches neither case, the fill colour stays as it was
                ' before this call.
                Select Case oCV_Balancing.eProcessModeALBZeit
                    Case enumProcessMode.PM_HEIGHT
                        .FillColor = ColorTranslator.FromWin32(CInt(oProc.GetHeightColor(eViewType)))

                    Case enumProcessMode.PM_WORKAREA
                        .FillColor = ColorTranslator.FromWin32(CInt(oProc.GetFillColor(eViewType)))
                End Select
            Else
                .FillColor = ColorTranslator.FromWin32(CInt(HELLGRAU))
                .XMoveable = False
                .YMoveable = False

            End If

            ' The text colour is chosen from the fill colour that was just set, passed in Win32
            ' form. This line must therefore stay after the fill branch.
            .TextColor = ColorTranslator.FromWin32(CInt(oProc.GetForeColor(eViewType, ColorTranslator.ToWin32(.FillColor))))


            ' A process marked in the search dialog gets the thick black border. This takes
            ' precedence over the red border for option-dependent processes.
            If oProc.bInSearchDialog = True Then
                .DrawWidth = 4
                .DrawColor = ColorTranslator.FromWin32(CInt(BLACK))
            Else
                If oGlobalSettings.bIndicateSAAttribut And oProc.IsOptionDependent Then
                    .DrawWidth = 2
                    .DrawColor = ColorTranslator.FromWin32(CInt(RED))
                Else
                    .DrawWidth = 1
                    .DrawColor = ColorTranslator.FromWin32(CInt(BLACK))
                End If

            End If


            ' Special process mark for Multi Relation, CS Relation...
            Select Case eViewType

                ' Only the ALB view sets the Marked property. The other views, the multi-relation
                ' one included, leave it as the node had it.
                Case enumView.V_MULTI_RELATION ' Multiview
                    ' default behaviour no special mask for now

                Case enumView.V_ALB
                    .Properties.Item("Marked").Value = True        ' set marker only visible in none linked processes

            End Select
            ' The label is rebuilt from the flags. With sNR "10" and sName "Weld": number only
            ' gives "10", name only gives "Weld", both give "10 / Weld", and neither leaves it
            ' empty.
            .Text = ""

            If bShowProcessNumber = True Then .Text = oProc.sNR
            If bShowProcessName = True Then .Text = .Text + IIf(Len(oNode.Text) = 0, "", " / ") + oProc.sName

            ' Station linkage takes precedence over bAuto. The C4x3 rounded shape is used only for
            ' automatic processes when the colour-contrast feature is set.
            If oProc.HasStationLinkeage Then
                .Shape.Style = Lassalle.Flow.ShapeStyle.Rectangle
            ElseIf oProc.bAuto Then
                If oFeature.IsFeatureSet(enumFeature.F_USE_PROCESS_COLOR_CONTRAST) Then
                    .Shape.Style = Lassalle.Flow.ShapeStyle.C4x3RoundRect

                Else
                    .Shape.Style = Lassalle.Flow.ShapeStyle.RoundRect
                End If

            Else
                .Shape.Style = Lassalle.Flow.ShapeStyle.RoundRect
            End If
            .LabelEdit = False

        End With

    End Sub
    ''' <summary>
    ''' Returns Nothing when either end of the relation has no screen object in the view. Otherwise
    ''' it returns the link from the out node to the in node, formatted through the global
    ''' oCAddFlowView rather than this instance. The result is whatever OutLinks.Add returned;
    ''' formatting is skipped if that was Nothing.
    ''' </summary>
    Function CreateRelationLink_NET(ByRef oRelation As CDR_Process, ByRef oView As CV_AbstractView) As Lassalle.Flow.Link
        '############################################################################################
        ' %Function: CreateRelationLink
        ' %Desc: Differetiated Link creation considering the directions of links
        '############################################################################################
        Dim oProcessOut As CV_ScreenObject
        Dim oProcessIn As CV_ScreenObject
        Dim oNodeIn As Lassalle.Flow.Node
        Dim oNodeOut As Lassalle.Flow.Node
        Dim oLink As Lassalle.Flow.Link
        CreateRelationLink_NET = Nothing
        ' Das CV_Process Objekt Getten
        oProcessOut = oView.ScreenObjects.ItemByOID(oRelation.oOut.sOID)
        oProcessIn = oView.ScreenObjects.ItemByOID(oRelation.oIn.sOID)

        If Not (oProcessOut Is Nothing) And Not (oProcessIn Is Nothing) Then
            ' Nach der Node
            oNodeOut = oProcessOut.oNode_NET
            oNodeIn = oProcessIn.oNode_NET

            ' Verbindung einfügen
            oLink = oNodeOut.OutLinks.Add(oNodeIn)
            If Not oLink Is Nothing Then
                oCAddFlowView.FormatLink_NET(oLink, oRelation, oView.eView)

            End If
            CreateRelationLink_NET = oLink
        End If
    End Function

    ''' <summary>
    ''' Styles the large background node of a product variant: a grey full-round shape with white
    ''' border and text at ZOrder 0. It is fixed and not selectable, so the user can neither pick
    ''' nor drag it.
    ''' </summary>
    Sub ProductVariantFormat_NET(ByRef oNode As Lassalle.Flow.Node, ByRef oProcV As CD_ProductVariant)
        Dim i As Integer
        Dim sName As String = ""

        If oNode Is Nothing Then Exit Sub
        ' Builds the label by counting down from 999 to 12: each multiple of 12 appends the
        ' variant name, and every other value appends a line break. This gives three breaks (999
        ' to 997), the name at 996, then eleven breaks before each further name, ending with the
        ' name at 12. The name therefore appears 83 times down the node.
        For i = 999 To 12 Step -1
            ' i / 12 is a floating-point division, so it equals its Fix only when i is an exact
            ' multiple of 12.
            If Fix(i / 12) = i / 12 Then
                sName = sName + oProcV.sName
            Else
                sName = sName + vbCrLf
            End If
        Next


        With oNode

            .Tag = oProcV.sOID
            .Properties.Item("Key").Value = oProcV.sOID
            .Properties.Item("UserData").Value = CShort(enumClassType.CT_PRODUCTVARIANT)
            .Alignment = Lassalle.Flow.Alignment.MiddleCenter

            .Font = New Font(New FontFamily("Arial"), 25, FontStyle.Regular, GraphicsUnit.Pixel)
            .FillColor = ColorTranslator.FromWin32(CInt(LIGHT_GREY))
            .DrawWidth = 3
            .ZOrder = 0
            .DrawColor = Color.White
            .TextColor = Color.White
            .Text = sName
            .Tooltip = oProcV.sName
            .Shape.Style = Lassalle.Flow.ShapeStyle.RoundFullRect
            .XMoveable = False
            .YMoveable = False
            .Selectable = False

        End With
    End Sub

    ''' <summary>
    ''' Collects the processes to highlight for a material relation. The candidate set depends on
    ''' eLogisticsPlanning. With none or either master mode it is only the relation's own process;
    ''' otherwise it is everything GetAllSameProcs returns for that process.
    ''' </summary>
    Public Function GetAllProcessesToHighlightForMatRelation(ByRef oMatRelation As CD_MaterialRelation) As CD_ProcessColl
        ' ' ############################################################################################################'  
        ' %Name: GetAllProcessesToHighlightForMatRelations
        ' %Date: 04.02.2005
        ' ' ############################################################################################################'
        ' %Beschreibung: inserts hiddenProcesses into coll too
        ' ' ############################################################################################################'


        Dim oProcessToHighlight As CD_Process
        Dim oProcessColl As New CD_ProcessColl
        Dim oProcessCollCompare As New CD_ProcessColl
        ' Determine Bunches
        '   Add Master Bunch to MRS
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE _
            Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION _
            Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            Call oProcessCollCompare.AddReference(oMatRelation.oContainerBunch.oProcess)
        Else
            oProcessCollCompare = oMatRelation.oContainerBunch.oProcess.GetAllSameProcs
        End If

        ' die ProcessesColl die zur Darstellung kommen standen bis gestern unter dem GetAllSameProcs -> richtig ??
        '   Check if coll is master relation



        If oMatRelation.bIsMasterForMaterialPlanning Then
            ' A master relation, and below equally one that uses the master, keeps a candidate
            ' only if its bunch holds a relation that GetSameMatRelation matches. Candidates
            ' without a bunch or without a relation collection are skipped. A relation that is
            ' neither adds just its own process, unfiltered.
            For Each oProcessToHighlight In oProcessCollCompare
                If Not oProcessToHighlight.oContainerBunch Is Nothing Then
                    If Not oProcessToHighlight.oContainerBunch.collMaterialRelation Is Nothing Then
                        If Not oProcessToHighlight.oContainerBunch.collMaterialRelation.GetSameMatRelation(oMatRelation) Is Nothing Then
                            Call oProcessColl.AddReference(oProcessToHighlight)
                        End If
                    End If
                End If
            Next
        Else
            If oMatRelation.bUseMasterForMaterialPlanning Then
                For Each oProcessToHighlight In oProcessCollCompare
                    If Not oProcessToHighlight.oContainerBunch Is Nothing Then
                        If Not oProcessToHighlight.oContainerBunch.collMaterialRelation Is Nothing Then
                            If Not oProcessToHighlight.oContainerBunch.collMaterialRelation.GetSameMatRelation(oMatRelation) Is Nothing Then
                                Call oProcessColl.AddReference(oProcessToHighlight)
                            End If
                        End If
                    End If
                Next
            Else
                Call oProcessColl.AddReference(oMatRelation.oContainerBunch.oProcess)
            End If
        End If

        ' In the two master modes, the processes from GetAllUseMasterMaterialRelations for this
        ' relation's OID are appended. Any process whose OID is already in the result is skipped,
        ' so these additions create no duplicates.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION _
            Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
            Dim oProcessUseMaster As New CD_ProcessColl
            oProcessUseMaster = oCDAta.GetAllUseMasterMaterialRelations(oMatRelation.sOID)

            For Each oProcessToHighlight In oProcessUseMaster
                If Not oProcessColl.IsItem(oProcessToHighlight.sOID) Then
                    Call oProcessColl.AddReference(oProcessToHighlight)
                End If
            Next
        End If


        ' A new collection is built on each call and can be empty when no candidate passes the
        ' filter.
        Return oProcessColl

    End Function



   
    ''' <summary>
    ''' Sorts the selected list items into three groups by looking up each item's text as an OID:
    ''' balanced processes, unbalanced processes, and standard processes from the template library.
    ''' It moves the processes through oCDAta.MoveProcessesTO. It then inserts the standard
    ''' processes through a CD_Action, using the target process as reference when one is given, else
    ''' the workplace.
    ''' </summary>
    Private Sub MoveProcessTO(ByVal collSelectedItems As System.Collections.IList, ByRef oProcess2 As CD_Process, ByRef oNewWorkplace As CD_Workplace)

        ' ' ############################################################################################################'  
        ' %Name: MoveProcessTO
        ' ' ############################################################################################################'

        Dim oProcessColl As CD_ProcessColl, i As ListViewItem
        Dim oSelectedProcColl As CD_ProcessColl
        Dim oProcessesToMove As CD_ProcessColl
        Dim oProc As CD_Process

        Dim oProcessAction As New CD_Action
        Dim oStandardProcesses As New List(Of CD_StandardProcess)

       
        Try

            ' direkt beim Prozess die selektierten Prozessnummern zur Quelle hinzufügen
            oSelectedProcColl = New CD_ProcessColl
            oProcessColl = New CD_ProcessColl


            ' Each entry must be a ListViewItem whose Text is an OID. Any other element type fails
            ' the loop cast, which the Catch below reports.
            For Each i In collSelectedItems
                Dim oObj As Object
                oObj = oCDAta.GetObjFromOID(i.Text)
                If IsSomething(oObj) Then
                    If TypeOf oObj Is CD_Process Then
                        Dim oSelectedProcess As CD_Process
                        oSelectedProcess = CType(oObj, CD_Process)
                        If oSelectedProcess.IsBalanced Then

                            If IsSomething(oProcess2) Then
                                ' A balanced process that is itself the target is left out, so it
                                ' is not moved relative to itself.
                                If Not oSelectedProcess Is oProcess2 Then
                                    Call oSelectedProcColl.AddReference(oSelectedProcess)
                                End If
                            Else
                                Call oSelectedProcColl.AddReference(oSelectedProcess)
                            End If

                        Else
                            Call oProcessColl.AddReference(oSelectedProcess)
                        End If
                    End If

                Else
                    'standardprozess
                    Dim oStandardProcess As CD_ProcessData
                    oStandardProcess = oTemplateLibrary.GetStandardProcessesByOID(i.Text)
                    If IsSomething(oStandardProcess) Then
                        If TypeOf oStandardProcess Is CD_StandardProcess Then
                            oStandardProcesses.Add(CType(oStandardProcess, CD_StandardProcess))
                        End If
                    End If

                End If
            Next

            If oSelectedProcColl.Count > 0 Then

                Dim oProcess1 As CD_Process
                ' The collection is 1-based, so this is the last selected balanced process; it
                ' only supplies the old station number.
                oProcess1 = oSelectedProcColl(oSelectedProcColl.Count)

                Dim collLowerProcesses As New CD_ProcessColl
                Dim collLowerProcessesSorted As New CD_ProcessColl
                Dim collUpperProcesses As New CD_ProcessColl

                If IsSomething(oNewWorkplace) Then
                    Dim iOldStationNumber As Integer = -1
                    Dim iNewStationNumber As Integer = -1

                    iNewStationNumber = oNewWorkplace.oStation.GetStationNumber(False)
                    If IsSomething(oProcess1) Then
                        iOldStationNumber = oProcess1.oWorkplace.oStation.GetStationNumber(False)

                    End If
                    ' Reordering runs only when a workplace is the target and both station numbers
                    ' came back other than -1. Processes from stations below the target station
                    ' come first, in reverse selection order; those at or above it follow in
                    ' selection order. Example: target station 3 and selection A(1), B(2), C(4),
                    ' D(5) give B, A, C, D.
                    If Not iOldStationNumber = -1 And Not iNewStationNumber = -1 Then
                        For m As Integer = oSelectedProcColl.Count To 1 Step -1
                            If oSelectedProcColl.GetObjFromOID(oSelectedProcColl.Item(m).sOID).oWorkplace.oStation.GetStationNumber(False) < iNewStationNumber Then
                                Call collLowerProcessesSorted.AddReference(oSelectedProcColl.GetObjFromOID(oSelectedProcColl.Item(m).sOID))
                            End If
                        Next
                        For n As Integer = 1 To oSelectedProcColl.Count
                            If oSelectedProcColl.GetObjFromOID(oSelectedProcColl.Item(n).sOID).oWorkplace.oStation.GetStationNumber(False) >= iNewStationNumber Then
                                Call collLowerProcesses.AddReference(oSelectedProcColl.GetObjFromOID(oSelectedProcColl.Item(n).sOID))
                            End If
                        Next
                        ' The collection is emptied and refilled so that the move below sees the
                        ' new order.
                        oSelectedProcColl.RemoveAll()
                        For o As Integer = 1 To collLowerProcessesSorted.Count
                            Call oSelectedProcColl.AddReference(collLowerProcessesSorted.GetObjFromOID(collLowerProcessesSorted.Item(o).sOID))
                        Next
                        For p As Integer = 1 To collLowerProcesses.Count
                            Call oSelectedProcColl.AddReference(collLowerProcesses.GetObjFromOID(collLowerProcesses.Item(p).sOID))
                        Next
                        collLowerProcessesSorted = Nothing
                        collLowerProcesses = Nothing
                    End If
                End If
            End If

            ' Balanced processes are queued first and unbalanced ones after them. MoveProcessesTO
            ' is called only when at least one process was collected.
            oProcessesToMove = New CD_ProcessColl
            For Each oProc In oSelectedProcColl
                'für jeden Prozess oProcess1 : Ersetzen zufügen
                Call oProcessesToMove.AddReference(oProc)
            Next
            For Each oProc In oProcessColl
                Call oProcessesToMove.AddReference(oProc)
            Next
            If oProcessesToMove.Count > 0 Then
                'moven
                Call oCDAta.MoveProcessesTO(oProcessesToMove, oProcess2, oNewWorkplace)
            End If

            ' mit neuem AUftma Fügen
            If oStandardProcesses.Count > 0 Then
                ' The target process takes precedence over the workplace as the anchor for the
                ' inserted standard processes.
                If IsSomething(oProcess2) Then
                    Call oProcessAction.SetData(oCBalancing, enumAction.A_INSERT_STANDARD_PROCESSES, oStandardProcesses, oProcess2, -1)

                ElseIf IsSomething(oNewWorkplace) Then
                    Call oProcessAction.SetData(oCBalancing, enumAction.A_INSERT_STANDARD_PROCESSES, oStandardProcesses, oNewWorkplace, -1)

                End If

                ' wichtig am Ende sonst ist der tree nicht dran
                Call oCViewController.Modify(oProcessAction)
            End If


        Catch ex As Exception
            ' Any failure in lookup, reordering or moving ends the method here and is reported.
            ' Work already done before the failure is not undone by this method.
            Call gReportErrorEx(ex, False, 16)

        End Try
    End Sub

    ''' <summary>
    ''' oWorkplace and oProcess start as Nothing and are handed to ShowMySelf. Only when it returns
    ''' True are they passed to MoveProcessTO as the target; otherwise nothing happens.
    ''' </summary>
    Public Sub ShowMoveToDlg(ByVal oItemsToMove As System.Collections.IList)
        Dim oProcess As CD_Process = Nothing


        Dim dlg As New dlgMoveProcessTo

        Dim oWorkplace As CD_Workplace = Nothing

        If dlg.ShowMySelf(oWorkplace, oProcess) Then
            ' auch möglich nur auf die Arbeitsstation hin zu schieben
            m_IsProcessMoved = True
            modMain.oCAddFlowView.MoveProcessTO(oItemsToMove, oProcess, oWorkplace)
            m_IsProcessMoved = False

        End If

    End Sub

End Class
