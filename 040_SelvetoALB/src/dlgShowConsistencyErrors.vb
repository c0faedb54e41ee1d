''' <summary>
''' Shows a modeless window that checks the loaded project for inconsistencies and lists them in a
''' tree, with one root for processes and one for stations. A single shared instance is reused:
''' ShowConsistencyCheckDlg either refreshes the open window or creates a new one, and FormClosing
''' clears the shared visibility flag so the next call creates it again. A refresh clears the tree,
''' then fills the processes branch (balanced processes grouped by product variant, pruned
''' afterwards) and the stations branch (drift, material area, height and shelf checks per station).
''' Each node key starts with the OID of the object it reports on, so a click or the show button
''' selects that object in the main views.
''' </summary>
Friend Class dlgShowConsistencyErrors
    Private IsInitializing As Boolean
    ''' <summary>
    ''' Root of the processes branch; replaced by a new node on every refresh and read by
    ''' CleanupProcessEntries.
    ''' </summary>
    Private nodeProcesses As New TreeNode
    ''' <summary>
    ''' Root of the stations branch; replaced on every refresh and used by all station checks to
    ''' find or add a station node by its OID.
    ''' </summary>
    Private nodeStations As New TreeNode
    ''' <summary>
    ''' True while the shared instance is open; set after Show and cleared in FormClosing, so it
    ''' decides between refreshing and creating.
    ''' </summary>
    Private Shared bVisible As Boolean
    Private Shared oDlgShowConsistencyErrors As dlgShowConsistencyErrors

    Public Shared Sub ShowConsistencyCheckDlg(Optional ByVal bShowAnyway As Boolean = False)
        ' An open window is refreshed even when the global setting is off, because the setting is
        ' only checked when a new window is created.
        If bVisible Then
            oDlgShowConsistencyErrors.RefreshList()
        Else
            If oGlobalSettings.bShowConsistencyCheckDlg Or bShowAnyway Then
                oDlgShowConsistencyErrors = New dlgShowConsistencyErrors()
                oDlgShowConsistencyErrors.RefreshList()
                ' Show with the main form as owner keeps the dialog modeless and on top of the
                ' main window.
                oDlgShowConsistencyErrors.Show(oCApp.frmMain)
                bVisible = True
            End If
        End If
    End Sub

    Public Sub RefreshList()
        PerformConsistencyChecks()
    End Sub

#Region "Consistency Checks"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine:       PerformConsistencyChecks
    ' Description:      Checks the entire Project for inconsistencies and lists them up
    '
    ' Returnvalue:      none
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub PerformConsistencyChecks()
        ' Clearing first makes every refresh rebuild both roots, so old entries and stale
        ' nodeProcesses or nodeStations references are dropped.
        tvwInconsistencies.Nodes.Clear()
        DisplayProcessInconsistencies()
        DisplayStationInconsistencies()
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine:       DisplayProcessInconsistencies
    ' Description:      Checks all processes for inconsistencies and lists them up
    '
    ' Returnvalue:      none
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DisplayProcessInconsistencies()

        ' Every product variant gets a node below this root; variants without inconsistent
        ' processes are removed only afterwards in CleanupProcessEntries.
        nodeProcesses = tvwInconsistencies.Nodes.Add("ID_PROCESSES", TT("Processes"))
        Dim nodeProductVariant As TreeNode
        Dim nodeInconsistentProcess As TreeNode
        Dim oProductVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim arErrorMessages As List(Of String)
        Dim i As Integer

        For Each oProductVariant In oCDAta.colProductVariant
            nodeProductVariant = nodeProcesses.Nodes.Add(oProductVariant.sOID, oProductVariant.sName)
            For Each oProcess In oProductVariant.collProcessGraph
                ' Only balanced processes are checked; unbalanced ones never show up in the list.
                If oProcess.IsBalanced() Then
                    arErrorMessages = CheckProcessConsistencies(oProcess)
                    If arErrorMessages.Count > 0 Then
                        ' The process node key is its OID and each message leaf is keyed OID\index
                        ' (e.g. "P1\0", "P1\1"), so ExtractKeyFromName maps a click on any leaf
                        ' back to the process.
                        nodeInconsistentProcess = nodeProductVariant.Nodes.Add(oProcess.sOID, "[" & oProcess.sNR & "] " & oProcess.sName)
                        For i = 0 To arErrorMessages.Count - 1
                            nodeInconsistentProcess.Nodes.Add(oProcess.sOID & "\" & i, arErrorMessages(i))
                        Next
                    End If
                End If
            Next
        Next
        ' Must run after the loop, when every variant node has its final set of process children.
        CleanupProcessEntries()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine:       CleanupProcessEntries
    ' Description:      In the last step this removes all processes without errors, and adds the
    '                   nr of errors for each process
    '
    ' Returnvalue:      none
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CleanupProcessEntries()
        Dim node As TreeNode
        Dim iErrorCount As Integer
        ' Iterates over a copy because nodes are removed from nodeProcesses.Nodes inside the loop.
        ' The children here are variant nodes, so the count is the number of listed processes
        ' under that variant: 0 removes the variant, 1 appends " (1 item)", 3 appends " (3
        ' items)".
        For Each node In New ArrayList(nodeProcesses.Nodes)
            iErrorCount = node.Nodes.Count
            If iErrorCount = 0 Then
                nodeProcesses.Nodes.Remove(node)
            ElseIf iErrorCount = 1 Then
                node.Text = node.Text & TT(" (1 item)")
            ElseIf iErrorCount > 1 Then
                node.Text = node.Text & gFPrint(TT(" (%1 items)"), CStr(node.Nodes.Count))
            End If
        Next
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Funktion:         CheckProcessConsistencies
    ' Description:      Combines all checks on whether the plant structure has inconsistencies
    '
    ' Parameters:       Process
    ' Returnvalue:      List of error messages
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function CheckProcessConsistencies(ByRef oProcess As CD_Process) As List(Of String)
        ' CheckError fills these: oError gets one flag per kind of violation and colRelation gets
        ' the process relations whose successor starts too early.
        Dim oError As New C_Error
        Dim colError As New Collection
        Dim colRelation As New Collection

        Dim arErrorMessages As New List(Of String)

        ' The check uses the process's current start time and workplace. The messages below follow
        ' the fixed order of the flags, after one message per relation.
        Call oProcess.CheckError(oProcess.GetStartTime(True), oProcess.oWorkplace, oError, colRelation, colError, True)

        Dim oDataRel As CDR_Process
        Dim oActProcess As CD_Process
        Dim i As Integer
        ' colRelation is a 1-based VB Collection, so the loop runs from 1 to Count; oIn is
        ' reported as the successor and oOut as the process it starts before.
        For i = 1 To colRelation.Count
            oDataRel = colRelation(i)
            oActProcess = oDataRel.oIn

            arErrorMessages.Add(gFPrint(TT("Successor process '%1' starts before the end of process '%2'"), oActProcess.sNR, oDataRel.oOut.sNR))

        Next i

        If oError.bStationLinkeage Then
            ' Reports the required station link range from lStatFrom to lStatTo against the
            ' sequence number of the station the process's workplace belongs to.
            arErrorMessages.Add(gFPrint(TT("Station link '%1' to '%2' not fulfilled. Process is in station '%3'"), oProcess.lStatFrom, oProcess.lStatTo, oProcess.oWorkplace.oStation.GetSequenceNumber()))
        End If

        If oError.bWorkarea Then
            ' The first value is the process's own work area and the second the area of the
            ' workplace it is balanced in.
            arErrorMessages.Add(gFPrint(TT("Process is balanced in wrong area (%1 instead of %2)."), oProcess.oWorkArea.GetName(False), Trim(oProcess.oWorkplace.oWorkArea.GetName(False))))
        End If

        If oError.bWorkplaceLock Then
            arErrorMessages.Add(gFPrint(TT("Process balanced in locked Station.")))
        End If

        ' The type flag only yields a message when the process automation flag and the station
        ' type actually differ; an automatic process in an ST_AUTO station adds nothing even with
        ' bTyp set.
        If oError.bTyp Then
            If oProcess.bAuto And Not oProcess.oWorkplace.oStation.ProcessType = enumStationType.ST_AUTO Then
                arErrorMessages.Add(gFPrint(TT("Automatic process balanced in manual station.")))
            ElseIf Not oProcess.bAuto And Not oProcess.oWorkplace.oStation.ProcessType = enumStationType.ST_MANU Then
                arErrorMessages.Add(gFPrint(TT("Manual process balanced in automatic station.")))
            End If
        End If

        If oError.bMehrmann Then arErrorMessages.Add(gFPrint(TT("Multi-man partner has another starting time.")))

        If oError.bMaterialPlanning Then arErrorMessages.Add(gFPrint(TT("Material planing is not finished.")))

        If oError.bHeight Then arErrorMessages.Add(gFPrint(TT("The height of the station is not the same as the process's height.")))

        If oError.bSameProcessInVariant Then arErrorMessages.Add(gFPrint(TT("The same process in different product variants is not in the same workplace.")))

        If oError.bAlternativeProc Then arErrorMessages.Add(gFPrint(TT("An alternative process is not in the same workplace.")))

        If oError.bDuplicatePartsForSameProc Then arErrorMessages.Add(gFPrint(TT("For the same process duplicate parts bins are used!")))

        Return arErrorMessages
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine:       DisplayStationInconsistencies
    ' Description:      Checks all stations for inconsistencies and lists them up
    '
    ' Returnvalue:      none
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DisplayStationInconsistencies()

        Dim oStation As CD_Station
        Dim iErrorCount As Integer
        Dim bStationAdded As Boolean

        ' Unlike the processes branch there is no cleanup here: a station node is added only once
        ' one of the checks below finds an error.
        nodeStations = tvwInconsistencies.Nodes.Add("ID_STATIONS", TT("Stations"))

        For Each oStation In oCDAta.oLine.collStations
            ' The three checks share one station node. The drift check reports whether it created
            ' the node, the number check takes that flag ByRef and may create the node itself, and
            ' its error count is passed on as the key suffix for shelf errors.
            bStationAdded = DisplayStationDriftInconsistencies(oStation)
            iErrorCount = DisplayStationNumberInconsistencies(oStation, bStationAdded)
            DisplayShelvesForContainersInconsistencies(oStation, iErrorCount)
        Next
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Funktion:         DisplayStationDriftInconsistencies
    ' Description:      Lists the workplaces of a station whose drift area is not sufficient
    '
    ' Parameters:       Station
    ' Returnvalue:      True if a node for the station was added
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function DisplayStationDriftInconsistencies(ByVal oStation As CD_Station) As Boolean

        Dim nodeStation As TreeNode
        Dim nodeWorkplace As TreeNode
        Dim oWorkplace As CD_Workplace
        Dim bStationAdded As Boolean = False

        ' Drift is checked only when the F_AUTO_INSERT_DRIFT feature is set; otherwise the
        ' function returns False without touching the tree.
        If oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) Then
            For Each oWorkplace In oStation.collWorkPlace
                ' UpdateDrift(True) returning False is treated as a workplace whose drift area is
                ' too small.
                If Not oWorkplace.UpdateDrift(True) Then
                    nodeStation = New TreeNode
                    
                    If Not bStationAdded Then
                        ' The station node is created at the first failing workplace and looked up
                        ' by key for later ones, so several failing workplaces share one station
                        ' node.
                        nodeStation = nodeStations.Nodes.Add(oStation.sOID, gFPrint(TT("%1"), oStation.sName))
                        bStationAdded = True
                    Else
                        nodeStation = nodeStations.Nodes(oStation.sOID)
                    End If

                    nodeWorkplace = nodeStation.Nodes.Add(oWorkplace.sOID, gFPrint(TT("%1, %2"), oStation.sName, oWorkplace.oWorkArea.GetName(False)))
                    ' The leaf key OID\Child resolves to the workplace OID when selected.
                    nodeWorkplace.Nodes.Add(oWorkplace.sOID & "\Child", TT("drift area not sufficient"))
                End If
            Next
        End If
        Return bStationAdded
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Funktion:         DisplayStationNumberInconsistencies
    ' Description:      Checks stations for inconsistencies due to material areas and station heights
    '
    ' Parameters:       Station, flag whether the station node was already added
    ' Returnvalue:      Number of errors found
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function DisplayStationNumberInconsistencies(ByVal oStation As CD_Station, ByRef bStationAdded As Boolean) As Integer

        Dim arErrorMessages As New List(Of String)
        Dim iIndex As Integer

        ' The left and right container areas are checked independently, so a station can get both
        ' over-allocation messages.
        If oStation.oContainerArea(enumSide.S_LEFT).CheckError() Then
            arErrorMessages.Add(gFPrint(TT("left material area over-allocated.")))
        End If

        If oStation.oContainerArea(enumSide.S_RIGHT).CheckError() Then
            arErrorMessages.Add(gFPrint(TT("right material area over-allocated.")))
        End If

        If Not oStation.checkNextStationHeight() Then
            arErrorMessages.Add(gFPrint(TT("The station height of the following station differs for more than one level.")))
        End If

        If arErrorMessages.Count > 0 Then
            ' Adds the station node only if the drift check has not added it yet; setting the
            ' ByRef flag tells the caller it now exists.
            If Not bStationAdded Then
                nodeStations.Nodes.Add(oStation.sOID, gFPrint(TT("%1"), oStation.sName))
                bStationAdded = True
            End If
            For iIndex = 0 To arErrorMessages.Count - 1
                ' Leaf keys look like "S1\Child\0" so they resolve to the station OID; a station
                ' with no errors gets no node from this function.
                nodeStations.Nodes(oStation.sOID).Nodes.Add(gFPrint("%1\Child\%2", oStation.sOID, iIndex), arErrorMessages(iIndex))
            Next
        End If

        ' The count is returned even when nothing was added, so 0 tells the caller no number
        ' errors were listed.
        Return arErrorMessages.Count
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Subroutine:       DisplayShelvesForContainersInconsistencies
    ' Description:      Checks shelfs and containers in an area for consistency
    '
    ' Returnvalue:      none
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DisplayShelvesForContainersInconsistencies(ByVal oStation As CD_Station, ByVal errorCount As Integer)
        Dim eSide As enumSide
        Dim i As Integer
        Dim j As Integer = 1
        Dim nodCon As TreeNode
        Dim oMatRel As CD_MaterialRelation
        Dim oShelf As CD_Shelf
        Dim strErrorMessage As String
        Dim strMessage As String

        ' Runs exactly twice: pass 1 checks the left container area, pass 2 the right one.
        Do
            If j = 1 Then
                eSide = enumSide.S_LEFT
            Else
                eSide = enumSide.S_RIGHT
            End If

            For Each oMatRel In oStation.oContainerArea(eSide).collMatRelation
                ' Only material relations that represent shelves are checked; plain containers are
                ' skipped.
                If Not oMatRel.bIsShelf() Then
                    Continue For
                End If
                'Debug-shit
                oShelf = oMatRel.oShelf
                ' A shelf relation without a shelf object is reported to the debug helper and
                ' skipped instead of being dereferenced.
                If oShelf Is Nothing Then
                    strMessage = "Shelf-Pointer is nothing!!!"
                    gDebugStop(strMessage)
                    Continue For
                End If
                nodCon = Nothing

                ' dFilled is a fraction, so anything above 1 is over 100 %. Example: dFilled
                ' 1.2345 gives Math.Round(123.45, 2) and the text "Filled to 123.45 %".
                If oShelf.dFilled > 1 Then
                    nodCon = GetShelfNode(oStation, oShelf)
                    strErrorMessage = gFPrint(TT("Shelf is overfilled. Filled to %1 %."), Math.Round(oShelf.dFilled * 100, 2))
                    ' The leaf key starts with the shelf's parent relation OID, so selecting it
                    ' selects the shelf itself.
                    nodCon.Nodes.Add(gFPrint("%1\Child\%2", oShelf.oFatherMatRel.sOID, errorCount), strErrorMessage)
                End If

                ' Levels are numbered from 1 to lNumberOfLevels, and collMatRelation(i) holds the
                ' containers placed on level i.
                For i = 1 To oShelf.lNumberOfLevels
                    For Each oContainerMatRel As CD_MaterialRelation In oShelf.collMatRelation(i)
                        If oContainerMatRel.bIsVisibleInContainerArea() Then
                            ' A visible container fails if it cannot go into a shelf with this
                            ' many levels, or if one container is longer or wider than the shelf's
                            ' inner geometry; one failing condition is enough.
                            If Not oContainerMatRel.CanBePutIntoShelf(oShelf.lNumberOfLevels) Or _
                                    oContainerMatRel.GetOneContainerLength() > oShelf.pInnerGeometry.Length Or _
                                    oContainerMatRel.GetOneContainerWidth() > oShelf.pInnerGeometry.Width Then
                                ' Without an assigned container the size cannot belong to a real
                                ' parts bin, so the message names the part number and name
                                ' instead.
                                If IsSomething(oContainerMatRel.oMaterial.oContainer) Then
                                    strMessage = TT("The parts bin '%1' does not fit into this shelf")
                                    strErrorMessage = gFPrint(strMessage, oContainerMatRel.oMaterial.oContainer.sName)
                                Else
                                    strErrorMessage = gFPrint(TT("Part '%1' - '%2' has no parts bin assigned"), oContainerMatRel.oMaterial.sNumber, oContainerMatRel.oMaterial.sName)
                                End If
                                nodCon = GetShelfNode(oStation, oShelf)
                                ' This leaf is keyed by the container relation OID, so selecting
                                ' it selects the container rather than the shelf.
                                nodCon.Nodes.Add(gFPrint("%1\Child\%2", oContainerMatRel.sOID, errorCount), strErrorMessage)
                            End If
                        End If
                    Next
                Next
            Next
            j = j + 1
        Loop Until j > 2
    End Sub

    ''' <summary>
    ''' Finds or creates the station node and below it the shelf node keyed by the shelf's parent
    ''' relation OID, so every error for one shelf ends up under a single node, however many are
    ''' found. It checks the tree with ContainsKey instead of the bStationAdded flag.
    ''' </summary>
    Private Function GetShelfNode(ByVal oStation As CD_Station, ByVal oShelf As CD_Shelf) As TreeNode
        Dim node As TreeNode = Nothing
        If nodeStations.Nodes.ContainsKey(oStation.sOID) Then
            node = nodeStations.Nodes(oStation.sOID)
        Else
            node = nodeStations.Nodes.Add(oStation.sOID, gFPrint(TT("%1"), oStation.sName))
        End If
        Dim nodeShelf As TreeNode = Nothing
        If node.Nodes.ContainsKey(oShelf.oFatherMatRel.sOID) Then
            nodeShelf = node.Nodes(oShelf.oFatherMatRel.sOID)
        Else
            nodeShelf = node.Nodes.Add(oShelf.oFatherMatRel.sOID, oShelf.sName())
        End If
        Return nodeShelf
    End Function

#End Region

#Region "ActivateObject"

    ''' <summary>
    ''' The selection carries only the OID; the other SetData arguments are empty or V_NOTHING, so
    ''' the view controller has to resolve the object from the key alone.
    ''' </summary>
    Private Sub ActivateSelectedObject(ByVal oNode As TreeNode)

        ' Get Key from Node
        Dim sOID As String = ExtractKeyFromName(oNode.Name)

        ' Select Object
        Dim oSelectedObject As New CV_ScreenObject
        With oSelectedObject
            .SetData(Nothing, -1, sOID, Nothing, enumView.V_NOTHING, enumHint.H_NOTHING)
        End With
        Call oCViewController.SetSelectedObject(oSelectedObject, enumView.V_NOTHING)
    End Sub

    ''' <summary>
    ''' Returns the text before the first backslash, or the whole name if there is none. Example:
    ''' "S1\Child\2" gives "S1", "P7\0" gives "P7" and "P7" stays "P7".
    ''' </summary>
    Private Function ExtractKeyFromName(ByRef name As String) As String
        Dim sToken As Char = "\"c
        Dim pos As Integer = name.IndexOf(sToken)
        If pos >= 0 Then
            Return name.Substring(0, pos)
        End If

        Return name
    End Function

#End Region

#Region "Form Events"

    Private Sub dlgShowConsistencyErrors_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clearing the shared flag makes the next ShowConsistencyCheckDlg call create a new
        ' instance instead of refreshing this closing one.
        bVisible = False
    End Sub

    Private Sub dlgShowConsistencyErrors_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TW(Me, Nothing)
    End Sub

    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unlike a mouse click, this button passes the root nodes to ActivateSelectedObject as well.
    ''' </summary>
    Private Sub cmdAnzeigen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnzeigen.Click
        'Extract OID
        If tvwInconsistencies.SelectedNode IsNot Nothing Then
            ActivateSelectedObject(tvwInconsistencies.SelectedNode)
        End If
    End Sub

    Private Sub cmdExpand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpand.Click
        tvwInconsistencies.ExpandAll()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        ' A refresh from this button reports any exception instead of letting it escape the click
        ' handler.
        Try
            RefreshList()
        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    Private Sub dlgShowConsistencyErrors_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' F5 runs the same refresh as the OK button, but without the exception handler.
        If Keys.F5 = e.KeyCode Then
            RefreshList()
        End If
    End Sub

    Private Sub Form_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' lastWindowState is set to the current state first, so the layout below runs in every
        ' window state.
        Static lastWindowState As FormWindowState
        lastWindowState = Me.WindowState
        With Me
            Select Case .WindowState
                Case lastWindowState
                    dlgShowConsistResized(.WindowState)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Lays out the controls by fixed offsets from the form size. Example: Width 800 and Height 500
    ''' give a 780 by 425 tree and buttons at left 434, 534, 617 and 708, all at top 440.
    ''' </summary>
    Private Sub dlgShowConsistResized(ByVal eWindowState As FormWindowState)
        ' While IsInitializing is True the layout is skipped.
        If IsInitializing Then Exit Sub

        ' Below 370 by 249 pixels the layout is left unchanged, which keeps the offsets below from
        ' going negative or making the buttons overlap.
        If Me.Width < 370 Then
            Exit Sub
        End If

        If Me.Height < 249 Then
            Exit Sub
        End If

        tvwInconsistencies.Width = Me.Width - 20
        tvwInconsistencies.Height = Me.Height - 75

        cmdAnzeigen.Left = Me.Width - 366
        cmdAnzeigen.Top = Me.Height - 60

        cmdOk.Left = Me.Width - 266
        cmdOk.Top = Me.Height - 60

        cmdExpand.Left = Me.Width - 183
        cmdExpand.Top = Me.Height - 60

        cmdAbbruch.Left = Me.Width - 92
        cmdAbbruch.Top = Me.Height - 60
    End Sub

    Private Sub tvwInconsistencies_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwInconsistencies.AfterSelect

    End Sub

    Private Sub tvwInconsistencies_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwInconsistencies.NodeMouseClick
        If e.Node IsNot Nothing Then

            ' The two root nodes carry fixed keys rather than object OIDs, so clicking them
            ' selects nothing.
            If ((e.Node.Name = "ID_PROCESSES")) Or ((e.Node.Name = "ID_STATIONS")) Then
                Exit Sub
            End If

            ActivateSelectedObject(e.Node)
        End If
    End Sub

#End Region

End Class
