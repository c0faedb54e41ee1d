' Reads the manufacturing concept and shelf data of a V5 balancing into the in-memory model held
' by oCDAta. LoadManufacturingConcept copies concept attributes into the balancing, project and
' walkway settings, including values packed into the pipe-separated "note" attribute.
' LoadProductVariants fills oCDAta.colProductVariant, which LoadProcesses then walks to create
' each variant's processes from its relations, dropping variants left without any.
' LoadShelfLibrary sets m_oParent.oBDO_ShelfLibrary, which LoadShelfTemplates needs, and
' LoadShelves fills each station's container areas. Failures are reported through gReportError and
' returned as False, while an empty variant collection shows a critical message and leads to
' ExitApp or End.
Imports System.Windows.Forms
Imports Selveto.ALB.CMPALBAPI.V5
Imports Selveto.ALB.CEnums.enumContainerType
Imports System.Collections.Generic

Partial Friend Class CE5_Load
    Implements I_Load

    ''' <summary>
    ''' Läd das Balancing
    ''' </summary>
    Public Function LoadManufacturingConcept() As Boolean Implements I_Load.LoadManufacturingConcept

        Dim lStep As Integer
        Dim sNumberOffset As String

        ' Any runtime error jumps to err_exit with lStep still naming the stage reached. A normal
        ' run also falls through err_exit, where Err.Number is 0 and the True set below stays.
        On Error GoTo err_exit

        lStep = 1
        lStep = 2
        LoadManufacturingConcept = True

        '=== Den Namen aendern, falls das Balancing ueberbenannt wurde (< V581) ===
        '=== Creationdate ==============
        oCDAta.oCSettings.oBalancing.sName = Me.m_oParent.oBDO_ManuConcept.GetAttribute("name")
        ' creationdate only overwrites the stored date when it parses as a date, while
        ' modificationdate below is copied unchecked.
        If IsDate(Me.m_oParent.oBDO_ManuConcept.GetAttribute("creationdate")) Then
            oCDAta.oCSettings.oBalancing.vCreationDate = Me.m_oParent.oBDO_ManuConcept.GetAttribute("creationdate")
        End If
        oCDAta.oCSettings.oBalancing.vModificationDate = Me.m_oParent.oBDO_ManuConcept.GetAttribute("modificationdate")

        lStep = 3
        ' Takt time is only taken from the concept for an existing balancing, so a new balancing
        ' keeps its current value.
        If oCDAta.IsNewBalancing = False Then
            ' The attribute is divided by 60, e.g. a cycletime of 120 becomes 2 and the fallback 2
            ' becomes about 0.033. waytime and waytimereduced below are scaled the same way.
            oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "cycletime", 2, enumDataType.TYPE_ANY) / 60
        End If
        oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "waytime", 0.1, enumDataType.TYPE_ANY) / 60
        oCDAta.oCSettings.oBalancing.oTimePremises.dWayTimeReduced = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "waytimereduced", 0.08, enumDataType.TYPE_ANY) / 60

        lStep = 4
        oCDAta.oCSettings.oBalancing.lMultiCycleMaximum = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "maxcapacity", 1, enumDataType.TYPE_ANY)
        ' A stored undefined rule is replaced by the weight-sum rule. The station rule below
        ' likewise falls back to minimum load.
        oCDAta.oCSettings.oBalancing.eProcSelection = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "processselectionuserule", enumProcessSelection.SR_WEIGHT_SUM, enumDataType.TYPE_ANY)
        If oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_UNDEFINED Then
            oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_WEIGHT_SUM
        End If
        oCDAta.oCSettings.oBalancing.eWPSelection = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "stationselectionuserule", EnumWPSelection.WPS_USE_MINLOAD, enumDataType.TYPE_ANY)
        If oCDAta.oCSettings.oBalancing.eWPSelection = EnumWPSelection.WPS_UNDEFINED Then
            oCDAta.oCSettings.oBalancing.eWPSelection = EnumWPSelection.WPS_USE_MINLOAD
        End If

        lStep = 5
        'Get and break label 
        sNumberOffset = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "note", 1, enumDataType.TYPE_STRING)
        If Len(sNumberOffset) > 0 Then
            oCDAta.oCSettings.oBalancing.lNumberOffset = oCMPASupport.gGetStringItem(sNumberOffset, "|", 1)
            If (oCMPASupport.gGetStringItemNo(sNumberOffset, "|") > 1) Then
                ' The rounded checksum is kept on this class and also handed to
                ' m_LoadProductVariant.
                Me.m_TempProcessCheckSum = System.Math.Round(CDbl(oCMPASupport.gGetStringItem(sNumberOffset, "|", 2)), 0)
                ' containing the string with summerzied durations
                Me.m_LoadProductVariant.dTempProcessGraphCheckSum = Me.m_TempProcessCheckSum

            End If
            ' Fewer than three items sets logistics planning to LP_NONE rather than keeping the
            ' earlier value.
            If (oCMPASupport.gGetStringItemNo(sNumberOffset, "|") > 2) Then
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = oCMPASupport.gGetStringItem(sNumberOffset, "|", 3)
            Else
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE
            End If
            If (oCMPASupport.gGetStringItemNo(sNumberOffset, "|") > 3) Then
                ' Stored decimals use a point, so it is replaced with the current culture's
                ' separator before the implicit string-to-Double conversion. This lets "1.5" parse
                ' under a comma culture too.
                oCDAta.oCSettings.oWalkways.dWalkSpeed = Replace(oCMPASupport.gGetStringItem(sNumberOffset, "|", 4), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                oCDAta.oCSettings.oWalkways.lBodyInStationLength = oCMPASupport.gGetStringItem(sNumberOffset, "|", 5)
                oCDAta.oCSettings.oWalkways.lBodyLength = oCMPASupport.gGetStringItem(sNumberOffset, "|", 6)
                oCDAta.oCSettings.oWalkways.lBodyWidth = oCMPASupport.gGetStringItem(sNumberOffset, "|", 7)

            End If
            ' walkspeed, body in station length, body width
            If (oCMPASupport.gGetStringItemNo(sNumberOffset, "|") > 3) Then

                ' Same assignments and condition as the block above, so the walkway values end up
                ' identical.
                oCDAta.oCSettings.oWalkways.dWalkSpeed = Replace(oCMPASupport.gGetStringItem(sNumberOffset, "|", 4), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                oCDAta.oCSettings.oWalkways.lBodyInStationLength = oCMPASupport.gGetStringItem(sNumberOffset, "|", 5)
                oCDAta.oCSettings.oWalkways.lBodyLength = oCMPASupport.gGetStringItem(sNumberOffset, "|", 6)
                oCDAta.oCSettings.oWalkways.lBodyWidth = oCMPASupport.gGetStringItem(sNumberOffset, "|", 7)

            End If
            ' Items 8 to 14 are read only when there are more than seven items. Item 14 is passed
            ' to Color.FromArgb as a packed ARGB integer.
            If (oCMPASupport.gGetStringItemNo(sNumberOffset, "|") > 7) Then
                ' chkFreePlacement.Value
                oCDAta.oCSettings.oBalancing.m_chkFreePlacement = oCMPASupport.gGetStringItem(sNumberOffset, "|", 8)
                ' txtRows.text
                oCDAta.oCSettings.oBalancing.m_NoOfRows = oCMPASupport.gGetStringItem(sNumberOffset, "|", 9)
                oCDAta.oCSettings.oBalancing.m_WalkWy = Replace(oCMPASupport.gGetStringItem(sNumberOffset, "|", 10), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                oCDAta.oCSettings.oBalancing.m_SnapDist = Replace(oCMPASupport.gGetStringItem(sNumberOffset, "|", 11), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                oCDAta.oCSettings.oBalancing.m_Snap = oCMPASupport.gGetStringItem(sNumberOffset, "|", 12)
                oCDAta.oCSettings.oBalancing.m_MarkMatArea = oCMPASupport.gGetStringItem(sNumberOffset, "|", 13)
                oCDAta.oCSettings.oBalancing.m_color = Drawing.Color.FromArgb(oCMPASupport.gGetStringItem(sNumberOffset, "|", 14))
            End If
        Else
            oCDAta.oCSettings.oBalancing.lNumberOffset = 0 ' bei dieser Balancing-Version noch keinen Grund gefunden!!
        End If

        lStep = 6
        ' A missing stationlength yields 6000 from GetAttrib, but a stored 0 is replaced by 8000.
        ' Width and material-area width use the same fallback in both cases.
        oCDAta.oCSettings.oProject.DefaultStationLength = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "stationlength", 6000, enumDataType.TYPE_ANY)
        If oCDAta.oCSettings.oProject.DefaultStationLength = 0 Then
            oCDAta.oCSettings.oProject.DefaultStationLength = 8000
        End If

        oCDAta.oCSettings.oProject.DefaultStationWidth = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "stationwidth", 7000, enumDataType.TYPE_ANY)
        If oCDAta.oCSettings.oProject.DefaultStationWidth = 0 Then
            oCDAta.oCSettings.oProject.DefaultStationWidth = 7000
        End If

        oCDAta.oCSettings.oProject.DefaultMatAreaWidth = GetAttrib(Me.m_oParent.oBDO_ManuConcept, "materialareawidth", 1500, enumDataType.TYPE_ANY)
        If oCDAta.oCSettings.oProject.DefaultMatAreaWidth = 0 Then
            oCDAta.oCSettings.oProject.DefaultMatAreaWidth = 1500
        End If

        lStep = 7

        '--- Error handling --- -
err_exit:

        ' Reached both on error and after step 7. Only a nonzero Err.Number reports the step and
        ' turns the result into False.
        If Err.Number Then
            gReportError(gFPrint("CE5_Client::LoadManufacturingConcept Step %1", lStep), _
                         Err.Number, _
                         Err.Description)
            LoadManufacturingConcept = False
        End If

    End Function

    ''' <summary>
    ''' Ruft die Processes aus V5 ab ab
    ''' </summary>
    Public Function LoadProcesses() As Boolean Implements I_Load.LoadProcesses
        Try


            Dim sMess As String
            ' Variants without processes are collected here and removed only after the loop,
            ' because oCDAta.colProductVariant is being enumerated.
            Dim colInvalid As New List(Of CD_ProductVariant)
            For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                Dim colRelations As List(Of CE5_Relation) = Me.m_LoadProductVariant.GetRelationsToProcesses(oProductVariant)
                For Each oRelation As CE5_Relation In colRelations
                    ' The first process that cannot be created aborts the whole load with False,
                    ' before any empty variants are removed.
                    If Me.CreateProcess(oRelation.bdoTarget, oRelation.bdoRelation, oProductVariant, True) = False Then
                        Return False
                    End If
                Next
                ' A variant counts as invalid when its process graph is still empty after all its
                ' relations were handled.
                If oProductVariant.collProcessGraph.Count = 0 Then
                    colInvalid.Add(oProductVariant)
                End If
            Next

            If colInvalid.Count > 0 Then
                sMess = TT("The following product variants have no processes:")
                For Each oProdVariant As CD_ProductVariant In colInvalid
                    sMess &= String.Format("{0} - '{1}'", vbNewLine, oProdVariant.sName)
                    ' Variants are removed by sOID. The message lists each removed variant's name
                    ' on its own line.
                    oCDAta.colProductVariant.Remove(oProdVariant.sOID)
                Next
                If oCDAta.bFilterIsSet Then
                    sMess &= vbNewLine & TT("Hint: Filter are set, that maybe the reason that no processes are loaded.")
                End If
                ' If removal left no variants, the data manager is terminated and End stops the
                ' application right after the message. Otherwise loading goes on with the
                ' remaining variants.
                If oCDAta.colProductVariant.Count = 0 Then
                    sMess &= vbNewLine & TT("ALB could not be started.")
                    MsgBox(sMess, MsgBoxStyle.Critical)
                    oCDataMan.Term()
                    End

                Else
                    sMess &= vbNewLine & TT("These product variant will not be loaded.")
                    MsgBox(sMess, MsgBoxStyle.Critical)
                End If

            End If
            Return True
        Catch ex As Exception
            ' Any exception is reported and turned into False.
            gReportError("CE5_Load::LoadProcesses", Err.Number, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Load the product variants
    ''' </summary>
    Public Function LoadProductVariants() As Boolean Implements I_Load.LoadProductVariants
        Dim sError As String

        Dim colProductVariants As Dictionary(Of String, CD_ProductVariant)
        ' IsNewBalancing is passed on to the variant query, and every returned variant is added by
        ' reference to the global collection.
        colProductVariants = Me.m_LoadProductVariant.GetProductVariants(oCDAta.IsNewBalancing)

        For Each oProductVariant As CD_ProductVariant In colProductVariants.Values
            oCDAta.colProductVariant.AddReference(oProductVariant)
        Next

        ' An empty collection shows a critical message and calls ExitApp before returning False.
        If oCDAta.colProductVariant.Count = 0 Then
            sError = TT("Balancing contains no product variants.")
            sError &= vbNewLine & TT("ALB could not be started.")
            MsgBox(sError, MsgBoxStyle.Critical)
            oCApp.ExitApp(True)
            Return False
        End If
        ' Sorting by weight happens only once all variants are in the collection.
        oCDAta.colProductVariant.ReSortProductVarByWeight()

        Return True
    End Function

    ''' <summary>
    ''' Lädt die Shelf - Library für die Vial-Elemente
    ''' </summary>
    ''' <param name="sError">Fehlermeldung</param>
    ''' <returns>Gibt an ob das Laden erfolgreich war</returns>
    Public Function LoadShelfLibrary(ByRef sError As String) As Boolean Implements I_Load.LoadShelfLibrary
        Dim fOK As Boolean = True
        Dim bdoShelfRoot As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoShelfLib As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim oDlgSelect As dlgSelectShelfLibrary

        ' The shelf library templates hang below the project's "ergoplantypeset_master" attribute.
        ' When that attribute holds no object, nothing is loaded, sError stays untouched and True
        ' is returned.
        bdoShelfRoot = Me.m_oParent.oBDO_Project.GetAttribute("ergoplantypeset_master")
        If IsSomethingBDO(bdoShelfRoot) Then
            bdoShelfLib = bdoShelfRoot.GetChildren("template")
            If bdoShelfLib IsNot Nothing Then
                If bdoShelfLib.GetCount > 0 Then
                    oDlgSelect = New dlgSelectShelfLibrary()
                    ' The dialog is shown only when InitDialog succeeds. A Tag of "CANCEL" after
                    ' it closes means no library was chosen, and the load fails.
                    If oDlgSelect.InitDialog(bdoShelfLib) Then
                        gShowDialog(oDlgSelect)
                        If oDlgSelect.Tag = "CANCEL" Then
                            sError = TT("No shelf library selected!")
                            Return False
                        End If
                    End If
                    ' The library is read from the dialog even when InitDialog returned False. A
                    ' Nothing result fails with its own message.
                    Me.m_oParent.oBDO_ShelfLibrary = oDlgSelect.bdoShelfLib

                    If Me.m_oParent.oBDO_ShelfLibrary Is Nothing Then
                        sError = TT("No shelf library found!")
                        Return False
                    Else

                    End If
                Else
                    ' An empty template list sets fOK False and falls through to the common
                    ' return, so the message comes back together with False.
                    fOK = False
                    sError = TT("No templates found for shelf library!")
                End If
            Else
                fOK = False
                sError = TT("No templates found for shelf library!")
            End If
        Else
            ' Shelflibray ist noch nicht vorhanden
        End If

        Return fOK

    End Function

    ''' <summary>
    ''' Lädt die Regale welche in Viale vorhanden sind
    ''' </summary>
    ''' <param name="bOnlyStandardShelves">Wenn nur Standard Regale geladen werden sollen sollte dieser Parameter auf True gestellt sein</param>
    ''' <returns>Gibt an ob das laden erfolgreich war</returns>
    Public Function LoadShelfTemplates(ByRef bOnlyStandardShelves As Boolean) As Boolean Implements I_Load.LoadShelfTemplates

        Dim bdoShelfLib As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoTemplate As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oShelf As CD_Shelf
        Dim bDefault As Boolean

        Dim lStep As Integer
        ' Errors, including the one raised below when no library is set, go to err_exit, where
        ' they are reported with lStep and make the result False.
        On Error GoTo err_exit
        Dim bLoad As Boolean = True
        lStep = 1
        ' LoadShelfLibrary must have set oBDO_ShelfLibrary before this runs.
        If Me.m_oParent.oBDO_ShelfLibrary Is Nothing Then
            Err.Raise(999, "CE5_Load::LoadShelfTemplates", TT("Error on loading shelves! Shelf library not defined"))
        End If

        lStep = 2
        bdoShelfLib = Me.m_oParent.oBDO_ShelfLibrary.GetChildren("nodes")
        If Not bdoShelfLib Is Nothing Then
            lStep = 3
            ' GetSingleNext walks the "nodes" children one at a time until it yields no object.
            bdoTemplate = bdoShelfLib.GetSingleNext
            Do While IsSomethingBDO(bdoTemplate)
                lStep = 4

                'man kann auch nur standard-Regale einlesen 
                bDefault = bdoTemplate.GetAttribute(oConfig.GetAttName(enumConfiguration.PT_SHELF, "IsDefaultShelf", "IsDefaultShelf"))
                ' With bOnlyStandardShelves False every template is loaded; with True only
                ' templates flagged as default are loaded.
                If Not bOnlyStandardShelves Or bDefault Then
                    oShelf = New CD_Shelf
                    lStep = 5
                    If Me.lLoadShelfAttributes(bdoTemplate, oShelf) Then
                        ' For a template, the template OID equals the shelf's own OID. A template
                        ' whose OID is already in collShelfTemplates is skipped, so repeated loads
                        ' add no duplicates.
                        oShelf.sTemplateOID = oShelf.sOID
                        If Not oCDAta.collShelfTemplates.IsItem(oShelf.sOID) Then
                            oCDAta.collShelfTemplates.AddReference(oShelf)
                        End If
                    End If
                End If

                bdoTemplate = bdoShelfLib.GetSingleNext
            Loop
        End If

err_exit:
        ' Also reached at the normal end of the loop, then with Err.Number 0 and bLoad still True.
        If Err.Number <> 0 Then
            gReportError(gFPrint("CE5_Load::LoadShelfTemplates, %1", lStep), Err.Number, Err.Description)
            bLoad = False
        End If

        Return (bLoad)

    End Function

    ''' <summary>
    ''' Läd die Shelves welche bereits in V5 vorhanden sind
    ''' </summary>
    Public Function LoadShelves() As Boolean Implements I_Load.LoadShelves
        Dim oBDO_ContainerArea As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim oStation As CD_Station
        On Error GoTo err_exit

        ' Balancings below VIALEVERSION200 are handled by LoadShelvesForOldALBVersion, and its
        ' result is returned as is.
        If oCDAta.oCSettings.lVialeVersion < VIALEVERSION200 Then
            LoadShelves = Me.LoadShelvesForOldALBVersion
            Return LoadShelves
        End If
        For Each oStation In oCDAta.oLine.collStations

            If IsSomething(oStation.oContainerArea(enumSide.S_LEFT)) Then
                ' For each side that has a container area, the area is looked up by sOIDReal and
                ' its shelves are loaded into it.
                oBDO_ContainerArea = Me.m_oParent.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_LEFT).sOIDReal)
                ' A result of 0 jumps to err_exit with no error set, so nothing is reported and
                ' the function returns its default False.
                If Me.lLoadShelvesForContainerArea(oBDO_ContainerArea, oStation.oContainerArea(enumSide.S_LEFT)) = 0 Then
                    GoTo err_exit
                End If
            End If
            If IsSomething(oStation.oContainerArea(enumSide.S_RIGHT)) Then
                oBDO_ContainerArea = Me.m_oParent.oQueryMachine.GetObjectById(oStation.oContainerArea(enumSide.S_RIGHT).sOIDReal)
                If Me.lLoadShelvesForContainerArea(oBDO_ContainerArea, oStation.oContainerArea(enumSide.S_RIGHT)) = 0 Then
                    GoTo err_exit
                End If
            End If

        Next
        Return True

err_exit:
        '--- Error handling --- -
        If Err.Number <> 0 Then
            gReportError("CE5_Load::LoadShelves", Err.Number, Err.Description)
            LoadShelves = False
        End If
    End Function

End Class
