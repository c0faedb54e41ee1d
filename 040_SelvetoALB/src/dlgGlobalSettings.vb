' Edits the global balancing settings: LoadData fills the check boxes, combo boxes and node size
' text boxes from oGlobalSettings, the process graph view, the balancing view and the project
' settings, and SaveData writes them back. Change handlers set m_bUserDataChanged, and node and
' AVO changes also set m_bProcessGraphDirty. SaveData uses these flags to decide whether to
' rebuild the process graph and to mark user data for saving, and cmdOk_Click uses the first one
' to show a restart notice. The OK and Cancel buttons only set Tag to "OK" or "CANCEL" and hide
' the form, and neither calls SaveData. When the container rotation option flips,
' RotateAllPartBins swaps the footprint of every visible part bin, asks through
' ReportPBsExceedingLengthAfterRotate when a side overflows, and then re-merges and repositions
' the containers.
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class dlgGlobalSettings
    Inherits System.Windows.Forms.Form


    ' Daten wurden geändert
    Private m_bProcessGraphDirty As Boolean
    ''' <summary>
    ''' The second trigger, next to m_bProcessGraphDirty, that makes SaveData rewrite the node text
    ''' flags and node size. Only chk8BitColors_Click sets it.
    ''' </summary>
    Private m_bViewsDirty As Boolean
    ''' <summary>
    ''' While True, every change handler that tests it skips the dirty flags, so filling the
    ''' controls from stored values is not counted as a user edit.
    ''' </summary>
    Private IsInitializing As Boolean
    'Flag für Benutzerdaten            
    Private m_bUserDataChanged As Boolean

    ' Dialog mit Daten initialisieren
    Public Sub LoadData()
        ' Each Initialize step fills one group of controls from stored values. ResetSettings calls
        ' LoadData again after oConfig.SettingsReset so the form shows the reset values.
        InitializeCheckboxes()
        InitializeVorrangGraphItems()
        InitializeScaling2D()
        InitializeTSAModus()
        InitializeMisc()
        InitializePartLoadModul()
        TW(Me, ToolTip1)
    End Sub

    ''' <summary>
    ''' Seeds m_bUserDataChanged from the project's bSaveUserData flag, so a project that already
    ''' saves user data keeps that flag on save and also gets the restart notice on OK. It also
    ''' hides controls for features that are not set and sets the help text and tooltips.
    ''' </summary>
    Private Sub InitializeMisc()
        Dim sTxt As String

        If (oCDAta.oCSettings.oBalancing.bSaveUserData = True) Then
            'User information should be saved        
            m_bUserDataChanged = True
        Else
            'User information should not be saved           
            m_bUserDataChanged = False
        End If

        ' Indicates whether Data has to be updated
        m_bProcessGraphDirty = False


        ' Hidden controls are still filled in InitializeCheckboxes and read back in SaveData, so
        ' their stored values pass through a save unchanged.
        If (oFeature.IsFeatureSet(enumFeature.F_SHELVES) = False) Then
            chkAutomaticShelfHandling.Visible = False
        End If
        ' gFPrint fills the numbered placeholders with the following arguments, which are all line
        ' breaks, so each rule a) to d) starts on its own line.
        Text1.Text = gFPrint(TT("a) when balancing manually empty stations are deleted automatically %1b) when creating multi-cycles buffer-stations are inserted automatically%3c) when balancing automatically empty stations at the end are deleted automatically.%4d) when balancing automatically all station heights will be set to undefined.%5"), vbCrLf, vbCrLf, vbCrLf, vbCrLf, vbCrLf)

        If (oFeature.IsFeatureSet(enumFeature.F_LOAD_PARTS_BY_INSTANCE_MODEL) = False) Then
            chkLoadPartsPerInstanceModel.Visible = False
        End If
        ' The part load combo is always shown and enabled here, but SaveData only reads it back
        ' when oFeature.IsDC is set.
        cmbPartLoadMode.Visible = True
        cmbPartLoadMode.Enabled = True
        Label4.Visible = True

        ' ShowAlways lets the tooltip appear even when the form is not the active window. The same
        ' text goes on the TSA combo and on its label.
        ToolTip1.ShowAlways = True
        sTxt = TT("TSA save mode is only changeable via DPE ALB options")
        ToolTip1.SetToolTip(cmbTSAMode, sTxt)
        ToolTip1.SetToolTip(Label3, sTxt)
    End Sub

    ''' <summary>
    ''' Maps each Boolean in oGlobalSettings to Checked or Unchecked. The radio pair optShowPartsbin
    ''' gets index 1 checked when bShowPartsName is True and index 0 otherwise, and SaveData reads
    ''' back index 1 alone.
    ''' </summary>
    Private Sub InitializeCheckboxes()
        chkLoadPartsPerInstanceModel.CheckState = IIf(oGlobalSettings.bLoadPartsPerInstanceModel, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkSAAttribut.CheckState = IIf(oGlobalSettings.bIndicateSAAttribut, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)


        ' In PMS mode chkUnbelegte is disabled but still shows the stored value. The shelf box is
        ' still loaded at the end of this method.
        If (oFeature.IsPMS = True) Then
            chkUnbelegte.CheckState = IIf(oGlobalSettings.bDeleteEmptyStationsValue, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            chkUnbelegte.Enabled = False
        Else
            chkUnbelegte.CheckState = IIf(oGlobalSettings.bDeleteEmptyStationsValue, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            chkAutomaticShelfHandling.CheckState = IIf(oGlobalSettings.bAutomaticShelfHandling, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        End If

        chkEnableUndo.CheckState = IIf(oGlobalSettings.bUndo, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkLockProcesses.CheckState = IIf(oGlobalSettings.bLockProcesses, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        ChkheightMan.CheckState = IIf(oGlobalSettings.bAutomaticHeightHandling, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chk8BitColorMode.CheckState = IIf(oGlobalSettings.b256ColorMode, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkShowRestrictionViolation.CheckState = IIf(oGlobalSettings.bShowRestrictionViolationDlg, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkShowConsistencyCheckDlg.CheckState = IIf(oGlobalSettings.bShowConsistencyCheckDlg, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        optShowPartsbin.Item(0).Checked = Not oGlobalSettings.bShowPartsName
        optShowPartsbin.Item(1).Checked = oGlobalSettings.bShowPartsName
        chkShowMovingIdenticalProcess.Visible = True
        chkShowMovingIdenticalProcess.CheckState = IIf(oGlobalSettings.bMoveIdenticalProcess, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkMergeToolsAutomatically.CheckState = IIf(oGlobalSettings.bMergeToolsAutomatically, CheckState.Checked, CheckState.Unchecked)
        chkRotateContainer.CheckState = IIf(oGlobalSettings.bRotateContainers, CheckState.Checked, CheckState.Unchecked)
        chkAutomaticShelfHandling.CheckState = IIf(oGlobalSettings.bAutomaticShelfHandling, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

    End Sub

    ''' <summary>
    ''' The item order must match the Select Case in SaveData: index 0 is SB_NONE, 1 is
    ''' SB_WORKPLACES_ONLY and 2 is SB_BALANCING2D_WHOLEVIEW. Any other stored mode leaves
    ''' SelectedIndex at -1 after Clear, and SaveData then keeps the mode unchanged.
    ''' </summary>
    Private Sub InitializeScaling2D()
        cmbScaleBalancing.Items.Clear()
        cmbScaleBalancing.Items.Add(TT("Not scaled"))
        cmbScaleBalancing.Items.Add(TT("Only Workplace Width"))
        cmbScaleBalancing.Items.Add(TT("All"))
        Select Case oCV_Balancing.eBalancing2DScaleMode
            Case enumBalancing2DScaleModes.SB_NONE
                cmbScaleBalancing.SelectedIndex = 0
            Case enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
                cmbScaleBalancing.SelectedIndex = 1
            Case enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW
                cmbScaleBalancing.SelectedIndex = 2
        End Select
    End Sub

    ''' <summary>
    ''' Index 0, 1 and 2 stand for always save, ask and do not save. SaveData does not read this
    ''' combo back, so the selection only shows the stored eTsaOption.
    ''' </summary>
    Private Sub InitializeTSAModus()
        cmbTSAMode.Items.Clear()
        cmbTSAMode.Items.Add(TT("Always save TSAs"))
        cmbTSAMode.Items.Add(TT("Ask for saving TSAs"))
        cmbTSAMode.Items.Add(TT("Don't save TSAs"))
        Select Case oGlobalSettings.eTsaOption
            Case enumTSAOptions.TSA_SaveTSAs
                cmbTSAMode.SelectedIndex = 0
            Case enumTSAOptions.TSA_AskForTSAs
                cmbTSAMode.SelectedIndex = 1
            Case enumTSAOptions.TSA_NoTSA
                cmbTSAMode.SelectedIndex = 2
        End Select
    End Sub
    ''' <summary>
    ''' The order must match SaveData's Select Case on cmbPartLoadMode: 0 is regular, 1 is by parent
    ''' and 2 is use child. A stored option outside these three leaves no item selected.
    ''' </summary>
    Private Sub InitializePartLoadModul()
        cmbPartLoadMode.Items.Clear()
        cmbPartLoadMode.Items.Add(TT("Regular Load of Part & Containers"))
        cmbPartLoadMode.Items.Add(TT("Load of Parts & Containers by Parent"))
        cmbPartLoadMode.Items.Add(TT("Use Part Name & Number from Part Child Object"))
        Select Case oGlobalSettings.ePartLoadOption
            Case enumPartLoadOptions.PART_LOAD_REGULAR
                cmbPartLoadMode.SelectedIndex = 0
            Case enumPartLoadOptions.PART_LOAD_BY_PARENT
                cmbPartLoadMode.SelectedIndex = 1
            Case enumPartLoadOptions.PART_LOAD_USE_CHILD
                cmbPartLoadMode.SelectedIndex = 2
        End Select
    End Sub
    ''' <summary>
    ''' Reads the node size and the text flags from the process graph view rather than from
    ''' oGlobalSettings. The Double sizes are shown as text and later parsed back with CInt in
    ''' SaveData.
    ''' </summary>
    Private Sub InitializeVorrangGraphItems()
        Dim bShowAVOName As Boolean
        Dim bShowAVONummer As Boolean
        Dim dwHoehe As Double
        Dim dwBreite As Double

        ' GetNodeSize fills width first and height second. Init in SaveData takes height before
        ' width, so the argument order differs between the two calls.
        oCV_ProcGraph.GetNodeSize(dwBreite, dwHoehe)

        txtNodeHeigth.Text = dwHoehe
        txtNodeWidth.Text = dwBreite


        oCV_ProcGraph.GetNodeText(bShowAVONummer, bShowAVOName)

        chkShowAVONummer.CheckState = IIf(bShowAVONummer, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkShowAVOName.CheckState = IIf(bShowAVOName, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
    End Sub

    ''' <summary>
    ''' Returns False and keeps the user in the field when the text is not numeric or is above
    ''' 10000; 10000 itself passes. For an oversize value it also drops the last character, so 12345
    ''' becomes 1234. cmdOk_Click stops before hiding the form when this returns False.
    ''' </summary>
    Private Function CheckTxtNodeHeight() As Boolean
        Dim bDoLeave As Boolean
        bDoLeave = True

        If Not IsNumeric(txtNodeHeigth.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            Beep()
            txtNodeHeigth.Focus()
            bDoLeave = False
        Else
            If CDbl(txtNodeHeigth.Text) > 10000 Then
                gMarkiereFalscheEingabe(txtNodeHeigth)
                MsgBox(TT("This value must be smaller than 10000!"), MsgBoxStyle.Critical, TT("Error!"))
                txtNodeHeigth.Text = Microsoft.VisualBasic.Left(txtNodeHeigth.Text, Len(txtNodeHeigth.Text) - 1)
                bDoLeave = False
            End If
        End If

        CheckTxtNodeHeight = bDoLeave
    End Function

    ''' <summary>
    ''' Applies the same checks and the same recovery as CheckTxtNodeHeight to txtNodeWidth.
    ''' </summary>
    Private Function CheckTxtNodeWidth() As Boolean
        Dim bDoLeave As Boolean
        bDoLeave = True

        If Not IsNumeric(txtNodeWidth.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            Beep()
            txtNodeWidth.Focus()
            bDoLeave = False
        Else
            If CDbl(txtNodeWidth.Text) > 10000 Then
                gMarkiereFalscheEingabe(txtNodeWidth)
                MsgBox(TT("This value must be smaller than 10000!"), MsgBoxStyle.Critical, TT("Error!"))
                txtNodeWidth.Text = Microsoft.VisualBasic.Left(txtNodeWidth.Text, Len(txtNodeWidth.Text) - 1)
                bDoLeave = False
            End If
        End If

        CheckTxtNodeWidth = bDoLeave
    End Function

    ' Vorgabewerte laden
    Private Sub ResetSettings()
        ' After the user confirms, it clears m_bUserDataChanged, lets oConfig reset the settings,
        ' reloads every control and renames Cancel to Close. LoadData's InitializeMisc then sets
        ' m_bUserDataChanged again from the project's bSaveUserData. DefaultButton2 makes Cancel
        ' the preselected answer.
        Dim ret As Short
        Dim sMsg As String
        sMsg = gFPrint(TT("Do you really want to reset the settings to the project settings?"))
        ret = MsgBox(sMsg, MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.OkCancel)
        If ret = MsgBoxResult.Ok Then
            Me.m_bUserDataChanged = False
            oConfig.SettingsReset()
            LoadData()
            ' cmdCancel_Click compares its caption with this translated text to tell that a reset
            ' has taken place.
            cmdCancel.Text = TT("Cl&ose")
        End If
    End Sub

    ''' <summary>
    ''' Writes the controls back. Display-affecting options are compared with the old stored value
    ''' before being overwritten, so redraw hints are sent only for real changes. The process graph
    ''' is reinitialised only when a node field changed, and part bins are rotated only when
    ''' bRotateContainers flips.
    ''' </summary>
    Public Sub SaveData()
        Dim vol As CD_MaterialRelation
        Dim oTry As CD_Process
        Dim oTry2 As CD_ProductVariant
        Dim oObject As _CDDataObject
        Dim eHint As enumHint

        oGlobalSettings.bLoadPartsPerInstanceModel = IIf(chkLoadPartsPerInstanceModel.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

        ' The comparison needs the old stored value, so the redraw loop must run before
        ' bIndicateSAAttribut is overwritten below. Only processes for which IsOptionDependent
        ' returns True are submitted for update.
        If oGlobalSettings.bIndicateSAAttribut <> IIf(chkSAAttribut.CheckState = System.Windows.Forms.CheckState.Checked, True, False) Then
            'aktualisieren der Vorranggraphdarstellung 
            For Each oTry2 In oCDAta.colProductVariant
                For Each oTry In oTry2.collProcessGraph
                    If (oTry.IsOptionDependent()) Then
                        'Prozesse die von Optionen abhängen werden neu gezeichnet
                        oObject = oTry
                        eHint = enumHint.H_UPDATE
                        ' The process is passed to Submit through oObject, which is typed
                        ' _CDDataObject, and is assigned back afterwards.
                        Call oCViewController.Submit(oObject, eHint)
                        oTry = oObject
                    End If
                Next oTry
            Next oTry2

            oGlobalSettings.bIndicateSAAttribut = IIf(chkSAAttribut.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        End If

        ' Index 1 checked means part names are shown. On a change, every material relation is
        ' submitted with H_UPDATE before the new flag is stored.
        If (oGlobalSettings.bShowPartsName <> optShowPartsbin.Item(1).Checked) Then
            For Each vol In oCDAta.colMaterialRelations
                oObject = vol
                eHint = enumHint.H_UPDATE
                Call oCViewController.Submit(oObject, eHint)
                vol = CType(oObject, CD_MaterialRelation)
            Next
            oGlobalSettings.bShowPartsName = optShowPartsbin.Item(1).Checked
        End If

        oGlobalSettings.bAutomaticHeightHandling = IIf(ChkheightMan.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        oGlobalSettings.bDeleteEmptyStationsValue = IIf(chkUnbelegte.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        oGlobalSettings.bAutomaticShelfHandling = IIf(chkAutomaticShelfHandling.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        oGlobalSettings.bMergeToolsAutomatically = IIf(chkMergeToolsAutomatically.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

        ' Runs after the height, empty-station, shelf and tool-merge flags are stored, and before
        ' the undo, colour and lock flags are stored.
        oCViewController.ApplyChangesFromGlobalSettings()

        oGlobalSettings.bUndo = IIf(chkEnableUndo.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        'Falls Undo ausgeschaltet wurde Redo und Undo-Stack leeren
        If (chkEnableUndo.CheckState <> System.Windows.Forms.CheckState.Checked) Then
            ' This runs on every save while Undo is unchecked, not only when Undo has just been
            ' switched off.
            oActionStack.ClearRedoStack()
            oActionStack.ClearUndoStack()
        End If
        oGlobalSettings.b256ColorMode = IIf(chk8BitColorMode.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' A direct Boolean comparison that gives the same result as the IIf form used for the
        ' other boxes.
        oGlobalSettings.bLockProcesses = chkLockProcesses.CheckState = System.Windows.Forms.CheckState.Checked


        ' The node fields are rewritten only when a node text box or an AVO box changed, or when
        ' m_bViewsDirty is set. CInt rounds any fraction left in the text to a whole number.
        If m_bProcessGraphDirty = True Or m_bViewsDirty = True Then
            'Flag für Views 
            oGlobalSettings.bShowAVOName = IIf(chkShowAVOName.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
            oGlobalSettings.bShowAVONummer = IIf(chkShowAVONummer.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
            oGlobalSettings.lNodeHeightProcessGraph = CInt(txtNodeHeigth.Text)
            oGlobalSettings.lNodeWidthProcessGraph = CInt(txtNodeWidth.Text)
            ' Init receives the height, then the width, then the raw CheckState values of the
            ' number box and the name box.
            oCV_ProcGraph.Init(CInt(txtNodeHeigth.Text), CInt(txtNodeWidth.Text), chkShowAVONummer.CheckState, chkShowAVOName.CheckState)

            eHint = enumHint.H_UPDATE
            ' When the graph changed, the whole data object is submitted for update here, and it
            ' is submitted again further below in every case.
            Call oCViewController.Submit(oCDAta, eHint)
        End If

        'Ab hier werden die Userinformationen gespeichert, d.h. Position von Arbeitsgängen/Stationen, Farben, Position von Objekten
        'im Layout/MatPlan. und Schrift/Farben der Beschriftungen/'Labels'

        If m_bUserDataChanged Then
            ' This only ever switches bSaveUserData on. A dialog with no changes leaves the
            ' project flag as it was.
            oCDAta.oCSettings.oBalancing.bSaveUserData = True
        End If

        ' A SelectedIndex of -1 (no selection) matches no case and keeps the previous scale mode.
        Select Case cmbScaleBalancing.SelectedIndex
            Case 0
                oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_NONE
            Case 1
                oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_WORKPLACES_ONLY
            Case 2
                oCV_Balancing.eBalancing2DScaleMode = enumBalancing2DScaleModes.SB_BALANCING2D_WHOLEVIEW
        End Select

        oGlobalSettings.b256ColorMode = IIf(chk8BitColorMode.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        oGlobalSettings.bShowRestrictionViolationDlg = IIf(chkShowRestrictionViolation.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        oGlobalSettings.bShowConsistencyCheckDlg = IIf(chkShowConsistencyCheckDlg.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

        eHint = enumHint.H_UPDATE
        Call oCViewController.Submit(oCDAta, eHint)
        oGlobalSettings.bMoveIdenticalProcess = IIf(chkShowMovingIdenticalProcess.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
        ' The old value is kept so RotateAllPartBins runs only when the option really flips.
        ' RotateAllPartBins reads the new value from oGlobalSettings, so the value must be stored
        ' before the call.
        Dim oldRotateContainer As Boolean = oGlobalSettings.bRotateContainers
        oGlobalSettings.bRotateContainers = IIf(chkRotateContainer.CheckState = System.Windows.Forms.CheckState.Checked, True, False)

        'If options has change rotate all part bins
        If oGlobalSettings.bRotateContainers <> oldRotateContainer Then
            RotateAllPartBins()
        End If

        ' The part load mode is written back only when the IsDC feature is set, even though the
        ' combo is always enabled.
        If (oFeature.IsDC) Then
            Select Case cmbPartLoadMode.SelectedIndex
                Case 0
                    oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_REGULAR
                Case 1
                    oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_BY_PARENT
                Case 2
                    oGlobalSettings.ePartLoadOption = enumPartLoadOptions.PART_LOAD_USE_CHILD
            End Select
        End If
    End Sub

    ''' <summary>
    ''' This is the only handler that sets m_bViewsDirty, which makes SaveData reinitialise the
    ''' process graph.
    ''' </summary>
    Private Sub chk8BitColors_Click()
        m_bViewsDirty = True
        m_bUserDataChanged = True
    End Sub

    ''' <summary>
    ''' Each check box handler below follows this pattern. It ignores changes while IsInitializing
    ''' is True, and otherwise flags user data as changed, which later sets bSaveUserData and brings
    ''' up the restart notice on OK.
    ''' </summary>
    Private Sub chkAutomaticShelfHandling_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkAutomaticShelfHandling.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkMergeToolsAutomatically_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkMergeToolsAutomatically.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkEnableUndo_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkEnableUndo.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkLoadPartsPerInstanceModel_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkLoadPartsPerInstanceModel.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkLockProcesses_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkLockProcesses.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkMatConf_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkSAAttribut_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkSAAttribut.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The AVO boxes and the node text boxes also set m_bProcessGraphDirty, the flag SaveData
    ''' checks before reinitialising the process graph.
    ''' </summary>
    Private Sub chkShowAVOName_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkShowAVOName.CheckStateChanged
        If IsInitializing Then
        Else
            m_bProcessGraphDirty = True
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkShowAVONummer_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkShowAVONummer.CheckStateChanged
        If IsInitializing Then
        Else
            m_bProcessGraphDirty = True
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkUnbelegte_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkUnbelegte.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub ChkheightMan_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ChkheightMan.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' This fires for both radio buttons on each switch. Only the newly checked one passes the
    ''' test, so one switch counts as a change only once.
    ''' </summary>
    Private Sub optShowPartsbin_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optShowPartsbin.CheckedChanged
        If IsInitializing Then
        Else
            If eventSender.Checked Then
                Dim Index As Short = optShowPartsbin.GetIndex(eventSender)
                m_bUserDataChanged = True
            End If
        End If
    End Sub

    Private Sub chkShowPartName_Click()
        m_bUserDataChanged = True
    End Sub

    Private Sub chkShowPartsinName_Click()
        m_bUserDataChanged = True
    End Sub

    ''' <summary>
    ''' Opening the list or pressing a key counts as a change even if the selection stays the same.
    ''' These handlers do not check IsInitializing.
    ''' </summary>
    Private Sub cmbScaleBalancing_DropDown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbScaleBalancing.DropDown
        m_bUserDataChanged = True
    End Sub

    Private Sub cmbScaleBalancing_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles cmbScaleBalancing.KeyDown
        m_bUserDataChanged = True
    End Sub

    ''' <summary>
    ''' The caption reads Close only after ResetSettings has run, and the notice then reminds the
    ''' user to restart. In both cases the form is hidden with Tag CANCEL and SaveData is not called
    ''' here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        If cmdCancel.Text = TT("Cl&ose") Then
            Dim sMsg As String
            sMsg = vbCrLf & gFPrint(TT("Not all settings will become active immediately."))
            sMsg = sMsg & vbCrLf & gFPrint(TT("You should restart the balancing module!"))
            MsgBox(sMsg, MsgBoxStyle.Information)
        End If

        Me.Tag = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdReset_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdReset.Click
        ResetSettings()
    End Sub

    ''' <summary>
    ''' Both node fields are checked first, and a failure leaves the form open. The restart notice
    ''' depends on m_bUserDataChanged, which InitializeMisc may already have set from the project
    ''' flag.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        If Not CheckTxtNodeHeight() Then Exit Sub
        If Not CheckTxtNodeWidth() Then Exit Sub

        If m_bUserDataChanged Then
            Dim sMsg As String
            sMsg = vbCrLf & gFPrint(TT("Not all settings will become active immediately."))
            sMsg = sMsg & vbCrLf & gFPrint(TT("You should restart the balancing module!"))
            MsgBox(sMsg, MsgBoxStyle.Information)

        End If

        ' Hide keeps the form and its controls alive after the button returns, so Tag and the
        ' control values can still be read.
        Me.Tag = "OK"
        Me.Hide()
    End Sub


    Private Sub txtNodeHeigth_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeHeigth.TextChanged
        If IsInitializing Then
        Else
            m_bProcessGraphDirty = True
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub txtNodeWidth_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeWidth.TextChanged
        If IsInitializing Then
        Else
            m_bProcessGraphDirty = True
            m_bUserDataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets the first keystroke replace the whole value.
    ''' </summary>
    Private Sub txtNodeHeigth_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeHeigth.Enter
        txtNodeHeigth.SelectAll()
    End Sub

    Private Sub txtNodeWidth_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeWidth.Enter
        txtNodeWidth.SelectAll()
    End Sub
    ''' <summary>
    ''' gKeyCheckOK is given the allowed characters (digits, the decimal separator from gsDec_Sep,
    ''' and backspace) and may change KeyAscii. A result of 0 marks the key as handled, so the text
    ''' box drops it.
    ''' </summary>
    Private Sub txtNodeHeigth_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles txtNodeHeigth.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtNodeHeigth, "1234567890" & gsDec_Sep() & Chr(8), 8, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same key filter as txtNodeHeigth_KeyPress, applied to the width box.
    ''' </summary>
    Private Sub txtNodeWidth_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles txtNodeWidth.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtNodeWidth, "1234567890" & gsDec_Sep() & Chr(8), 8, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The check runs after each key release, so a value over 10000 is caught while typing. The
    ''' last character is removed, so typing 100001 leaves 10000.
    ''' </summary>
    Private Sub txtNodeHeigth_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtNodeHeigth.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If IsNumeric(txtNodeHeigth.Text) Then
            If CDbl(txtNodeHeigth.Text) > 10000 Then
                gMarkiereFalscheEingabe(txtNodeHeigth)
                MsgBox(TT("This value must be smaller than 10000!"), MsgBoxStyle.Critical, TT("Error!"))
                txtNodeHeigth.Text = Microsoft.VisualBasic.Left(txtNodeHeigth.Text, Len(txtNodeHeigth.Text) - 1)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uses the same limit and the same removal of the last character as txtNodeHeigth_KeyUp.
    ''' </summary>
    Private Sub txtNodeWidth_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtNodeWidth.KeyUp
        If IsNumeric(txtNodeWidth.Text) Then
            If CDbl(txtNodeWidth.Text) > 10000 Then
                gMarkiereFalscheEingabe(txtNodeWidth)
                MsgBox(TT("This value must be smaller than 10000!"), MsgBoxStyle.Critical, TT("Error!"))
                txtNodeWidth.Text = Microsoft.VisualBasic.Left(txtNodeWidth.Text, Len(txtNodeWidth.Text) - 1)
            End If
        End If

    End Sub
    ''' <summary>
    ''' On leaving, text that is not numeric brings up a message and returns focus to the box.
    ''' Numeric text is reformatted by the #####0 pattern to a whole number, so 12.7 (with a point
    ''' as separator) becomes 13.
    ''' </summary>
    Private Sub txtNodeWidth_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeWidth.Leave
        If Not IsNumeric(txtNodeWidth.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            Beep()
            txtNodeWidth.Focus()
        Else
            txtNodeWidth.Text = VB6.Format(txtNodeWidth.Text, "#####0")
        End If
    End Sub

    ''' <summary>
    ''' Applies the same validation and whole-number formatting as txtNodeWidth_Leave to the height.
    ''' </summary>
    Private Sub txtNodeHeigth_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtNodeHeigth.Leave
        If Not IsNumeric(txtNodeHeigth.Text) Then
            MsgBox(TT("Wrong input!") & vbCrLf & TT("Please insert a numeric value."))
            Beep()
            txtNodeHeigth.Focus()
        Else
            txtNodeHeigth.Text = VB6.Format(txtNodeHeigth.Text, "#####0")

        End If
    End Sub

    Private Sub chkShowMovingIdenticalProcess_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowMovingIdenticalProcess.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub

    Private Sub chkRotateContainer_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRotateContainer.CheckStateChanged
        If IsInitializing Then
        Else
            m_bUserDataChanged = True
        End If
    End Sub
    ' rotate all part bins by 90°
    Private Function RotateAllPartBins() As Boolean

        ' For each station, this visits the left and then the right container area. It rotates or
        ' unrotates every visible part bin that is not a shelf and has a material with a
        ' container, keeping a running length per side. With advanced material planning, the
        ' outside corners are also turned and the containers are merged and rearranged. Two later
        ' passes copy attributes onto merged bins and recalculate positions. It always returns
        ' True.
        Dim eSide As enumSide
        Dim oMatRel As CD_MaterialRelation
        Dim oStation As CD_Station
        Dim i As Integer, ii As Integer
        Dim dWidth As Double
        Dim dCont1 As Double, dCont2 As Double
        ' These two flags are shared across all stations and sides. Once the user gives an all
        ' answer in ReportPBsExceedingLengthAfterRotate, they carry that answer to every later
        ' overflowing bin.
        Dim bDoNotRepeatMessage As Boolean = True
        Dim bNoToAll As Boolean = False

        'Execute for the left and right area of each station 
        For Each oStation In oCDAta.oLine.collStations
            ' i = 1 is the left side and i = 2 the right side, and dWidth restarts at 0 for each
            ' side.
            For i = 1 To 2
                ' Start length of all part bins 
                dWidth = 0
                If i = 1 Then
                    eSide = enumSide.S_LEFT
                ElseIf i = 2 Then
                    eSide = enumSide.S_RIGHT
                End If

                With oStation.oContainerArea(eSide)
                    For Each oMatRel In .collMatRelation
                        If oMatRel Is Nothing Then
                            Continue For
                        End If
                        ' rotates only Part Bins and not stations like shelves 
                        If oMatRel.bIsShelf = True Then
                            ' Shelves, and bins whose material or container is missing, jump to
                            ' nextrel and add nothing to dWidth.
                            GoTo nextrel
                        End If
                        If IsSomething(oMatRel.oMaterial) AndAlso IsSomething(oMatRel.oMaterial.oContainer) Then
                        Else
                            GoTo nextrel
                        End If

                        'only process container areas with information
                        If oMatRel.bIsVisibleInContainerArea() Then
                            If oGlobalSettings.bRotateContainers = True Then
                                oMatRel.bRotated = oGlobalSettings.bRotateContainers
                                ' On the fixed-area tab, the stored fixed length and width are
                                ' swapped. Otherwise they come from the container geometry with
                                ' width used as length, so a container of length 600 and width 400
                                ' gets dFixLength 400 and dFixWidth 600.
                                If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    dCont1 = oMatRel.dFixLength
                                    dCont2 = oMatRel.dFixWidth
                                    oMatRel.dFixLength = dCont2
                                    oMatRel.dFixWidth = dCont1
                                Else
                                    oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                                    oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                                End If
                            Else
                                ' Removing the rotation swaps the values back on the fixed-area
                                ' tab, or otherwise restores length as length and width as width
                                ' from the geometry.
                                oMatRel.bRotated = oGlobalSettings.bRotateContainers
                                If oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                                    dCont1 = oMatRel.dFixWidth
                                    dCont2 = oMatRel.dFixLength
                                    oMatRel.dFixLength = dCont1
                                    oMatRel.dFixWidth = dCont2
                                Else
                                    oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                                    oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                                End If
                            End If

                            ' calculates the total length of the part bins 
                            dWidth += oMatRel.GetTotalLength()
                            ' The running sum includes this bin. If it passes the area length
                            ' minus the locked length, as 1800 does against 2000 minus 300, the
                            ' user is asked. The bin's length is taken out before the call and
                            ' added back after it, so the sum uses the size the answer left it
                            ' with.
                            If dWidth > .pGeometry.Length - .GetOverallLockLength() Then
                                ' Dialog
                                dWidth -= oMatRel.GetTotalLength()
                                ReportPBsExceedingLengthAfterRotate(oMatRel, bDoNotRepeatMessage, bNoToAll)
                                dWidth += oMatRel.GetTotalLength()
                            End If
                            ' recalculates the material area 
                            oMatRel.RecalcMaterialAreaSize()
                        End If

' This is the jump target for skipped relations and continues with the next relation on the same
' side.
nextrel:
                    Next oMatRel
                End With
            Next i

            'we have to rotate also the outside corner containers
            If (oFeature.IsAdvMatPlan) Then

                'left side outside corner
                For Each oMatRel In oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                    'rotates only part bins and not objects
                    If IsSomething(oMatRel.oMaterial) AndAlso IsSomething(oMatRel.oMaterial.oContainer) Then
                    Else
                        Continue For
                    End If

                    'only process container areas with information
                    If (oMatRel.bIsVisibleInContainerArea()) Then
                        ' Outside corner bins are turned the same way as the main bins, but
                        ' without the running length check and without RecalcMaterialAreaSize.
                        If (oGlobalSettings.bRotateContainers = True) Then
                            oMatRel.bRotated = oGlobalSettings.bRotateContainers
                            If (oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then
                                dCont1 = oMatRel.dFixLength
                                dCont2 = oMatRel.dFixWidth
                                oMatRel.dFixLength = dCont2
                                oMatRel.dFixWidth = dCont1
                            Else
                                oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                                oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                            End If
                        Else
                            oMatRel.bRotated = oGlobalSettings.bRotateContainers
                            If (oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then
                                dCont1 = oMatRel.dFixWidth
                                dCont2 = oMatRel.dFixLength
                                oMatRel.dFixLength = dCont1
                                oMatRel.dFixWidth = dCont2
                            Else
                                oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                                oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                            End If
                        End If
                    End If
                Next

                'right side outside corner
                For Each oMatRel In oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                    'rotates only part bins and not objects
                    If IsSomething(oMatRel.oMaterial) AndAlso IsSomething(oMatRel.oMaterial.oContainer) Then
                    Else
                        Continue For
                    End If

                    'only process container areas with information
                    If (oMatRel.bIsVisibleInContainerArea()) Then
                        If (oGlobalSettings.bRotateContainers = True) Then
                            oMatRel.bRotated = oGlobalSettings.bRotateContainers
                            If (oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then
                                dCont1 = oMatRel.dFixLength
                                dCont2 = oMatRel.dFixWidth
                                oMatRel.dFixLength = dCont2
                                oMatRel.dFixWidth = dCont1
                            Else
                                oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Width
                                oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Length
                            End If
                        Else
                            oMatRel.bRotated = oGlobalSettings.bRotateContainers
                            If (oMatRel.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA) Then
                                dCont1 = oMatRel.dFixWidth
                                dCont2 = oMatRel.dFixLength
                                oMatRel.dFixLength = dCont1
                                oMatRel.dFixWidth = dCont2
                            Else
                                oMatRel.dFixLength = oMatRel.oMaterial.oContainer.pGeometry.Length
                                oMatRel.dFixWidth = oMatRel.oMaterial.oContainer.pGeometry.Width
                            End If
                        End If
                    End If
                Next

                ' After rotation of all part bins execute the merging of containers and containers areas to fit the renewed sizes
                ' Merge Containers according to user options
                If (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION) Then
                    ' The merge scope follows the project's logistics planning mode: either the
                    ' whole station, or each side separately. Other modes merge nothing, but both
                    ' areas are still rearranged.
                    oStation.MergeContainers(False, False, False)

                ElseIf (oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA) Then
                    oStation.oContainerArea(enumSide.S_LEFT).MergeContainers(False, False, False)
                    oStation.oContainerArea(enumSide.S_RIGHT).MergeContainers(False, False, False)
                End If
                oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_LEFT), False)
                oCDAta.lRearrangeMatArea(oStation.oContainerArea(enumSide.S_RIGHT), False)
            End If
        Next oStation

        'Recalculation layout balancing
        'update parts on part bins merged 
        For Each oStation In oCDAta.oLine.collStations
            ' This second pass runs only after every station has been rotated and merged, so the
            ' copied attributes reflect the final merged bins.
            For i = 1 To 2
                dWidth = 0
                If i = 1 Then
                    eSide = enumSide.S_LEFT
                ElseIf i = 2 Then
                    eSide = enumSide.S_RIGHT
                End If

                With oStation.oContainerArea(eSide)
                    ' Runs from 1 to Count, the collection's index range. Entries that are Nothing
                    ' are skipped, and only visible containers receive the copied attributes.
                    For ii = 1 To .collMatRelation.Count
                        oMatRel = .collMatRelation(ii)
                        If IsSomething(oMatRel) Then

                            If oMatRel.bIsContainer() And oMatRel.bIsVisibleInContainerArea() Then
                                oMatRel.CopyMatPlanningAtributesOnMergedPartBins()
                            End If
                        End If
                    Next
                End With
            Next i
        Next oStation
        'Update position of objects
        For Each oStation In oCDAta.oLine.collStations
            ' Positions are recalculated last, after the sizes and merges of all stations are
            ' final.
            oStation.CalcContainerPositions(True)
        Next oStation

        Return True
    End Function

    ''' <summary>
    ''' Expect Object of Type 'CD_MaterialRelation'
    ''' </summary>
    ''' <param name="oExceedMatRel">if this is empty no exceeding material relation</param>
    Public Function ReportPBsExceedingLengthAfterRotate(ByRef oExceedMatRel As CD_MaterialRelation, _
                                                        ByRef bDoNotRepeatMessage As Boolean, _
                                                        ByRef bNoToAll As Boolean) As Boolean

        ' Always returns True, and works through the ByRef flags and RetainPreviousRotation. While
        ' bDoNotRepeatMessage is True the user is asked about each bin. After an all answer the
        ' flag is False and later calls stay silent.
        Dim eQuestion1 As enumMsgBoxResult
        Dim sMsg As String

        If IsSomething(oExceedMatRel) Then
            ' Default 
            If IsSomething(oExceedMatRel.oMaterial) And IsSomething(oExceedMatRel.oMaterial.oContainer) Then
                If bDoNotRepeatMessage Then
                    ' The wording follows the direction of the change, read from
                    ' bRotateContainers, which SaveData has already stored.
                    If oGlobalSettings.bRotateContainers Then
                        sMsg = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf _
                               & TT("Continue the Rotation of Partbin?") & vbCrLf & vbCrLf _
                               & TT("Yes            : Rotate Partbin") & vbCrLf _
                               & TT("Yes, all   : Rotate all the Partbins") & vbCrLf _
                               & TT("No             : Retain Previous Rotation") & vbCrLf _
                               & TT("No, all      : Retain Previous Rotation for all the Partbins")

                    Else
                        sMsg = gFPrint(TT("The Partbin '%1' in Station '%2' is exceeding the Material Area length after removing rotation."), oExceedMatRel.oMaterial.oContainer.sName, oExceedMatRel.oMaterial.oContainer.oStation.sName) & vbCrLf _
                               & TT("Continue Removing Rotation of Partbin?") & vbCrLf & vbCrLf _
                               & TT("Yes            : Remove Rotation of Partbin") & vbCrLf _
                               & TT("Yes, all   : Remove Rotation of all the Partbins") & vbCrLf _
                               & TT("No             : Retain Previous Rotation") & vbCrLf _
                               & TT("No, all      : Retain Previous Rotation for all the Partbins")
                    End If

                    eQuestion1 = dlgMsgBox.ShowDialog_Renamed(sMsg, "Rotation Violation", enumMsgBoxIcon.MBI_INFORMATION, _
                                                      "", TT("Yes"), TT("Yes, all"), TT("No"), TT("No, all"), "")
                    ' The result is tested bit by bit: button 1 is Yes, 2 is Yes all, 3 is No and
                    ' 4 is No all. Yes keeps the new dimensions. No gives the bin back its
                    ' previous rotation and size.
                    If (eQuestion1 And enumMsgBoxResult.MBR_BUTTON1) Then
                        ' go on...
                    End If

                    ' yes, all
                    If (eQuestion1 And enumMsgBoxResult.MBR_BUTTON2) Then
                        ' Yes all stops further questions and leaves bNoToAll False, so later
                        ' overflowing bins keep their new size.
                        bDoNotRepeatMessage = False
                    End If

                    ' no 
                    If (eQuestion1 And enumMsgBoxResult.MBR_BUTTON3) Then

                        ' reset the last rotation 
                        oExceedMatRel.RetainPreviousRotation(oGlobalSettings.bRotateContainers)
                    End If

                    ' no, all
                    If (eQuestion1 And enumMsgBoxResult.MBR_BUTTON4) Then

                        ' reset the last rotation 
                        oExceedMatRel.RetainPreviousRotation(oGlobalSettings.bRotateContainers)
                        ' No all resets this bin and sets both flags, so each later overflowing
                        ' bin is reset without a prompt.
                        bDoNotRepeatMessage = False
                        bNoToAll = True
                    End If

                Else
                    ' This is reached only after an "all" answer. Only No all resets later bins
                    ' to their previous rotation and size.
                    If bNoToAll Then

                        ' reset the last rotation 
                        oExceedMatRel.RetainPreviousRotation(oGlobalSettings.bRotateContainers)

                    End If
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Like the scale combo, opening the list or pressing a key marks user data as changed without
    ''' checking IsInitializing.
    ''' </summary>
    Private Sub cmbPartLoadMode_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPartLoadMode.DropDown
        m_bUserDataChanged = True
    End Sub
    Private Sub cmbPartLoadMode_KeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles cmbPartLoadMode.KeyDown
        m_bUserDataChanged = True
    End Sub
End Class
