' Keeps one material relation, meaning a part placed in a container bunch, in step with the rest
' of the planning data. It collects the processes that share the part, choosing how by the
' logistics planning mode. It decides whether the relation differs from its twin, found by OID in
' the data manager's backup. It also builds a part/container key, picks a Z coordinate from the
' related graphics, clamps the Y position to the available width, and supplies the _CDDataObject
' identity members.
Partial Friend Class CD_MaterialRelation
    Implements _CDDataObject

    ''This methodes adds all processes in lineprofile fro part in container icons
    Public Function GetAllProcForPB() As CD_ProcessColl

        Dim collProcess As CD_ProcessColl
        collProcess = New CD_ProcessColl
        Dim oPV As CD_ProductVariant
        Dim oProc1 As CD_Process
        Dim oMR As CD_MaterialRelation
        Dim oProcessCopy As CD_Process

        ' The planning mode decides the result. PartsPerProcess gives only the container bunch's
        ' own process. ExtendedStation hands back whatever GetAllSameProcs returns, without using
        ' collProcess. SuperStation scans every process graph of every product variant.
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LogPlan_PartsPerProcess
                ''First add Process where the part is running in
                collProcess.AddReference(mvaroContainerBunch.oProcess)
            Case enumLogisticsPlanning.LogPlan_PartsPerExtendedStation
                Return mvaroContainerBunch.oProcess.GetAllSameProcs
            Case enumLogisticsPlanning.LogPlan_PartsPerSuperStation
                ''collects all processes in superstation with same part
                For Each oPV In oCDAta.colProductVariant

                    'Soll in allen PVs gemacht werden
                    For Each oProc1 In oPV.collProcessGraph
                        ' Parts match by material number string, not by object, so separate
                        ' material objects with the same sNumber count as the same part.
                        For Each oMR In oProc1.oContainerBunch.collMaterialRelation
                            'Check if the same part
                            If m_oMaterial.sNumber = oMR.oMaterial.sNumber Then
                                oProcessCopy = New CD_Process
                                ' The freshly created process is discarded here, so the collection
                                ' receives a reference to oProc1 itself.
                                oProcessCopy = oProc1
                                'check if the process is not allready in collection
                                If collProcess.ContainsRealOID(oProcessCopy.sOIDReal) = False Then
                                    collProcess.AddReference(oProcessCopy)
                                End If
                            End If
                        Next
                    Next

                Next oPV

            ' Any other mode returns the still empty collection.
            Case Else
                ''do nothing here, OID is OK from Process of mvarOContainerBanch

        End Select

        Return collProcess

    End Function

    ''' <summary>
    ''' Compares this relation with the relation of the same sOID in the backup data and returns
    ''' True on the first difference found. With no backup, or when the backup process lacks this
    ''' OID, it returns True. When the backup has no matching product variant, the field checks are
    ''' skipped and oMatRelCopy stays Nothing.
    ''' </summary>
    Public Function DataHasChanged() As Boolean
        Dim oMatRelCopy As CD_MaterialRelation
        Dim oProcess As CD_Process
        Dim oData As CD_Data = oCDataMan.GetDataBackup()
        ' Tolerance for Double fields. For example, dSafety 1.0 against 1.000005 differs by
        ' 0.000005, which is not above 0.00001, so it does not count as a change.
        Dim constPos As Double = 0.00001
        Dim lWidthE5 As Integer
        Dim lLengthE5 As Integer

        DataHasChanged = False

        ' Prüfung der untergeordneten Objekte, da MatRel wegen ACT_2Move verglichen wird

        ' Prüfung des Prozesses, da er in oData die letzte Contänerart enthält
        If IsNothing(oData) Then
            DataHasChanged = True
            Exit Function
        End If
        If IsSomething(oData.GetProductVariantFromsOID(oContainerBunch.oProcess.oProductVariant.sOID)) Then
            oProcess = oData.GetProductVariantFromsOID(oContainerBunch.oProcess.oProductVariant.sOID).GetProcessFromRealOID(oContainerBunch.oProcess.sOIDReal)
            If oProcess.oContainerBunch.collMaterialRelation.IsItem(mvarsOID) Then
                oMatRelCopy = oProcess.oContainerBunch.collMaterialRelation.Item(mvarsOID)

                '++++++++++++++++++++ANFANG++++++++++++++++++++++++++++
                'info: Bei Änderung vom oMatRelCopy auch im oData_SO_Reader ändern
                'und bei vereinfachtem Prüfen ändern
                '++++++++++++++++++++ENDE+++++++++++++++++++++++++++++++
                If oMatRelCopy.lContainerQuantity() <> lContainerQuantity() Or oMatRelCopy.lStaple <> lStaple Or oMatRelCopy.lBehind <> lBehind Or oMatRelCopy.lAlongLine() <> lAlongLine() Or oMatRelCopy.bRotated <> bRotated Or System.Math.Abs(oMatRelCopy.dSafety - dSafety) > constPos Or System.Math.Abs(oMatRelCopy.dFixWidth - dFixWidth) > constPos Or System.Math.Abs(oMatRelCopy.dFixLength - dFixLength) > constPos Or oMatRelCopy.bFix <> bFix Or oMatRelCopy.bPlanned <> bPlanned Or oMatRelCopy.lBeschickung <> lBeschickung Or oMatRelCopy.eSide <> eSide Or oMatRelCopy.lStationSequenceNumber <> lStationSequenceNumber Or oMatRelCopy.pGeometry.X <> pGeometry.X Or oMatRelCopy.pGeometry.Y <> pGeometry.Y Or oMatRelCopy.bFixPos <> bFixPos Or oMatRelCopy.bFixSide <> bFixSide Then
                    DataHasChanged = True
                    Exit Function
                End If

                If oMatRelCopy.sInternalUUID <> sInternalUUID Or _
                    oMatRelCopy.sColourCode <> sColourCode Or _
                    oMatRelCopy.lContainerPrinciple <> lContainerPrinciple Or _
                        oMatRelCopy.lNumberOfContainer <> lNumberOfContainer Or _
                        oMatRelCopy.eSelectedTab <> eSelectedTab Or _
                        oMatRelCopy.lSelectedContainer <> lSelectedContainer Or _
                        oMatRelCopy.bWalkToContainer <> bWalkToContainer Or oMatRelCopy.bIsMasterForMaterialPlanning <> bIsMasterForMaterialPlanning Or _
                        oMatRelCopy.bUseMasterForMaterialPlanning <> bUseMasterForMaterialPlanning Or _
                        oMatRelCopy.bUsePartForInstanceModel <> bUsePartForInstanceModel Or _
                        System.Math.Abs(oMatRelCopy.oMaterial.dGrossWeight - oMaterial.dGrossWeight) > constPos Or oMatRelCopy.bIsVisibleInContainerArea <> bIsVisibleInContainerArea Then
                    DataHasChanged = True
                    Exit Function
                End If

                ' Without a container both sizes are 0, so the stored container length and width
                ' are compared against zero.
                If IsNothing(Me.oMaterial.oContainer) = True Then
                    lWidthE5 = 0
                    lLengthE5 = 0
                Else
                    lWidthE5 = Me.oMaterial.oContainer.pGeometry.Width
                    lLengthE5 = Me.oMaterial.oContainer.pGeometry.Length
                End If

                ' The stored container sizes must equal the current container geometry. Any of the
                ' three logistics or container flags forces a change on its own.
                If dStoredContainerLength <> lLengthE5 _
                Or dStoredContainerWidth <> lWidthE5 _
                Or bLogistikDataChangedInE5 Or bContainerDataChangedInE5 Or bUseNewLogisticsData Then
                    DataHasChanged = True
                    Exit Function
                End If
            Else
                DataHasChanged = True
                Exit Function
            End If
        End If
        ' This check also runs when the variant was missing from the backup. There oMatRelCopy is
        ' Nothing, so any assigned outside corner or container area reports a change. Later
        ' branches only ever set True, so an earlier True is never undone.
        If oFeature.IsAdvMatPlan = True Then

            ' An outside corner takes precedence over the container area. When neither is set on
            ' this relation, nothing in this block reports a change, even if the copy has one.
            If Not oOutsideCorner Is Nothing Then
                If IsSomething(oMatRelCopy) AndAlso Not oMatRelCopy.oOutsideCorner Is Nothing Then
                    If oOutsideCorner.sOID <> oMatRelCopy.oOutsideCorner.sOID Then
                        DataHasChanged = True
                    End If
                Else
                    DataHasChanged = True
                End If
            ElseIf Not oContainerArea Is Nothing Then
                'Outside Corner extra prüfen, weil die auch oContainerArea von Typ 2 als Attribute hat
                If IsSomething(oMatRelCopy) AndAlso Not oMatRelCopy.oContainerArea Is Nothing Then
                    If oContainerArea.sOID <> oMatRelCopy.oContainerArea.sOID Then
                        DataHasChanged = True
                    End If
                Else
                    DataHasChanged = True
                End If
            End If

            ' Visibility in the outside corner can only be compared when a backup copy was found.
            If IsSomething(oMatRelCopy) Then
                If oMatRelCopy.bContainerIsVisibleInOC <> bContainerIsVisibleInOC Then
                    DataHasChanged = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the key from the material number, adding the container number after a dot when a
    ''' container exists. For example, part "A1" in container "K5" gives "A1.K5". Without a material
    ''' the function returns Nothing.
    ''' </summary>
    Public Function GetUniquePartContainerID() As String

        If IsSomething(oMaterial) Then
            If oMaterial.oContainer Is Nothing Then
                GetUniquePartContainerID = oMaterial.sNumber
            Else
                GetUniquePartContainerID = oMaterial.sNumber & "." & oMaterial.oContainer.sNummer
            End If
        End If

    End Function

    Public Function GetZCoordinateForContainerBunch() As Double
        Dim oGraphic As CD_GraphicInfo
        Dim lCount As Integer

        ' The first graphic's Z is always taken. After that, a graphic replaces the result only
        ' when its Z is below this relation's own pGeometry.Z, not below the current result. For
        ' example, with own Z 10 and graphics at 5, 20 and 3, the result is 5, then stays 5, then
        ' becomes 3. With no graphics the result is 0.
        For Each oGraphic In collGraphicRelationOIDs
            If lCount = 0 Or oGraphic.pGeometry.Z < pGeometry.Z Then
                GetZCoordinateForContainerBunch = oGraphic.pGeometry.Z
            End If
            lCount = lCount + 1
        Next oGraphic

    End Function

    ''' <summary>
    ''' Clamps Y so that the span from Y to Y plus GetTotalWidth lies within 0 and the available
    ''' width. The order of the two clamps differs by side. With width 500 and total width 600,
    ''' Above ends at Y = -100 because the upper clamp runs last, while Below ends at 0. Other sides
    ''' are left unchanged.
    ''' </summary>
    Public Sub CheckAndRepairYCoordinate()
        Dim lWidth As Integer

        ' The shelf's inner width is used only when the relation is in a shelf and a shelf object
        ' is set. Otherwise the project's default material area width applies.
        If bIsInShelf And Not m_oShelf Is Nothing Then
            lWidth = m_oShelf.pInnerGeometry.Width
        Else
            lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
        End If

        Select Case m_eSide
            Case enumSide.ST_Above
                If pGeometry.Y < 0 Then
                    pGeometry.Y = 0
                End If
                If pGeometry.Y + GetTotalWidth() > lWidth Then
                    pGeometry.Y = lWidth - GetTotalWidth()
                End If
            Case enumSide.ST_Below
                If pGeometry.Y + GetTotalWidth() > lWidth Then
                    pGeometry.Y = lWidth - GetTotalWidth()
                End If
                If pGeometry.Y < 0 Then
                    pGeometry.Y = 0
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Identifies this object to _CDDataObject consumers as a material relation.
    ''' </summary>
    Private Function _CDDataObject_eClass() As modMain.enumClassType Implements _CDDataObject.eClass
        _CDDataObject_eClass = enumClassType.CT_MATERIALRELATION
    End Function

    Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        _CDDataObject_sOIDReal = mvarsOIDReal
    End Function

    ''' <summary>
    ''' Returns the OID that DataHasChanged uses as the key into the backup process's material
    ''' relation collection.
    ''' </summary>
    Friend Function sOID() As String

        sOID = mvarsOID

    End Function

    Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        _CDDataObject_sOID = sOID()
    End Function

    ''' <summary>
    ''' The interface name is always the empty string for material relations.
    ''' </summary>
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        _CDDataObject_sName = ""
    End Function

End Class
