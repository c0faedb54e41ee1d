' Groups material relations that share a GetUniquePartContainerID value, so that one visible
' master relation can stand in for hidden partners under the two master-based logistics planning
' modes in oCDAta.oCSettings.oBalancing. MergePartBin and UnMergePartBin switch a relation's
' container visibility, master flags and stored master OID.
' CopyMatPlanningAtributesOnMergedPartBins pushes Me's dialog attributes onto hidden partners, and
' UpdateOldContatinerForMerge turns one hidden partner back into a master.
' GeneratePartNameIdProcessNameId builds a master's combined part and process labels from the
' hidden relations that name it as master. The lookup functions return matches from one material
' area or from the whole station, depending on the mode, and return Nothing in any other mode.
Option Explicit On

Imports System.Xml.Serialization

Partial Friend Class CD_MaterialRelation
    Implements _CDDataObject


    ''' <summary>
    ''' kopiert alle attribute aus dem Tab "Logistik" falls die p-n-p-werte gleich sind und bUseMasterForMaterialPlanning true ist
    ''' </summary>
    ''' <remarks>ueberarbeitet </remarks>

    Public Function CopyMatPlanningAtributesOnMergedPartBins() As Boolean
        ' In material-area mode only Me's own container area is scanned; in station mode both
        ' sides of Me's station are scanned. No result is assigned, so callers always receive the
        ' Boolean default False.
        Dim oMatItem As CD_MaterialRelation
        'multiselection am Merge-ApplIcon
        'Logikparameter in xml-Datei anpassen falls LP_UseMasterForSameStationItems)
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then

            'findet Teilevariante mit gleicher p-n-p-pspIndex in der ContainerArea
            If IsSomething(oContainerArea) Then

                For Each oMatItem In oContainerArea.collMatRelation
                    ' The sOID check keeps Me from being treated as its own partner when Me is in
                    ' the scanned collection.
                    If oMatItem.sOID = Me.sOID Then Continue For
                    If oMatItem.GetUniquePartContainerID = GetUniquePartContainerID() Then
                        ' Only relations whose bIsVisibleInContainerArea is False are overwritten;
                        ' visible relations with the same ID keep their own values in this mode.
                        If Not oMatItem.bIsVisibleInContainerArea Then
                            'falls gefunden kopiert Beschickung,Fix,Breite, Lage, Position,Gestellseite,Gestellfach
                            CopyMaterialPlanningAtributesExposedinDlg(oMatItem)
                            ' The size is recalculated after the copy so that the partner's area
                            ' reflects the widths, counts and rotation it has just received.
                            oMatItem.RecalcMaterialAreaSize()
                        End If
                        'bei gleicher pnpindex wird die Position verschoben -> nur Werte senden die nicht gleich sind ->nach Update auf DB muss Werte erneueut lesen
                    End If
                Next
            End If

        End If

        ' Station mode treats the left and right container areas of Me's station as one pool. On
        ' the left side, hidden partners only receive a copy.
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            If IsSomething(oContainerArea) Then
                For Each oMatItem In oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                    If oMatItem.sOID = Me.sOID Then Continue For
                    If oMatItem.GetUniquePartContainerID = GetUniquePartContainerID() Then
                        If Not oMatItem.bIsVisibleInContainerArea Then
                            CopyMaterialPlanningAtributesExposedinDlg(oMatItem)
                            oMatItem.RecalcMaterialAreaSize()
                        End If
                        'bei gleicher pnpindex wird die Position verschoben -> nur Werte senden die nicht gleich sind ->nach Update auf DB muss Werte erneueut lesen
                    End If
                Next
                ' On the right side a partner whose planning matches Me's is checked first. If
                ' that partner is visible, it is merged under Me: its container is hidden and Me's
                ' OID is stored as its master. A hidden partner receives the copy only when its
                ' planning differs from Me's.
                For Each oMatItem In oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                    If oMatItem.sOID = Me.sOID Then Continue For
                    If oMatItem.GetUniquePartContainerID = GetUniquePartContainerID() Then
                        If oMatItem.IsMaterialPlanningSame(Me) Then
                            If oMatItem.bIsVisibleInContainerArea Then oMatItem.MergePartBin(Me)
                        Else
                            If Not oMatItem.bIsVisibleInContainerArea Then
                                CopyMaterialPlanningAtributesExposedinDlg(oMatItem)
                                oMatItem.RecalcMaterialAreaSize()
                            End If

                        End If
                        'bei gleicher pnpindex wird die Position verschoben -> nur Werte senden die nicht gleich sind ->nach Update auf DB muss Werte erneuert lesen
                    End If
                Next

            End If
        End If
    End Function

    ''' <summary>
    ''' kopiert ausgewählt attribute aus dem Tab "Logistik" falls die p-n-p-werte gleich sind
    ''' </summary>
    Public Function CopyMaterialPlanningAtributesExposedinDlg(ByRef oMatRelation As CD_MaterialRelation) As Boolean
        ' A Nothing target is ignored. The function never assigns a result, so it returns False in
        ' every case.
        If IsSomething(oMatRelation) Then

            ' The target takes Me's selected tab first. The tab checks below therefore follow Me's
            ' tab, and only the fields that belong to that tab are copied.
            oMatRelation.eSelectedTab = eSelectedTab
            'Kopiert Fixwerte Breite und Länge 
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA Then
                ' The fixed-area tab copies only the two fixed dimensions.
                oMatRelation.dFixWidth = Me.dFixWidth
                oMatRelation.dFixLength = Me.dFixLength
            End If
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_LOGISTIK Then
                oMatRelation.sColourCode = sColourCode
                oMatRelation.lContainerPrinciple = lContainerPrinciple
                oMatRelation.lNumberOfContainer = lNumberOfContainer

                oMatRelation.bRotated = bRotated
            End If
            ' Both montage tabs make the same SetData call. lContainerQuantity() is passed in two
            ' argument positions, and the omitted arguments keep SetData's defaults.
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGE Then
                oMatRelation.SetData(, , ,
                                    lContainerQuantity(),
                                    lStaple,
                                    lBehind,
                                    lContainerQuantity(),
                                    bRotated,
                                    dSafety,
                                    dFixWidth,
                                    dFixLength,
                                    , True,
                                    lBeschickung)
            End If
            If oMatRelation.eSelectedTab = enumMaterialPlaningTab.MPTAB_MONTAGENEW Then
                oMatRelation.SetData(, , ,
                                    lContainerQuantity(),
                                    lStaple,
                                    lBehind,
                                    lContainerQuantity(),
                                    bRotated,
                                    dSafety,
                                    dFixWidth,
                                    dFixLength,
                                    , True,
                                    lBeschickung)
            End If

        End If

    End Function

    ''' <summary>
    ''' In either master mode this relation becomes a hidden follower of oMasterMatRel: its
    ''' container is not visible, it is no longer a master, it uses a master, and the master's OID
    ''' is stored. In any other mode nothing changes.
    ''' </summary>
    Public Function MergePartBin(ByRef oMasterMatRel As CD_MaterialRelation) As Boolean

        'Logikparameter in xml-Datei anpassen falls LP_UseMasterForSameStationItems)
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
        Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            Me.bContainerIsVisible = False
            Me.bIsMasterForMaterialPlanning = False
            Me.bUseMasterForMaterialPlanning = True
            Me.sMasterMatRelationOID = oMasterMatRel.sOID
        End If

    End Function


    ''' <summary>
    ''' Reverses MergePartBin in the two master modes. The relation becomes visible and a master
    ''' again, and its stored master OID is cleared.
    ''' </summary>
    Public Function UnMergePartBin() As Boolean
        'Logikparameter in xml-Datei anpassen falls LP_UseMasterForSameStationItems)
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
        Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
            Me.bContainerIsVisible = True
            Me.bIsMasterForMaterialPlanning = True
            Me.bUseMasterForMaterialPlanning = False
            Me.sMasterMatRelationOID = ""
        End If

    End Function

    Public Function UpdateOldContatinerForMerge() As Boolean
        Dim eSide As enumSide

        Dim oOtherContainerArea As CD_ContainerArea
        Dim oStation As CD_Station
        Dim oMatItem As CD_MaterialRelation

        ' Only a visible relation can hand the master role back; a hidden one returns False at
        ' once.
        If Not bIsVisibleInContainerArea() Then Return False

        ' The non-master modes leave every relation unchanged.
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_NONE,
                enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS,
                enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                Exit Function
            Case Else
                'falls ContainerArea zugewiesen
                oOtherContainerArea = Me.oContainerArea
                If Not IsSomething(oOtherContainerArea) Then Exit Function
                ' The opposite side is worked out here for the station-mode search further down.
                Select Case oOtherContainerArea.eSide
                    Case enumSide.S_LEFT
                        eSide = enumSide.S_RIGHT
                    Case enumSide.S_RIGHT
                        eSide = enumSide.S_LEFT
                End Select
                'falls Station zugewiesen
                oStation = Me.oContainerArea.oStation
                If Not IsSomething(oStation) Then Exit Function

                ' Me's own area is searched first. The first hidden partner with the same ID and
                ' the same planning is unmerged, and the function exits. At most one partner is
                ' revived: if both areas hold such a partner, only the one in Me's own area
                ' changes.
                For Each oMatItem In oOtherContainerArea.collMatRelation
                    If oMatItem.sOID = Me.sOID Then Continue For
                    If oMatItem.GetUniquePartContainerID = GetUniquePartContainerID() Then
                        If oMatItem.IsMaterialPlanningSame(Me) Then
                            If Not oMatItem.bIsVisibleInContainerArea Then
                                oMatItem.UnMergePartBin()
                                Exit Function
                            End If
                        End If
                    End If
                Next
                ' The opposite-side area of the station is searched only in station mode, and only
                ' when Me's own area had no candidate.
                If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                    'Station
                    oOtherContainerArea = oStation.oContainerArea(eSide)

                    For Each oMatItem In oOtherContainerArea.collMatRelation
                        If oMatItem.sOID = Me.sOID Then Continue For
                        If oMatItem.GetUniquePartContainerID = GetUniquePartContainerID() Then
                            If oMatItem.IsMaterialPlanningSame(Me) Then
                                If Not oMatItem.bIsVisibleInContainerArea Then
                                    oMatItem.UnMergePartBin()
                                    Exit Function
                                End If
                            End If
                        End If
                    Next
                End If

        End Select

    End Function

    Public Function GeneratePartNameIdProcessNameId() As Boolean
        Dim bPartNameIsUsed As Boolean
        Dim bPartIdIsUsed As Boolean
        Dim bProcNameIsUsed As Boolean
        Dim bProcIdIsUsed As Boolean
        Dim oMatRelCollUnique As CD_MaterialRelationColl
        Dim oMatRelItem As CD_MaterialRelation
        Dim oMatRelItemChild As CD_MaterialRelation

        ' The four labels are built as lists joined with " | ". The function returns True only
        ' when the labels were built; the non-master modes and a hidden Me return False.
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_NONE,
                enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS,
                enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PROCS
                Exit Function
        End Select

        If Not Me.bIsVisibleInContainerArea Then Exit Function
        If Me.PartName Is Nothing Then
            Me.PartName = ""
            Me.PartId = ""
            Me.ProcName = ""
            Me.ProcId = ""
        End If
        ' The start values come from Me's own material and its process. Because they overwrite the
        ' earlier labels, a repeated call rebuilds the lists instead of appending to them twice.
        Me.PartName = Me.oMaterial.sName
        Me.PartId = Me.oMaterial.sOID
        Me.ProcName = Me.oMaterial.oProcess.sName
        Me.ProcId = Me.oMaterial.oProcess.sOID
        oMatRelCollUnique = New CD_MaterialRelationColl


        ' The collection starts with Me, so a child that shares Me's part or process adds nothing
        ' for that value.
        oMatRelCollUnique.AddReference(Me)


        ' All relations in oCDAta.colMaterialRelations are scanned, not only those in the station.
        ' A child counts only if it is a container, is hidden, has the same ID and the same
        ' planning, and stores Me's OID as its master.
        For Each oMatRelItem In oCDAta.colMaterialRelations

            'gleichen part und Process in den InitialName einfuegen
            If oMatRelItem.bIsContainer _
                And Not oMatRelItem.bIsVisibleInContainerArea() _
                And oMatRelItem.GetUniquePartContainerID = Me.GetUniquePartContainerID _
                And oMatRelItem.IsMaterialPlanningSame(Me) _
                And oMatRelItem.sMasterMatRelationOID = Me.sOID Then
                ' The four flags are reset for each child. Each value is checked on its own
                ' against every relation already taken in.
                bPartNameIsUsed = False
                bPartIdIsUsed = False
                bProcNameIsUsed = False
                bProcIdIsUsed = False
                'prueft ob Child-Part oder Proc in Name bereits vorhanden

                For Each oMatRelItemChild In oMatRelCollUnique
                    If IsSomething(oMatRelItem.oMaterial) Then
                        If Not bPartNameIsUsed AndAlso oMatRelItemChild.oMaterial.sName = oMatRelItem.oMaterial.sName Then
                            bPartNameIsUsed = True
                        End If

                        If Not bPartIdIsUsed AndAlso oMatRelItemChild.oMaterial.sOID = oMatRelItem.oMaterial.sOID Then
                            bPartIdIsUsed = True
                        End If
                        If IsSomething(oMatRelItem.oMaterial.oProcess) Then
                            If Not bProcNameIsUsed AndAlso oMatRelItemChild.oMaterial.oProcess.sName = oMatRelItem.oMaterial.oProcess.sName Then
                                bProcNameIsUsed = True
                            End If

                            If Not bProcIdIsUsed AndAlso oMatRelItemChild.oMaterial.oProcess.sOID = oMatRelItem.oMaterial.oProcess.sOID Then
                                bProcIdIsUsed = True
                            End If
                        End If
                    End If

                Next
                ' Example: Me has material A with process P, child 1 has B with P, and child 2 has
                ' A with Q. Child 1 appends B, and child 2 appends Q. The result is PartName "A |
                ' B" and ProcName "P | Q".
                If Not bPartNameIsUsed Then Me.PartName = Me.PartName & " | " & oMatRelItem.oMaterial.sName
                If Not bPartIdIsUsed Then Me.PartId = Me.PartId & " | " & oMatRelItem.oMaterial.sOID
                If Not bProcNameIsUsed Then Me.ProcName = Me.ProcName & " | " & oMatRelItem.oMaterial.oProcess.sName
                If Not bProcIdIsUsed Then Me.ProcId = Me.ProcId & " | " & oMatRelItem.oMaterial.oProcess.sOID
                ' The child is added even when nothing new was appended, so later children are
                ' also compared against it.
                oMatRelCollUnique.AddReference(oMatRelItem)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Collects every other relation with the same ID and the same planning, whether visible or
    ''' hidden. The result is Nothing when nothing matches or the mode is not a master mode, never
    ''' an empty collection, so callers must check for Nothing.
    ''' </summary>
    Public Function GetSameMatRels() As CD_MaterialRelationColl
        Dim oMatRels As CD_MaterialRelationColl
        Dim oMatRel As CD_MaterialRelation
        oMatRels = Nothing
        'logik um mehrfach-container
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
        Or oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then

            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA Then


                'findet Teilevariante mit gleicher p-n-p-pspIndex in der ContainerArea
                If IsSomething(oContainerArea) Then

                    ' In material-area mode only the station's container area on Me's own side is
                    ' searched. It is reached through oContainerArea.oStation.
                    For Each oMatRel In oContainerArea.oStation.oContainerArea(oContainerArea.eSide).collMatRelation

                        If oMatRel.sOID = Me.sOID Then Continue For
                        If oMatRel.GetUniquePartContainerID = GetUniquePartContainerID() Then
                            If oMatRel.IsMaterialPlanningSame(Me) Then

                                If oMatRels Is Nothing Then oMatRels = New CD_MaterialRelationColl
                                oMatRels.AddReference(oMatRel)
                            End If
                        End If
                        'bei gleicher pnpindex wird die Position verschoben -> nur Werte senden die nicht gleich sind ->nach Update auf DB muss Werte erneueut lesen
                    Next
                End If

            End If
            ' In station mode the left area is searched first and then the right, so the result
            ' holds matches from both sides.
            If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                If IsSomething(oContainerArea) Then
                    For Each oMatRel In oContainerArea.oStation.oContainerArea(enumSide.S_LEFT).collMatRelation
                        If oMatRel.sOID = Me.sOID Then Continue For
                        If oMatRel.GetUniquePartContainerID = GetUniquePartContainerID() Then
                            If oMatRel.IsMaterialPlanningSame(Me) Then
                                If oMatRels Is Nothing Then oMatRels = New CD_MaterialRelationColl
                                oMatRels.AddReference(oMatRel)
                            End If
                        End If
                    Next
                    For Each oMatRel In oContainerArea.oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation
                        If oMatRel.sOID = Me.sOID Then Continue For
                        If oMatRel.GetUniquePartContainerID = GetUniquePartContainerID() Then
                            If oMatRel.IsMaterialPlanningSame(Me) Then
                                If oMatRels Is Nothing Then oMatRels = New CD_MaterialRelationColl
                                oMatRels.AddReference(oMatRel)
                            End If
                        End If
                    Next

                End If
            End If
        End If
        Return oMatRels
    End Function
    'lokale Funktionen GetSameMatRelationInCA
    Public Function GetSameMatRelationInStation() As CD_MaterialRelation
        ' Works only in station mode. The container area comes from Me itself or, if Me has none,
        ' from Me's outside corner.
        Dim oContainer As CD_ContainerArea
        Dim oMatRel As CD_MaterialRelation
        oMatRel = Nothing
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION _
            Then
            ' A relation placed in an outside corner has no container area of its own, so the
            ' station is reached through the corner's container area.
            If Me.oContainerArea IsNot Nothing Then
                oContainer = Me.oContainerArea
            ElseIf Me.oOutsideCorner IsNot Nothing Then
                oContainer = Me.oOutsideCorner.oContainerArea
            End If
            If IsSomething(oContainer) Then
                ' The search order is left area, right area, left outside corner, right outside
                ' corner. The first non-Nothing result from GetSameMatRelation is returned.
                oMatRel = oContainer.oStation.oContainerArea(enumSide.S_LEFT).collMatRelation.GetSameMatRelation(Me)
                If Not IsSomething(oMatRel) Then oMatRel = oContainer.oStation.oContainerArea(enumSide.S_RIGHT).collMatRelation.GetSameMatRelation(Me)
                If Not IsSomething(oMatRel) Then oMatRel = oContainer.oStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.GetSameMatRelation(Me)
                If Not IsSomething(oMatRel) Then oMatRel = oContainer.oStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.GetSameMatRelation(Me)

            End If
        End If
        ' Nothing is returned in other modes or when no container area can be found.
        Return oMatRel
    End Function


    ''' <summary>
    ''' Only in material-area mode. Only the station's area on Me's own side and its outside
    ''' corner are searched.
    ''' </summary>
    Public Function GetSameMatRelationInCA() As CD_MaterialRelation

        Dim oContainer As CD_ContainerArea

        Dim oMatRel As CD_MaterialRelation
        oMatRel = Nothing
        'logik um mehrfach-container
        If oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA _
          Then

            ' The container area is found the same way as in GetSameMatRelationInStation, so a
            ' relation in an outside corner still reaches its station.
            If Me.oContainerArea IsNot Nothing Then
                oContainer = Me.oContainerArea
            ElseIf Me.oOutsideCorner IsNot Nothing Then
                oContainer = Me.oOutsideCorner.oContainerArea
            End If

            If IsSomething(oContainer) Then
                ' The area on Me's side is searched before that area's outside corner.
                oMatRel = oContainer.oStation.oContainerArea(oContainer.eSide).collMatRelation.GetSameMatRelation(Me)
                If Not IsSomething(oMatRel) Then oMatRel = oContainer.oStation.oContainerArea(oContainer.eSide).oOutsideCorner.collMatRelation.GetSameMatRelation(Me)

            End If
        End If
        Return oMatRel
    End Function



End Class
