' Loads stations and their workplaces in the non-PMS mode by overriding the hooks of
' CE5_LoadStations. Each station is inserted into oCDAta.oLine under its OID and the sequence
' number held by CE5_SeqNumViaNameShort_Station, and each child of the configured workplace type
' becomes a CD_Workplace. A child's sequence number decides its place in the station's workplace
' collection. When no car body position is set, it also decides which allowed work area the child
' gets. Attribute names are looked up through oConfig, unlike the PMS variant, which uses fixed
' names.
Option Strict On
Option Explicit On

Friend Class CE5_LoadStations_FAL
    Inherits CE5_LoadStations

    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        MyBase.New(client, load, tsaLoad)
    End Sub

    Protected Overrides Function CheckChildForWorkContentType(ByRef bdoObject As ERGOPLANDOIMPLLib.DOProjectRoot) As Boolean
        Return gIsTypeOk(bdoObject, enumConfiguration.PT_WORKPLACE)
    End Function

    Protected Overrides Function GenerateNewStation(ByRef oLine As CD_Line, ByRef oBDOStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef oSeqNumViaNameshort As CE5_LoadStations.CE5_SeqNumViaNameShort_Station) As CD_Station
        Dim oStation As CD_Station
        Dim sstationName As String
        sstationName = oConfig.GetAttName(enumConfiguration.PT_STATION, "name", "name")

        ' The station goes into oCDAta.oLine with its OID as identifier, its configured name
        ' attribute as name and the sequence number from oSeqNumViaNameshort.
        oStation = oCDAta.oLine.InsertStation( _
                            CType(oBDOStation.GetAttribute("OID"), String), _
                            CType(oBDOStation.GetAttribute(sstationName), String), , _
                            oSeqNumViaNameshort.GetSequenceNumber, False, True _
                            )
        Return oStation
    End Function

    Protected Overrides Function CreateStationWorkContentChild(ByRef oStation As CD_Station, ByRef bdoChildOfStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bdoNodesRelationToStation As ERGOPLANDOIMPLLib.DOProjectRoot, ByRef bLockObject As Boolean) As Boolean
        Dim oSeqNumViaNameShort As CE5_LoadStations.CE5_SeqNumViaNameShort_Workplace
        Dim lseqNumber As Integer

        oSeqNumViaNameShort = New CE5_LoadStations.CE5_SeqNumViaNameShort_Workplace(bdoChildOfStation, enumConfiguration.PT_WORKPLACE)

        ' A child without a valid sequence number is rejected with False before any workplace is
        ' built or any lock is taken.
        If oSeqNumViaNameShort.SequenceNumberIsValid Then
            lseqNumber = oSeqNumViaNameShort.GetSequenceNumber
            CreateWorkplace(oStation, bdoChildOfStation, lseqNumber)

            ' The lock is taken only after the workplace has been added to the station, so a
            ' failed lock returns False while the workplace stays in the station's collection.
            If bLockObject Then
                If Client.LockObject(bdoChildOfStation, EPIPDCLIENTLib.EPLockMode.SS_READONLY, True) = False Then
                    GoTo ERR_LockObject
                End If
            End If

        Else
            Return False
        End If

        ' This return keeps the success path from falling into the error label below.
        Return True
ERR_LockObject:
        ' When LockObject only returns False without raising an error, Err.Number can be 0; then
        ' nothing is reported, but the result is still False.
        If (Err.Number <> 0) Then
            gReportError("CE5_LoadStations_FAL::LoadStationWorkContentChild", Err.Number, Err.Description)
        End If
        Return False
    End Function

    Private Function CreateWorkplace(ByRef oStation As CD_Station, ByRef bdoWorkplace As ERGOPLANDOIMPLLib.DOProjectRoot, ByVal lSequenceNumber As Integer) As CD_Workplace
        Dim sAttNameGeneric As String
        Dim sAttNameShortName As String
        Dim sAttNameCarBodyPos As String
        Dim sAttNameLockStatus As String
        Dim sAttNameMultiCycleCount As String
        Dim sAttNameMultiCycleLimit As String
        Dim sAttNameSide As String
        Dim sAttNameColor As String
        Dim sAttNameWorkAreaName As String
        Dim lWorkAreaNumber As Integer
        Dim oTimePremissesForSTA As C_TimePremises
        Dim oWorkplace As CD_Workplace
        Dim sName As String

        sAttNameGeneric = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "name", "name")
        sAttNameShortName = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "nameshort", "nameshort")
        sAttNameCarBodyPos = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "carbodyposition", "carbodyposition")
        sAttNameLockStatus = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "lockstatus", "lockstatus")
        sAttNameMultiCycleCount = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "multicyclecount", "multicyclecount")
        sAttNameMultiCycleLimit = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "multicyclelimit", "multicyclelimit")
        sAttNameSide = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "containerareaside", "containerareaside")
        sAttNameColor = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "workarea_color", "workarea_color")
        sAttNameWorkAreaName = oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "workarea_name", "workarea_name")

        oTimePremissesForSTA = New C_TimePremises()
        oWorkplace = New CD_Workplace
        sName = CType(bdoWorkplace.GetAttribute("OID"), String)
        ' The car body position attribute, defaulting to 0, serves as the work area number, and 0
        ' means none was set.
        lWorkAreaNumber = CInt(GetAttrib(bdoWorkplace, sAttNameCarBodyPos, 0, enumDataType.TYPE_NUMBER))
        If (lWorkAreaNumber = 0) Then
            ' Fallback by sequence number: with 5 allowed work areas, sequence 3 takes Item(3),
            ' sequence 7 takes Item(1), and with no allowed areas the workplace gets no work area.
            If (lSequenceNumber <= oCDAta.colAllowedWorkAreas.Count) Then
                oWorkplace.oWorkArea = oCDAta.colAllowedWorkAreas.Item(lSequenceNumber)
            Else
                If oCDAta.colAllowedWorkAreas.Count > 0 Then
                    oWorkplace.oWorkArea = oCDAta.colAllowedWorkAreas.Item(1)
                Else
                    oWorkplace.oWorkArea = Nothing
                End If
            End If
        Else
            oWorkplace.oWorkArea = oCDAta.WPCCreateWorkAreaFromNumber(lWorkAreaNumber)
        End If
        ' Color and name are written onto whichever work area object was chosen, and only when one
        ' exists.
        If (IsSomething(oWorkplace.oWorkArea) = True) Then
            With oWorkplace.oWorkArea
                .lColor = CInt(GetAttrib(bdoWorkplace, sAttNameColor, 0, enumDataType.TYPE_NUMBER))
                .SetName(CStr(GetAttrib(bdoWorkplace, sAttNameWorkAreaName, 0, enumDataType.TYPE_STRING)))
            End With
        End If
        With oWorkplace
            ' The workplace OID serves as both identifiers. The display name is the work area's
            ' name, or empty when there is no work area.
            .Init(sName, sName, oStation, _
                 CStr(If(IsSomething(oWorkplace.oWorkArea), oWorkplace.oWorkArea.GetName, "")))
            ' Missing attributes fall back to SS_OPEN for the lock status, 0 for the multicycle
            ' count and limit, and 0 cast to enumSide for the side.
            .SetData("", Nothing, CType(GetAttrib(bdoWorkplace, sAttNameLockStatus, enumLockStatus.SS_OPEN, enumDataType.TYPE_ANY), enumLockStatus), _
                     -1, -1, CInt(GetAttrib(bdoWorkplace, sAttNameMultiCycleCount, 0, enumDataType.TYPE_NUMBER)), _
                   CInt(GetAttrib(bdoWorkplace, sAttNameMultiCycleLimit, 0, enumDataType.TYPE_NUMBER)), _
                   CType(GetAttrib(bdoWorkplace, sAttNameSide, 0, enumDataType.TYPE_NUMBER), enumSide), True)

        End With

        ' TSA-related resources are loaded onto the workplace before it is registered in the
        ' station.
        Call TSALoad.LoadTSARelatedResourceObjects(bdoWorkplace, oWorkplace)

        ' The workplace is handed to the station's collection together with its sequence number.
        oStation.collWorkPlace.AddReference(oWorkplace, lSequenceNumber)
        CreateWorkplace = oWorkplace
        oWorkplace = Nothing
    End Function

    ''' <summary>
    ''' FAL sorts station children and stations by configured nameshort attributes.
    ''' </summary>
    Protected Overrides Function GetSortAttributeNameForStationChildren() As String
        Return oConfig.GetAttName(enumConfiguration.PT_WORKPLACE, "nameshort", "nameshort")
    End Function

    Protected Overrides Function GetSortAttributeNameForStation() As String
        Return oConfig.GetAttName(enumConfiguration.PT_STATION, "nameshort", "nameshort")
    End Function

End Class
