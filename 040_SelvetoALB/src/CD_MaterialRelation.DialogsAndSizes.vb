' Provides the planning dialogs and the size arithmetic for one material relation. It opens the
' material-planning and shelf-planning dialogs and writes back accepted input. When the planning
' kind changes, it moves this relation, and with the logistics tab all relations of the material,
' between container areas and outside corners, then merges containers at the scope the balancing
' setting chooses. The count functions derive the containers needed and the containers along the
' line. The size functions turn one container's, a shelf's, a fixed area's or a locked area's
' geometry into overall and total length and width, and the reset routines re-home the relation to
' the workplace's current station and side.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class CD_MaterialRelation
	Implements _CDDataObject
	
	' Private data variables:
	

#Region "Properties"
	
	
	''' <summary>
	''' Shows dlgMaterialPlanning for this relation and returns True only when it closes with Tag
	''' "OK". It then saves the data and, with advanced material planning on, propagates changes to
	''' the other relations of the material. bReadonly goes to InitData. Unless bCalledDirectly is
	''' True, dlgProcess is shown again afterwards if it is hidden.
	''' </summary>
	Public Function ShowMaterialPlanningDialog( _
        Optional ByRef bReadonly As Boolean = False, _
        Optional ByRef bCalledDirectly As Boolean = False) As Boolean
		' Any error jumps to the handler, which reports it through gReportError. The result stays
		' at whatever was assigned before the error: False unless the OK branch already set True.
		On Error GoTo ErrorHandler
		
		Dim oMaterialPlanningForm As dlgMaterialPlanning
		Dim bContainerDataExists As Boolean
		' sOldMaterialData captures the mode data before the dialog is shown, and sActiveModeData
		' captures it after saving. Comparing the two is the only test for a changed kind of
		' planning.
		Dim sOldMaterialData As String
		Dim sActiveModeData As String
		Dim oActMaterialRelation As CD_MaterialRelation
		
		' The acting relation starts as Me but can later be replaced by the first relation in
		' collAllMatRelsForMaterial. From then on, reassignment, attribute copying and merging act
		' on that relation, while the H_UPDATE submits still name Me.
		oActMaterialRelation = Me
		
		bContainerDataExists = False
		oMaterial = oActMaterialRelation.oMaterial
		
		' Check if container name is filled with data
        If oActMaterialRelation.HasContainer Then
            If Len(oActMaterialRelation.oMaterial.oContainer.sName) > 0 Then
                bContainerDataExists = True
            End If
        End If
		
		oMaterialPlanningForm = New dlgMaterialPlanning
		
		' InitData must come before LoadData. The snapshot is taken after loading and before the
		' dialog is shown, so it holds the stored state rather than the user's edits.
		oMaterialPlanningForm.InitData(oActMaterialRelation, bReadonly)
		oMaterialPlanningForm.LoadData()
		oMaterialPlanningForm.SnapActiveModeData(sOldMaterialData)
	    ' The dialog reports its outcome only through Tag. "OK" accepts, and any other value is
	    ' treated as cancel below.
	    gShowDialog(oMaterialPlanningForm)

        ' Check if the initialization process done a reset
        If (oMaterialPlanningForm.Tag = "OK") Then

            ' The dialog data is saved before anything is propagated, so the second snapshot and
            ' the sibling relations see the new values.
            oMaterialPlanningForm.SaveData()
            ShowMaterialPlanningDialog = True

            ' All propagation, reassignment and merging below runs only when the advanced material
            ' planning feature is on. Without it, an accepted dialog only saves.
            If oFeature.IsAdvMatPlan Then
                'Die anderen MAtRels sollen hier auch mit den neuen Eigenschaften versorgt werden

                If oActMaterialRelation.bHasLogisticData Then
                    ' When the relation carries logistic data but the dialog was not on the
                    ' logistics tab, the first relation of the material takes over if it is
                    ' visible in the container area. Otherwise Me stays the acting relation.
                    If Not oActMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                        If CType(collAllMatRelsForMaterial.Item(1), CD_MaterialRelation).bIsVisibleInContainerArea() Then
                            oActMaterialRelation = CType(collAllMatRelsForMaterial.Item(1), CD_MaterialRelation)
                        End If
                    End If
                End If

                Dim lActMtrRel As Integer
                Dim oContainerArea As CD_ContainerArea
                Dim oOutsideCorner As CD_OutsideCorner

                oMaterialPlanningForm.SnapActiveModeData(sActiveModeData)

                ' A zero compare means the kind of planning did not change. In that case no
                ' placement is touched, no attributes are copied, no merge runs and no update is
                ' submitted.
                If String.Compare(sOldMaterialData, sActiveModeData) <> 0 Then
                    'Delete Data if the Kind of Planning has changed

                    If Not oActMaterialRelation.bIsInShelf Then
                        'falls auf keinem Stapelplatz
                        '... und im MaterialArea ---> ContainerArea wird gelöscht
                        '... und im Ecke --> Ecke wird gelöscht
                        '... und im fixed Area --> MaterialArea wird gelöscht
                        '... und wenn LOgistikeinsatzplanung auf der hinteren Seite einer Containerarea bin ich nicht auf der kleinen Seite (siehe Seite 15/16 Spezifikation)"

                        oContainerArea = oActMaterialRelation.oContainerArea
                        ' A relation sitting in a container area is moved out to that area's
                        ' outside corner and its container area is cleared. On the logistics tab
                        ' this happens to every relation of the material. On other tabs it happens
                        ' only to the acting relation.
                        If Not (oContainerArea Is Nothing) Then

                            'Bei der LOgistikeinsatzplanung wird Container für alle MaterialRels der Containerarea gelöscht
                            If oActMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                                For lActMtrRel = 1 To collAllMatRelsForMaterial.Count
                                    CType(collAllMatRelsForMaterial.Item(lActMtrRel), CD_MaterialRelation).oOutsideCorner = oContainerArea.oOutsideCorner
                                    CType(collAllMatRelsForMaterial.Item(lActMtrRel), CD_MaterialRelation).oContainerArea = Nothing
                                Next lActMtrRel
                            Else
                                oActMaterialRelation.oOutsideCorner = oContainerArea.oOutsideCorner
                                oActMaterialRelation.oContainerArea = Nothing
                            End If
                        End If

                        ' oOutsideCorner is read after the step above, so a relation just moved
                        ' out of its container area passes here too. The corner is written again
                        ' and the container area is cleared again, which makes every relation
                        ' share the acting relation's corner on the logistics tab.
                        oOutsideCorner = oActMaterialRelation.oOutsideCorner
                        If Not (oOutsideCorner Is Nothing) Then
                            'Bei der LOgistikeinsatzplanung wird Container für alle MaterialRels der Ecke gelöscht
                            If oActMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                                For lActMtrRel = 1 To collAllMatRelsForMaterial.Count
                                    CType(collAllMatRelsForMaterial.Item(lActMtrRel), CD_MaterialRelation).oOutsideCorner = oOutsideCorner
                                    CType(collAllMatRelsForMaterial.Item(lActMtrRel), CD_MaterialRelation).oContainerArea = Nothing
                                Next lActMtrRel
                            Else
                                oActMaterialRelation.oOutsideCorner = oOutsideCorner
                                oActMaterialRelation.oContainerArea = Nothing
                            End If
                        End If

                        'Zu löschende Attribute sind nun gelöscht

                        'Bei der Logistikeinsatzplanung werden hier alle neuen Attribute von Materiel oder Materialarea geholt

                        If oActMaterialRelation.bHasLogisticData And oActMaterialRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then

                            ' On the logistics tab with logistic data, each relation that now has
                            ' neither a container area nor an outside corner is placed where Me
                            ' sits. Me's container area is preferred, then Me's outside corner.
                            ' Relations that still have a place are skipped.
                            Dim oMaterialRelation As CD_MaterialRelation

                            'Die anderen MAtRels sollen
                            'hier in der Logistikeinsatzplanung auch
                            'mit den neuen Eigenschaften versorgt werden

                            For Each oMaterialRelation In collAllMatRelsForMaterial
                                ' Deleted Container must not placed automatically
                                If Not IsSomething(oMaterialRelation.oContainerArea) And Not IsSomething(oMaterialRelation.oOutsideCorner) Then
                                    ' Dieser block wird nur wahr fuer den Fall dass der ContainerInhalt vorher nicht auf die FLaeche passt
                                    ' oder bewusst runtergespielt wurde
                                    If IsSomething(Me.oContainerArea) Then
                                        ' If Me has neither an area nor a corner, the relation
                                        ' stays unplaced. It is still recalculated, marked visible
                                        ' and inserted into the view.
                                        oMaterialRelation.oContainerArea = Me.oContainerArea
                                    ElseIf IsSomething(Me.oOutsideCorner) Then
                                        oMaterialRelation.oOutsideCorner = Me.oOutsideCorner
                                    End If
                                    'Calculate New AreaSize
                                    oMaterialRelation.RecalcMaterialAreaSize()

                                    ' The relation is marked visible before it is submitted with
                                    ' H_INSERT, so the view adds it as a shown container.
                                    oMaterialRelation.bContainerIsVisible = True
                                    oCViewController.Submit(oMaterialRelation, enumHint.H_INSERT)
                                End If

                            Next

                            ' After the loop, the first relation of the material becomes the
                            ' acting one for the attribute copy and the merge that follow.
                            oActMaterialRelation = CType(collAllMatRelsForMaterial.Item(1), CD_MaterialRelation)

                        End If

                        '# Copy common attributes
                        oCDAta.CopyMaterialPlanningAtributesOnMergedConts(oActMaterialRelation)


                        'Changed to see the numbers of the area immediately
                        oCViewController.Submit(Me, enumHint.H_UPDATE)

                        ' The merge scope follows the balancing setting. Material-area scope
                        ' merges on the relation's container area, or on the area owning its
                        ' outside corner. Station scope merges on that area's station. Any other
                        ' setting merges nothing, and a relation with neither area nor corner is
                        ' also not merged.
                        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                            '# Change also the automatic handling
                            If Not oActMaterialRelation.oContainerArea Is Nothing Then
                                oActMaterialRelation.oContainerArea.MergeContainers(True, False, False)
                            Else
                                If Not oActMaterialRelation.oOutsideCorner Is Nothing Then
                                    oActMaterialRelation.oOutsideCorner.oContainerArea.MergeContainers(True, False, False)
                                End If
                            End If

                        ElseIf oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            If Not oActMaterialRelation.oContainerArea Is Nothing Then
                                oActMaterialRelation.oContainerArea.oStation.MergeContainers(True, False, False)
                            Else
                                If Not oActMaterialRelation.oOutsideCorner Is Nothing Then
                                    oActMaterialRelation.oOutsideCorner.oContainerArea.oStation.MergeContainers(True, False, False)
                                End If
                            End If

                        End If

                    Else

                        ' Shelf relations keep their placement. Only the common attributes are
                        ' copied, the same scope-dependent merge runs, and an update for Me is
                        ' submitted.
                        If oActMaterialRelation.bIsInShelf Then

                            '# Copy common attributes
                            oCDAta.CopyMaterialPlanningAtributesOnMergedConts(oActMaterialRelation)

                            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then
                                '# Change also the automatic handling

                                If Not oActMaterialRelation.oContainerArea Is Nothing Then
                                    oActMaterialRelation.oContainerArea.MergeContainers(True, False, False)
                                Else
                                    If Not oActMaterialRelation.oOutsideCorner Is Nothing Then
                                        oActMaterialRelation.oOutsideCorner.oContainerArea.MergeContainers(True, False, False)
                                    End If
                                End If

                            Else
                                If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                                    If Not oActMaterialRelation.oContainerArea Is Nothing Then
                                        oActMaterialRelation.oContainerArea.oStation.MergeContainers(True, False, False)
                                    Else
                                        If Not oActMaterialRelation.oOutsideCorner Is Nothing Then
                                            oActMaterialRelation.oOutsideCorner.oContainerArea.oStation.MergeContainers(True, False, False)
                                        End If
                                    End If
                                End If

                            End If

                            ' In the shelf branch, the update for Me is sent after the merge, so
                            ' the view shows merged results.
                            oCViewController.Submit(Me, enumHint.H_UPDATE)

                        End If

                    End If

                End If

            End If

        Else
            ' communicates with clients
            ShowMaterialPlanningDialog = False

            ' On cancel the result is False, but Me is still submitted with H_UPDATE so views
            ' refresh with the unchanged data.
            oCViewController.Submit(Me, enumHint.H_UPDATE)

        End If
		
        'dlg Prozess wurde geschlossen
        If Not bCalledDirectly Then
            ' When the method was not called directly, the process dialog is shown again after
            ' this dialog ends, but only if it is not already visible.
            If Not dlgProcess.Visible Then
                gShowDialog(dlgProcess)
            End If
        End If
		
		' The form is closed only on the normal path. The error path exits without closing it.
		oMaterialPlanningForm.Close()
		Exit Function
		
ErrorHandler: 
		gReportError("ShowMaterialPlanningDialog", Err.Number, Err.Description, False, 16, "")

    End Function

    ''' <summary>
    ''' Shows dlgShelfPlanning loaded with oShelf and returns True only when it closes with Tag
    ''' "OK", after SaveData has stored the input. An empty Tag or any other value returns False
    ''' without saving. Errors are reported under the qualified class name, and the function then
    ''' returns its default of False.
    ''' </summary>
    Private Function ShowShelfPlanningDialog() As Boolean
        On Error GoTo ErrorHandler

        Dim oShelfPlanningDlg As dlgShelfPlanning

        oShelfPlanningDlg = New dlgShelfPlanning
        oShelfPlanningDlg.LoadData(oShelf)

        gShowDialog(oShelfPlanningDlg)
        If oShelfPlanningDlg.Tag <> "" Then
            ' OK -Button pressed

            If oShelfPlanningDlg.Tag = "OK" Then
                ' OK -Button pressed
                oShelfPlanningDlg.SaveData()
                ShowShelfPlanningDialog = True
            End If
        End If
        oShelfPlanningDlg.Close()

        Exit Function

ErrorHandler:
        gReportError("CD_MAterialRelation::ShowShelfPlanningDialog", Err.Number, Err.Description, False, 16, "")

    End Function


#End Region

#Region "Additional Functionality / IP Methodes"

'================================================================================
'= 1. first calculate equal distributed containers
'=   => needs to update SekBeschickung, Number
'= 2. Calculate Interval of containers

'================================================================================
Friend Function lAlongLine( _
                    Optional ByRef lNewStapel As Integer = -1, _
                    Optional ByRef lNewBehind As Integer = -1, _
                    Optional ByRef lNewContainerQuantity As Integer = -1) As Integer

    ' Returns the number of containers along the line. With no argument, the stored mvarlAlongLine
    ' is returned unchanged. With any argument, the parts quantity is divided by the stack value
    ' and Cap is applied, and that count is divided by the behind value and Cap is applied again.
    ' For example, quantity 10 and stack 4 give Cap(2.5), and that count divided by behind gives
    ' the result through a second Cap.
    With oCCallStack
        .Add("CD_MaterialRelation::lAlongLine")


        Dim lStapel, lBehind, lPartsQuantity As Integer

        ' -1 means "use the stored value" for each parameter separately. Passing just one argument
        ' still forces a new calculation, with stored values for the other two.
        If lNewStapel = -1 Then
            lStapel = Me.lStaple
        Else
            lStapel = lNewStapel
        End If

        If lNewBehind = -1 Then
            lBehind = Me.lBehind
        Else
            lBehind = lNewBehind
        End If

        If lNewContainerQuantity = -1 Then
            lPartsQuantity = mvarlContainerQuantity
        Else
            lPartsQuantity = lNewContainerQuantity
        End If


        'lStaple of the "virtual" material
        'lBehind of the material
        'lContainerQuantity of the material ???????
        If lNewStapel = -1 And lNewBehind = -1 And lNewContainerQuantity = -1 Then
            ' The computed branch does not write back to mvarlAlongLine, so later calls without
            ' arguments keep returning the old stored value.
            lAlongLine = mvarlAlongLine

        Else
            ' new

            Dim nNumber As Double
            Dim lNumberQuantity As Integer

            nNumber = lPartsQuantity / lStapel
            lNumberQuantity = Cap(nNumber)

            nNumber = lNumberQuantity / lBehind
            lAlongLine = Cap(nNumber)


        End If

        ' The call-stack entry pushed on entry is removed on every path, because both branches
        ' fall through to this line.
        oCCallStack.RemoveLast()

    End With

End Function


''' <summary>
''' Derives how many containers hold the stock of the material. oMaterial.GetBestand gets the stock
''' from the Beschickung value and the safety factor, the stock is divided by the parts per
''' container, and Cap is applied. For example, 250 parts at 100 per container give Cap(2.5). -1 in
''' either argument means the stored mvarlBeschickung or mvardSafety. The result is 0 when the
''' relation has no container.
''' </summary>
Friend Function lContainerQuantity( _
                      Optional ByRef lNewBeschickung As Integer = -1, _
                      Optional ByRef dNewSafety As Double = -1) As Integer

    'UPGRADE_NOTE: lTotalContainer wurde aktualisiert auf lTotalContainer_Renamed.
    'UPGRADE_NOTE: lBeschickung wurde aktualisiert auf lBeschickung_Renamed.
    'UPGRADE_NOTE: lQuantity wurde aktualisiert auf lQuantity_Renamed.
    Dim dSafety As Double
    Dim lBeschickung_Renamed As Integer, lQuantity_Renamed As Integer, lTotalContainer_Renamed As Integer
    With oCCallStack
        .Add("CD_MaterialRelation::lContainerQuantity")

        If lNewBeschickung = -1 Then
            lBeschickung_Renamed = mvarlBeschickung
        Else
            lBeschickung_Renamed = lNewBeschickung
        End If
        If dNewSafety = -1 Then
            dSafety = mvardSafety
        Else
            dSafety = dNewSafety
        End If


        If HasContainer() Then
            If IsNothing(lNewBeschickung) And IsNothing(dNewSafety) Then
                lContainerQuantity = mvarlContainerQuantity
            Else
                lQuantity_Renamed = oMaterial.GetBestand(lBeschickung_Renamed, dSafety)
                ' A parts quantity of zero or less gives 0 containers instead of a division by
                ' zero.
                If oMaterial.oContainer.lPartsQuantity > 0 Then
                    Dim nNumber As Double
                    nNumber = lQuantity_Renamed / oMaterial.oContainer.lPartsQuantity
                    lTotalContainer_Renamed = Cap(nNumber)
                Else
                    lTotalContainer_Renamed = 0
                End If
                lContainerQuantity = lTotalContainer_Renamed
                ' The computed count is cached in mvarlContainerQuantity, which is the default
                ' quantity lAlongLine uses when no quantity is passed.
                mvarlContainerQuantity = lContainerQuantity
            End If
        Else
            ' Without a container the result is 0, and the cached container quantity is left
            ' unchanged.
            lContainerQuantity = 0
        End If

        oCCallStack.RemoveLast()

    End With
End Function

''' <summary>
''' Returns the length of one unit along the line. A locked area uses its own geometry length, and
''' the fixed-area tab uses dFixLength. Otherwise the container's length is used, or its width when
''' the relation is rotated. With no container and neither case, the function returns its default of
''' 0.
''' </summary>
Public Function GetOneContainerLength() As Integer
    If bIsLockedArea Then
        GetOneContainerLength = pGeometry.Length

    Else
        If eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            GetOneContainerLength = dFixLength
        Else
            If HasContainer() Then
                ' Check if rotated
                If mvarbRotated Then
                    GetOneContainerLength = m_oMaterial.oContainer.pGeometry.Width
                Else
                    GetOneContainerLength = m_oMaterial.oContainer.pGeometry.Length
                End If
            End If
        End If
    End If

End Function

''' <summary>
''' Mirrors GetOneContainerLength. A locked area gives its geometry width, and the fixed-area tab
''' gives dFixWidth. A container gives its width, or its length when rotated, so length and width
''' always form a swapped pair under rotation.
''' </summary>
Public Function GetOneContainerWidth() As Integer

    If bIsLockedArea Then
        GetOneContainerWidth = pGeometry.Width
    Else
        ' Fix
        If eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
            GetOneContainerWidth = dFixWidth
        Else
            ' normal material
            If HasContainer() Then
                ' Check if rotated
                If mvarbRotated Then
                    GetOneContainerWidth = m_oMaterial.oContainer.pGeometry.Length
                Else
                    GetOneContainerWidth = m_oMaterial.oContainer.pGeometry.Width
                End If
            End If
        End If
    End If


End Function


''' <summary>
''' Height does not depend on rotation, fixed area or locked area. It is the container's geometry
''' height, or 0 when there is no container.
''' </summary>
Public Function GetOneContainerHeight() As Integer


    If HasContainer() Then
        GetOneContainerHeight = m_oMaterial.oContainer.pGeometry.Heigth
    End If

End Function

'================================================================================
'= Calculates the Receptor overall width for a shelf, or the overall width of a materialrelation
Friend Function GetOverallWidth(Optional ByRef lNewBehind As Integer = -1, _
                                Optional ByRef bNewRotated As Object = Nothing) As Integer
    ' For a shelf, the overall width is the shelf's outer width, or its outer length when rotated.
    ' For container material, it is behind times the container width, or times the container
    ' length when rotated. For example, behind 3 with a width of 400 gives 1200. Anything else
    ' gives 0.
    Dim lBehind As Integer
    Dim bRotated As Boolean

    If lNewBehind = -1 Then
        lBehind = Me.lBehind
    Else
        lBehind = lNewBehind
    End If

    ' bNewRotated is an Object so that "not passed" (Nothing) can be told apart from an explicit
    ' False. Only Nothing falls back to mvarbRotated.
    If IsNothing(bNewRotated) Then
        bRotated = mvarbRotated
    Else
        bRotated = bNewRotated
    End If


    If bIsShelf Then
        If bRotated Then
            GetOverallWidth = oShelf.pOuterGeometry.Length
        Else
            GetOverallWidth = oShelf.pOuterGeometry.Width
        End If

    ElseIf HasContainer() Then            'ContainerMaterial
        If bRotated Then
            GetOverallWidth = lBehind * oMaterial.oContainer.pGeometry.Length
        Else
            GetOverallWidth = lBehind * oMaterial.oContainer.pGeometry.Width
        End If
    Else
        GetOverallWidth = 0
    End If
End Function


''' <summary>
''' Rotation must always be passed here, while lNewAlongLine = -1 means the stored mvarlAlongLine. A
''' container gives along-line count times container length, or times width when rotated, which is
''' the opposite pairing to GetOverallWidth. For example, 5 along the line at length 300 gives 1500.
''' A shelf gives its outer length, or width when rotated, and anything else gives 0.
''' </summary>
Friend Function GetOverallLength(ByVal lNewAlongLine As Integer, _
                                 ByVal bNewRotated As Boolean) As Integer
    Dim lAlongLine As Integer
    Dim bRotated As Boolean

    If lNewAlongLine = -1 Then
        lAlongLine = mvarlAlongLine
    Else
        lAlongLine = lNewAlongLine
    End If

    bRotated = bNewRotated

    If bIsShelf Then
        If bRotated Then
            GetOverallLength = oShelf.pOuterGeometry.Width
        Else
            GetOverallLength = oShelf.pOuterGeometry.Length
        End If

    ElseIf HasContainer Then            'ContainerMaterial
        If bRotated Then
            ' check if interval or length
            GetOverallLength = lAlongLine * oMaterial.oContainer.pGeometry.Width
        Else
            GetOverallLength = lAlongLine * oMaterial.oContainer.pGeometry.Length
        End If

    Else
        GetOverallLength = 0
    End If
End Function


''' <summary>
''' The checks run in a fixed order: locked area, then shelf, then fixed area, then container
''' geometry. The first flag that is set decides the branch. Results are rounded to 2 decimals
''' through Decimal, except the shelf value, which is returned as is.
''' </summary>
Friend Function GetTotalLength() As Double
    Dim vObject As Object

    If m_bIsLockedArea Then
        ' The locked area is put into an Object variable only for the IsSomething test. A set flag
        ' without a locked-area object gives 0.
        vObject = m_oLockedArea

        If IsSomething(vObject) Then
            GetTotalLength = Math.Round(CDec(m_oLockedArea.GetLength()), 2)
        Else
            GetTotalLength = 0
        End If
    ElseIf m_bIsShelf Then
        vObject = m_oShelf

        If IsSomething(vObject) Then
            GetTotalLength = m_oShelf.pOuterGeometry.Length
        Else
            GetTotalLength = 0
        End If

    ElseIf m_bFix Then
        GetTotalLength = Math.Round(dFixLength, 2)
    Else
        ' The container case uses the stored along-line count and the stored rotation through
        ' GetOverallLength.
        GetTotalLength = Math.Round(CDec(GetOverallLength(-1, mvarbRotated)), 2)
    End If
End Function


''' <summary>
''' Uses the same order of cases as GetTotalLength. In the locked-area branch, presence is tested on
''' m_oContainerArea. The width then comes from the locked area's GetWidthNew when IsNewLockedArea
''' is on, or from the container area's geometry width when it is off.
''' </summary>
Friend Function GetTotalWidth() As Double
    Dim vObject As Object

    If m_bIsLockedArea Then
        vObject = m_oContainerArea

        If IsSomething(vObject) Then

            If oFeature.IsNewLockedArea Then
                GetTotalWidth = Math.Round(CDec(m_oLockedArea.GetWidthNew()), 2)
            Else
                GetTotalWidth = Math.Round(CDec(m_oContainerArea.pGeometry.Width), 2)
            End If
        Else
            GetTotalWidth = 0
        End If

    ElseIf m_bIsShelf Then
        vObject = m_oShelf

        If IsSomething(vObject) Then
            GetTotalWidth = m_oShelf.pOuterGeometry.Width
        Else
            GetTotalWidth = 0
        End If

    ElseIf m_bFix Then
        GetTotalWidth = Math.Round(mvardFixWidth, 2)
    Else
        ' GetOverallWidth without arguments falls back to the stored behind value and rotation.
        GetTotalWidth = Math.Round(CDec(GetOverallWidth()), 2)
    End If
End Function



''' <summary>
''' Re-homes the relation to the station and container-area side of its workplace, then recalculates
''' container positions on each affected area. With neither bFixPos nor bFixSide set, it does
''' nothing unless the relation sits in a container area whose recorded station differs from the
''' workplace's station. CalcContainerPositions always receives the inverse of bUpdateScreen, and
''' views are notified only when bUpdateScreen is True.
''' </summary>
Public Sub ResetContainerPositionAttr(Optional ByRef bUpdateScreen As Boolean = True)
    Dim eOldSide, eCurSide As enumSide
    Dim oStation, oNewStation, oCurStation As CD_Station

    If Not bFixPos And Not bFixSide Then
        If oContainerArea Is Nothing Then Exit Sub
        If sStationOID = oContainerBunch.oProcess.oWorkplace.oStation.sOID Then Exit Sub
    End If

    ' bFixPos clears both flags. The side is then taken from the workplace, and the station is
    ' taken from the workplace as well.
    If bFixPos Then
        bFixPos = False
        bFixSide = False

        eOldSide = eSide
        eCurSide = oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide()

        oStation = oContainerBunch.oProcess.oWorkplace.oStation
        If oContainerBunch.oProcess.oWorkplace.oStation.sOID <> sStationOID Then
            ' The old station must be looked up by sStationOID before sStationOID is overwritten
            ' on the next line, because the old OID is lost afterwards.
            oCurStation = CType(oCDAta.GetObjFromOID(sStationOID), CD_Station)
            sStationOID = oStation.sOID
        Else
            oCurStation = oStation
        End If

        ' eOldSide was captured before eSide changes, so the area on the old side can still be
        ' recalculated below.
        If eCurSide <> eSide Then
            eSide = eCurSide
        End If

        ' The area on the old side of the old station is always recalculated, whether or not the
        ' station or side changed.
        oCurStation.oContainerArea(eOldSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

        If bUpdateScreen Then
            oCViewController.Submit(oCurStation.oContainerArea(eOldSide), enumHint.H_UPDATE)
        End If

        ' The new station's area on the new side is recalculated only when the station itself
        ' changed.
        If oCurStation.sOID <> oStation.sOID Then

            oStation.oContainerArea(eCurSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then
                oCViewController.Submit(oStation.oContainerArea(eCurSide), enumHint.H_UPDATE)
            End If
        End If

    ElseIf bFixSide Then
        ' bFixSide clears only itself. The station stays the one recorded in sStationOID, and only
        ' the side follows the workplace.
        bFixSide = False

        eOldSide = eSide
        eCurSide = oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide()

        oCurStation = CType(oCDAta.GetObjFromOID(sStationOID), CD_Station)

        If eCurSide <> eSide Then
            eSide = eCurSide
        End If

        oCurStation.oContainerArea(eOldSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

        If bUpdateScreen Then oCViewController.Submit(oCurStation.oContainerArea(eOldSide), enumHint.H_UPDATE)

        ' When the side changed, the area on the new side is recalculated as well. When it did
        ' not, the single recalculation above is enough.
        If eOldSide <> eCurSide Then
            oCurStation.oContainerArea(eCurSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then oCViewController.Submit(oCurStation.oContainerArea(eCurSide), enumHint.H_UPDATE)
        End If

    Else
        ' In the default case the relation keeps its side but moves to the workplace's station.
        ' With advanced material planning, it takes the new station's outside corner on that side
        ' and is removed from its current container area under its own OID. Without it, it points
        ' directly at the new station's container area on that side.
        If sStationOID <> oContainerBunch.oProcess.oWorkplace.oStation.sOID Then
            oCurStation = oContainerArea.oStation
            oNewStation = oContainerBunch.oProcess.oWorkplace.oStation
            eOldSide = oContainerArea.eSide
            eCurSide = oContainerArea.eSide

            If oFeature.IsAdvMatPlan Then
                oOutsideCorner = oNewStation.oContainerArea(oContainerArea.eSide).oOutsideCorner
                If Not (oContainerArea Is Nothing) Then
                    oContainerArea.RemoveContainer(sOID(), False, False)
                End If
            Else
                oContainerArea = oNewStation.oContainerArea(oContainerArea.eSide)
            End If

            ' The station OID is updated only after the old station and side were read from
            ' oContainerArea, so the old area can still be recalculated next.
            sStationOID = oNewStation.sOID

            oCurStation.oContainerArea(eOldSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then
                oCViewController.Submit(oCurStation.oContainerArea(eOldSide), enumHint.H_UPDATE)
            End If

            If oCurStation.sOID <> oNewStation.sOID Then

                oNewStation.oContainerArea(eCurSide).CalcContainerPositions(Not bUpdateScreen, Nothing)

                If bUpdateScreen Then
                    oCViewController.Submit(oNewStation.oContainerArea(eCurSide), enumHint.H_UPDATE)
                End If
            End If
        End If
    End If
End Sub

''' <summary>
''' Same re-homing as ResetContainerPositionAttr, but for a relation placed in an outside corner.
''' The guard tests oOutsideCorner, and every recalculation and view update goes to the outside
''' corner of the chosen station's area on the given side.
''' </summary>
Public Sub ResetOCContainerPositionAttr(Optional ByRef bUpdateScreen As Boolean = True)
    Dim eOldSide, eCurSide As enumSide
    Dim oStation, oNewStation, oCurStation As CD_Station

    If Not bFixPos And Not bFixSide Then
        If oOutsideCorner Is Nothing Then Exit Sub
        If sStationOID = oContainerBunch.oProcess.oWorkplace.oStation.sOID Then Exit Sub
    End If

    If bFixPos Then
        bFixPos = False
        bFixSide = False

        eOldSide = eSide
        eCurSide = oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide()

        oStation = oContainerBunch.oProcess.oWorkplace.oStation
        If oContainerBunch.oProcess.oWorkplace.oStation.sOID <> sStationOID Then
            oCurStation = CType(oCDAta.GetObjFromOID(sStationOID), CD_Station)
            sStationOID = oStation.sOID
        Else
            oCurStation = oStation
        End If

        If eCurSide <> eSide Then
            eSide = eCurSide
        End If

        ' The outside corner on the old side of the old station is recalculated first, whatever
        ' else changed.
        oCurStation.oContainerArea(eOldSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

        If bUpdateScreen Then
            oCViewController.Submit(oCurStation.oContainerArea(eOldSide).oOutsideCorner, enumHint.H_UPDATE)
        End If

   
        If oCurStation.sOID <> oStation.sOID Then

            oStation.oContainerArea(eCurSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then
                oCViewController.Submit(oStation.oContainerArea(eCurSide).oOutsideCorner, enumHint.H_UPDATE)
            End If
        End If

    ElseIf bFixSide Then
        bFixSide = False

        eOldSide = eSide
        eCurSide = oContainerBunch.oProcess.oWorkplace.GetContainerAreaSide()

        oCurStation = CType(oCDAta.GetObjFromOID(sStationOID), CD_Station)

        If eCurSide <> eSide Then
            eSide = eCurSide
        End If

        oCurStation.oContainerArea(eOldSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

        If bUpdateScreen Then oCViewController.Submit(oCurStation.oContainerArea(eOldSide).oOutsideCorner, enumHint.H_UPDATE)

        If eOldSide <> eCurSide Then
            oCurStation.oContainerArea(eCurSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then oCViewController.Submit(oCurStation.oContainerArea(eCurSide).oOutsideCorner, enumHint.H_UPDATE)
        End If

    Else
        ' In the default case the old station and side come from the area that owns the current
        ' outside corner. They must be read before oOutsideCorner is replaced with the new
        ' station's corner on the same side.
        If sStationOID <> oContainerBunch.oProcess.oWorkplace.oStation.sOID Then
            oCurStation = oOutsideCorner.oContainerArea.oStation
            oNewStation = oContainerBunch.oProcess.oWorkplace.oStation
            eOldSide = oOutsideCorner.oContainerArea.eSide
            eCurSide = oOutsideCorner.oContainerArea.eSide

            oOutsideCorner = oNewStation.oContainerArea(oOutsideCorner.oContainerArea.eSide).oOutsideCorner
            ' A container-area link that is still set is removed under the relation's own OID, so
            ' the relation is placed only in the new corner.
            If Not (oContainerArea Is Nothing) Then
                oContainerArea.RemoveContainer(sOID(), False, False)
            End If

            sStationOID = oNewStation.sOID

            oCurStation.oContainerArea(eOldSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

            If bUpdateScreen Then
                oCViewController.Submit(oCurStation.oContainerArea(eOldSide).oOutsideCorner, enumHint.H_UPDATE)
            End If

            ' The new station's corner is recalculated only when the station actually changed. The
            ' old corner was already handled above.
            If oCurStation.sOID <> oNewStation.sOID Then

                oNewStation.oContainerArea(eCurSide).oOutsideCorner.CalcContainerPositions(Not bUpdateScreen, Nothing)

                If bUpdateScreen Then
                    oCViewController.Submit(oNewStation.oContainerArea(eCurSide).oOutsideCorner, enumHint.H_UPDATE)
                End If
            End If
        End If
    End If
End Sub


''' "No" to rotating all bins by bRotateContainers gives the bin back the rotation it had before: a
''' fixed-area bin swaps its length and width back, other bins take the container geometry of that rotation.
Friend Sub RetainPreviousRotation(ByVal bRotateContainers As Boolean)
    Dim dSwap As Double
    ' The fixed-area case only swaps the stored dimensions. The other two cases read
    ' oMaterial.oContainer directly, so they require the material to have a container.
    bRotated = Not bRotateContainers
    If eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
        dSwap = dFixLength
        dFixLength = dFixWidth
        dFixWidth = dSwap
    ElseIf bRotated Then
        dFixLength = oMaterial.oContainer.pGeometry.Width
        dFixWidth = oMaterial.oContainer.pGeometry.Length
    Else
        dFixLength = oMaterial.oContainer.pGeometry.Length
        dFixWidth = oMaterial.oContainer.pGeometry.Width
    End If
End Sub

#End Region

End Class
