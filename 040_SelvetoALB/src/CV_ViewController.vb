' Coordinates the program's views around one shared change dictionary. Data objects report edits
' through Submit, which records each object with a hint and marks the global data as changed.
' Update then passes those changes to every visible view and empties the dictionary. Modify runs a
' user action on its target object against a clone of the global data taken beforehand. Depending
' on the action's return value, it pushes the clone onto the undo stack, discards it, or swaps it
' back in as the global data and redraws every view. The rest of the class keeps the views'
' selection in step, switches menu and toolbar items for the view being shown, and holds the
' moved-process, moved-container and product-variant state used elsewhere.
Option Strict Off
Option Explicit On

Friend Class CV_ViewController

    ''' <summary>
    ''' Written only by SetSelectedObject, and only after the other views have been told of the new
    ''' selection; GetSelectedObject returns it unchanged.
    ''' </summary>
    Private m_uScreenObject As CV_ScreenObject ' Selected screen object, Nothing if none is selected.
    ''' <summary>
    ''' Filled by Submit, and emptied at the end of each Update and by ResetSubmitList. Modify
    ''' checks its Count to decide whether an action really changed anything and whether changes are
    ''' still pending.
    ''' </summary>
    Private m_dictChanges As New CV_DataObjectDict ' Dictionary of all data changes since the last update.
    ''' <summary>
    ''' Exposed through collMovedProcesses, which can replace the whole collection; no method of
    ''' this class adds to it or reads from it.
    ''' </summary>
    Private m_colMovedProcesses As New CD_ProcessColl   ' Collection containing the selected Processes.
    ''' <summary>
    ''' Exposed through collMovedContainers in the same way; no method of this class fills it.
    ''' </summary>
    Private m_colMovedContainers As New CD_MaterialRelationColl ' Collection containing the selected containers.
    ''' <summary>
    ''' Read and written only through ManuallyMovedProcess; nothing in this class sets it on its
    ''' own.
    ''' </summary>
    Private m_MovedProcess As CD_Process ' set only, if a process is selected in new order
    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Public Function GetObjectFromOID(ByVal sOID As String) As _CDDataObject
        ' -----------------------------------------------------------------------------------------------------------------------------------------'

        GetObjectFromOID = oCDAta.GetObjFromOID(sOID)

    End Function

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Friend Sub ResetSubmitList()
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        m_dictChanges.RemoveAll()

    End Sub

    ''' <summary>
    ''' Creates a new search dialog on each call and shows it modeless with the main window as
    ''' owner, so the call returns at once.
    ''' </summary>
    Public Sub ShowSearchProcessDialog()

        Dim frm As New dlgSearchExt

        frm.Show(oCApp.frmmain)

    End Sub

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Public Sub Submit(ByRef oDataObject As _CDDataObject, Optional ByRef eHint As enumHint = enumHint.H_UPDATE)
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        m_dictChanges.Add(oDataObject, eHint)
        ' Every submission, whatever its hint, sets the global changed flag to True. This is why
        ' the RV_UNDO branch of Modify reads the flag before its own Submit and writes it back
        ' afterwards.
        oCDAta.SetDirty(True)

    End Sub

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Public Sub Modify(ByVal oAction As CD_Action)
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        Dim oSaveClone As CD_Data = Nothing
        ' Selects one of four branches below. An RV_FALSE that leaves changes pending is rewritten
        ' to RV_UNDO and dispatched a second time through lTryAgain.
        Dim eReturnValue As enumReturnValue
        Dim oDataObject As _CDDataObject
        Dim sError As String

        Try

            ' The action's own object does the work; changes it makes are expected to arrive in
            ' m_dictChanges through Submit.
            oDataObject = oAction.oObject

            ' Backup save version for CD_CONTROL needs copy object of oCDAta, or errors will
            ' Occur when Modify is activated on oCDAta - This object is for UNDO-function!

            Try
                ' The clone is taken before any change is made. The RV_UNDO branch and the
                ' exception handler can then replace oCDAta with it as a whole instead of
                ' reversing single edits.
                oSaveClone = oCDAta.Clone
            Catch ex As System.Exception
                ' Without a clone there is nothing to roll back to, so a failed clone is reported
                ' and ExitApp is called instead of going on with the action.
                gReportErrorEx(ex, False, 16)
                oCApp.ExitApp(False)
            End Try

            ' Switched off again at lExit.
            oCApp.SetHourglass(True)

            ' The returned value, not the dictionary, decides which branch runs; the dictionary is
            ' only checked inside the branches.
            eReturnValue = oDataObject.Modify(oAction)

' Re-entry point for the RV_FALSE branch when changes are pending. The main window is activated
' again on every pass.
lTryAgain:

            ' Control BringToFront
            If Not oCApp.frmmain Is Nothing Then
                oCApp.frmmain.Activate()
                oCApp.frmmain.BringToFront()
            End If


            Select Case eReturnValue

                ' RV_TRUE: the action finished and changed data.
                Case enumReturnValue.RV_TRUE

                    ' An RV_TRUE result is expected to come with at least one submitted change; an
                    ' empty dictionary is reported through gDebugStop.
                    If m_dictChanges.Count = 0 Then
                        sError = "JD 12.6.02 : Modify returned RV_TRUE, but no data changes?!"
                        gDebugStop(sError)
                    End If

                    ' Completed action normally, push the action on the stack.
                    ' If this action can not be undone, ActionStack.PushAction clears the
                    ' undo stack.
                    If oGlobalSettings.bUndo Then
                        ' Here the clone is handed to the action stack as the state to return to,
                        ' so unlike in the other branches it is not torn down.
                        Call oActionStack.PushAction(oAction, oSaveClone)
                    Else
                        ' no undo support -> no need for a backup copy
                        oSaveClone.TearDown()
                        ' With undo switched off, the clone is not needed once the action has
                        ' succeeded.
                        oSaveClone = Nothing
                    End If


                    ' Update empties m_dictChanges at its end, so this normally runs once. It
                    ' redraws the views from everything the action submitted, including changes to
                    ' objects other than oObject.
                    Do While m_dictChanges.Count > 0
                        ' Modify may have submitted changes to other objects even though it
                        ' returned RV_TRUE (e.g. saving the current design under a new name
                        ' submits, WW3DView needs an update to attach the design to the project.
                        Update()
                    Loop


                ' RV_TRUE_NO_DATA_CHANGE: no undo entry is pushed and the clone is discarded, but
                ' any changes that were submitted anyway are still sent to the views below.
                Case enumReturnValue.RV_TRUE_NO_DATA_CHANGE

                    If m_dictChanges.Count = 0 Then
                        sError = "JD 12.6.02 : Modify returned RV_TRUE, but no data changes?!"
                        gDebugStop(sError)
                    End If

                    ' no changes? Then undo the backup copy
                    oSaveClone.TearDown()
                    oSaveClone = Nothing



                    ' Should not happen
                    Do While m_dictChanges.Count > 0
                        Update()
                    Loop

                ' RV_FALSE: the action did not complete.
                Case enumReturnValue.RV_FALSE

                    ' Save and save-as to E5 leave here whether or not changes are pending. When
                    ' undo is on they clear both history stacks, so an earlier state cannot be
                    ' brought back over a saved one.
                    If oAction.eAction = enumAction.A_SAVE_TO_E5 Or oAction.eAction = enumAction.A_SAVEAS_TO_E5 Then

                        If oGlobalSettings.bUndo Then
                            oActionStack.ClearRedoStack()
                            oActionStack.ClearUndoStack()
                        End If

                        GoTo lExit

                    End If

                    ' Still Changes ???
                    If m_dictChanges.Count > 0 Then
                        ' Example: an action submits two objects and then returns RV_FALSE. Count
                        ' is 2, so the result becomes RV_UNDO and the RV_UNDO branch restores the
                        ' clone. With Count 0 nothing changed and the branch just falls through to
                        ' lExit.
                        eReturnValue = enumReturnValue.RV_UNDO
                        GoTo lTryAgain
                    End If

                ' RV_UNDO: the global data is replaced by the clone taken before the action.
                Case enumReturnValue.RV_UNDO

                    ' Restore old State
                    oCDAta.TearDown()
                    oCDAta = Nothing
                    oCDAta = oSaveClone

                    If IsSomething(oCV_WPList.oWorkplace) Then
                        ' The workplace a view held belongs to the discarded data, so the object
                        ' with the same sOID is looked up in the restored data and set again.
                        oCV_WPList.SetWorkplace(CType(oCDAta.GetObjFromOID(oCV_WPList.oWorkplace.sOID), CD_Workplace), -1, enumView.V_NOTHING)
                    End If

                    If IsSomething(oCV_Walkway2D.oWorkplace) Then
                        ' Same re-pointing for the 2D walkway view, which takes one argument
                        ' fewer.
                        oCV_Walkway2D.SetWorkplace(CType(oCDAta.GetObjFromOID(oCV_Walkway2D.oWorkplace.sOID), CD_Workplace), -1)
                    End If

                    ' Submitting the whole data object with H_UPDATE makes every visible view
                    ' redraw from the restored state, which keeps its changed flag.
                    Dim bDirty As Boolean = oCDAta.IsDirty()
                    ' Submitting the whole data object sets the changed flag to True, which is why
                    ' bDirty was read first.
                    Call oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

                    Update()
                    ' Written back after Update, so the rollback itself does not change whether
                    ' the data counts as modified.
                    oCDAta.SetDirty(bDirty)

            End Select

' Reached from every branch, and directly by GoTo from the E5 save case.
lExit:

            ' Normal path only; the exception handler below does not switch the hourglass off.
            oCApp.SetHourglass(False)

            ' ---------------------------------------------------------------------------------------------------------------'
            ' Sicherheitschleife, debugger Stop wenn m_dictChanges.count > 0 wird

            If m_dictChanges.Count > 0 Then
                sError = ""
                ' Reached only if some branch left changes that no Update consumed.
                gDebugStop(sError)
            End If
            ' ---------------------------------------------------------------------------------------------------------------'

            ' --- Trap unhandled errors -------------------------------------------------------------------------------
        Catch ex As System.Exception
            ' On any exception the data is rolled back to the clone when one exists. This is
            ' shorter than RV_UNDO: the workplace views are not re-pointed and the changed flag is
            ' left as Submit sets it.
            gReportErrorEx(ex, False, 16)

            ' Restore old State
            If IsSomething(oSaveClone) Then

                oCDAta.TearDown()
                oCDAta = Nothing
                oCDAta = oSaveClone

                ' A full H_UPDATE submit of the restored data makes the following Update redraw
                ' every visible view from it.
                Call oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

                Update()

            End If

        End Try

        ' Runs after both the normal and the exception path.
        oCApp.frmmain.BringToFront()
    End Sub

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Public Sub Update(Optional ByVal bUpdateNow As Boolean = True)
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        Dim dctSubmit As CV_DataObjectDict
        ' Remembered so the same child window can be activated again once every view has redrawn.
        Dim frmSaveActive As System.Windows.Forms.Form


        ' Remember active child window.
        frmSaveActive = oCApp.frmmain.ActiveMdiChild
        ' The hourglass is set again before each view in turn; only the call after the dictionary
        ' has been cleared switches it off.
        oCApp.SetHourglass(True)

        ' Update synchronized views first

        If (oCV_ProcList.Visible And bUpdateNow) Then
            oCV_ProcList.UpdateView()
        End If

        oCApp.SetHourglass(True)

        If oCV_WPList.Visible = True Then
            ' The workplace list redraws as a whole, without the change dictionary.
            oCV_WPList.UpdateView()
        End If

        oCApp.SetHourglass(True)

        'If oCV_...(= things that cant be updated all the time) is visible
        If oCV_ProcGraph.Visible Then
            ' Views that take a dictionary each get a separate result of m_dictChanges.Clone. The
            ' shared dictionary is cleared only after every view has run, so later views still see
            ' all the changes.
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            oCV_ProcGraph.UpdateView(dctSubmit)

        End If

        oCApp.SetHourglass(True)

        If oCV_Balancing.Visible Then
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            ' Same pattern for the balancing view; the walkway 2D, bar graph and resource bar
            ' graph views below also receive their own clones.
            oCV_Balancing.UpdateView(dctSubmit)
        End If

        oCApp.SetHourglass(True)

        If oCV_Statistics.Visible Then
            ' Statistics, walkway list and resource list redraw without the dictionary.
            oCV_Statistics.UpdateView()
        End If

        oCApp.SetHourglass(True)

        If oCV_WalkwayList.Visible Then
            oCV_WalkwayList.UpdateView()
        End If

        oCApp.SetHourglass(True)

        If oCV_Walkway2D.Visible Then
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            oCV_Walkway2D.UpdateView(dctSubmit)
        End If

        oCApp.SetHourglass(True)


        If oCV_BarGraph.Visible Then
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            oCV_BarGraph.UpdateView(dctSubmit)
        End If

        oCApp.SetHourglass(True)


        If oCV_ResourceBarGraph.Visible Then
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            oCV_ResourceBarGraph.UpdateView(dctSubmit)
        End If

        oCApp.SetHourglass(True)

        If oCV_RessourceList.Visible Then
            oCV_RessourceList.UpdateView()
        End If

        oCApp.SetHourglass(True)


        If (oCV_ListBalancing.Visible And bUpdateNow) Then
            oCV_ListBalancing.UpdateView()
        End If

        oCApp.SetHourglass(True)

        If (oCV_WorkplaceToolList.Visible And bUpdateNow) Then
            ' The tool list is passed an empty string as given.
            oCV_WorkplaceToolList.UpdateView("")
        End If

        ' The active product-variant label is refreshed on every Update, whichever views are
        ' visible.
        oCApp.frmmain.UpdateActiveProductVariantLabel()
        oCApp.SetHourglass(True)

        dctSubmit = Nothing

        ' Submit-Dictionary empty for next Call
        m_dictChanges.RemoveAll()

        ' Switched off only after the dictionary has been emptied, so changes submitted while
        ' views redraw are cleared along with the rest.
        oCApp.SetHourglass(False)

        If Not (frmSaveActive Is Nothing) Then
            ' Activates the child that was active on entry, or does nothing when no child window
            ' was open.
            frmSaveActive.Activate()
        End If

    End Sub

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    Public Sub UpdateBalancing2DView()
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        Dim dctSubmit As CV_DataObjectDict

        ' Sends a clone of the pending changes to the balancing view only and leaves m_dictChanges
        ' as it is, so the next Update delivers the same changes to all views again.
        If oCV_Balancing.Visible Then
            dctSubmit = CType(m_dictChanges.Clone, CV_DataObjectDict)
            oCV_Balancing.UpdateView(dctSubmit)
        End If

    End Sub

    ' -----------------------------------------------------------------------------------------------------------------------------------------'
    ' HINWEIS 23:
    Public Sub UpdateMenu(ByVal sMenu As String)
        ' -----------------------------------------------------------------------------------------------------------------------------------------'
        'Menue für geladenes Datenobjekt anzeigen


        ' ---------------------------------------------------------------------------------------------------------------'
        lUpdateMenu_GeneralItems()
        ' The general and save items are set first for every menu name. The general step disables
        ' copy (mnuB_Kopieren), and the view cases below enable it again only for the views that
        ' support it.
        lUpdateMenu_SaveItems()

        ' ---------------------------------------------------------------------------------------------------------------'
        With oCApp.frmmain

            ' The first Select sets menu items per view. An unknown name shows a message box here
            ' and another one in the second Select below.
            Select Case sMenu

                ' Load, new and save need no view-specific menu items.
                Case "NACH_LADEN", "NEU"

                Case "NACH_SPEICHERN"

                Case "ALB"
                    ' The balancing view (ALB) enables copy, the ALB edit menu and the ALB view
                    ' menu, and refreshes the variant label.
                    .mnuB_Kopieren.Enabled = True

                    ' ---------------------------------------------------------------------------------------------------------------'
                    ' Edit-Menu
                    .mnuALB.Enabled = True
                    ' --------------------------------------------------------------------------------------------------------------------
                    ' View-Menu
                    .mnuALBAnsicht.Enabled = True

                    .UpdateActiveProductVariantLabel()


                Case "Statistik"

                Case "WalkwayList"
                    .mnuB_Kopieren.Enabled = True

                Case "VRG"
                    .mnuB_Kopieren.Enabled = True

                Case "WW2D"
                    ' ----------------------------------------------------------------------------------------------------------------------
                    ' Menuepunkt Kopieren freischalten
                    .mnuB_Kopieren.Enabled = True
                    ' ----------------------------------------------------------------------------------------------------------------------
                Case "Prozessliste"

                Case "LISTALB"

                Case "Toolsview"

                Case "BARGRAPH"
                    .mnuB_Kopieren.Enabled = True
                Case "RESOURCEBARGRAPH"
                    .mnuB_Kopieren.Enabled = True
                Case Else

                    ' Any name not listed above ends up here.
                    MsgBox("Nicht existierender Fall in UpdateMenu")

            End Select

        End With


        ' -------------------------------------------------------------------------------------------------------'
        If Not sMenu = "NACH_SPEICHERN" Then
            ' Arbeitsstation suchen

            oCApp.frmmain.mnuKnoten_suchen.Enabled = True

            ' Skipped after a save (NACH_SPEICHERN), so the toolbar keeps what the shown view had
            ' set. For every other name all toolbar controls are hidden next, and the second
            ' Select shows again only those its view needs.
            oCApp.frmmain.mnuSep3.Visible = True
            oCApp.frmmain.mnuKnoten_suchen.Visible = True

            ' Disable all Toolbar Controls on the toolbar before they are setvisible = true
            ' It is still necessary to enable the controls when needed, (but is safer)
            lUpdateMenu_HideToolbarControls()
        End If


        ' ---------------------------------------------------------------------------------------------------------------'
        ' ToolBar DropDown Boxen initialisieren
        With oCApp.frmmain

            ' The second Select turns on the toolbar controls each view needs after the hide step
            ' above.
            Select Case sMenu

                Case "NACH_LADEN", "NEU", "NACH_SPEICHERN"

                    ' After load, new or save only the display-value combo is shown.
                    .cmbDisplayValue.Visible = True


                Case "ALB"

                    .mnuKnoten_suchen.Enabled = True
                    ' The balancing view shows the search, width, display-value and zoom controls
                    ' and hides the bar-chart zoom.
                    .cmdKnoten_suchen.Visible = True

                    .cmdAVOBreite.Visible = True

                    .cmbDisplayValue.Visible = True

                    .cmbzoom.Visible = True
                    .cmbzoomBarChart.Visible = False


                    .cmdKnoten_suchen.Visible = True

                    ' The process-color button is shown only when the working-height feature is
                    ' set.
                    If oFeature.IsFeatureSet(enumFeature.F_WORKING_HEIGHT) = True Then
                        .cmdProcessColor.Visible = True
                    End If


                    ' Only visible if more than one productvariant exists
                    If oCDAta.colProductVariant.Count > 1 Then
                        ' Mode button, model combo and active-variant label are shown together,
                        ' and only with more than one product variant. With exactly one variant
                        ' all three stay hidden.
                        .cmdMode.Visible = True
                        .cmbModel.Visible = True
                        .lblActivePV.Visible = True
                    Else
                        .cmdMode.Visible = False
                        .cmbModel.Visible = False
                        .lblActivePV.Visible = False
                    End If

                Case "VRG"
                    .cmdKnoten_suchen.Visible = True
                    .cmdAnsicht.Visible = True

                    If oFeature.IsFeatureSet(enumFeature.F_WORKING_HEIGHT) = True Then
                        .cmdProcessColor.Visible = True
                    End If

                    ' ----------------------------------------------------------------------------------------------------------------------'
                    ' cmbModel sichtbar wenn aktuelle Datei Mehr als eine Prozessvariante enthält
                    If oCDAta.colProductVariant.Count > 1 Then
                        ' The process graph (VRG) applies the same variant count rule, but only to
                        ' the model combo.
                        .cmbModel.Visible = True
                    Else
                        .cmbModel.Visible = False
                    End If

                Case "WW2D"
                    .cmbzoomBarChart.Visible = False
                    .cmbzoom.Visible = True
                    .mnuB_Kopieren.Enabled = True

                Case "Prozessliste"
                    .cmdKnoten_suchen.Visible = True

                    .mnuB_Kopieren.Enabled = True

                Case "Statistik"

                Case "WalkwayList"
                    .mnuB_Kopieren.Enabled = True

                Case "LISTALB"
                    .mnuKnoten_suchen.Enabled = True
                    .cmdKnoten_suchen.Visible = True
                    .mnuB_Kopieren.Enabled = True

                Case "BARGRAPH"
                    .mnuKnoten_suchen.Enabled = True
                    .cmdKnoten_suchen.Visible = True
                    ' Each chart view shows only its own zoom combo; the other zoom controls stay
                    ' hidden from the hide step.
                    .cmbzoomBarChart.Visible = True
                Case "RESOURCEBARGRAPH"
                    .mnuKnoten_suchen.Enabled = True
                    .cmdKnoten_suchen.Visible = True
                    .cmbzoomResourceBarChart.Visible = True

                Case "Toolsview"
                    .mnuKnoten_suchen.Enabled = True
                    .cmdKnoten_suchen.Visible = True
                    .mnuB_Kopieren.Enabled = True

                Case Else

                    MsgBox("Nicht existierender Fall in UpdateMenu")

            End Select
        End With

    End Sub

    ' ------------------------------------------------------------------------------------------------------------------------'
    Private Sub lUpdateMenu_GeneralItems()
        ' ------------------------------------------------------------------------------------------------------------------------'


        Dim frmmain As frmMDIMain = oCApp.frmmain

        ' ---------------------------------------------------------------------------------------------------------------
        ' FLOW ONLY :
        With oCApp.frmmain
            ' The E5 update button follows the feature flag directly on each call.
            If oFeature.IsFeatureSet(enumFeature.F_UPDATE_PROCESSES_FROM_E5) Then
                frmmain.cmdUpdateFromE5.Visible = True
            Else
                frmmain.cmdUpdateFromE5.Visible = False
            End If

        End With

        ' Menu Datei, Kopieren, etc schalten
        With frmmain
            ' ---------------------------------------------------------------------------------------------------------------'
            ' File-Menu
            .mnuDatei.Enabled = True
            ' File menu items reset on every UpdateMenu call.
            .trenn1.Visible = False

            ' The product-variant items are only ever switched on here. When F_MODELMIX is off,
            ' their state is left as it was.
            If oFeature.IsFeatureSet(enumFeature.F_MODELMIX) Then
                .mnuProductVariants.Visible = True
                .mnuProductVariants.Enabled = True
                .mnuALBSep3.Visible = True
            End If

            .mnuBeenden.Enabled = True

            ' ---------------------------------------------------------------------------------------------------------------'
            ' Edit-Menu

            .mnuB_Kopieren.Enabled = False
            .mnuALB.Enabled = True


            ' --------------------------------------------------------------------------------------------------------------------
            ' View-Menu
            .mnuAnsicht.Enabled = True


            ' Both walkway items follow the walkway-view feature flag.
            .mnuAnsLauf.Visible = oFeature.IsFeatureSet(enumFeature.F_WALKWAY_VIEW)
            .mnuExtrasOptionenLaufwege.Visible = oFeature.IsFeatureSet(enumFeature.F_WALKWAY_VIEW)

        End With

        With frmmain

            ' The PMS check toggles the resource bar chart menu and the worker-machine assignment
            ' item together.
            If oFeature.IsPMS Then
                .mnuAnsResourceBarChart.Visible = True
                frmmain.tsmiWorkerMachineAssignment.Visible = True

            Else
                .mnuAnsResourceBarChart.Visible = False
                frmmain.tsmiWorkerMachineAssignment.Visible = False
            End If

            ' Add new feature for working height
            If oFeature.IsFeatureSet(enumFeature.F_WORKING_HEIGHT) Then
                ' Process-color menu item shown only with the working-height feature.
                .mnuALBProcColor.Visible = True
            Else
                .mnuALBProcColor.Visible = False
            End If


            If oFeature.IsFeatureSet(enumFeature.F_WORKPLACE_VIEW) Then
                ' Workplace list menu item shown only with the workplace-view feature.
                .mnuAnsWPList.Visible = True
            Else
                .mnuAnsWPList.Visible = False
            End If

            '----------------------------------------------------------------------------------------------------------------------
            ' Menü Extras
            ' Konsistenzcheck
            If oFeature.IsFeatureSet(enumFeature.F_CONSISTENCY_CHECK) Then
                ' When the feature is set only Enabled is written, and when it is not only
                ' Visible, so the two properties are driven by separate branches.
                .mnuExtrasConsistencyCheck.Enabled = True
            Else
                .mnuExtrasConsistencyCheck.Visible = False
            End If

            If oFeature.IsFeatureSet(enumFeature.F_BODY_DIRECTION) Then
                .mnuBodyDirection.Visible = True
            Else
                .mnuBodyDirection.Visible = False
            End If

        End With ' oCApp.frmmain
        '----------------------------------------------------------------------------------------------------------------------

        ' wpToolList anhand GlobalSettings freischalten
        If oGlobalSettings.bMergeToolsAutomatically Then
            ' Same rule as in ApplyChangesFromGlobalSettings, which also unchecks the item and
            ' closes the tool list window.
            oCApp.frmmain.mnuWpToolList.Enabled = True
        Else
            oCApp.frmmain.mnuWpToolList.Enabled = False
        End If

        frmmain = Nothing

    End Sub

    ''' <summary>
    ''' The save button is always made visible here; only its enabled state varies.
    ''' </summary>
    Private Sub lUpdateMenu_SaveItems()
        With oCApp.frmmain

            .cmdSpeichern.Visible = True

            ' Save is possible
            If oCDataMan.SaveIsPossible Then
                ' menuitem is enabled only, if no criteria changed
                If oCDAta.IsProjectFilterSettingsNotChanged(True) Then
                    ' Save is allowed only while the project filter settings are unchanged.
                    .mnuProjekt_speichern.Enabled = True
                    .cmdSpeichern.Enabled = True
                Else
                    ' disable save buttons if the filter criterias have changed since last selection of project
                    .mnuProjekt_speichern.Enabled = False
                    .cmdSpeichern.Enabled = False
                End If

                ' Save-as stays enabled even when changed filter criteria have disabled plain
                ' save.
                .mnuProjekt_speichern_unter.Enabled = True

            Else
                .cmdSpeichern.Enabled = False
                .mnuProjekt_speichern.Enabled = False
                .mnuProjekt_speichern_unter.Enabled = False

            End If ' oCDataMan.SaveIsPossible

        End With ' oCApp.frmmain
    End Sub

    ' This method disables (hides) all Toolbarcontrols
    ' These control will be reinserted into the toolbar if they are needed.
    Private Sub lUpdateMenu_HideToolbarControls()

        ' Hides every toolbar control that the second Select in UpdateMenu can show again, plus
        ' the print button, which that Select never shows.
        With oCApp.frmmain
            .cmdDrucken.Visible = False
            .cmdKnoten_suchen.Visible = False
            .cmdAVOBreite.Visible = False
            .cmdMode.Visible = False
            .cmbModel.Visible = False
            .cmdProcessColor.Visible = False

            .cmbDisplayValue.Visible = False
            .cmdAnsicht.Visible = False
            .cmbzoom.Visible = False
            .cmbzoomBarChart.Visible = False
            .cmbzoomResourceBarChart.Visible = False
        End With

    End Sub


    ' Disables/enables options and sets values after GlobalSettings have been changed.
    Public Sub ApplyChangesFromGlobalSettings()

        ' Called after the global settings change, so the tool list menu item and window match the
        ' new settings without a full UpdateMenu.
        With oCApp.frmmain

            ' syncronise mnuWorkplaceToolList to the current Global-Settings
            ' - update if window is open
            '---------------------------------
            If oGlobalSettings.bMergeToolsAutomatically Then
                .mnuWpToolList.Enabled = True
            Else
                ' Switching the merge setting off also unchecks the menu item and closes the tool
                ' list window if it is open.
                .mnuWpToolList.Enabled = False
                .mnuWpToolList.Checked = False

                If oCV_WorkplaceToolList.Visible Then
                    oCV_WorkplaceToolList.oForm.Close()
                End If
            End If

        End With ' oCApp.frmmain

    End Sub


    ''' <summary>
    ''' Counts every open form that has an MDI parent, skipping the main MDI form itself. The result
    ''' is 0 when no child is open, because the function's return value starts at 0.
    ''' </summary>
    Public Function GetNumberOfOpenChildViews() As Short

        Dim aForms As System.Windows.Forms.Form

        ' Durchlauf durch alle Forms der Anwendung

        For Each aForms In System.Windows.Forms.Application.OpenForms


            'doesnt count mdiparent
            If TypeOf aForms Is frmMDIMain Then
            Else
                ' Vergleich auf Child-Window
                If aForms.MdiParent Is Nothing Then
                    'nop
                Else
                    ' Example: the main form plus two child views and one free-floating dialog
                    ' gives 2, since the dialog has no MdiParent.
                    GetNumberOfOpenChildViews = GetNumberOfOpenChildViews + 1

                End If ' aForms.MdiParent Is Nothing

            End If ' TypeOf aForms Is frmMDIMain

        Next aForms

    End Function

    ' ------------------------------------------------------------------------------------------------------------------------'
    ' newly added
    Friend Sub SetSelectedObject(ByRef oScreenObject As CV_ScreenObject, ByRef eCallingView As enumView)
        ' ------------------------------------------------------------------------------------------------------------------------'

        ' Synchronisieren Sie alle Views untereinander, bis auf die View die den
        ' Doppelklick ausgelöst hat.

        Select Case eCallingView

            ' V_NOTHING means the call did not come from a view. Only the view whose form is the
            ' active MDI child is updated; with no child, or a child of another type, no view is
            ' touched, but the object is still stored below.
            Case enumView.V_NOTHING
                'if a view form is active, then the call comes from the button flow in this form
                If TypeOf oCApp.frmmain.ActiveMdiChild Is frmProcessGraph Then
                    oCV_ProcGraph.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmBalancing2D Then
                    oCV_Balancing.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmProcessList Then
                    oCV_ProcList.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmWorkplaceList Then
                    oCV_WPList.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmBalancingList Then
                    oCV_ListBalancing.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmBarGraph Then
                    oCV_BarGraph.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmResourceBarGraph Then
                    oCV_ResourceBarGraph.SetSelectedNode(oScreenObject)
                ElseIf TypeOf oCApp.frmmain.ActiveMdiChild Is frmRessourceList Then
                    oCV_RessourceList.SetSelectedNode(oScreenObject)
                Else
                    'Do Nothing
                End If
            ' Every visible view except the calling one receives the selection. Example: with
            ' V_ALB calling and the process graph and balancing views visible, only the process
            ' graph is updated.
            Case Else

                If eCallingView <> enumView.V_VRG And oCV_ProcGraph.Visible Then
                    oCV_ProcGraph.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_ALB And oCV_Balancing.Visible Then
                    oCV_Balancing.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_PROCESSLIST And oCV_ProcList.Visible Then
                    oCV_ProcList.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_WORKPLACE And oCV_WPList.Visible Then
                    oCV_WPList.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_BALANCINGLIST And oCV_ListBalancing.Visible Then
                    oCV_ListBalancing.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_BARGRAPH And oCV_BarGraph.Visible Then
                    oCV_BarGraph.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_RESOURCEBARGRAPH And oCV_ResourceBarGraph.Visible Then
                    oCV_ResourceBarGraph.SetSelectedNode(oScreenObject)
                End If

                If eCallingView <> enumView.V_RES_LIST And oCV_RessourceList.Visible Then
                    oCV_RessourceList.SetSelectedNode(oScreenObject)
                End If

        End Select

        m_uScreenObject = Nothing
        ' Stored after all views have been updated, whichever branch ran.
        m_uScreenObject = oScreenObject
    End Sub

    ''' <summary>
    ''' Returns the object stored by the last SetSelectedObject, or Nothing before any selection.
    ''' </summary>
    Friend Function GetSelectedObject() As CV_ScreenObject
        Return m_uScreenObject
    End Function
    ' ------------------------------------------------------------------------------------------------------------------------'

    ' newly added
    Public Sub UpdateViews()
        ' ----------------------------------------------------------------------------------------------'
        Update()
    End Sub

    ''' <summary>
    ''' Both views toggle their display, and the button text then follows the balancing view's
    ''' resulting mode.
    ''' </summary>
    Public Sub SwitchProcessHeightDisplay()

        oCApp.SetHourglass(True)

        oCV_Balancing.SwitchProcessHeightDisplay()
        oCV_ProcGraph.SwitchProcessHeightDisplay()


        ' Any mode other than these two leaves the button text unchanged.
        Select Case oCV_Balancing.eProcessModeALBZeit

            Case enumProcessMode.PM_WORKAREA

                oCApp.frmmain.cmdProcessColor.Text = TT("Work area")


            Case enumProcessMode.PM_HEIGHT

                oCApp.frmmain.cmdProcessColor.Text = TT("Work height")

        End Select

        oCApp.SetHourglass(False)

    End Sub

    ''' <summary>
    ''' The setter replaces the whole collection; the stored reference is returned as it is.
    ''' </summary>
    Friend Property collMovedProcesses() As CD_ProcessColl
        Get
            collMovedProcesses = m_colMovedProcesses
        End Get
        Set(ByVal value As CD_ProcessColl)
            m_colMovedProcesses = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as collMovedProcesses, for the container collection.
    ''' </summary>
    Friend Property collMovedContainers() As CD_MaterialRelationColl
        Get
            collMovedContainers = m_colMovedContainers
        End Get

        Set(ByVal value As CD_MaterialRelationColl)
            m_colMovedContainers = value
        End Set
    End Property

    Public Sub RemoveAllContainerScreenObjects()
        ' Delegates to the balancing view, the only view this class clears container objects from.
        oCV_Balancing.lRemoveAll()
    End Sub

    ''' <summary>
    ''' Rebuilds the model combo as a fixed "0" entry followed by one entry per product variant OID.
    ''' Example: with three variants the combo holds four items, "0" at index 0.
    ''' </summary>
    Public Sub UpdatePVComboBox()
        Dim i As Long
        Dim oPV As CD_ProductVariant

        ' Removes items from the last index down to 0, for example indices 2, 1, 0 when the combo
        ' holds three.
        For i = oCApp.frmmain.cmbModel.Items.Count To 1 Step -1
            oCApp.frmmain.cmbModel.Items.RemoveAt(i - 1)
        Next i

        ' Index 0 is selected when no model-mode variant is set or its OID is not in the
        ' collection.
        oCApp.frmmain.cmbModel.Items.Add("0")

        For Each oPV In oCDAta.colProductVariant
            oCApp.frmmain.cmbModel.Items.Add(oPV.sOID)
        Next

        If Not oCDAta.sPVModelModeOID Is Nothing Then
            If oCDAta.colProductVariant.IsItem(oCDAta.sPVModelModeOID) Then
                ' The variant's GetSequence value is used directly as the index. It selects that
                ' variant's entry only while sequence numbers match list positions after the
                ' leading "0".
                oCApp.frmmain.cmbModel.SelectedIndex = oCDAta.colProductVariant.Item(oCDAta.sPVModelModeOID).GetSequence()
            Else
                oCApp.frmmain.cmbModel.SelectedIndex = 0
            End If
        Else
            oCApp.frmmain.cmbModel.SelectedIndex = 0
        End If

    End Sub

    'UnBalance all processes
    Public Sub UnbalanceAllProcesses()
        ' Delegates to the global data.
        oCDAta.UnbalanceAllProcesses()
    End Sub


    ''' <summary>
    ''' Stores and returns the process without further checks; Nothing means none is set.
    ''' </summary>
    Friend Property ManuallyMovedProcess() As CD_Process
        Get
            ManuallyMovedProcess = m_MovedProcess
        End Get
        Set(ByVal value As CD_Process)
            m_MovedProcess = value
        End Set
    End Property
End Class
