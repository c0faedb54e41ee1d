' Attaches a material relation to a container area or outside corner and takes the station OID and
' side from it. It tears down the objects the relation refers to and shows the
' restriction-violation dialog when the container area reports an error. It places the relation
' into a shelf. It also maintains the logistics list collAllMatRelsForMaterial, which holds every
' relation for the same material: ActivateLogistics registers all entries but one with the area,
' the global collection and the container bunch, and DeactivateLogistics reorders the list,
' unregisters every entry after the first and updates each member's list reference.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Serializer
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CD_MaterialRelation
    Implements _CDDataObject


    ''' <summary>
    ''' Moves the relation to a new container area. The old area is left first, then the relation
    ''' registers with the new one and copies its station OID and side. Passing Nothing detaches the
    ''' relation and keeps the last station OID and side.
    ''' </summary>
    Public Sub SetContainerArea(ByRef oCA As CD_ContainerArea, Optional ByRef bCloning As Boolean = False)
        ' wenn's die alte gibt, die alte loeschen
        If IsSomething(m_oContainerArea) Then
            ' While cloning, the relation is only dropped from the old area's collection by OID
            ' instead of going through RemoveContainer.
            If bCloning Then
                m_oContainerArea.collMatRelation.Remove(sOID)
            Else
                m_oContainerArea.RemoveContainer(sOID, True, True)
            End If
        End If
        If IsSomething(oCA) Then
            ' Under the part-and-module-supplier feature, or either master-for-same-parts
            ' logistics planning mode, the relation is always registered. Otherwise it is
            ' registered only when it is visible in the area or is a locked area.
            If modMain.oFeature.IsFeatureSet(modMain.enumFeature.F_PART_AND_MODULE_SUPPLIER) Or _
               modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = modMain.enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or _
               modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = modMain.enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                If IsSomething(oCA.collMatRelation) Then
                    Call oCA.collMatRelation.AddReference(Me)
                End If
            Else
                If bIsVisibleInContainerArea Or m_bIsLockedArea Then
                    If IsSomething(oCA.collMatRelation) Then
                        Call oCA.collMatRelation.AddReference(Me)
                    End If
                End If
            End If

            ' oCA.oStation is dereferenced without a check, so a container area passed here needs
            ' a station.
            m_sStationOID = oCA.oStation.sOID
            m_eSide = oCA.eSide
        End If
        m_oContainerArea = oCA
    End Sub
    ''' <summary>
    ''' Same detach and attach sequence as SetContainerArea. However, both branches register through
    ''' AddReferenceAtEnd, so registration here does not depend on visibility or the locked-area
    ''' flag.
    ''' </summary>
    Public Sub SetContainerAreaNew(ByRef oCA As CD_ContainerArea, Optional ByRef bCloning As Boolean = False)
        ' wenn's die alte gibt, die alte loeschen
        If IsSomething(m_oContainerArea) Then
            If bCloning Then
                m_oContainerArea.collMatRelation.Remove(sOID)
            Else
                m_oContainerArea.RemoveContainer(sOID, True, True)
            End If
        End If
        If IsSomething(oCA) Then
            If modMain.oFeature.IsFeatureSet(modMain.enumFeature.F_PART_AND_MODULE_SUPPLIER) Or _
               modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = modMain.enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Or _
               modMain.oCDAta.oCSettings.oBalancing.eLogisticsPlanning = modMain.enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                If IsSomething(oCA.collMatRelation) Then
                    Call oCA.collMatRelation.AddReferenceAtEnd(Me)
                End If
            Else
                If IsSomething(oCA.collMatRelation) Then
                    Call oCA.collMatRelation.AddReferenceAtEnd(Me)
                End If
            End If

            m_sStationOID = oCA.oStation.sOID
            m_eSide = oCA.eSide
        End If
        m_oContainerArea = oCA
    End Sub
    ''' <summary>
    ''' Same pattern for outside corners. Station OID and side come from the corner's own container
    ''' area, so the corner must have one, and m_oContainerArea is left unchanged.
    ''' </summary>
    Public Sub SetOutsideCorner(ByRef oOCrnr As CD_OutsideCorner, Optional ByRef bCloning As Boolean = False)
        ' wenn's die alte gibt, die alte loeschen
        If IsSomething(m_oOutsideCorner) Then
            If bCloning Then
                m_oOutsideCorner.collMatRelation.Remove(sOID)
            Else
                m_oOutsideCorner.RemoveContainer(sOID, True, True)
            End If
        End If
        If IsSomething(oOCrnr) Then
            If IsSomething(oOCrnr.collMatRelation) Then
                Call oOCrnr.collMatRelation.AddReferenceAtEnd(Me)
            End If
            m_sStationOID = oOCrnr.oContainerArea.oStation.sOID
            m_eSide = oOCrnr.oContainerArea.eSide
        End If
        m_oOutsideCorner = oOCrnr
    End Sub
    ''' <summary>
    ''' Unlike SetContainerArea, this does not leave any previously set area first. It registers
    ''' with AddReference(Me, False, False) and then overwrites m_oContainerArea.
    ''' </summary>
    Public Sub SetOldContainerArea(ByRef oCA As CD_ContainerArea, Optional ByRef bCloning As Boolean = False)
        ' wenn neu - wird spaeter gesetzt
        If IsSomething(oCA) Then
            If IsSomething(oCA) Then
                If IsSomething(oCA.collMatRelation) Then
                    Call oCA.collMatRelation.AddReference(Me, False, False)
                End If
            Else
                Exit Sub
            End If
            m_sStationOID = oCA.oStation.sOID
            m_eSide = oCA.eSide
        End If
        ' Reached with Nothing as well, which clears the area reference but keeps the station OID
        ' and side.
        m_oContainerArea = oCA
    End Sub
    ''' <summary>
    ''' Releases everything this relation refers to and always returns True. The material is torn
    ''' down outright. The shelf and locked area are torn down only when this relation itself is the
    ''' shelf or locked area; otherwise only the reference is dropped.
    ''' </summary>
    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown

        ' --------------------------------------------------------------------
        ' MEMBERS
        ' --------------------------------------------------------------------
        ' oMaterial
        If IsSomething(m_oMaterial) Then
            Call m_oMaterial.TearDown()
            m_oMaterial = Nothing
        End If

        ' oShelf
        If IsSomething(m_oShelf) Then
            If bIsShelf Then Call m_oShelf.TearDown()
            m_oShelf = Nothing
        End If

        ' oLockedArea
        If IsSomething(m_oLockedArea) Then
            If m_bIsLockedArea Then Call m_oLockedArea.TearDown()
            m_oLockedArea = Nothing
        End If
        ' Drains the logistics list from the front. Each other entry gets the lighter
        ' lTearDownLogisticsMatRelation unless this relation is on the logistics tab, in which
        ' case the entries are only removed.
        If IsSomething(collAllMatRelsForMaterial) Then
            Dim nextMatRel As CD_MaterialRelation
            Do While collAllMatRelsForMaterial.Count > 0

                ' The collection is 1-based. Taking Item(1) and then Remove(1) shrinks Count on
                ' every pass, which is what ends the loop.
                nextMatRel = collAllMatRelsForMaterial.Item(1)
                collAllMatRelsForMaterial.Remove(1)
                If nextMatRel.sOID <> mvarsOID And eSelectedTab <> enumMaterialPlaningTab.MPTAB_LOGISTIK Then nextMatRel.lTearDownLogisticsMatRelation()
            Loop
            collAllMatRelsForMaterial = Nothing
        End If
        ' collGraphicRelationOIDs
        If IsSomething(collGraphicRelationOIDs) Then
            ' Clears each graphic info's back-reference so none of them still points at this
            ' relation.
            For Each goGraphicRelation As CD_GraphicInfo In collGraphicRelationOIDs
                goGraphicRelation.oMatRelation = Nothing
            Next
        End If
        collGraphicRelationOIDs = Nothing

        ' oContainerBunch
        mvaroContainerBunch = Nothing

        ' m_oContainerArea
        m_oContainerArea = Nothing
        m_oOutsideCorner = Nothing

        TearDown = True
    End Function

    ''' <summary>
    ''' Reduced teardown used for sibling entries. It does not touch the shelf, the locked area or
    ''' collAllMatRelsForMaterial, so calling it from TearDown's drain loop cannot re-enter that
    ''' loop.
    ''' </summary>
    Public Sub lTearDownLogisticsMatRelation()

        ' --------------------------------------------------------------------
        ' MEMBERS
        ' --------------------------------------------------------------------
        ' oMaterial
        If IsSomething(m_oMaterial) Then
            Call m_oMaterial.TearDown()
            m_oMaterial = Nothing
        End If

        ' collGraphicRelationOIDs
        If IsSomething(collGraphicRelationOIDs) Then
            For Each goGraphicRelation As CD_GraphicInfo In collGraphicRelationOIDs
                goGraphicRelation.oMatRelation = Nothing
            Next
        End If
        collGraphicRelationOIDs = Nothing

        ' oContainerBunch
        mvaroContainerBunch = Nothing

        ' m_oContainerArea
        m_oContainerArea = Nothing
        m_oOutsideCorner = Nothing

    End Sub

    ''' <summary>
    ''' Returns True when there is nothing to confirm. Otherwise the dialog decides: the result is
    ''' True only if the dialog's Tag is "TRUE" after it closes. With advanced material planning, a
    ''' missing container area counts as accepted; without it, oContainerArea is used unchecked.
    ''' </summary>
    Public Function AcceptError() As Boolean
        ' Abhaengigkeiten ueberpruefen

        Dim lRetWert As Boolean = False
        If oFeature.IsAdvMatPlan Then
            If oContainerArea IsNot Nothing Then
                ' And does not short-circuit, so CheckError runs even when the dialog setting is
                ' off.
                If oContainerArea.CheckError() And oGlobalSettings.bShowRestrictionViolationDlg Then
                    With dlgRestrictionViolation
                        ' Image and label 6 are placed 120 twips from the left. The form width is
                        ' Max(3400, 240) = 3400 twips, converted to pixels.
                        Dim lLeft As Integer = TwipsToPixelsX(120)
                        .imgerror(6).Left = lLeft
                        .imgerror(6).Top = 150
                        .imgerror(6).Visible = True
                        .lblerror(6).Left = lLeft
                        .lblerror(6).Top = 234
                        .lblerror(6).Visible = True
                        .Width = TwipsToPixelsX(System.Math.Max(3400, 240))
                    End With
                    Call oCApp.gCenterForm(dlgRestrictionViolation)
                    Call gShowDialog(dlgRestrictionViolation)
                    lRetWert = False
                    If dlgRestrictionViolation.Tag = "TRUE" Then lRetWert = True
                    dlgRestrictionViolation.Close()
                    ' Lets pending window messages run after the dialog closes, before the result
                    ' is returned.
                    System.Windows.Forms.Application.DoEvents()
                    AcceptError = lRetWert
                Else
                    AcceptError = True
                End If
            Else
                AcceptError = True
            End If
        Else
            ' Same check and dialog as the advanced branch, but oContainerArea must not be Nothing
            ' here.
            If oContainerArea.CheckError() And oGlobalSettings.bShowRestrictionViolationDlg Then
                With dlgRestrictionViolation
                    Dim lLeft As Integer = TwipsToPixelsX(120)
                    .imgerror(6).Left = lLeft
                    .imgerror(6).Top = 150
                    .imgerror(6).Visible = True
                    .lblerror(6).Left = lLeft
                    .lblerror(6).Top = 234
                    .lblerror(6).Visible = True
                    .Width = TwipsToPixelsX(System.Math.Max(3400, 240))
                End With
                Call oCApp.gCenterForm(dlgRestrictionViolation)
                Call gShowDialog(dlgRestrictionViolation)
                lRetWert = False
                If dlgRestrictionViolation.Tag = "TRUE" Then lRetWert = True
                dlgRestrictionViolation.Close()
                System.Windows.Forms.Application.DoEvents()
                AcceptError = lRetWert
            Else
                AcceptError = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Used for outside corners: the dialog is shown whenever the setting is on, with no CheckError
    ''' call first. With the setting off the result is True and AcceptError is not consulted.
    ''' </summary>
    Public Function AcceptErrorInOC() As Boolean
        ' Abhaengigkeiten ueberpruefen
        Dim lRetWert As Boolean = False
        If oGlobalSettings.bShowRestrictionViolationDlg Then
            With dlgRestrictionViolation
                Dim lLeft As Integer = TwipsToPixelsX(120)
                .imgerror(6).Left = lLeft
                .imgerror(6).Top = 150
                .imgerror(6).Visible = True
                .lblerror(6).Left = lLeft
                .lblerror(6).Top = 234
                .lblerror(6).Visible = True
                .Width = TwipsToPixelsX(System.Math.Max(3400, 240))
            End With
            Call oCApp.gCenterForm(dlgRestrictionViolation)
            Call gShowDialog(dlgRestrictionViolation)
            lRetWert = False
            If dlgRestrictionViolation.Tag = "TRUE" Then lRetWert = True
            dlgRestrictionViolation.Close()
            System.Windows.Forms.Application.DoEvents()
            ' When the user accepts, the value returned is the result of AcceptError, which checks
            ' the container area again and may show the dialog a second time.
            If lRetWert Then lRetWert = AcceptError()
        Else
            lRetWert = True
        End If

        Return lRetWert
    End Function

    ''' <summary>
    ''' Three gates must all pass before the container is asked: the relation is a container, it has
    ''' one, and it is visible in the container area. Each failure returns False.
    ''' </summary>
    Public Function CanBePutIntoShelf(Optional ByRef lNumberOfLevels As Integer = 0) As Boolean
        ' Abhaengigkeiten ueberpruefen
        If Not bIsContainer() Then
            Return False
        End If

        If Not HasContainer() Then
            Return False
        End If

        ' Pruefen, ob das Material in der Materialflaeche sichtbar ist
        If Not bIsVisibleInContainerArea() Then
            Return False
        End If
        If IsNothing(lNumberOfLevels) Then
            CanBePutIntoShelf = oMaterial.oContainer.CanBePutIntoShelf(0)
        Else
            ' The level count is handed to the container unchanged; the default is 0.
            CanBePutIntoShelf = oMaterial.oContainer.CanBePutIntoShelf(lNumberOfLevels)
        End If
    End Function

    Public Function bPutIntoShelf(ByRef oNewShelf As CD_Shelf, Optional ByRef bCalcOnly As Boolean = False) As enumShelfReturnValue
        ' Funktion bPutIntoShelf: Material game element in shelf put
        ' oNewShelf: Reference of the shelf game element
        ' Returns the return value of the function

        Dim eResult As enumShelfReturnValue

        ' Abhaengigkeiten ueberpruefen
        If Not bIsContainer() Then
            ' Shelves cannot be nested, so a non-container relation fails with SRV_ERROR before
            ' the shelf is touched.
            gDebugMsgBox("Cannot put shelf into shelf")
            bPutIntoShelf = enumShelfReturnValue.SRV_ERROR
            Exit Function
        End If

        ' Objekt im Regal mit den entsprechenden Platzhaltern einfuegen
        eResult = oNewShelf.Add(Me, bCalcOnly, False, False)
        If eResult = enumShelfReturnValue.SRV_OK Then
            ' In calc-only mode a successful Add leaves oShelf and bIsInShelf unchanged, so the
            ' call works as a trial placement.
            If Not bCalcOnly Then
                oShelf = oNewShelf
                bIsInShelf = True
            End If
            bPutIntoShelf = enumShelfReturnValue.SRV_OK
        Else
            ' On failure outside calc-only mode, the shelf flags and fixed position are reset, and
            ' the area is resized except on the fixed-area tab.
            bPutIntoShelf = eResult
            If Not bCalcOnly Then
                bIsInShelf = False
                bFixPos = False
                If eSelectedTab <> enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                    RecalcMaterialAreaSize()
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Differs from bPutIntoShelf only in using AddAtLevel with the relation's current lShelfLevel,
    ''' so the relation goes back to the level it already holds.
    ''' </summary>
    Public Function bPutIntoReplacedShelf(ByRef oNewShelf As CD_Shelf, Optional ByRef bCalcOnly As Boolean = False) As enumShelfReturnValue
        ' Funktion bPutIntoReplacedShelf: Material game element in shelf put
        ' oNewShelf: Reference of the shelf game element
        ' Returns the return value of the function

        Dim eResult As enumShelfReturnValue

        ' Abhaengigkeiten ueberpruefen
        If Not bIsContainer() Then
            gDebugMsgBox("Cannot put shelf into shelf")
            bPutIntoReplacedShelf = enumShelfReturnValue.SRV_ERROR
            Exit Function
        End If

        ' Objekt im Regal mit den entsprechenden Platzhaltern einfuegen
        eResult = oNewShelf.AddAtLevel(Me, lShelfLevel, bCalcOnly)
        If eResult = enumShelfReturnValue.SRV_OK Then
            If Not bCalcOnly Then
                oShelf = oNewShelf
                bIsInShelf = True
            End If
            bPutIntoReplacedShelf = enumShelfReturnValue.SRV_OK
        Else
            ' On failure outside calc-only mode, this does the same reset as bPutIntoShelf: shelf
            ' flag and fixed position cleared, area resized except on the fixed-area tab.
            bPutIntoReplacedShelf = eResult
            If Not bCalcOnly Then
                bIsInShelf = False
                bFixPos = False
                If eSelectedTab <> enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                    RecalcMaterialAreaSize()
                End If
            End If
        End If
    End Function

    Public Function bHasLogisticData() As Boolean

        ' Reads the backing field directly, so the result only shows whether a logistics list
        ' exists, not whether it has entries.
        bHasLogisticData = IsSomething(m_collAllMatRelsForMaterial)

    End Function

    ''' <summary>
    ''' With no logistics list the relation counts as first. When a list exists it must hold at
    ''' least one entry, because Item(1) is read without checking Count.
    ''' </summary>
    Public Function bIsFirstLogisticPart() As Boolean
        ' Dieser Part ist der erste der Logistikteile
        If bHasLogisticData() Then
            Dim oMR As CD_MaterialRelation
            oMR = CType(collAllMatRelsForMaterial.Item(1), CD_MaterialRelation)
            bIsFirstLogisticPart = (oMR.sOID = sOID)
        Else
            bIsFirstLogisticPart = True
        End If
    End Function

    ''' <summary>
    ''' Every entry gets container 0 and becomes visible. Each entry except lItemToStay is
    ''' registered with this relation's container area (if any), the global relation collection and
    ''' the container bunch, and switched to the logistics tab. The return value counts those
    ''' entries; for example, three entries with lItemToStay = 2 register entries 1 and 3 and return
    ''' 2.
    ''' </summary>
    Friend Function ActivateLogistics(ByRef lItemToStay As Integer) As Integer
        Dim oMR As CD_MaterialRelation
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer


        ' Without a list the function returns the Integer default 0.
        If collAllMatRelsForMaterial Is Nothing Then Exit Function
        j = collAllMatRelsForMaterial.Count
        For i = 1 To j
            oMR = CType(collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
            oMR.lSelectedContainer = 0
            oMR.bContainerIsVisible = True

            If Not (i = lItemToStay) Then
                If IsSomething(oContainerArea) Then
                    oContainerArea.AddMatRel(oMR, False, False, True, False, False, True, False)
                End If
                oCDAta.colMaterialRelations.AddReference(oMR, False, False)
                Call oContainerBunch.collMaterialRelation.AddReference(oMR, False, False)
                oMR.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
                k = k + 1
            End If

        Next i
        ' lItemToStay must lie between 1 and Count, since it is read here without a check.
        oMR = CType(collAllMatRelsForMaterial.Item(lItemToStay), CD_MaterialRelation)
        oMR.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK
        ActivateLogistics = k

    End Function

    ''' <summary>
    ''' Collapses the logistics list back to one visible entry and returns how many entries were
    ''' hidden, which is Count - 1. If lItemToStay is greater than 1, that entry moves to the front
    ''' with container 1; the others keep their order with container 0. For example, [A, B, C] with
    ''' lItemToStay = 3 becomes [C, A, B].
    ''' </summary>
    Friend Function DeactivateLogistics(ByRef lItemToStay As Integer, Optional ByRef bUpdateScreen As Boolean = True) As Integer
        Dim oMR As CD_MaterialRelation
        Dim oMR2 As CD_MaterialRelation
        Dim i As Integer

        Dim collTMPAllMRForMat As New Collection

        ' Returns 0 before the call-stack entry is pushed, so the push and the RemoveLast at the
        ' end stay paired.
        If collAllMatRelsForMaterial Is Nothing Then Exit Function

        oCCallStack.Add("CD_MaterialRelation::DeactivateLogistics")

        For i = 1 To collAllMatRelsForMaterial.Count
            oMR = CType(collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
            If i > 1 And lItemToStay = i Then
                oMR.lSelectedContainer = 1
                ' Add with Before = 1 inserts the kept entry at the front of the new list.
                collTMPAllMRForMat.Add(oMR, , 1)
            Else
                oMR.lSelectedContainer = 0
                collTMPAllMRForMat.Add(oMR)
            End If
            oMR = Nothing
        Next i
        ' The old collection object is emptied from the end before being replaced, so anything
        ' still holding it sees no members.
        i = collAllMatRelsForMaterial.Count
        Do While i >= 1
            collAllMatRelsForMaterial.Remove(i)
            i = i - 1
        Loop
        collAllMatRelsForMaterial = collTMPAllMRForMat

        For i = 1 To collAllMatRelsForMaterial.Count
            oMR = CType(collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
            ' Each entry is given the rebuilt collection as its logistics list.
            oMR.collAllMatRelsForMaterial = collAllMatRelsForMaterial
            oMR = Nothing
        Next i
        collTMPAllMRForMat = Nothing

        Dim lCounterItem As Integer = 0
        ' Every entry after the first is removed from its container area, from its outside corner
        ' (only with advanced material planning), from the global collection and from the
        ' container bunch. It is then hidden and returned to the material-planning tab.
        For i = 2 To collAllMatRelsForMaterial.Count
            oMR2 = CType(collAllMatRelsForMaterial.Item(i), CD_MaterialRelation)
            If IsSomething(oMR2.oContainerArea) Then
                ' ASSEMBLY LOGISTIK
                oMR2.oContainerArea.RemoveContainer(oMR2.sOID)
            End If
            If oFeature.IsAdvMatPlan Then

                If IsSomething(oMR2.oOutsideCorner) Then
                    oMR2.oOutsideCorner.RemoveContainer(oMR2.sOID)
                End If
            End If
            If oCDAta.colMaterialRelations.IsItem(oMR2.sOID) Then
                oCDAta.colMaterialRelations.Remove(oMR2.sOID)
            End If
            If oContainerBunch.collMaterialRelation.IsItem(oMR2.sOID) Then
                oContainerBunch.collMaterialRelation.Remove(oMR2.sOID)
            End If
            oMR2.bContainerIsVisible = False
            ' Entries sitting in a shelf are not deleted from the view, and bUpdateScreen = False
            ' skips the delete for all entries.
            If Not oMR2.bIsInShelf And bUpdateScreen Then oCViewController.Submit(oMR2, enumHint.H_DELETE)

            oMR2.eSelectedTab = m_eMatPlanSelectedTab

            lCounterItem = lCounterItem + 1
        Next i
        ' The entry now first stays visible, and its area's container positions are recalculated
        ' and sent to the view.
        oMR2 = CType(collAllMatRelsForMaterial.Item(1), CD_MaterialRelation)
        oMR2.eSelectedTab = m_eMatPlanSelectedTab
        oMR2.bContainerIsVisible = True
        If IsSomething(oMR2.oContainerArea) Then
            oMR2.oContainerArea.CalcContainerPositions()
            Call oCViewController.Submit(oMR2.oContainerArea)
        End If

        DeactivateLogistics = lCounterItem
        oCCallStack.RemoveLast()
    End Function
    ''' <summary>
    ''' Shelves use the shelf's tooltip. Otherwise length and width are rounded to whole
    ''' millimetres, so 1200.4 shows as 1200. With a container, GetID returns the container name and
    ''' is passed with the material name.
    ''' </summary>
    Friend Function sToolTip() As String
        If bIsShelf Then
            sToolTip = oShelf.sToolTip
        Else
            If HasContainer() Then
                Return gFPrint(TT("%4 in %1 [necessary surface: %2x%3mm]"), GetID, Math.Round(GetTotalLength(), 0), Math.Round(GetTotalWidth(), 0), oMaterial.sName)
            Else
                ' Without a container, GetID gives the material name or "NoMaterial" and fills the
                ' last placeholder.
                Return gFPrint(TT("%3 [necessary surface: %1x%2mm]"), Math.Round(GetTotalLength(), 0), Math.Round(GetTotalWidth(), 0), GetID())
            End If
        End If
    End Function
    ''' <summary>
    ''' Picks the first available identifier: the container name, then the material name, then the
    ''' literal "NoMaterial".
    ''' </summary>
    Public Function GetID() As String
        If HasContainer() Then
            GetID = m_oMaterial.oContainer.sName
        Else
            If m_oMaterial Is Nothing Then
                GetID = "NoMaterial"
            Else
                GetID = m_oMaterial.sName
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks both the material and its container for Nothing, so callers can use it before
    ''' touching oMaterial.oContainer.
    ''' </summary>
    Public Function HasContainer() As Boolean
        HasContainer = False
        If IsSomething(m_oMaterial) Then
            If IsSomething(m_oMaterial.oContainer) Then HasContainer = True
        End If
    End Function
    ''' <summary>
    ''' The parameter order is feed then staple, while the fields are assigned staple first. No
    ''' range checks are made.
    ''' </summary>
    Public Sub SetContainerData(ByRef lNewFeed As Integer, ByRef lNewStaple As Integer)
        mvarlStaple = lNewStaple
        mvarlBeschickung = lNewFeed
    End Sub
End Class
