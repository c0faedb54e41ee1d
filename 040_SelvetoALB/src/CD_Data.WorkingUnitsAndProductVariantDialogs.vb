Imports Lassalle.Flow

Partial Class CD_Data
    Implements _CDDataObject

    Public oCSettings As New C_Settings

    Private m_colWPWithChangedProcessTimes As New Collection

    Private m_collAllDistinctTools As Dictionary(Of String, CD_Tool) = New Dictionary(Of String, CD_Tool)()

    Private m_dictMovedContainersToReparent As New Dictionary(Of CD_MaterialRelation, CD_ContainerArea)

    Private m_iCloneCount As Integer = 1

    Private m_lHugeContAllowance As Integer = 5
    Private m_lCollisionDetectionAllowance As Integer = 80

    Function sOID() As String Implements _CDDataObject.sOID
        Return mvarsOID
    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        Dim bTearDown As Boolean
        Dim oProcRelation As CDR_Process

        bTearDown = True

        ' The line is torn down first, then the collections it may refer to. Each reference is set
        ' to Nothing, so a second call skips the parts already done.
        If Not mvaroLine Is Nothing Then
            Call mvaroLine.TearDown()
            mvaroLine = Nothing
        End If

        If Not m_colProductVariant Is Nothing Then
            Call m_colProductVariant.TearDown()
            m_colProductVariant = Nothing
        End If

        If Not m_colMaterialRelations Is Nothing Then
            Call m_colMaterialRelations.TearDown()
            m_colMaterialRelations = Nothing
        End If

        If Not colProcessRelations Is Nothing Then
            ' Every item in colProcessRelations must be a CDR_Process, or this loop throws.
            For Each oProcRelation In colProcessRelations
                Call oProcRelation.TearDown()
            Next oProcRelation
            colProcessRelations = Nothing
        End If

        If Not colAllowedBodyPoints Is Nothing Then
            Call colAllowedBodyPoints.TearDown()
            colAllowedBodyPoints = Nothing
        End If

        If Not colAllowedWorkAreas Is Nothing Then
            Call colAllowedWorkAreas.TearDown()
            colAllowedWorkAreas = Nothing
        End If

        ' After this the object is not usable: the collection of changed workplaces is gone and is
        ' not recreated.
        m_colWPWithChangedProcessTimes = Nothing

        ' Shelf templates are not created in New, so this may be Nothing even on a fresh object.
        If Not m_collShelfTemplates Is Nothing Then
            Call collShelfTemplates.TearDown()
            m_collShelfTemplates = Nothing
        End If

        If Not m_collShelves Is Nothing Then
            Call collShelves.TearDown()
            m_collShelves = Nothing
        End If

        ' The result is True whenever teardown completes.
        TearDown = bTearDown
    End Function

    Private Function AssignWorkingunitToStation() As enumReturnValue
        Dim dlg As New DlgWorkingUnitAssignment()
        Dim oStations As New List(Of Selveto.ALB.WorkingUnitAssignment.Station)

        Dim oWUs As New Dictionary(Of String, Selveto.ALB.WorkingUnitAssignment.WorkingUnit)
        Dim lsDummyWUs As New List(Of Selveto.ALB.WorkingUnitAssignment.WorkingUnit)

        Dim internalWUs As New Dictionary(Of String, CD_WorkingUnit)

        Try
            PrepareWorkingUnitToStationAssignmentDlg(dlg, internalWUs)

            gShowDialog(dlg)

            If dlg.Tag = "OK" Then
                ' Assignment runs before the name changes, so units created during attachment are
                ' already in internalWUs and get renamed too.
                UpdateWorkingUnitToStationAssignment(dlg, internalWUs)

                UpdateWorkingUnitChanges(dlg, internalWUs)

                Return enumReturnValue.RV_TRUE
            Else
                Return enumReturnValue.RV_FALSE
            End If

        Catch ex As NotInPMSmodeException
            gReportErrorEx(ex)
            Return enumReturnValue.RV_UNDO
        Catch ex As DataInconsistentException
            gReportProblem(ex)
            Return enumReturnValue.RV_UNDO
        Catch ex As Exception
            gReportErrorEx(ex)
            Return enumReturnValue.RV_UNDO
        End Try
    End Function

    Private Sub PrepareWorkingUnitToStationAssignmentDlg(ByVal dlg As DlgWorkingUnitAssignment, ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit))
        Dim oStations As New List(Of Selveto.ALB.WorkingUnitAssignment.Station)

        Dim oWUs As New Dictionary(Of String, Selveto.ALB.WorkingUnitAssignment.WorkingUnit)
        Dim lsDummyWUs As New List(Of Selveto.ALB.WorkingUnitAssignment.WorkingUnit)

        For Each oStation As CD_Station In Me.mvaroLine.collStations
            Dim st As Selveto.ALB.WorkingUnitAssignment.Station

            ' A station without sub-stations becomes a single station. Otherwise each sub-station
            ' is built as a slave first, and the master is created from them before its own
            ' workplaces are added.
            If oStation.CollStations.Count = 0 Then
                st = New Selveto.ALB.WorkingUnitAssignment.StationSingle

                BuildUpInternalWUs(oStation, st, dicWUs, oWUs, lsDummyWUs)
            Else
                Dim stations As List(Of Selveto.ALB.WorkingUnitAssignment.Station) = New List(Of Selveto.ALB.WorkingUnitAssignment.Station)

                For Each slave In oStation.CollStations
                    Dim sl As Selveto.ALB.WorkingUnitAssignment.StationSlave = New Selveto.ALB.WorkingUnitAssignment.StationSlave

                    BuildUpInternalWUs(slave, sl, dicWUs, oWUs, lsDummyWUs)

                    stations.Add(sl)
                Next slave

                st = Selveto.ALB.WorkingUnitAssignment.StationMaster.Create(stations)

                BuildUpInternalWUs(oStation, st, dicWUs, oWUs, lsDummyWUs)
            End If

            ' Stations are added in collStations order, which UpdateWorkingUnitToStationAssignment
            ' depends on when reading dlg.Stations by index.
            oStations.Add(st)
        Next oStation

        dlg.Stations = oStations
        dlg.WorkingUnits = lsDummyWUs
    End Sub


    Private Sub BuildUpInternalWUs(ByVal oStation As CD_Station, ByVal dlgStation As Selveto.ALB.WorkingUnitAssignment.Station,
                                  ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit),
                                  ByVal dicDlgWUs As Dictionary(Of String, Selveto.ALB.WorkingUnitAssignment.WorkingUnit),
                                  ByVal listDlgWUs As List(Of Selveto.ALB.WorkingUnitAssignment.WorkingUnit))

        dlgStation.Name = oStation.sName

        For Each oWP As CD_Workplace In oStation.collWorkPlace
            Dim oWorkingUnit As CD_WorkingUnit = GetWorkingUnitPMS(oWP)

            Dim dlgWU As Selveto.ALB.WorkingUnitAssignment.WorkingUnit = Nothing
            If oWorkingUnit Is Nothing Then
                ' An empty workplace still gets an entry so the positions of the following
                ' workplaces stay aligned. Dummies are not put into the list of real units shown
                ' in the dialog.
                dlgWU = Selveto.ALB.WorkingUnitAssignment.DummyWU.Create
            Else
                If Not dicWUs.ContainsKey(oWorkingUnit.sOID) Then
                    dicWUs.Add(oWorkingUnit.sOID, oWorkingUnit)
                End If

                ' The lookup uses the working unit's sOID, but the entry is stored under dlgWU.ID,
                ' so one dialog object per unit across all stations holds only while
                ' CreateWUforDialog sets ID to the sOID.
                If dicDlgWUs.ContainsKey(oWorkingUnit.sOID) Then
                    dlgWU = dicDlgWUs(oWorkingUnit.sOID)
                Else
                    dlgWU = oWorkingUnit.CreateWUforDialog

                    dicDlgWUs.Add(dlgWU.ID, dlgWU)
                    listDlgWUs.Add(dlgWU)
                End If
            End If

            ' A unit may appear on several stations, but twice on one station means its workplaces
            ' cannot be told apart. This throws, and AssignWorkingunitToStation then returns
            ' RV_UNDO without changing any data.
            If (dlgStation.ListWorkingUnits.Contains(dlgWU)) Then
                Dim sMessage As String = String.Format(TT("Problem on station {0} detected: The working unit {1} is assigned more than once."), dlgStation.Name, dlgWU.Name)
                Dim sTitle As String = TT("Working Units not Unique")
                Dim sResponse As String = TT("This problem can occur if data was modified outside of ALB.")

                Throw New DataInconsistentException(sTitle, sResponse, sMessage,
                                                    Nothing)
            End If

            ' Exactly one entry is added per workplace, in collWorkPlace order. The position in
            ' ListWorkingUnits is what later maps a dialog entry back to its workplace.
            dlgStation.ListWorkingUnits.Add(dlgWU)
        Next
    End Sub


    Private Sub UpdateWorkingUnitToStationAssignment(ByVal dlg As DlgWorkingUnitAssignment, ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit))
        Dim idx As Integer = 0
        For Each station As CD_Station In Me.mvaroLine.collStations
            ' This relies on dlg.Stations being in the same order as collStations, as built by
            ' PrepareWorkingUnitToStationAssignmentDlg. Slaves are matched by index in the same
            ' way.
            Dim dlgStation As Selveto.ALB.WorkingUnitAssignment.Station = dlg.Stations(idx)

            UpdateWorkingUnitToStationAssignmentFor(station, dlgStation, dicWUs)

            If station.CollStations.Count > 0 Then

                Dim slvIdx As Integer = 0
                Dim slaves = dlgStation.Stations

                For Each slave In station.CollStations
                    Dim dlgSlvStation As Selveto.ALB.WorkingUnitAssignment.Station = slaves(slvIdx)

                    UpdateWorkingUnitToStationAssignmentFor(slave, dlgSlvStation, dicWUs)

                    slvIdx = slvIdx + 1
                Next
            End If

            idx = idx + 1
        Next station

        ' This must run after all stations are updated, because attaching a unit to a workplace
        ' does not touch the unit's ListWorkplaces.
        UpdateWorkingUnitToWorkplaceAssociation(dicWUs)

    End Sub


    Private Sub UpdateWorkingUnitToStationAssignmentFor(ByVal oStation As CD_Station, ByVal dlgStation As Selveto.ALB.WorkingUnitAssignment.Station, ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit))
        Dim idx As Integer = 0

        For Each oWP As CD_Workplace In oStation.collWorkPlace
            ' The mapping is positional: entry n belongs to workplace n. A workplace past the end
            ' of the list, or whose entry is Nothing or not valid, loses its working unit.
            If idx < dlgStation.ListWorkingUnits.Count Then
                Dim dlgWU As Selveto.ALB.WorkingUnitAssignment.WorkingUnit = dlgStation.ListWorkingUnits(idx)

                If dlgWU Is Nothing OrElse Not dlgWU.IsValid Then
                    oWP.RemoveWorkingUnit()
                Else
                    AttachWorkingUnit(oWP, dicWUs, dlgWU)
                End If
            Else
                oWP.RemoveWorkingUnit()
            End If

            idx = idx + 1
        Next
    End Sub

    '
    ' Handles possible changes of the names of working units.
    '
    Private Shared Sub UpdateWorkingUnitChanges(ByVal dlg As DlgWorkingUnitAssignment, ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit))
        For Each dlgWU In dlg.WorkingUnits
            Dim albWU As CD_WorkingUnit = Nothing

            ' Only units known to the dictionary are renamed. The lookup by dlgWU.ID finds an
            ' entry only where the key equals that ID.
            If dicWUs.TryGetValue(dlgWU.ID, albWU) Then
                If String.Compare(albWU.Name, dlgWU.Name) <> 0 Then
                    albWU.Name = dlgWU.Name
                End If
            End If
        Next
    End Sub

    '
    ' Updates the association between working units and workplaces.
    '
    Private Sub UpdateWorkingUnitToWorkplaceAssociation(ByVal dicWUs As Dictionary(Of String, CD_WorkingUnit))
        ' First pass: clear every worker's workplace list on all stations, including parallel
        ' ones. If clearing and rebuilding were done in one pass, a unit shared by two stations
        ' would lose the workplaces added from the earlier station.
        For Each station As CD_Station In Me.oLine.collStations.IncludingParallelStations

            For Each workplace As CD_Workplace In station.collWorkPlace
                For Each worker As CD_WorkingUnit In workplace.collWorkers
                    worker.ListWorkplaces.Clear()
                Next

                workplace.SetDirty()
            Next

            station.SetDirty()
            modMain.oCViewController.Submit(station, enumHint.H_UPDATE)
        Next

        ' Second pass: rebuild the lists from collWorkers. The Contains check keeps a workplace
        ' from being listed twice for the same unit.
        For Each station As CD_Station In Me.oLine.collStations.IncludingParallelStations

            For Each workplace As CD_Workplace In station.collWorkPlace
                For Each worker As CD_WorkingUnit In workplace.collWorkers
                    If Not worker.ListWorkplaces.Contains(workplace) Then
                        worker.ListWorkplaces.Add(workplace)
                    End If
                Next
            Next
        Next


    End Sub

    Private Function GetWorkingUnitPMS(ByVal oWP As CD_Workplace) As CD_WorkingUnit
        Dim oWorkingUnit As CD_WorkingUnit = Nothing

        ' In this mode a workplace holds at most one working unit. More than one throws, and none
        ' returns Nothing. collWorkers is 1-based.
        If oWP.collWorkers.Count() > 1 Then
            Throw New NotInPMSmodeException(NotInPMSmodeException.GetTooManyWUinVirtualWPmessage)
        End If

        If oWP.collWorkers.Count() = 1 Then
            oWorkingUnit = oWP.collWorkers.Item(1)
        End If

        Return oWorkingUnit
    End Function


    Private Sub AttachWorkingUnit(ByVal oWP As CD_Workplace, ByRef iDicWUs As Dictionary(Of String, CD_WorkingUnit), ByVal dlgWU As Selveto.ALB.WorkingUnitAssignment.WorkingUnit)
        If oWP.collWorkers.Count() > 1 Then
            Throw New NotInPMSmodeException(NotInPMSmodeException.GetTooManyWUinVirtualWPmessage)
        End If

        If oWP.collWorkers.Count() = 1 Then
            ' If the same unit is already attached, return early so the workplace is not marked
            ' changed needlessly. Otherwise the single current unit at index 1 is detached first.
            If (dlgWU.ID.CompareTo(GetWorkingUnitPMS(oWP).sOID()) = 0) Then
                ' If the Working unit already is attached, we quit right here.
                Return
            End If

            oWP.collWorkers.Remove(1)
        End If

        Dim woku As CD_WorkingUnit = Nothing

        ' A unit created in the dialog is built once and added to the shared dictionary, so later
        ' workplaces showing the same dialog unit attach the same object.
        If Not iDicWUs.TryGetValue(dlgWU.ID, woku) Then
            woku = dlgWU.CreateCorrespondingWorkingUnit()
            iDicWUs.Add(woku.sOID(), woku)
        End If

        oWP.AttachWorkingUnit(woku)
    End Sub

    '---------------------------------------
    'Purpose:
    '
    'Inputs:    vsOID -
    '           vsName -
    '           vsOIDReal
    '           viCloneCount
    '           vbIdenticalWorkAreasForWorkplaces
    'Outputs:   none
    '
    'Date:      13.05.06
    'Change:
    '
    ' 04.12.2008
    '               Renamed from SetID() to SetData() and added parameters

    Friend Sub SetData(ByVal sOID As String, sOIDReal As String, sName As String, iCloneCount As Integer, bIdenticalWorkAreasForWorkplaces As Boolean)
        ' Clone count and the identical-work-areas flag are replaced together with the
        ' identifiers; they are not kept from earlier calls.
        mvarsOID = sOID
        mvarsOIDReal = sOIDReal
        mvarsName = sName
        m_iCloneCount = iCloneCount
        m_bIdenticalWorkAreasForWorkplaces = bIdenticalWorkAreasForWorkplaces
    End Sub

    '---------------------------------------
    'Purpose:
    '
    'Inputs:    vsOIDReal
    'Outputs:   none
    '
    'Date:      13.05.06
    'Change:
    '

    Friend Sub SetOIDReal(ByVal sOIDReal As String)
        mvarsOIDReal = sOIDReal
    End Sub

    '---------------------------------------
    'Purpose:
    '
    'Inputs:    none
    'Outputs:   none
    '
    'Date:      13.05.06
    'Change:
    '

    Public Sub New()
        MyBase.New()

        ' Everything TearDown releases is created here except the shelf templates. The
        ' changed-workplace collection is created at its declaration.
        m_colProductVariant = New CD_ProductVariantColl
        m_colMaterialRelations = New CD_MaterialRelationColl
        oLine = New CD_Line
        colAllowedBodyPoints = New CD_BodyPointColl
        colAllowedWorkAreas = New CD_WorkAreaColl
        colProcessRelations = New Collection
        m_collShelves = New CD_ShelfColl

        m_bFixLayout = False
    End Sub

    '---------------------------------------
    'Purpose:       Shows the dialog for the project settings
    '
    'Inputs:        none
    'Outputs:       none
    '

    Public Function ShowProjectSettingDialog() As enumReturnValue
        Dim oDlg As dlgProjectSettings
        Dim lOldMatAreaWidth As Integer

        ShowProjectSettingDialog = enumReturnValue.RV_FALSE

        oDlg = New dlgProjectSettings
        oDlg.SetShowMode(enumShowMode.SM_E5)
        Call oDlg.InitData()

        'Bring the application window to front
        'This is necessary to resolve a problem with RV C4.3.6
        Call oCApp.frmmain.Activate()
        'remove the link to the line, otherwise ERGO will crash
        oCV_Balancing.oForm.AddFlowALB.SelectedItem = Nothing

        gShowDialog(oDlg)

        ' An empty Tag means the dialog was closed without a choice, which is treated like
        ' "FALSE".
        If Len(oDlg.Tag) > 0 Then
            If oDlg.Tag = "TRUE" Then
                ' The old width must be read before SaveData overwrites the settings.
                lOldMatAreaWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                Call oDlg.SaveData()

                ' With advanced material planning, containers are repositioned only when the
                ' default material area width shrinks. Without it, they are repositioned after
                ' every confirmed change.
                If oFeature.IsAdvMatPlan Then
                    'We need to update layout only if material area width changed,
                    ' in another case the settings affects only logistic
                    If lOldMatAreaWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                        Call Me.lUpdateContainersPosition(True)
                    End If
                Else
                    Call Me.lUpdateContainersPosition(True)
                End If


                ShowProjectSettingDialog = enumReturnValue.RV_TRUE
            ElseIf oDlg.Tag = "UNDO" Then
                ShowProjectSettingDialog = enumReturnValue.RV_UNDO
            ElseIf oDlg.Tag = "FALSE" Then
                ShowProjectSettingDialog = enumReturnValue.RV_FALSE

                ' The product variant combo box is refreshed only on "FALSE". "TRUE" and "UNDO"
                ' leave it as it is.
                Call oCViewController.UpdatePVComboBox()
            End If
        Else
            ShowProjectSettingDialog = enumReturnValue.RV_FALSE
        End If

        Call oDlg.Close()
    End Function

    '---------------------------------------
    'Purpose:       returns the oCStation at the sequence number
    '
    'Inputs:        lSequenceNumber - the sequence number of the station.
    'Outputs:       the station or a Nothing is returned, if lSequenceNumber is
    '               invalid
    '

    Function GetStationFromSequenceNumber(ByRef lSequenceNumber As Integer) As CD_Station
        GetStationFromSequenceNumber = Nothing

        ' Sequence numbers are 1-based: valid values are 1 to Count. For example, with 3 stations,
        ' 0 and 4 return Nothing.
        If oCDAta.oLine.collStations.Count >= lSequenceNumber And lSequenceNumber > 0 Then
            GetStationFromSequenceNumber = oCDAta.oLine.collStations(lSequenceNumber)
        End If
    End Function

    '---------------------------------------
    'Purpose:       Tries to add a object's sOIDReal to the collection of
    '               OIDReals of workplaces which has to be transfered
    '               to C4 -> used in AddStationToWPWithChangedPRocessTimes
    'Inputs:        The Value which should be add to the collection
    'Outputs:       TRUE, if item is already in list, FALSE if not
    'Change:        23.11.05

    Function AddIDtoWPWithChangedProcessTimes(ByVal sOIDReal As String) As Boolean
        AddIDtoWPWithChangedProcessTimes = False

        ' Linear scan of the 1-based collection keeps the IDs unique. Adding "A" twice returns
        ' False the first time and True the second, and the count stays 1.
        For lIndex = 1 To m_colWPWithChangedProcessTimes.Count()
            If m_colWPWithChangedProcessTimes(lIndex) = sOIDReal Then
                AddIDtoWPWithChangedProcessTimes = True
                Exit For
            End If
        Next lIndex

        If Not AddIDtoWPWithChangedProcessTimes Then
            Call m_colWPWithChangedProcessTimes.Add(sOIDReal)
        End If
    End Function

    '---------------------------------------
    'Purpose:       Tries to add all sOIDReals contained in the station to the
    '               collection of OIDReals of workplaces which has to be
    '               transfered to C4 -> used in balancing
    'Inputs:        oStation - sOIDs of the workplaces should be added
    'Outputs:       none
    'Date:          09.05.06
    'Change:        25.02.2008
    '               Simplified method

    Function AddStationToWPWithChangedPRocessTimes(ByRef oStation As CD_Station) As Boolean
        ' Every workplace of the station is queued; IDs already present are skipped by
        ' AddIDtoWPWithChangedProcessTimes.
        For Each oWP As CD_Workplace In oStation.collWorkPlace
            Call AddIDtoWPWithChangedProcessTimes(oWP.sOIDReal())
        Next
    End Function

    '---------------------------------------
    'Purpose:       Searches a CD_ProcessColl from the Product Variant with
    '               sOID
    'Inputs:        sOID - the sOID of the Product Variant
    'Outputs:       Returns the CD_ProcessColl
    'Date:          05.02.2008
    'Change:        25.02.2008

    Function GetProcessList(ByRef sOID As String) As CD_ProcessColl
        GetProcessList = Nothing

        ' An unknown variant OID raises an error in the collection lookup. It is suppressed here,
        ' so the result stays Nothing.
        On Error Resume Next
        GetProcessList = m_colProductVariant(sOID).collProcessGraph
        On Error GoTo 0
    End Function

    '---------------------------------------
    'Purpose:       Searches a Product Variant with the given(real) OID.
    '               If found, the CD_ProductVariant is returned else nothing.
    '
    'Inputs:        sOID - the sOID of the Product Variant
    'Outputs:       Returns the CD_ProductVariant
    'Date:          05.02.2008
    'Change:        25.02.2008

    Function GetProductVariantFromsOID(ByRef sOID As Object) As CD_ProductVariant
        GetProductVariantFromsOID = Nothing

        On Error Resume Next
        ' IsItem guards the lookup, so an unknown OID returns Nothing.
        If m_colProductVariant.IsItem(sOID) Then
            GetProductVariantFromsOID = m_colProductVariant(sOID)
        End If


        On Error GoTo 0
    End Function

    '---------------------------------------
    'Purpose:       Shows the dialog for changes of the active product variant
    '
    'Inputs:        bAfterAddProductVariant: True, if the dialog for changing the
    '               active PV is called after adding a new PV to M4 (psa case)
    'Outputs:       returns FALSE, if dialog is canceled
    '

    Function ShowProductVariantDataDlg(ByRef bAfterAddProductVariant As Boolean) As enumReturnValue
        Dim oDlg As dlgChangeActivePV
        Dim sTag As String
        Dim oDlgNew As dlgNewChangeActivePV

        Dim oOldMainmodel As CD_ProductVariant

        ShowProductVariantDataDlg = enumReturnValue.RV_FALSE


        ' The main model is captured before the dialog, so material can be moved from the old main
        ' model to the new one afterwards.
        oOldMainmodel = Me.GetMainModel()

        'In P&MS mode rename the dialog:
        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
            oDlgNew = New dlgNewChangeActivePV

            Call gShowDialog(oDlgNew)

            sTag = oDlgNew.Tag
            Call oDlgNew.Close()
        Else
            oDlg = New dlgChangeActivePV

            Call gShowDialog(oDlg)
            sTag = oDlg.Tag
            Call oDlg.Close()
        End If

        ' Tag values: "" and unknown values give RV_FALSE, "OK" applies the change, and "CANCEL"
        ' gives RV_UNDO.
        If sTag = "" Then
            ShowProductVariantDataDlg = enumReturnValue.RV_FALSE
        ElseIf sTag = "OK" Then
            ' Right after a variant was added, the main model change is not handled here.
            ' Otherwise, in part and module supplier mode no balancing runs and RV_TRUE is
            ' returned.
            If Me.bMainModelChanged And Not bAfterAddProductVariant Then
                If oFeature.IsFeatureSet(enumFeature.F_ENHANCED_LOGISTICS) Then
                    Call oCDAta.MakeMaterialActive(Me.GetMainModel, oOldMainmodel)
                End If

                If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
                    'In C5 Balance is still missing
                    ShowProductVariantDataDlg = enumReturnValue.RV_TRUE
                Else
                    ShowProductVariantDataDlg = oCBalancing.DoAutomaticBalancing(True, Nothing, True, False)
                End If

                ' The flag is reset only after the change was handled, so a later call does not
                ' repeat the material move or balancing.
                oCDAta.bMainModelChanged = False
            Else
                ShowProductVariantDataDlg = enumReturnValue.RV_TRUE
            End If

            Call oCApp.frmmain.UpdateActiveProductVariantLabel()
        ElseIf sTag = "CANCEL" Then
            ShowProductVariantDataDlg = enumReturnValue.RV_UNDO
        Else
            ShowProductVariantDataDlg = enumReturnValue.RV_FALSE
        End If


    End Function

    '---------------------------------------
    'Purpose:       Shows the dialog for adding a product variant
    '
    'Inputs:        none
    'Outputs:       none
    '
    'Date:          05.02.2008
    'Change:

    Function ShowAddProductVariantDialog() As enumReturnValue
        Dim oDlg As dlgLoadProductVariant

        oDlg = New dlgLoadProductVariant
        Call gShowDialog(oDlg)

        ShowAddProductVariantDialog = oDlg.eResult
        Call oDlg.Close()
    End Function

    '---------------------------------------
    'Purpose:       Checks first, if the from M4 loaded product variant has all
    '               neccessary data - if not a msgbox is shown, and FALSE
    '               is returned.Otherwise add it to the collection
    '               m_colProductVariant
    '
    ' 07.05.09
    '               Added duplicate check for process graphs.
    '
    Private Function UpdateAfterAddProVariant_IsPVOk(ByRef oProductVariant As CD_ProductVariant, ByVal bDuplicatePV As Boolean) As Boolean
        Dim oExistentProductVariant As CD_ProductVariant
        Dim oProcess As CD_Process
        Dim oLoadedProductVariant As CD_ProductVariant


        ' An identifier made only of non-alphanumeric characters, e.g. "--", counts as empty.
        If CD_Label.RemoveNonAlphanumericCharacters(oProductVariant.sIdentifier) = "" Then
            Call MsgBox(TT("This product variant has an empty identifier."), MsgBoxStyle.OkOnly, TT("Load Error"))
            UpdateAfterAddProVariant_IsPVOk = False
            Exit Function
        End If

        'check for duplicate identifier
        For Each oExistentProductVariant In modMain.oCDAta.colProductVariant
            ' The variant itself may already be in the collection; the sOID match keeps it from
            ' being reported as its own duplicate.
            If oProductVariant.sOID = oExistentProductVariant.sOID Then
                Continue For
            End If

            ' new variant has the same identifier as already existing pv's
            If CD_Label.RemoveNonAlphanumericCharacters(oExistentProductVariant.sIdentifier) = CD_Label.RemoveNonAlphanumericCharacters(oProductVariant.sIdentifier) Then
                Call MsgBox(TT("This product variant has an Identifier which already exists in another product variant in the balancing."), MsgBoxStyle.OkOnly, TT("Load Error"))
                UpdateAfterAddProVariant_IsPVOk = False
                Exit Function
            End If
        Next

        ' With bDuplicatePV set, the existence check and the add to the client are skipped.
        If Not bDuplicatePV Then
            'Do not add the PV to the balancing in C4
            '(assume that the PV will arrive later with a M4 update)
            'check, if the PV already exists in the balancing
            oLoadedProductVariant = modMain.oCDAta.GetProductVariantFromsOID(oProductVariant.sOID)

            If Not oLoadedProductVariant Is Nothing Then
                Call MsgBox(TT("This product variant exists already in the balancing."), MsgBoxStyle.OkOnly, TT("Load Error"))
                UpdateAfterAddProVariant_IsPVOk = False
                Exit Function
            End If

            'Add it to the collection of product variants
            If Not modMain.oCDAtaMan.oCE5_Client.AddProductVariant(oProductVariant) Then
                UpdateAfterAddProVariant_IsPVOk = False
                Exit Function
            End If
        End If

        ' Now, does this loaded variant contains a process, which is already
        ' in the process graph
        For Each oProcess In oProductVariant.collProcessGraph
            For Each oExistentProductVariant In modMain.oCDAta.colProductVariant
                ' The new variant's own processes are skipped; only processes in other variants
                ' count as duplicates.
                If oExistentProductVariant.sOID = oProductVariant.sOID Then
                    Continue For
                End If

                If oExistentProductVariant.collProcessGraph.GetObjFromOID(oProcess.sOID) IsNot Nothing Then
                    Call MsgBox(gFPrint(TT("The process %1 already exists in process graph %2."), New Object() {oProcess.sNR, oExistentProductVariant.sName}) & vbCrLf & TT("The process graph could not be added!"), MsgBoxStyle.Critical, TT("Load Error"))
                    UpdateAfterAddProVariant_IsPVOk = False
                    Exit Function
                End If
            Next
        Next

        'Now check the cyclics of the graph, connections, direct and indirect
        '
        If Not modMain.oCBalancing.CheckLoop() Then
            UpdateAfterAddProVariant_IsPVOk = False
            Exit Function
        End If

        'Now the Variant has to be checked for double mehrmann lines
        'which are switching the line direction for WPs in the graph
        modMain.oCBalancing.IsDoubleMehrmann()

        'Check, if graph is ok
        '
        If Not modMain.oCBalancing.IsGraphOk() Then
            UpdateAfterAddProVariant_IsPVOk = False
            Exit Function
        End If

        'Check, if there are connections between stations on different lines
        '
        modMain.oCBalancing.IsMehrmannOk()

        'Do last presence check of processes in the graph
        'process must not be two times in a variant
        '
        If Not modMain.oCBalancing.IsSameProcessInVariantOk() Then
            UpdateAfterAddProVariant_IsPVOk = False
            Exit Function
        End If

        UpdateAfterAddProVariant_IsPVOk = True
    End Function

End Class
