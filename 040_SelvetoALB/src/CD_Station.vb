' Models one station of an assembly line: its position in the line, its workplaces, its left and
' right container areas with their outside corners, its tools and height, and any parallel slave
' stations that share a master's sequence number. A live station does not store its sequence
' number. The number is looked up by OID in the owning line's station collection, so navigation,
' default names and layout position all follow the line order, while Term freezes the number of a
' deleted station. A process move first checks the lock status, then the multi-man partner, then
' calls the source and target workplaces' Sim methods. MoveProcess then accepts the result and
' refreshes views, while the SimMoveOne variants only record changed stations and moved partners
' for their caller. Changes reach the UI by submitting the station or its material relations to
' the global view controller, and DataHasChanged and LayoutHasChanged compare the station against
' the data manager's backup copy.
#Region "Imports"

Imports System.Math

#End Region ' Imports

''' <summary>
''' Implements _CDDataObject so generic data and view code can ask a station for its class type,
''' level, name and OIDs, and can call Modify and TearDown on it.
''' </summary>
Friend Class CD_Station
    Implements _CDDataObject

#Region "Constants"

    ''' <summary>
    ''' Returned unchanged by rLevel, so every station reports the same drawing level.
    ''' </summary>
    Private Const m_rLevel As Single = 6
    ''' <summary>
    ''' Added to a slave's zero-based index in the master's m_collStations to form its sub number.
    ''' The master itself is 1, so the first slave (index 0) becomes 2 and the second becomes 3.
    ''' GetParallelStationIndexForLastSlaveStation uses the same offset.
    ''' </summary>
    Private Shared ReadOnly m_iIndexCorrectionForSlaveStations As Integer = 2

#End Region ' Constants

#Region "Fields"

    ''' <summary>
    ''' Set through SetDirty, the Processtype setter and the sName setter. Clone copies it last, so
    ''' a clone ends with the source's flag rather than whatever its own setup calls left behind.
    ''' </summary>
    Private m_bDirty As Boolean

    Private mvarsOID As String
    ''' <summary>
    ''' Second identifier kept beside mvarsOID. SetOIDReal can replace it on its own, and
    ''' CollOfParallelStationsHasChanged compares slaves by this value and treats a temporary value
    ''' as a change.
    ''' </summary>
    Private mvarsOIDReal As String
    Private m_sSCI_OID As String
    Friend Property E5SequenceNumber() As Integer
        Get
            Return lE5SequenceNumber
        End Get
        Set(ByVal value As Integer)
            lE5SequenceNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field of E5SequenceNumber. InsertParallelStation gives each new slave the master's
    ''' value, and Clone copies the field directly.
    ''' </summary>
    Private lE5SequenceNumber As Integer
    ''' <summary>
    ''' When True, GetSequenceNumber returns the frozen m_lSequenceNumber instead of searching the
    ''' line. Term sets it, or Init receives it as a parameter.
    ''' </summary>
    Public bIsDeleted As Boolean

    ''' <summary>
    ''' Sequence number frozen by Term, or handed over through Init by Clone. A deleted station that
    ''' is no longer in the line's collection still reports its former position from here.
    ''' </summary>
    Private m_lSequenceNumber As Integer

    Private mvaroLine As CD_Line
    ''' <summary>
    ''' Nothing for a master. For a slave it is set once in the constructor, and the slave then
    ''' borrows the master's sequence number everywhere.
    ''' </summary>
    Private ReadOnly m_masterStation As CD_Station

    Private mvarsName As String
    Private mvareProcessType As enumStationType

    Public pGeometry As C_GeometryEx
    Public oHeight As C_StationHeight
    ''' <summary>
    ''' Slave stations of this master, in insertion order. NumberOfParallelStations is the count
    ''' plus one for the master, and each slave's sub number comes from its index here.
    ''' </summary>
    Private m_collStations As New List(Of CD_Station)
    Private mvarm_collWorkPlace As CD_WorkplaceColl
    Private mvaroContainerArea_Left As CD_ContainerArea
    Private mvaroContainerArea_Right As CD_ContainerArea
    ''' <summary>
    ''' Tools keyed by string. Clone copies every entry under the same key.
    ''' </summary>
    Public colTools As New Dictionary(Of String, CDR_ToolStation)
    Private m_bRotateContainers As Boolean

#End Region 'Fields

#Region "Constructor"

    ''' <summary>
    ''' All child objects are created here, so the container areas, height, workplaces and geometry
    ''' are never Nothing on a fresh station. The areas still need Init to bind them to this station
    ''' and a side. The geometry gets a back-reference to its owner. The process type is set without
    ''' a view update because no view insert has been submitted for this station yet.
    ''' </summary>
    Public Sub New(Optional ByVal oMasterStation As CD_Station = Nothing)
        m_masterStation = oMasterStation
        Me.SetProcesstype(enumStationType.ST_NOTHING, False)
        bIsDeleted = False
        mvaroContainerArea_Left = New CD_ContainerArea
        mvaroContainerArea_Right = New CD_ContainerArea
        oHeight = New C_StationHeight
        mvarm_collWorkPlace = New CD_WorkplaceColl
        pGeometry = New C_GeometryEx
        pGeometry.oObject = Me
    End Sub

#End Region ' Constructor

#Region "CalcContainerPositions"

    ''' <summary>
    ''' Does nothing when the whole layout is fixed. With bOnlyFloating False, fixed placement runs
    ''' for both sides before the floating pass. The default True only repositions floating
    ''' containers.
    ''' </summary>
    Public Sub CalcContainerPositions(Optional ByRef bOnlyFloating As Boolean = True)
        If oCDAta.bFixLayout Then
            Exit Sub
        End If

        If Not bOnlyFloating Then
            Me.oContainerArea(enumSide.S_LEFT).CalcFixContainerPositions(-1)
            Me.oContainerArea(enumSide.S_RIGHT).CalcFixContainerPositions(-1)
        End If
        Me.oContainerArea(enumSide.S_LEFT).CalcContainerPositions(False, Nothing)
        Me.oContainerArea(enumSide.S_RIGHT).CalcContainerPositions(False, Nothing)
    End Sub

#End Region

#Region "MasterStation"

    ''' <summary>
    ''' A station without a master counts as master, so a plain station with no slaves also returns
    ''' True.
    ''' </summary>
    Public Function IsMaster() As Boolean
        If m_masterStation Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property MasterStation() As CD_Station
        Get
            Return m_masterStation
        End Get
    End Property

#End Region ' MasterStation

#Region "InitAfterLoad"

    ''' <summary>
    ''' Runs after loading and repairs the stored positions of material relations. A relation
    ''' flagged for recalculation is reset once to a floating position. A relation sticking out past
    ''' the default station length pushes a start offset into the next container area. For old files
    ''' or new balancing, Y is recomputed so left containers sit at the far edge of their area and
    ''' right ones at 0.
    ''' </summary>
    Public Sub InitAfterLoad()
        Dim bNeedsRecalcOfPosition As Boolean

        If oCDAta.oCSettings.lVialeVersion <= 100 Or oCDAta.IsNewBalancing() Then
            'Version kleiner V5.0
            bNeedsRecalcOfPosition = True
        End If

        ' A stored name equal to the generated default is dropped. The name then follows later
        ' renumbering through sName's getter instead of staying frozen at the number it had when
        ' loaded.
        If lGetDefaultName() = Me.mvarsName Then
            Me.mvarsName = ""
        End If
        ' Every overflow check below uses the project's default station length, not this station's
        ' own geometry length.
        Dim lStationLength As Integer = oCDAta.oCSettings.oProject.DefaultStationLength
        Dim oMatRel As CD_MaterialRelation

        ' Init left container area:
        With Me.oContainerArea(enumSide.S_LEFT)
            For Each oMatRel In .collMatRelation
                If oMatRel.bNeedsRecalcOfPosition Then
                    ' this means that the position needs to be recalculated
                    ' since the position is calculated out of the width
                    ' everytime the variable bFixPos is not set and loaded from
                    ' a pre V5.2 file, we set it here to has a completely calculated 
                    ' position. After that, the variable is only set if the wished
                    ' position has changed
                    oMatRel.bFixPos = False
                    If oMatRel.bHasNewContainerInE5 Then
                        oMatRel.ResetYCoordinate(oMatRel.eSide)
                    End If
                    oMatRel.bNeedsRecalcOfPosition = False
                End If
                ' Overflow example: X 5500 plus a total length of 1000 against a station length of
                ' 6000 overshoots by 500. The next area's start position becomes 500, either the
                ' fixed or the floating start depending on bFixPos. Shelf relations are exempt.
                ' When several relations overflow, the last one processed sets the value.
                If oMatRel.pGeometry.X + oMatRel.GetTotalLength() > lStationLength And Not oMatRel.bIsInShelf Then
                    'Containerarea is too small...check next containerarea
                    Dim oNextContainerArea As CD_ContainerArea = Me.oContainerArea(enumSide.S_LEFT).GetNextContainerArea()
                    If IsSomething(oNextContainerArea) Then
                        If oMatRel.bFixPos Then
                            oNextContainerArea.lStartFixPosition = oMatRel.pGeometry.X + oMatRel.GetTotalLength() - lStationLength
                        Else
                            oNextContainerArea.lStartFloatingPosition = oMatRel.pGeometry.X + oMatRel.GetTotalLength() - lStationLength
                        End If
                    End If
                End If
                If bNeedsRecalcOfPosition Then
                    ' Left containers are placed at the far edge of the area: an area width of 800
                    ' and a container width of 300 give Y = 500.
                    oMatRel.pGeometry.Y = .pGeometry.Width - oMatRel.GetTotalWidth()
                End If
            Next oMatRel
        End With

        ' Init right container area:
        With Me.oContainerArea(enumSide.S_RIGHT)
            ' Same repair for the right side. The only difference is the Y reset below, which puts
            ' right containers at 0.
            For Each oMatRel In .collMatRelation
                If oMatRel.bNeedsRecalcOfPosition Then
                    oMatRel.bFixPos = False
                    If oMatRel.bHasNewContainerInE5 Then
                        oMatRel.ResetYCoordinate(oMatRel.eSide)
                    End If
                    oMatRel.bNeedsRecalcOfPosition = False
                End If
                If oMatRel.pGeometry.X + oMatRel.GetTotalLength() > lStationLength And Not oMatRel.bIsInShelf Then
                    Dim oNextContainerArea As CD_ContainerArea = Me.oContainerArea(enumSide.S_RIGHT).GetNextContainerArea()
                    If IsSomething(oNextContainerArea) Then
                        If oMatRel.bFixPos Then
                            oNextContainerArea.lStartFixPosition = oMatRel.pGeometry.X + oMatRel.GetTotalLength() - lStationLength
                        Else
                            oNextContainerArea.lStartFloatingPosition = oMatRel.pGeometry.X + oMatRel.GetTotalLength() - lStationLength
                        End If
                    End If
                End If
                If bNeedsRecalcOfPosition Then
                    oMatRel.pGeometry.Y = 0
                End If
            Next oMatRel
        End With

    End Sub

#End Region ' InitAfterLoad

#Region "HasProcesses"

    ''' <summary>
    ''' A workplace with SS_LOCKED counts as occupied even without a process, unlike in IsEmpty,
    ''' which looks only at processes. The loop stops at the first match.
    ''' </summary>
    Friend Function HasProcesses() As Boolean
        Dim bReturnValue As Boolean
        Dim oWorkplace As CD_Workplace

        bReturnValue = False
        For Each oWorkplace In Me.collWorkPlace
            If oWorkplace.HasProcess(True, "") Or oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Then
                bReturnValue = True
                Exit For
            End If
        Next oWorkplace

        Return bReturnValue
    End Function

#End Region ' HasProcesses

#Region "HasContainers"

    ''' <summary>
    ''' Outside-corner containers count only when advanced material planning is on. Otherwise only
    ''' the two container areas are checked.
    ''' </summary>
    Friend Function HasContainers() As Boolean
        HasContainers = False
        If oFeature.IsAdvMatPlan Then
            If Me.oContainerArea(enumSide.S_LEFT).collMatRelation.Count > 0 Or
               Me.oContainerArea(enumSide.S_RIGHT).collMatRelation.Count > 0 Then
                'Containers in ContainerArea
                HasContainers = True
            End If
            If Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Count > 0 Or
               Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Count > 0 Then
                'Containers in Outside Corner
                HasContainers = True
            End If
        Else
            If Me.oContainerArea(enumSide.S_LEFT).collMatRelation.Count > 0 Or
               Me.oContainerArea(enumSide.S_RIGHT).collMatRelation.Count > 0 Then
                HasContainers = True
            End If
        End If
    End Function

#End Region ' HasContainers

#Region "miscellaneous"

    ''' <summary>
    ''' Shows the sequence number and display name in a message box.
    ''' </summary>
    Public Sub Tell()

        MsgBox(CStr(GetSequenceNumber()) & " / " & Me.sName)

    End Sub

    ''' <summary>
    ''' The number must be captured before bIsDeleted is set. Afterwards GetSequenceNumber would
    ''' return the stored field instead of searching the line, so swapping the two lines would
    ''' freeze a stale number.
    ''' </summary>
    Friend Sub Term()
        m_lSequenceNumber = GetSequenceNumber()
        bIsDeleted = True
    End Sub

#End Region ' miscellaneous

#Region "_CDDataObject"

    ''' <summary>
    ''' Only A_EDIT is handled. It shows the station dialog and, if confirmed, tells the views to
    ''' update and returns RV_TRUE. Any other action shows a message and returns RV_FALSE.
    ''' </summary>
    Private Function CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
        Dim eReturnValue As enumReturnValue = enumReturnValue.RV_FALSE

        Select Case oAction.eAction
            Case enumAction.A_EDIT
                If ShowRenameStationDialog() Then
                    oCViewController.Submit(Me, enumHint.H_UPDATE)
                    eReturnValue = enumReturnValue.RV_TRUE
                End If
            Case Else
                MsgBox("Wrong Case in ::CDDatObject_Modify")
        End Select

        Return eReturnValue
    End Function

    Private Function CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
        Return enumClassType.CT_STATION
    End Function

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            Return m_rLevel
        End Get
    End Property

#End Region ' _CDDataObject

#Region "Init"

    ''' <summary>
    ''' The Static flag exists once per object, because VB.NET keeps Static locals of instance
    ''' methods per instance. So Init runs only once for each station, and a second call reaches
    ''' gDebugStop and changes nothing. Each container area gets its own fresh temporary OID, used
    ''' as both its OID and its real OID. A sequence number of -1 keeps the existing
    ''' m_lSequenceNumber. With bCloning True no H_INSERT is submitted, so a clone stays out of the
    ''' views.
    ''' </summary>
    Public Sub Init(ByVal sOID As String, ByVal sOIDReal As String, ByVal sName As String, ByRef oLine As CD_Line, Optional ByRef bIsDeleted As Boolean = False, Optional ByRef lSequenceNumber As Integer = -1, Optional ByRef bCloning As Boolean = False)
        Static bInitialized As Boolean
        Dim sTempOID As String

        If Not bInitialized Then
            mvarsOID = sOID
            mvarsOIDReal = sOIDReal
            mvarsName = sName
            mvaroLine = oLine
            Me.bIsDeleted = bIsDeleted
            If lSequenceNumber > -1 Then
                m_lSequenceNumber = lSequenceNumber
            End If

            sTempOID = oCDataMan.GetTempOID()
            mvaroContainerArea_Left.SetData(Me, enumSide.S_LEFT, TT("Left Material Area"), "", sTempOID, sTempOID, 0, False)
            sTempOID = oCDataMan.GetTempOID()
            mvaroContainerArea_Right.SetData(Me, enumSide.S_RIGHT, TT("Right Material Area"), "", sTempOID, sTempOID, 0, False)

            If Not bCloning Then
                oCViewController.Submit(Me, enumHint.H_INSERT)
            End If
            bInitialized = True
        Else
            gDebugStop("")
        End If
    End Sub

#End Region ' Init

#Region "Properties"

    ''' <summary>
    ''' Changes only the real OID. It sets no dirty flag and sends no view update.
    ''' </summary>
    Friend Sub SetOIDReal(ByVal sOIDReal As String)
        mvarsOIDReal = sOIDReal
    End Sub

    Public Property bRotateContainers() As Boolean
        Get
            Return m_bRotateContainers
        End Get
        Set(ByVal value As Boolean)
            m_bRotateContainers = value
        End Set
    End Property
    Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
        Return sName
    End Function

    Public Function sOID() As String Implements _CDDataObject.sOID
        Return mvarsOID
    End Function

    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal
        Return mvarsOIDReal
    End Function

    Friend Property sSCI_OID() As String
        Get
            Return m_sSCI_OID
        End Get
        Set(ByVal value As String)
            m_sSCI_OID = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from the position, not from bIsDeleted. It is True when the line search finds no
    ''' station with this OID, or when a deleted station's frozen number is -1. A slave answers for
    ''' its master.
    ''' </summary>
    Friend ReadOnly Property iDeleted() As Boolean
        Get
            If GetSequenceNumber() = -1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Setting an equal value does nothing. Any change marks the station dirty and always notifies
    ''' the views, unlike SetProcesstype, which can skip the notification.
    ''' </summary>
    Friend Property Processtype() As enumStationType
        Get
            Return mvareProcessType
        End Get
        Set(ByVal value As enumStationType)
            If Not value = mvareProcessType Then
                mvareProcessType = value
                Me.SetDirty(True)
                oCViewController.Submit(Me, enumHint.H_UPDATE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any value outside the three known types falls back to the same translated text as
    ''' ST_NOTHING.
    ''' </summary>
    Friend ReadOnly Property ProcesstypeString() As String
        Get
            Select Case mvareProcessType
                Case enumStationType.ST_AUTO
                    Return TT("auto")
                Case enumStationType.ST_MANU
                    Return TT("manual")
                Case enumStationType.ST_NOTHING
                    Return TT("nothing")
                Case Else
                    Return TT("nothing")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' An empty stored name means the text from lGetDefaultName is shown. The setter never stores
    ''' the default text itself. Assigning it clears a stored custom name instead, and assigning it
    ''' when no custom name is stored changes nothing and sends no update.
    ''' </summary>
    Friend Property sName() As String
        Get
            If Len(mvarsName) = 0 Then
                Return lGetDefaultName()
            Else
                Return mvarsName
            End If
        End Get
        Set(ByVal value As String)
            If value <> lGetDefaultName() Then
                mvarsName = value
                Me.SetDirty(True)
                oCViewController.Submit(Me, enumHint.H_UPDATE)
            ElseIf Len(mvarsName) > 0 Then
                ' A stored name set back to the default name is dropped, so the default is shown.
                mvarsName = ""
                Me.SetDirty(True)
                oCViewController.Submit(Me, enumHint.H_UPDATE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Master plus slaves: a master with two slaves reports 3.
    ''' </summary>
    Public ReadOnly Property NumberOfParallelStations() As Integer
        Get
            Return m_collStations.Count + 1
        End Get
    End Property

    ''' <summary>
    ''' With parallel stations each one gets proportionally more time per product: a default cycle
    ''' time of 60 with 3 parallel stations gives 180.
    ''' </summary>
    Public Function dCycleTime(ByRef oPV As CD_ProductVariant) As Double
        If NumberOfParallelStations > 1 Then
            Return oPV.dDefaultCylceTime * NumberOfParallelStations
        Else
            Return oPV.dDefaultCylceTime
        End If
    End Function

    ''' <summary>
    ''' Default station length divided by the effective cycle time: 6000 / 180 gives about 33.3
    ''' length units per time unit.
    ''' </summary>
    Public Function dProductSpeed(ByRef oProductVariant As CD_ProductVariant) As Double
        Return oCDAta.oCSettings.oProject.DefaultStationLength / dCycleTime(oProductVariant)
    End Function

    ''' <summary>
    ''' The product starts partly outside the station. X begins at minus the body length plus the
    ''' part configured to be inside the station already, then advances by speed times dTime.
    ''' Example: body length 4500, in-station length 500, speed 100/3 and time 30 give X = -4000 +
    ''' 1000 = -3000. Y centres the body across the default station width: width 4000 and body width
    ''' 2000 give 1000.
    ''' </summary>
    Public Function CalcPositionOfProduct(ByRef oVariant As CD_ProductVariant, ByVal dTime As Double) As GeometryLibrary.Vector2D
        Dim vPosition As New GeometryLibrary.Vector2D()
        vPosition.X = -oCDAta.oLine.lBodyLengthInDirection + oCDAta.oCSettings.oWalkways.lBodyInStationLength
        vPosition.X += dProductSpeed(oVariant) * dTime
        vPosition.Y = (oCDAta.oCSettings.oProject.DefaultStationWidth - oCDAta.oLine.lBodyWidthInDirection) / 2
        Return vPosition
    End Function

    Public Property CollStations() As List(Of CD_Station)
        Get
            Return m_collStations
        End Get
        Set(ByVal value As List(Of CD_Station))
            m_collStations = value
        End Set
    End Property

    Public ReadOnly Property collWorkPlace() As CD_WorkplaceColl
        Get
            Return mvarm_collWorkPlace
        End Get
    End Property

#End Region ' Properties

#Region "AddDefaultWorkplaces"

    ''' <summary>
    ''' Creates one workplace for each allowed work area of the data. Each gets a clone of that work
    ''' area, lock status SS_NOTHING and a new temporary OID used as both of its OIDs. If the data
    ''' manager returns an empty OID, creation stops and False is returned, and the workplaces added
    ''' so far stay in place.
    ''' </summary>
    Public Function AddDefaultWorkplaces() As Boolean
        Dim iCount As Short
        Dim bReturnValue As Boolean = True
        Dim oTimePremises As C_TimePremises = oCDAta.oCSettings.oBalancing.GetDefaultTimePremises()
        Dim oWorkArea As CD_WorkArea
        Dim oWorkplace As CD_Workplace
        Dim sNewOID As String

        For Each oWorkArea In oCDAta.colAllowedWorkAreas
            iCount += 1
            sNewOID = oCDataMan.GetTempOID()
            If Len(sNewOID) > 0 Then
                oWorkplace = New CD_Workplace
                oWorkplace.Init(sNewOID, sNewOID, Me, CStr(False), -1, -1, False)
                oWorkplace.SetData("", oWorkArea.Clone(), enumLockStatus.SS_NOTHING, -1, -1, -1, -1, CType(-1, enumSide), True)
                mvarm_collWorkPlace.AddReference(oWorkplace, -1, False)
            Else
                bReturnValue = False
                Exit For
            End If
        Next oWorkArea

        Return bReturnValue
    End Function

#End Region ' AddDefaultWorkplaces

#Region "CalcPosition"

    ''' <summary>
    ''' Lays stations out in a row. X = 60 + (sequence - 1) * default station length, so sequence 3
    ''' with length 6000 gives 12060, and Y starts at 60. In walkway 2D mode the caller's j replaces
    ''' the sequence number. The container areas are positioned next. With advanced material
    ''' planning, Y is then moved to the left area's width plus 70, and the outside corners are
    ''' placed unless bDoNotCalcOC is set.
    ''' </summary>
    Public Sub CalcPosition(Optional ByRef bWalkway2D As Boolean = False, Optional ByRef j As Short = 0, Optional ByRef bDoNotCalcOC As Boolean = False)
        Dim iCount As Short = 0
        Dim oWorkplace As CD_Workplace

        If Not bWalkway2D Then
            pGeometry.X = 60 + (GetSequenceNumber() - 1.0F) * (oCDAta.oCSettings.oProject.DefaultStationLength + 0)
        Else
            pGeometry.X = 60 + (j - 1) * (oCDAta.oCSettings.oProject.DefaultStationLength + 0)
        End If
        pGeometry.Y = 60
        pGeometry.Width = oCDAta.oCSettings.oProject.DefaultStationWidth
        pGeometry.Length = oCDAta.oCSettings.oProject.DefaultStationLength

        mvaroContainerArea_Left.CalcPosition()
        mvaroContainerArea_Right.CalcPosition()
        If oFeature.IsAdvMatPlan And Not bDoNotCalcOC Then
            pGeometry.Y = mvaroContainerArea_Left.pGeometry.Width + 60 + 10
            mvaroContainerArea_Left.CalcOutsideCornerPosition()
            mvaroContainerArea_Right.CalcOutsideCornerPosition()
        End If

        ' Sorting comes before numbering, so position numbers follow the sorted order of the
        ' collection.
        SortWorkplaces()

        If Not bWalkway2D Then
            For Each oWorkplace In collWorkPlace
                ' Position numbers are consecutive over the workplaces that are counted. With PMS
                ' on, locked workplaces are skipped and get no new position; with PMS off, every
                ' workplace is counted. Example with PMS on and the second of three workplaces
                ' locked: the first gets 1 and the third gets 2.
                If Not oWorkplace.IsLockedSomehow() Or Not oFeature.IsPMS Then
                    iCount += 1
                    oWorkplace.CalcPosition(iCount, False)
                End If
            Next oWorkplace
        Else
            ' In walkway 2D mode only the workplace selected by the walkway view's sequence number
            ' is positioned, and it receives that same number.
            oWorkplace = collWorkPlace(oCV_Walkway2D.lSequenceNumber)
            oWorkplace.CalcPosition(oCV_Walkway2D.lSequenceNumber, True)
        End If
    End Sub

#End Region ' CalcPosition

#Region "Clone"

    ''' <summary>
    ''' Deep copy of the station for another data set. The clone keeps this station's OIDs, stored
    ''' name, deletion state and frozen sequence number, but belongs to oParent, and to
    ''' oMasterStation when a slave is cloned. Init and SetData run in cloning mode, so no view
    ''' notifications go out. Workplaces keep their sequence numbers, and slaves are cloned
    ''' recursively with the clone as their master. Tools and both container areas are cloned as
    ''' well.
    ''' </summary>
    Friend Function Clone(ByRef oParent As CD_Line, ByRef ocDataClone As CD_Data, Optional ByRef oMasterStation As CD_Station = Nothing) As CD_Station
        Dim oClone As New CD_Station(oMasterStation)
        Dim oTool As CDR_ToolStation
        Dim oWorkplace As CD_Workplace
        Dim oNewWorkplace As CD_Workplace
        Dim sKey As String
        Dim oSlaveStation As CD_Station

        oClone.Init(mvarsOID, mvarsOIDReal, mvarsName, oParent, bIsDeleted, m_lSequenceNumber, True)
        oClone.SetData("", Nothing, -1, -1, enumStationType.ST_NOTHING, True)
        oClone.SetProcesstype(mvareProcessType, False)
        oClone.pGeometry = pGeometry.Clone(oClone)
        oClone.oHeight = oHeight.Clone()
        oClone.sSCI_OID = m_sSCI_OID
        oClone.lE5SequenceNumber = lE5SequenceNumber

        For Each oWorkplace In mvarm_collWorkPlace
            oNewWorkplace = oClone.collWorkPlace.AddReference(oWorkplace.Clone(oClone, ocDataClone), oWorkplace.lSequenceNumber, True)
        Next oWorkplace

        For Each oSlaveStation In m_collStations
            ' Slaves are added straight to the list instead of through AddSlaveStation. Their own
            ' Clone call already sets oClone as master, so the links agree in both directions.
            oClone.m_collStations.Add(oSlaveStation.Clone(oParent, ocDataClone, oClone))
        Next oSlaveStation

        For Each sKey In colTools.Keys
            oTool = colTools(sKey).Clone()
            oClone.colTools.Add(sKey, oTool)
        Next sKey

        oClone.SetContainerArea(enumSide.S_LEFT, mvaroContainerArea_Left.Clone(oClone))
        oClone.SetContainerArea(enumSide.S_RIGHT, mvaroContainerArea_Right.Clone(oClone))
        ' Must stay last. SetProcesstype above marks the clone dirty whenever the process type
        ' differs from the constructor's value, which would otherwise leave a clean source with a
        ' dirty clone.
        oClone.SetDirty(m_bDirty)

        Return oClone
    End Function

#End Region ' Clone

#Region "Navigation"

    ''' <summary>
    ''' Uses the 1-based sequence number as an index into the line's collection. The last station,
    ''' whose sequence equals the count, gets Nothing. A slave looks up its master's neighbour.
    ''' </summary>
    Friend Function GetNextStation() As CD_Station
        Dim lSeqNr As Integer = GetSequenceNumber()
        If Not (lSeqNr < oLine().collStations.Count) Then
            Return Nothing
        Else
            Return oLine().collStations(lSeqNr + 1)
        End If
    End Function

    ''' <summary>
    ''' Stations from sequence 2 upward return the entry one index lower. The first station, and a
    ''' station reporting -1, get Nothing.
    ''' </summary>
    Friend Function GetPreviousStation() As CD_Station
        Dim lSeqNr As Integer = GetSequenceNumber()
        If lSeqNr > 1 Then
            Return oLine().collStations(lSeqNr - 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Slaves have no position of their own and share their master's number. A deleted master
    ''' returns the number frozen by Term. Otherwise the OID is searched for in the line's 1-based
    ''' collection, so the result changes whenever stations are inserted or removed, and -1 means
    ''' this OID is not in the line. Every call scans the collection again.
    ''' </summary>
    Friend Function GetSequenceNumber() As Integer
        Dim lIndex As Integer

        If Not m_masterStation Is Nothing Then
            Return m_masterStation.GetSequenceNumber()
        Else
            If bIsDeleted Then
                Return m_lSequenceNumber
            Else
                For lIndex = 1 To oLine().collStations.Count
                    If oLine().collStations(lIndex).sOID() = sOID() Then
                        Return lIndex
                    End If
                Next lIndex
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' 1-based index of the workplace in this station's collection, matched by OID. Returns -1 for
    ''' Nothing or for a workplace that is not in this station.
    ''' </summary>
    Friend Function GetSequenceNumber(ByRef oWorkplace As CD_Workplace) As Integer
        Dim lIndex As Integer

        If IsSomething(oWorkplace) Then
            For lIndex = 1 To collWorkPlace.Count
                If collWorkPlace(lIndex).sOID() = oWorkplace.sOID() Then
                    Return lIndex
                End If
            Next lIndex
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Zero-based index from List.IndexOf. It compares by reference, because CD_Station does not
    ''' override Equals, and gives -1 when the station is not a slave of this master.
    ''' </summary>
    Private Function GetIndexOfSlaveStation(ByRef oStation As CD_Station) As Integer
        Return m_collStations.IndexOf(oStation)
    End Function

    ''' <summary>
    ''' Numbering inside a parallel group. A master without slaves gets 0 and a master with slaves
    ''' gets 1. Its slaves follow from 2 in list order, so slaves A and B give A = 2 and B = 3. A
    ''' station that names a master but is missing from that master's list returns the -1 from
    ''' IndexOf.
    ''' </summary>
    Friend Function GetSequenceSubNumber() As Integer
        Dim oIndex As Object

        If m_masterStation Is Nothing Then
            If m_collStations.Count = 0 Then
                Return 0
            Else
                Return 1
            End If
        Else
            oIndex = m_masterStation.GetIndexOfSlaveStation(Me)
            If oIndex < 0 Then
                Return oIndex
            Else
                Return oIndex + m_iIndexCorrectionForSlaveStations
            End If
        End If
    End Function

#End Region ' Navigation

#Region "ContainerArea"

    ''' <summary>
    ''' Replaces the area reference only for the left or the right side. Any other side leaves both
    ''' references unchanged but still returns the passed area. The old area is not torn down here.
    ''' </summary>
    Public Function SetContainerArea(ByRef eSide As enumSide, ByRef oContainerArea As CD_ContainerArea) As CD_ContainerArea
        Select Case eSide
            Case enumSide.S_LEFT
                mvaroContainerArea_Left = oContainerArea
            Case enumSide.S_RIGHT
                mvaroContainerArea_Right = oContainerArea
        End Select
        Return oContainerArea
    End Function

    ''' <summary>
    ''' An unknown side stops in debug mode and returns Nothing.
    ''' </summary>
    Public Function oContainerArea(ByRef eSide As enumSide) As CD_ContainerArea
        Select Case eSide
            Case enumSide.S_LEFT
                Return mvaroContainerArea_Left
            Case enumSide.S_RIGHT
                Return mvaroContainerArea_Right
            Case Else
                gDebugStop("This case should not happen!!!" & vbCrLf & "No side specified")
                Return Nothing
        End Select
    End Function

#End Region ' ContainerArea

#Region "ShowRenameStationDialog"

    ''' <summary>
    ''' Picks the dialog by feature flag: part-and-module-supplier mode uses dlgNewStation,
    ''' otherwise dlgStation is used. Both follow the same sequence: LoadData from this station,
    ''' show the form through gShowDialog, and call SaveData and return True only when the Tag reads
    ''' "OK". The dialog is closed in every case.
    ''' </summary>
    Public Function ShowRenameStationDialog() As Boolean
        Dim bReturnValue As Boolean = False

        If oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
            My.Forms.dlgNewStation.LoadData(Me)
            gShowDialog(My.Forms.dlgNewStation)
            If My.Forms.dlgNewStation.Tag <> "" Then
                If My.Forms.dlgNewStation.Tag = "OK" Then
                    My.Forms.dlgNewStation.SaveData()
                    bReturnValue = True
                End If
            End If
            My.Forms.dlgNewStation.Close()
        Else
            My.Forms.dlgStation.LoadData(Me)
            gShowDialog(My.Forms.dlgStation)
            If My.Forms.dlgStation.Tag <> "" Then
                If My.Forms.dlgStation.Tag = "OK" Then
                    My.Forms.dlgStation.SaveData()
                    bReturnValue = True
                End If
            End If
            My.Forms.dlgStation.Close()
        End If

        Return bReturnValue
    End Function

#End Region ' ShowRenameStationDialog

#Region "Data"

    Public Function oLine() As CD_Line
        Return mvaroLine
    End Function

    ''' <summary>
    ''' Same change check and dirty marking as the Processtype setter. bUpdateViews False lets the
    ''' constructor and Clone set the type without notifying the views.
    ''' </summary>
    Public Sub SetProcesstype(ByVal vData As enumStationType, Optional ByRef bUpdateViews As Boolean = True)
        If Not vData = mvareProcessType Then
            mvareProcessType = vData
            Me.SetDirty(True)
            If bUpdateViews Then
                oCViewController.Submit(Me, enumHint.H_UPDATE)
            End If
        End If
    End Sub

    Public Function IsDirty() As Boolean
        Return m_bDirty
    End Function

    Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)
        m_bDirty = bSetValue
    End Sub

    ''' <summary>
    ''' The number is the sequence shifted by the balancing number offset: sequence 2 with offset 10
    ''' gives 11, which is formatted into the translated "Station %1" text. Because it depends on
    ''' the current sequence number, a station's default name changes when stations are reordered.
    ''' </summary>
    Private Function lGetDefaultName() As String
        Return gFPrint(TT("Station %1"), GetSequenceNumber() + oCDAta.oCSettings.oBalancing.lNumberOffset - 1)
    End Function

    ''' <summary>
    ''' Partial update: each argument is applied only when it carries a value, meaning a non-empty
    ''' name, a non-Nothing line, a length or width above -1, or a process type above 0. The name
    ''' goes through the sName setter, which may submit its own update. The process type is written
    ''' directly, without dirty marking. A runtime error jumps to the handler, is reported, and the
    ''' function then returns its default False. With bCloning True the final H_UPDATE is not sent.
    ''' </summary>
    Public Function SetData(Optional ByRef sName As String = "", Optional ByRef oLine As CD_Line = Nothing, Optional ByRef dLength As Double = -1, Optional ByRef dWidth As Double = -1, Optional ByRef Processtype As enumStationType = enumStationType.ST_NOTHING, Optional ByRef bCloning As Object = False) As Boolean
        Dim oDataObject As _CDDataObject

        On Error GoTo ERROR_HANDLER

        If Len(sOID()) > 0 Then
            mvarsOID = sOID()
        End If
        If Len(sName) > 0 Then
            Me.sName = sName
        End If
        If IsSomething(oLine) Then
            mvaroLine = oLine
        End If
        If dLength > -1 Then
            pGeometry.Length = dLength
        End If
        If dWidth > -1 Then
            pGeometry.Width = dWidth
        End If
        If Processtype > 0 Then
            mvareProcessType = Processtype
        End If

        oDataObject = Me
        If Not bCloning Then
            oCViewController.Submit(oDataObject, enumHint.H_UPDATE)
        End If
        Return True

ERROR_HANDLER:
        If Err.Number <> 0 Then
            gReportError("CD_Station::SetData", Err.Number, Err.Description, False, 16, "")
            gDebugStop("")
        End If
    End Function

#End Region ' Data

#Region "MoveProcess"

    ' Check if the move does not get blocked by a multiman relationship
    Private Function MoveProcess_CheckMehrmann(ByVal oProcess As CD_Process, ByRef oNewWorkplace As CD_Workplace, ByRef oMehrmannStation As CD_Station) As Boolean

        ' Returns True when the process has no multi-man partner or when the partner does not
        ' block the move. oMehrmannStation is cleared first and is set only when the partner is in
        ' a third station, different from both the process's station and this one. The move is
        ' refused with a message when the partner's workplace sequence number equals the target's.
        ' It is also refused when this station's workplace at the partner's number is locked in
        ' any way.
        Dim iWpSeqNr As Integer
        Dim oMehrmannProzess As CD_Process
        Dim oMehrmannWp As CD_Workplace
        oMehrmannStation = Nothing
        oMehrmannProzess = oProcess.GetMehrMann()
        If oMehrmannProzess Is Nothing Then
            Return True ' No Multiman
        Else
            If Not oMehrmannProzess.oWorkplace Is Nothing Then
                ' -1 stands for a partner without a workplace. Unless the target also reports -1,
                ' the move is then allowed without further checks.
                iWpSeqNr = oMehrmannProzess.oWorkplace.GetSequenceNumber(Nothing)
            Else
                iWpSeqNr = -1
            End If
            If iWpSeqNr = oNewWorkplace.GetSequenceNumber(Nothing) Then
                ' same workplace -> not allowed
                MsgBox(TT("The multi-man partner is in the same workplace as the process you want to move!"))
                Return False
            Else
                If Not iWpSeqNr = -1 Then
                    ' Multiman partner exists
                    oMehrmannWp = Me.collWorkPlace(oMehrmannProzess.oWorkplace.GetSequenceNumber(Nothing))
                    If oMehrmannWp.IsLockedSomehow() Then
                        MsgBox(TT("Multi-man partner cannot be moved to a blocked workplace!"))
                        Return False
                    End If
                    If IsSomething(oProcess.oWorkplace) Then
                        If oMehrmannProzess.oWorkplace.oStation.sOID() <> oProcess.oWorkplace.oStation.sOID() And oMehrmannProzess.oWorkplace.oStation.sOID() <> Me.sOID() Then
                            ' partner is in another station
                            oMehrmannStation = oMehrmannProzess.oWorkplace.oStation
                            Return True
                        End If
                    End If
                Else
                    Return True
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Moves one process to oNewWorkplace in this station and commits the result. Locked targets
    ''' are refused. A drift-prepared target is redirected back to the nearest multi-cycle
    ''' workplace, possibly in an earlier station, and that station handles the move. Then the
    ''' multi-man partner is checked, the process is removed from its workplace and inserted into
    ''' the target, and AcceptErrors decides whether the change stands. When oReplacedProcess is
    ''' given, it is passed to SimMoveOutside instead of a computed start time.
    ''' </summary>
    Public Function MoveProcess(ByRef oProcess As CD_Process, ByVal oReplacedProcess As CD_Process, ByRef oNewWorkplace As CD_Workplace) As Boolean
        Dim oMehrmannStation As CD_Station

        On Error GoTo ERROR_HANDLER

        oCCallStack.Add("CD_Station::MoveProcess")

        Dim bMovedToOtherStation As Boolean
        Dim bInsertAsFirst As Boolean
        Dim bInsertAsLast As Boolean
        Dim bInSameStation As Boolean = True
        Dim dStartTime As Double
        Dim iStep As Short
        Dim lSNS As Integer
        Dim bMultiManMoveSuccessful As Boolean = True
        Dim oErrList As C_Error
        Dim oMatRel As CD_MaterialRelation
        Dim oStationTo As CD_Station
        Dim oStationFrom As CD_Station
        Dim oWp As CD_Workplace

        If oNewWorkplace Is Nothing Then
            ' Should be NOTHING if MultiMan cannot be done
            gDebugMsgBox("MoveProcess called without passing 'oNewWorkplace' !!!")
            oCCallStack.RemoveLast()
            Return False
        End If

        ' SS_PREPAREDFORMC and SS_MULTICYCLE fall through to a normal move, as does any status not
        ' listed here.
        Select Case oNewWorkplace.LockStatus
            Case enumLockStatus.SS_LOCKED, enumLockStatus.SS_MANUALLYLOCKED, enumLockStatus.SS_NOWORKINGUNIT, enumLockStatus.SS_LOCKEDBYLOCKEDCA
                oCCallStack.RemoveLast()
                Return False
            ' Walks backwards one workplace at a time until a workplace with SS_MULTICYCLE is
            ' reached. At a station's first workplace it crosses into the previous station through
            ' GetPreviousWorkplaceforDrift. Such a workplace must exist somewhere behind the
            ' drift-prepared one for the loop to end.
            Case enumLockStatus.SS_PREPAREDFORDRIFT
                ' Deny move process to previously prepared Wp for Drift
                Do While Not oNewWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE
                    ' Search the previous Wp to resume normal behaviour,
                    ' until hit a MC Wp
                    If oNewWorkplace.GetPreviousWorkplace() Is Nothing Then
                        ' Hit first WP in a station
                        ' to get last WP from previous station in this line
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplaceforDrift()
                    Else
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplace()
                    End If
                Loop
                ' The stack entry is popped before delegating, because the target station's
                ' MoveProcess pushes and pops its own.
                oCCallStack.RemoveLast()
                Return oNewWorkplace.oStation.MoveProcess(oProcess, oReplacedProcess, oNewWorkplace)
            Case enumLockStatus.SS_PREPAREDFORMC ' A process moved to Wp previously prepared for MC
            Case enumLockStatus.SS_MULTICYCLE ' A process moved to Wp previously prepared for MC, hit last MC Wp
        End Select

        ' Runs after the redirection, so the multi-man rules are checked against the final target
        ' workplace.
        If Not Me.MoveProcess_CheckMehrmann(oProcess, oNewWorkplace, oMehrmannStation) Then
            ' MultiMan cannot move process
            oCCallStack.RemoveLast()
            Return False
        End If

        oStationFrom = oProcess.oWorkplace.oStation
        oStationTo = Me
        If Not oProcess.oWorkplace.oStation Is Me Then
            ' Moving forward in the line, where the source sequence is lower than the target's,
            ' inserts at the target's start time. Moving backward appends after the target's last
            ' process. So a move from station 2 to 4 goes first, and a move from 4 to 2 goes last.
            bInsertAsFirst = IIf(oStationFrom.GetSequenceNumber() < oStationTo.GetSequenceNumber(), True, False)
            ' iStep marks progress for the error report: 3 and 4 cover the cross-station path, 6 a
            ' move within the same workplace, 7 and 8 a move to another workplace of this station,
            ' and 9 the acceptance.
            iStep = 3
            oProcess.oWorkplace.SimRemovePro(oProcess)
            iStep = 4
            If oReplacedProcess Is Nothing Then
                If bInsertAsFirst Then
                    dStartTime = oNewWorkplace.GetStartTime(oProcess.oProductVariant, Nothing)
                    bInsertAsLast = False
                Else
                    dStartTime = oNewWorkplace.GetLastProcessEndTime(True, oProcess.oProductVariant)
                    bInsertAsLast = True
                End If

                oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, dStartTime, False, Nothing, bInsertAsLast)
            Else
                oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, 0, False, oReplacedProcess, False)
            End If
            bMovedToOtherStation = True
        Else
            ' A move within the same workplace is a reorder through SimMoveInside. A move to
            ' another workplace of this station appends at the end unless a replaced process fixes
            ' the position.
            If oNewWorkplace Is oProcess.oWorkplace Then
                iStep = 6
                oNewWorkplace.SimMoveInside(oProcess, oReplacedProcess, bInSameStation)
            Else ' This will be most often be the case
                iStep = 7
                oProcess.oWorkplace.SimRemovePro(oProcess)

                iStep = 8
                If oReplacedProcess Is Nothing Then
                    dStartTime = oNewWorkplace.GetLastProcessEndTime(True, oProcess.oProductVariant)
                    oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, dStartTime, False, Nothing, True)
                Else
                    oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, 0, False, oReplacedProcess, False)
                End If
            End If
            bMovedToOtherStation = False
        End If

        'Check New Height of Station
        If oGlobalSettings.bAutomaticHeightHandling And oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) Then
            lAdaptStationHeightToProcessHeight(oProcess, oNewWorkplace)
        End If

        iStep = 9
        oErrList = New C_Error
        ' Only an accepted move recalculates workplaces and refreshes views. The source station
        ' and its material relations are refreshed only when it differs from the target, and the
        ' partner station only when it is a third station. Empty stations are deleted after all
        ' updates.
        If oProcess.AcceptErrors(bMovedToOtherStation, oErrList, True, True) Then
            lSNS = oCDAta.oLine.collStations.Count
            If Not oStationFrom Is oStationTo Then
                For Each oWp In oStationFrom.collWorkPlace
                    oWp.UpdateAfterBalance(True, False)
                Next
                oCViewController.Submit(oStationFrom, enumHint.H_UPDATE)
            End If
            For Each oWp In oStationTo.collWorkPlace
                oWp.UpdateAfterBalance(True, False)
            Next
            oCViewController.Submit(oStationTo, enumHint.H_UPDATE)

            If Not oStationFrom Is oStationTo Then
                For Each oMatRel In oStationFrom.oContainerArea(enumSide.S_LEFT).collMatRelation
                    oCViewController.Submit(oMatRel, enumHint.H_UPDATE)
                Next oMatRel
                For Each oMatRel In oStationFrom.oContainerArea(enumSide.S_RIGHT).collMatRelation
                    oCViewController.Submit(oMatRel, enumHint.H_UPDATE)
                Next oMatRel
            End If
            If IsSomething(oMehrmannStation) Then
                If Not oMehrmannStation Is oStationFrom And Not oMehrmannStation Is oStationTo Then
                    For Each oWp In oMehrmannStation.collWorkPlace
                        oWp.UpdateAfterBalance(True, False)
                    Next
                    oCViewController.Submit(oMehrmannStation, enumHint.H_UPDATE)
                End If
            End If

            Me.oLine().DeleteAllEmptyStations(False)
        Else
            ' A rejected move returns False without any view refresh here.
            bMultiManMoveSuccessful = False
        End If

' Reached both by falling through after a normal run and through On Error. Err.Number is 0 on the
' normal path, so the report, the message and the False result only come after a runtime error.
ERROR_HANDLER:
        If Err.Number <> 0 Then
            gReportError(gFPrint("CD_Station::MoveProcess Step %1", iStep), Err.Number, Err.Description, False, 16, "")

            MsgBox(TT("Despite the error there is no data loss. The previous state is being restored!"), MsgBoxStyle.Exclamation)
            bMultiManMoveSuccessful = False
        End If

        oCCallStack.RemoveLast()
        Return bMultiManMoveSuccessful

    End Function

    ''' <summary>
    ''' Acts only when the target station's height is not yet defined. The candidates are tried in
    ''' order: the previous station's height, the next station's height, then medium, high and low.
    ''' The first one whose setting matches the process work height, rounded by CInt, is kept.
    ''' Example: a high previous station, no next station and a work height that matches only
    ''' medium: high is tried and fails, then medium is kept. If nothing matches, the last candidate
    ''' tried, low, stays set.
    ''' </summary>
    Private Sub lAdaptStationHeightToProcessHeight(ByRef oProcess As CD_Process, ByRef oWorkplace As CD_Workplace)
        oCCallStack.Add("CD_Station::lAdaptStationHeightToProcessHeight")
        If oWorkplace.oStation.oHeight.bNotDefined Then
            Dim oHeightColl As New Collection
            If Not oWorkplace.oStation.GetPreviousStation() Is Nothing Then
                If oWorkplace.oStation.GetPreviousStation.oHeight.Matches(enumStationHeight.SH_MEDIUM) Then
                    oHeightColl.Add(enumStationHeight.SH_MEDIUM)
                ElseIf oWorkplace.oStation.GetPreviousStation.oHeight.Matches(enumStationHeight.SH_HIGH) Then
                    oHeightColl.Add(enumStationHeight.SH_HIGH)
                ElseIf oWorkplace.oStation.GetPreviousStation.oHeight.Matches(enumStationHeight.SH_LOW) Then
                    oHeightColl.Add(enumStationHeight.SH_LOW)
                End If
            End If

            If Not oWorkplace.oStation.GetNextStation() Is Nothing Then
                If oWorkplace.oStation.GetNextStation.oHeight.Matches(enumStationHeight.SH_MEDIUM) Then
                    oHeightColl.Add(enumStationHeight.SH_MEDIUM)
                ElseIf oWorkplace.oStation.GetNextStation.oHeight.Matches(enumStationHeight.SH_HIGH) Then
                    oHeightColl.Add(enumStationHeight.SH_HIGH)
                ElseIf oWorkplace.oStation.GetNextStation.oHeight.Matches(enumStationHeight.SH_LOW) Then
                    oHeightColl.Add(enumStationHeight.SH_LOW)
                End If
            End If
            oHeightColl.Add(enumStationHeight.SH_MEDIUM)
            oHeightColl.Add(enumStationHeight.SH_HIGH)
            oHeightColl.Add(enumStationHeight.SH_LOW)
            Dim iStation As Short
            Dim maxHeight As Short = oHeightColl.Count
            Dim tryHeight As enumStationHeight
            For iStation = 1 To maxHeight
                tryHeight = oHeightColl.Item(iStation)
                oWorkplace.oStation.oHeight.SetHeight(tryHeight)
                If oWorkplace.oStation.oHeight.Matches(CInt(oProcess.dWorkHeight)) Then
                    oCCallStack.RemoveLast()
                    Exit Sub
                End If
            Next iStation
        End If
        oCCallStack.RemoveLast()
    End Sub

#End Region ' MoveProcess

#Region "SortWorkplaces"

    Public Sub SortWorkplaces()

        Me.collWorkPlace.Sort()

    End Sub

#End Region ' SortWorkPlaces

#Region "IsEmpty"

    Public Function IsEmpty() As Boolean
        Dim oWorkplace As CD_Workplace
        IsEmpty = True
        For Each oWorkplace In Me.collWorkPlace
            If oWorkplace.HasProcess(True, "") Then
                IsEmpty = False
                Exit Function
            End If
        Next oWorkplace
    End Function

#End Region ' IsEmpty

#Region "HasLockedWPs"
    Public Function HasLockedWPs() As Boolean
        Dim bReturnValue As Boolean
        Dim oWorkplace As CD_Workplace

        bReturnValue = False
        For Each oWorkplace In Me.collWorkPlace
            If oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                bReturnValue = True
                Exit For
            End If
        Next oWorkplace

        Return bReturnValue
    End Function
#End Region ' HasLockedWPs

#Region "HasLockedContainerAreas"
    Public Function HasLockedContainerAreas() As Boolean
        Dim blnReturnValue As Boolean = False

        If Me.oContainerArea(enumSide.S_LEFT).dLockLength > 0 Or Me.oContainerArea(enumSide.S_RIGHT).dLockLength > 0 Then
            blnReturnValue = True
        End If

        Return blnReturnValue
    End Function

#End Region ' HasLockedContainerAreas

#Region "GetStationNumber"

    Public Function GetStationNumber(Optional ByVal bWithFirstStationOffset As Boolean = False) As Integer
        Dim iStationNumber As Integer
        Dim oStation As CD_Station

        For Each oStation In Me.oLine().collStations
            iStationNumber = iStationNumber + 1
            If oStation.sOID() = Me.sOID() Then Exit For
        Next

        If bWithFirstStationOffset Then
            iStationNumber = Me.GetSequenceNumber() + oCDAta.oCSettings.oBalancing.lNumberOffset - 1
        End If

        Return iStationNumber

    End Function

#End Region ' GetStationNumber

#Region "HasFollowingStation"

    Public Function HasFollowingStation() As Boolean
        Dim oNextStation As CD_Station

        oNextStation = Me.GetNextStation

        If IsSomething(oNextStation) Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region ' HasFollowingStation

#Region "TearDown"

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
        Dim bReturnValue As Boolean

        bReturnValue = True

        mvaroLine = Nothing
        ' workplaces
        If IsSomething(Me.mvarm_collWorkPlace) Then
            Me.mvarm_collWorkPlace.TearDown()
            Me.mvarm_collWorkPlace = Nothing
        End If
        If IsSomething(Me.mvaroContainerArea_Left) Then
            Me.mvaroContainerArea_Left.TearDown()
            Me.mvaroContainerArea_Left = Nothing
        End If
        If IsSomething(Me.mvaroContainerArea_Right) Then
            Me.mvaroContainerArea_Right.TearDown()
            Me.mvaroContainerArea_Right = Nothing
        End If
        Me.oHeight = Nothing

        Return bReturnValue

    End Function

#End Region ' TearDown

#Region "SimMoveOneProcess"

    '---------------------------------------
    'SimMoveOneProcess
    '---------------------------------------
    '%PURPOSE
    'SimMove processes to other Stations
    '%PARAMETERS
    'oProcess
    'oReplacedProcess
    'oNewWorkplace
    'colChangedStation
    'colMovedProcess
    'bInsertAsFirst
    'bInsertAsLast
    '%RETURN
    'Boolean

    Public Function SimMoveOneProcess(ByVal oProcess As CD_Process, ByVal oReplacedProcess As CD_Process, ByVal oNewWorkplace As CD_Workplace, ByRef colChangedStation As CD_StationColl, ByRef colMovedProcess As CD_ProcessColl, ByVal bInsertAsFirst As Boolean, ByVal bInsertAsLast As Boolean) As Object
        ' Simulation counterpart of MoveProcess used by balancing. It performs the same
        ' redirection, multi-man check and remove and insert steps, but does not call AcceptErrors
        ' or refresh views. Instead it records the target, the source and any partner station in
        ' colChangedStation, and the partner processes in colMovedProcess, so the caller can
        ' evaluate the result. The Object result holds True on success and False when the move is
        ' refused or fails.
        Dim oMehrmannStation As CD_Station

        oCCallStack.Add("CD_Station::SimMoveOneProcess")

        On Error GoTo ERROR_HANDLER

        Dim bInSameStation As Boolean
        Dim colSequence As CD_ProcessColl
        Dim dStartTime As Double
        Dim iStep As Short
        Dim oStationTo As CD_Station
        Dim oStationFrom As CD_Station
        Dim oTempProcess As CD_Process

        If oNewWorkplace Is Nothing Then
            ' Should be NOTHING if MultiMan cannot be done
            gDebugMsgBox("SimMoveOneProcess called without passing 'oNewWorkplace' !!!")
            SimMoveOneProcess = False
            GoTo ENDE
        End If

        bInSameStation = True
        ' Preset to True, so falling through to the handler without an error returns success.
        SimMoveOneProcess = True ' This the value which will be returned if everything is OK and Mehrmann is not affected
        Select Case oNewWorkplace.LockStatus
            Case enumLockStatus.SS_LOCKED, enumLockStatus.SS_MANUALLYLOCKED, enumLockStatus.SS_NOWORKINGUNIT, enumLockStatus.SS_LOCKEDBYLOCKEDCA
                SimMoveOneProcess = False
                GoTo ENDE
            Case enumLockStatus.SS_PREPAREDFORDRIFT
                Do While Not oNewWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE
                    If oNewWorkplace.GetPreviousWorkplace() Is Nothing Then
                        ' Hit first WP in a station, find out what is the last WP
                        ' in the previous station of this line
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplaceforDrift()
                    Else
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplace()
                    End If
                Loop
                ' Resume normal balancing operation when hit a regular MC workplace
                'Clear previous determined insert positions, and reassign new one
                oCBalancing.DetermineInsertPosition(oProcess, oReplacedProcess, oNewWorkplace, bInsertAsFirst, bInsertAsLast)
                SimMoveOneProcess = oNewWorkplace.oStation.SimMoveOneProcess(oProcess, oReplacedProcess, oNewWorkplace, colChangedStation, colMovedProcess, bInsertAsFirst, bInsertAsLast)
                GoTo ENDE
            Case enumLockStatus.SS_PREPAREDFORMC  ' A process moved to Wp previously prepared for MC
            Case enumLockStatus.SS_MULTICYCLE
        End Select

        If Not Me.MoveProcess_CheckMehrmann(oProcess, oNewWorkplace, oMehrmannStation) Then
            ' MultiMan cannot move process
            SimMoveOneProcess = False
            GoTo ENDE
        End If

        oStationFrom = oProcess.oWorkplace.oStation
        oStationTo = Me

        ' Target and source (the source only when it differs) are recorded before any workplace
        ' changes, so the caller learns of them even if a later step fails.
        colChangedStation.AddReference(oStationTo, -1)
        If Not oStationFrom Is oStationTo Then
            colChangedStation.AddReference(oStationFrom, -1)
        End If

        If IsSomething(oMehrmannStation) Then
            colSequence = New CD_ProcessColl()

            'ADD MEHRMANN STATION:-----------------------------------
            colChangedStation.AddReference(oMehrmannStation, -1)
            'END ADD MEHRMANN STATION:-------------------------------

            ' Add all Mehrmann partners:-------------------------------------------------------------
            colSequence = oProcess.GetMehrmannpartner()
            ' Each multi-man partner returned by GetMehrmannpartner is added to colMovedProcess
            ' for the caller.
            For Each oTempProcess In colSequence
                colSequence.Remove((oTempProcess.sOID))
                colMovedProcess.AddReference(oTempProcess, -1, False)
            Next oTempProcess
            colSequence = Nothing
            '--------------------------------------------------------------------------------------------
        End If

        ' From here the steps mirror MoveProcess, but across stations the caller's bInsertAsFirst
        ' decides between first and last insertion instead of a comparison of sequence numbers.
        If Not oProcess.oWorkplace.oStation Is Me Then
            'Entfernung des im Workplace enthaltenen Prozessetimes
            iStep = 3
            oProcess.oWorkplace.SimRemovePro(oProcess)
            iStep = 4
            'Einfügen des im NewWorkplace enthaltenen Prozessetimes
            If oReplacedProcess Is Nothing Then
                If bInsertAsFirst Then
                    dStartTime = oNewWorkplace.GetStartTime(oProcess.oProductVariant, Nothing)
                    bInsertAsLast = False
                Else
                    dStartTime = oNewWorkplace.GetLastProcessEndTime(True, oProcess.oProductVariant)
                    bInsertAsLast = True
                End If
                oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, dStartTime, False, Nothing, bInsertAsLast)
            Else
                oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, 0, False, oReplacedProcess, False)
            End If
        Else
            If oNewWorkplace Is oProcess.oWorkplace Then
                iStep = 6
                oNewWorkplace.SimMoveInside(oProcess, oReplacedProcess, bInSameStation)
            Else
                iStep = 7
                oProcess.oWorkplace.SimRemovePro(oProcess)

                iStep = 8
                If oReplacedProcess Is Nothing Then
                    dStartTime = oNewWorkplace.GetLastProcessEndTime(True, oProcess.oProductVariant)
                    oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, dStartTime, False, Nothing, True)
                Else
                    oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, 0, False, oReplacedProcess, False)
                End If
            End If
        End If

        'Check New Height of Station
        If oGlobalSettings.bAutomaticHeightHandling And oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) Then
            lAdaptStationHeightToProcessHeight(oProcess, oNewWorkplace)
        End If

' Error 28 gets a message about precedence and multi-man relations. Any other error is reported
' with the step reached. Both cases return False.
ERROR_HANDLER:
        If Err.Number <> 0 Then
            If Err.Number = 28 Then ' Consume expression error
                MsgBox(TT("The process cannot be moved to the denoted place.") & vbCrLf & TT("Check the precedence or multiman relations!") & vbCrLf & TT("The previous state is being restored!"), MsgBoxStyle.Exclamation, TT("Error when moving"))
            Else
                gReportError(gFPrint("CD_Station::SimMoveOneProcess Step %1", iStep), Err.Number, Err.Description, False, 16, "")

                MsgBox(TT("Despite the error there is no data loss. The previous state is being restored!"), MsgBoxStyle.Exclamation)
            End If

            SimMoveOneProcess = False
        End If

' Every path, including early refusals through GoTo, ends here, so the call-stack entry pushed at
' the start is removed once.
ENDE:
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Refreshes the station view and, on both sides, the locked-area objects of material relations
    ''' flagged as locked areas. Other material relations are not resubmitted.
    ''' </summary>
    Public Sub UpdateStation()
        Dim oMatRel As CD_MaterialRelation

        oCViewController.Submit(Me, enumHint.H_UPDATE)
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).collMatRelation
            If oMatRel.bIsLockedArea Then
                oCViewController.Submit(oMatRel.oLockedArea, enumHint.H_UPDATE)
            Else
                ' No ContainerAreas in E5-Layoutbetrieb
            End If
        Next oMatRel

        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).collMatRelation
            If oMatRel.bIsLockedArea Then
                oCViewController.Submit(oMatRel.oLockedArea, enumHint.H_UPDATE)
            Else
                ' No ContainerAreas in E5-Layoutbetrieb
            End If
        Next oMatRel

    End Sub

#End Region ' SimMoveOneProcess

#Region "GetStationCollFromContainersInPreviousStations"

    ''' <summary>
    ''' Looks at each container in this station's two areas whose process belongs to oRefStation and
    ''' whose area lies in oRefStation or a later station, as IsPreviousStation on oRefStation
    ''' reports. If such a container has no fixed position, it is moved into oRefStation's area on
    ''' the same side. The OID of its new station is then added to collStationOIDs once, with a
    ''' linear scan keeping the Collection free of duplicates.
    ''' </summary>
    Public Sub GetStationCollFromContainersInPreviousStations(ByRef oRefStation As CD_Station, ByRef collStationOIDs As Collection)
        Dim bAdded As Boolean
        Dim i As Integer
        Dim oMatRel As CD_MaterialRelation
        Dim sStationOID As String

        ' Left side
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).collMatRelation
            bAdded = False
            If oMatRel.bIsContainer() Then
                If oRefStation.IsPreviousStation(oMatRel.oContainerArea.oStation) And oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.sOID() = oRefStation.sOID() Then
                    If Not oMatRel.bFixPos Then
                        oMatRel.oContainerArea = oRefStation.oContainerArea(oMatRel.oContainerArea.eSide)
                        For i = 1 To collStationOIDs.Count
                            sStationOID = collStationOIDs(i)
                            If sStationOID = oMatRel.oContainerArea.oStation.sOID() Then bAdded = True
                        Next i

                        If Not bAdded Then
                            collStationOIDs.Add(oMatRel.oContainerArea.oStation.sOID())
                        End If
                    End If
                End If
            End If
        Next oMatRel

        ' Right side
        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).collMatRelation
            bAdded = False
            If oMatRel.bIsContainer() Then
                If oRefStation.IsPreviousStation(oMatRel.oContainerArea.oStation) And oMatRel.oContainerBunch.oProcess.oWorkplace.oStation.sOID() = oRefStation.sOID() Then
                    If Not oMatRel.bFixPos Then
                        oMatRel.oContainerArea = oRefStation.oContainerArea(oMatRel.oContainerArea.eSide)
                        For i = 1 To collStationOIDs.Count
                            sStationOID = collStationOIDs(i)
                            If sStationOID = oMatRel.oContainerArea.oStation.sOID() Then bAdded = True
                        Next i

                        If Not bAdded Then
                            collStationOIDs.Add(oMatRel.oContainerArea.oStation.sOID())
                        End If
                    End If
                End If
            End If
        Next oMatRel
    End Sub

    ''' <summary>
    ''' True when this station is oRefStation or lies before it. The walk starts at oRefStation and
    ''' steps back until it finds this OID or passes the first station. With stations 1 to 5,
    ''' station 2 asked about 4 checks 4, 3 and 2 and returns True, while station 5 asked about 4
    ''' checks 4 down to 1 and returns False.
    ''' </summary>
    Public Function IsPreviousStation(ByRef oRefStation As CD_Station) As Boolean
        Dim oLastStation As CD_Station
        oLastStation = oRefStation
        IsPreviousStation = False
        Do While IsSomething(oLastStation)
            If oLastStation.sOID() = Me.sOID() Then
                IsPreviousStation = True
                Exit Do
            End If
            oLastStation = oLastStation.GetPreviousStation
        Loop
    End Function

#End Region ' GetStationCollFromContainersInPreviousStations

#Region "lRetrieveSeqNumber"

    Public Function lRetrieveSeqNumber() As Integer
        ' Same shifted number as the default name: sequence 1 with offset 10 gives 10.
        Return (Me.GetSequenceNumber() + oCDAta.oCSettings.oBalancing.lNumberOffset - 1)
    End Function

#End Region ' lRetrieveSeqNumber

#Region "checkNextStationHeight"

    'checkNextStationHeight gibt beim Löschen eine Warnung aus, ...
    Public Function checkNextStationHeight() As Boolean
        ' Returns False only when this station has a defined height, a next station exists, and
        ' MatchesHeights rejects the pair. An undefined height here or no following station counts
        ' as compatible.
        Dim oNextStation As CD_Station

        checkNextStationHeight = True
        If Me.oHeight.bNotDefined Then Exit Function

        oNextStation = Me.GetNextStation
        If IsSomething(oNextStation) Then
            checkNextStationHeight = Me.oHeight.MatchesHeights(oNextStation.oHeight)
        End If

    End Function

#End Region ' checkNextStationHeight

#Region "DataHasChanged"

    ''' <summary>
    ''' Compares this station with the entry of the same OID in the data manager's backup. A missing
    ''' backup, or a station absent from it, counts as changed. Otherwise name, sequence number,
    ''' process type and combined heights are compared. If all of them match, only a master goes on
    ''' to compare its slave list.
    ''' </summary>
    Public Function DataHasChanged() As Boolean
        Dim oBackupData As CD_Data
        Dim oBackupStation As CD_Station

        oBackupData = New CD_Data
        oBackupStation = New CD_Station

        DataHasChanged = False

        oBackupData = oCDataMan.GetDataBackup
        If IsNothing(oBackupData) Then
            DataHasChanged = True
            Exit Function
        End If

        If oBackupData.oLine.collStations.IsItem(Me.mvarsOID) Then
            oBackupStation = oBackupData.oLine.collStations.Item(Me.mvarsOID)
            If oBackupStation.sName <> Me.sName Or
                oBackupStation.GetSequenceNumber <> Me.GetSequenceNumber Or
                oBackupStation.Processtype <> Me.Processtype Or
                oBackupStation.oHeight.iAllHeights <> Me.oHeight.iAllHeights Then
                DataHasChanged = True
            Else
                If m_masterStation Is Nothing Then
                    DataHasChanged = CollOfParallelStationsHasChanged(oBackupStation)
                End If
            End If

        Else
            DataHasChanged = True
        End If

    End Function

    ''' <summary>
    ''' Slave lists differ when their counts differ, when a current slave still has a temporary real
    ''' OID, or when the real OIDs at the same zero-based index differ. So a reorder of slaves also
    ''' counts as a change.
    ''' </summary>
    Private Function CollOfParallelStationsHasChanged(ByVal backupStation As CD_Station) As Boolean
        Dim bDataHasChanged As Object
        bDataHasChanged = False
        If m_collStations.Count <> backupStation.CollStations.Count Then
            bDataHasChanged = True
        Else
            Dim i As Integer
            For i = 0 To CollStations.Count - 1
                Dim oStation As CD_Station = CollStations(i)
                If oCDataMan.IsTempID(oStation.sOIDReal()) Then
                    bDataHasChanged = True
                    Exit For
                ElseIf oStation.sOIDReal() <> backupStation.CollStations(i).sOIDReal() Then
                    bDataHasChanged = True
                    Exit For
                End If
            Next
        End If
        Return CBool(bDataHasChanged)
    End Function

#End Region ' DataHasChanged

#Region "LayoutHasChanged"

    ' Hat sich die Geometrie der Station geändert ?

    Public Function LayoutHasChanged() As Boolean
        ' Compares the geometry with the backup entry of the same OID, using an absolute tolerance
        ' of 0.00001. First the real X, Y and Z are compared, then the nine transformation-matrix
        ' values at indices 0 to 8. A missing backup, or a station absent from it, counts as
        ' changed.
        LayoutHasChanged = False

        Dim oBackupData As CD_Data
        oBackupData = oCDataMan.GetDataBackup()

        If IsNothing(oBackupData) Then
            LayoutHasChanged = True
            Exit Function
        End If

        'Vergleich der Koordinaten - Float not allowed...
        If oBackupData.oLine.collStations.IsItem(Me.mvarsOID) Then
            With oBackupData.oLine.collStations.Item(Me.mvarsOID).pGeometry
                If Abs(.RealX - Me.pGeometry.RealX) > 0.00001 _
                    Or Abs(.RealY - Me.pGeometry.RealY) > 0.00001 _
                    Or Abs(.RealZ - Me.pGeometry.RealZ) > 0.00001 Then
                    LayoutHasChanged = True
                Else
                    Dim i As Integer
                    For i = 0 To 8
                        If Abs(.GetTransformationMatrixValue(CShort(i)) - Me.pGeometry.GetTransformationMatrixValue(CShort(i))) > 0.00001 Then
                            LayoutHasChanged = True
                            Exit For
                        End If
                    Next i
                End If
            End With
        Else
            LayoutHasChanged = True
        End If

    End Function

#End Region ' LayoutHasChanged

#Region "SimMoveOneUnbalancedProcess"

    '---------------------------------------
    'SimMoveOneUnbalancedProcess
    '---------------------------------------
    '%PURPOSE
    'SimMove unbalanced processes to other Stations
    '%RETURN
    'Boolean
    Public Function SimMoveOneUnbalancedProcess(ByVal oProcess As CD_Process, ByVal oReplacedProcess As CD_Process, ByVal oNewWorkplace As CD_Workplace, ByRef colChangedStation As CD_StationColl, ByRef colMovedProcess As CD_ProcessColl) As Boolean
        ' Variant of SimMoveOneProcess for processes that may not be balanced yet. The process is
        ' removed from its old workplace only if IsBalanced. Only this station and any partner
        ' station are added to colChangedStation. The redirection and the multi-man check work as
        ' in SimMoveOneProcess.
        Dim bInsertAsFirst As Boolean
        Dim oMehrmannStation As CD_Station

        oCCallStack.Add("CD_Station::SimMoveOneUnbalancedProcess")

        On Error GoTo ERROR_HANDLER

        Dim bInSameStation As Boolean
        Dim dStartTime As Double
        Dim iStep As Integer
        Dim colSequence As CD_ProcessColl
        Dim oTempProcess As CD_Process

        If oNewWorkplace Is Nothing Then
            ' Should be NOTHING if MultiMan cannot be done
            gDebugMsgBox("SimMoveOneUnbalancedProcess called without passing 'oNewWorkplace' !!!")
            SimMoveOneUnbalancedProcess = False
            GoTo ENDE
        End If

        bInSameStation = True
        SimMoveOneUnbalancedProcess = True
        Select Case oNewWorkplace.LockStatus
            Case enumLockStatus.SS_LOCKED, enumLockStatus.SS_MANUALLYLOCKED, enumLockStatus.SS_NOWORKINGUNIT, enumLockStatus.SS_LOCKEDBYLOCKEDCA
                SimMoveOneUnbalancedProcess = False
                GoTo ENDE
            Case enumLockStatus.SS_PREPAREDFORDRIFT
                Do While Not oNewWorkplace.LockStatus = enumLockStatus.SS_MULTICYCLE
                    If oNewWorkplace.GetPreviousWorkplace() Is Nothing Then
                        ' Hit first WP in a station, find out what is the last WP
                        ' in the previous station of this line
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplaceforDrift()
                    Else
                        oNewWorkplace = oNewWorkplace.GetPreviousWorkplace()
                    End If
                Loop
                ' Resume normal balancing operation when hit a regular MC workplace
                SimMoveOneUnbalancedProcess = oNewWorkplace.oStation.SimMoveOneUnbalancedProcess(oProcess, oReplacedProcess, oNewWorkplace, colChangedStation, colMovedProcess)
                GoTo ENDE
            Case enumLockStatus.SS_PREPAREDFORMC  ' A process moved to Wp previously prepared for MC
            Case enumLockStatus.SS_MULTICYCLE
        End Select

        '------------------------------------------------------------
        If Not Me.MoveProcess_CheckMehrmann(oProcess, oNewWorkplace, oMehrmannStation) Then
            ' MultiMan cannot move process
            SimMoveOneUnbalancedProcess = False
            GoTo ENDE
        End If

        colChangedStation.AddReference(Me, -1)

        If IsSomething(oMehrmannStation) Then
            colSequence = New CD_ProcessColl()

            'ADD MEHRMANN STATION:-----------------------------------
            colChangedStation.AddReference(oMehrmannStation, -1)
            'END ADD MEHRMANN STATION:-------------------------------

            ' Add all Mehrmann partners:-------------------------------------------------------------
            colSequence = oProcess.GetMehrmannpartner()
            For Each oTempProcess In colSequence
                colSequence.Remove(oTempProcess.sOID)
                colMovedProcess.AddReference(oTempProcess, -1, False)
            Next oTempProcess
            colSequence = Nothing
            ' ----------------------------------------------------------------------------------------
        End If

        ' Errors before this point report step 0, later ones step 4.
        iStep = 4
        If oProcess.IsBalanced Then
            oProcess.oWorkplace.SimRemovePro(oProcess)
        End If
        If oReplacedProcess Is Nothing Then
            ' bInsertAsFirst is never assigned in this method, so it stays False and the start
            ' time is the target's last process end time. SimMoveOutside gets bInsertAsLast False
            ' on both branches.
            dStartTime = IIf(bInsertAsFirst, oNewWorkplace.GetStartTime(oProcess.oProductVariant, Nothing), oNewWorkplace.GetLastProcessEndTime(True, Nothing))

            oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, dStartTime, False, Nothing, False)
        Else
            oNewWorkplace.SimMoveOutside(oProcess, bInSameStation, 0, False, oReplacedProcess, False)
        End If

        'Check New Height of Station
        If oGlobalSettings.bAutomaticHeightHandling And oFeature.IsFeatureSet(enumFeature.F_CHECK_STATIONHEIGHT) Then
            lAdaptStationHeightToProcessHeight(oProcess, oNewWorkplace)
        End If

ERROR_HANDLER:
        If Err.Number <> 0 Then
            If Err.Number = 28 Then
                ' Consume expression error
                MsgBox(TT("The process cannot be moved to the denoted place.") & vbCrLf & TT("Check the precedence or multiman relations!") & vbCrLf & TT("The previous state is being restored!"), MsgBoxStyle.Exclamation, TT("Error when moving"))
            Else
                gReportError(gFPrint("CD_Station::SimMoveOneUnbalancedProcess Step %1", iStep), Err.Number, Err.Description, False, 16, "")
                MsgBox(TT("Despite the error there is no data loss. The previous state is being restored!"), MsgBoxStyle.Exclamation)
            End If

            SimMoveOneUnbalancedProcess = False
        End If

ENDE:
        oCCallStack.RemoveLast()

    End Function

#End Region ' SimMoveOneUnbalancedProcess

#Region "Slavestations"
    ''' <summary>
    ''' Accepts a slave only if it was constructed with this station as its master, so both links
    ''' agree.
    ''' </summary>
    Friend Function AddSlaveStation(ByVal oSlaveStation As CD_Station) As Boolean
        If Not oSlaveStation Is Nothing Then
            If Me Is oSlaveStation.m_masterStation Then  ' both see the other
                Me.CollStations.Add(oSlaveStation)
                Return True
            End If
        End If
        AddSlaveStation = False
    End Function

    ' Count only the created slave stations
    Friend Function GetSlaveStationCount() As Integer
        ' Gives -1 on a slave, which tells it apart from a master without slaves (0).
        Dim iReturnValue As Integer
        iReturnValue = -1
        If m_masterStation Is Nothing Then ' I am the master
            iReturnValue = CollStations.Count
        End If
        GetSlaveStationCount = iReturnValue
    End Function

    ''' <summary>
    ''' On a master this is the sub number of its last slave: the count plus 2 minus 1, so two
    ''' slaves give 3, matching the second slave's GetSequenceSubNumber. With no slaves it gives 1,
    ''' the master's own number. On a slave it gives 0.
    ''' </summary>
    Friend Function GetParallelStationIndexForLastSlaveStation() As Integer
        Dim iReturnValue As Integer = 0
        Dim iSlaveStationCount As Integer = Me.GetSlaveStationCount()
        If iSlaveStationCount >= 0 Then
            iReturnValue = iSlaveStationCount + m_iIndexCorrectionForSlaveStations - 1
        End If
        GetParallelStationIndexForLastSlaveStation = iReturnValue
    End Function

    ''' <summary>
    ''' Brings the number of parallel stations, master included, to NewParallelStationNumber by
    ''' deleting the last slaves or inserting new ones one at a time. Three slaves make the current
    ''' number 4. A target of 2 then runs the delete loop for 2 and 3 and removes two slaves, while
    ''' a target of 6 inserts two. Only the result of the last call is returned.
    ''' </summary>
    Friend Function ArrangeParallelStationNumber(ByRef NewParallelStationNumber As Integer) As Boolean
        Dim iReturnValue As Boolean = True
        Dim piLastParallelStationIndex As Integer = m_collStations.Count + 1
        If NewParallelStationNumber = piLastParallelStationIndex Then
            Return True
        End If
        If NewParallelStationNumber < piLastParallelStationIndex Then
            For index As Integer = NewParallelStationNumber To piLastParallelStationIndex - 1
                iReturnValue = DeleteParallelStation()
            Next
            Return iReturnValue ' check return value
        End If
        If NewParallelStationNumber > piLastParallelStationIndex Then
            For index As Integer = piLastParallelStationIndex To NewParallelStationNumber - 1
                iReturnValue = InsertParallelStation()
            Next
            Return iReturnValue ' check return value
        Else
            ' not bigger and not smaller -> thus equal
        End If
        ArrangeParallelStationNumber = iReturnValue
    End Function

    ''' <summary>
    ''' The slave must be in the master's list before GetSequenceSubNumber runs, which is why
    ''' AddSlaveStation comes before the naming. A master displayed as "Press" names its first slave
    ''' "Press.2". Init runs without bCloning, so the slave is inserted into the views. Each master
    ''' workplace gets a counterpart with a new temporary OID and the same work area. The lock
    ''' status is copied only for workplaces without workers, and each worker is attached to the new
    ''' workplace and lists it as well.
    ''' </summary>
    Friend Function InsertParallelStation() As Boolean
        Dim oSlaveStation As New CD_Station(Me)
        Dim oTempNewWorkplace As CD_Workplace
        Dim oTempWorkplace As CD_Workplace

        oSlaveStation.mvarsOID = oCDataMan.GetTempOID()
        Me.AddSlaveStation(oSlaveStation)

        Dim lIndex As Short = oSlaveStation.GetSequenceSubNumber()

        oSlaveStation.Init(oSlaveStation.mvarsOID, oSlaveStation.mvarsOID, Me.sName & "." & lIndex.ToString, Me.oLine)
        oSlaveStation.E5SequenceNumber = Me.E5SequenceNumber

        For Each oTempWorkplace In Me.mvarm_collWorkPlace
            oTempNewWorkplace = oSlaveStation.mvarm_collWorkPlace.Add(oCDataMan.GetTempOID(), oSlaveStation, "")
            oTempNewWorkplace.oWorkArea = oTempWorkplace.oWorkArea
            If oTempWorkplace.collWorkers.Count() = 0 Then
                oTempNewWorkplace.LockStatus = oTempWorkplace.LockStatus
            End If
            Dim oTempNewWorkingUnit As CD_WorkingUnit
            For Each oTempNewWorkingUnit In oTempWorkplace.collWorkers
                If Not oTempNewWorkingUnit Is Nothing Then
                    oTempNewWorkplace.AttachWorkingUnit(oTempNewWorkingUnit)
                    oTempNewWorkingUnit.ListWorkplaces.Add(oTempNewWorkplace)
                Else
                    ' An Error is raised very soon... no problem here
                End If
            Next

        Next
        Return True
    End Function

    ''' <summary>
    ''' Removes the most recently added slave, the last list entry. Only the workers' ListWorkplaces
    ''' entries for the slave's workplaces are removed here. The slave is added to the line's
    ''' deleted-station collection, then the master's view is updated.
    ''' </summary>
    Friend Function DeleteParallelStation() As Boolean
        Dim oSlaveStation As CD_Station
        oSlaveStation = m_collStations.Item(m_collStations.Count - 1)
        Dim oTempWorkplace As CD_Workplace
        ' detach resources from workplaces 
        For Each oTempWorkplace In oSlaveStation.mvarm_collWorkPlace
            Dim oTempWorkingUnit As CD_WorkingUnit
            For Each oTempWorkingUnit In oTempWorkplace.collWorkers
                If Not oTempWorkingUnit Is Nothing Then
                    oTempWorkingUnit.ListWorkplaces.Remove(oTempWorkplace)
                End If
            Next
        Next
        mvaroLine.collDeletedStations.AddReference(oSlaveStation, -1)
        m_collStations.Remove(oSlaveStation)
        oCViewController.Submit(Me, enumHint.H_UPDATE)
        Return True
    End Function
#End Region ' Slavestations

    ''' <summary>
    ''' Returns the worker with this OID from the first workplace, in collection order, that holds
    ''' it, and Nothing when no workplace of this station holds it.
    ''' </summary>
    Friend Function GetActiveResourceByOID(ByRef sOID As String) As CD_WorkingUnit
        ' This method is only to gather information
        ' to change the height of a resource it is recommended 
        ' to do so by using the collSelectedWorkingUnits
        Dim oTempWorkplace As CD_Workplace
        For Each oTempWorkplace In collWorkPlace
            If oTempWorkplace.collWorkers.IsItem(sOID) Then Return oTempWorkplace.collWorkers.Item(sOID)
        Next oTempWorkplace
        GetActiveResourceByOID = Nothing
    End Function

#Region "AssignAllOCContainersToCA"

    ''' <summary>
    ''' Moves all materialrelations in outside corner of this station to the containerarea.
    ''' </summary>
    Public Sub AssignAllOCContainersToCA()
        ' Walks every station of the line, not only this one. It moves each outside-corner
        ' material relation back into its own station's container area on the same side, and makes
        ' it visible with neither position nor side fixed.
        Dim oCurrentStation As CD_Station
        Dim oMatRel As CD_MaterialRelation

        For Each oCurrentStation In oCDAta.oLine.collStations

            For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
                oMatRel.oContainerArea = oCurrentStation.oContainerArea(enumSide.S_LEFT)
                oMatRel.oOutsideCorner = Nothing
                oMatRel.bContainerIsVisible = True
                oMatRel.bFixPos = False
                oMatRel.bFixSide = False
            Next

            For Each oMatRel In oCurrentStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
                oMatRel.oContainerArea = oCurrentStation.oContainerArea(enumSide.S_RIGHT)
                oMatRel.oOutsideCorner = Nothing
                oMatRel.bContainerIsVisible = True
                oMatRel.bFixPos = False
                oMatRel.bFixSide = False
            Next

        Next

    End Sub

#End Region ' AssignAllOCContainersToCA

#Region "MergeContainers"

    ''' <summary>
    ''' Rebuilds the master and duplicate assignment of this station's material relations. All
    ''' relations are gathered in a fixed order: left area, right area, left outside corner, right
    ''' outside corner, then placeless duplicates of left and right. The first of each group found
    ''' by GetSameMatRelation becomes the master, and later ones become duplicates pointing to it.
    ''' So the same material in the left area and in the right outside corner leaves the left-area
    ''' one as master. Duplicates are then taken out of their places and hidden, and masters are
    ''' made visible and placed again, optionally through the shelf logic.
    ''' </summary>
    Public Sub MergeContainers(Optional ByVal bCalcOcsTpp As Boolean = False, Optional ByVal bAddToShelf As Boolean = True, Optional ByVal bAddToShelfOCrnrOnly As Boolean = False)
        Dim bLeftChanged As Boolean = False
        Dim bRightChanged As Boolean = False
        Dim collAllMatRel As New CD_MaterialRelationColl
        Dim collDupLeft As CD_MaterialRelationColl
        Dim collDupRight As CD_MaterialRelationColl
        Dim collMasterMatRel As New CD_MaterialRelationColl
        collDupLeft = New CD_MaterialRelationColl
        collDupRight = New CD_MaterialRelationColl
        Dim oOutsideCorner As CD_OutsideCorner
        Dim oCA As CD_ContainerArea
        Dim oMatRel As CD_MaterialRelation
        Dim oSameMatRel As CD_MaterialRelation
        Dim lIndex As Integer

        ' collect all material relations of this station
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).collMatRelation
            ' Locked-area relations take no part in merging, while every outside-corner relation
            ' below is included.
            If Not oMatRel.bIsLockedArea Then
                collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
            End If
        Next oMatRel
        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).collMatRelation
            If Not oMatRel.bIsLockedArea Then
                collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
            End If
        Next oMatRel
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation
            collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
        Next oMatRel
        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation
            collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
        Next oMatRel

        ' duplicates without a place
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).collDupMatRelation
            ' A duplicate without an area or corner is revived only if its process exists, belongs
            ' to a product variant of the data and is balanced. It is remembered in collDupLeft or
            ' collDupRight so its side is known later.
            If Not oMatRel.oMaterial.oProcess Is Nothing AndAlso (oCDAta.colProductVariant.IsItem(oMatRel.oMaterial.oProcess.oProductVariant.sOID) And oMatRel.oMaterial.oProcess.IsBalanced()) Then
                If oMatRel.oContainerArea Is Nothing And oMatRel.oOutsideCorner Is Nothing Then
                    collDupLeft.AddReference(oMatRel, False, False)
                    collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
                End If
            End If
        Next oMatRel
        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).collDupMatRelation
            If Not oMatRel.oMaterial.oProcess Is Nothing AndAlso (oCDAta.colProductVariant.IsItem(oMatRel.oMaterial.oProcess.oProductVariant.sOID) And oMatRel.oMaterial.oProcess.IsBalanced()) Then
                If oMatRel.oContainerArea Is Nothing And oMatRel.oOutsideCorner Is Nothing Then
                    collDupRight.AddReference(oMatRel, False, False)
                    collAllMatRel.AddReferenceAtEnd(oMatRel, 1)
                End If
            End If
        Next oMatRel

        ' The stored duplicate lists are cleared before being rebuilt. Entries that passed the
        ' filter above are already in collAllMatRel, and the others drop out of the lists.
        Me.oContainerArea(enumSide.S_LEFT).collDupMatRelation.RemoveAll()
        Me.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.RemoveAll()

        ' split into masters and duplicates
        For lIndex = 1 To collAllMatRel.Count
            oMatRel = collAllMatRel(lIndex)
            ' Shelf relations become neither masters nor duplicates and keep their state.
            If Not oMatRel.bIsShelf Then
                oSameMatRel = collMasterMatRel.GetSameMatRelation(oMatRel)
                If oSameMatRel Is Nothing Then
                    collMasterMatRel.AddReferenceAtEnd(oMatRel, 1)
                Else
                    ' A duplicate is filed under the area it occupies, then under the area that
                    ' owns its outside corner, then under the side it was revived from, whichever
                    ' applies first.
                    If Not oMatRel.oContainerArea Is Nothing Then
                        oMatRel.oContainerArea.collDupMatRelation.AddReference(oMatRel, False, False)
                    ElseIf Not oMatRel.oOutsideCorner Is Nothing Then
                        oMatRel.oOutsideCorner.oContainerArea.collDupMatRelation.AddReference(oMatRel, False, False)
                    ElseIf collDupLeft.IsItem(oMatRel.sOID()) Then
                        Me.oContainerArea(enumSide.S_LEFT).collDupMatRelation.AddReference(oMatRel, False, False)
                    ElseIf collDupRight.IsItem(oMatRel.sOID()) Then
                        Me.oContainerArea(enumSide.S_RIGHT).collDupMatRelation.AddReference(oMatRel, False, False)
                    End If
                    oMatRel.sMasterMatRelationOID = oSameMatRel.sOID()
                End If
            End If
        Next lIndex

        ' remove the duplicates from their places
        For Each oMatRel In Me.oContainerArea(enumSide.S_LEFT).collDupMatRelation
            ' Before removal, the owning area's OID is saved in sContAreaOID, so the duplicate
            ' still records where it stood. A delete hint goes out only if it is visible in the
            ' container area after removal.
            If Not oMatRel.oContainerArea Is Nothing Then
                oMatRel.sContAreaOID = oMatRel.oContainerArea.sOID()
                oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID(), False, False)
                If oMatRel.bIsVisibleInContainerArea() Then
                    oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                    bLeftChanged = True
                End If
            End If
            If Not oMatRel.oOutsideCorner Is Nothing Then
                oMatRel.sContAreaOID = oMatRel.oOutsideCorner.oContainerArea.sOID()
                oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID(), False, False)
                If oMatRel.bIsVisibleInContainerArea() Then
                    oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                    bLeftChanged = True
                End If
            End If
            ' Hidden in both the area and the outside corner, and switched to use its master for
            ' material planning.
            oMatRel.bContainerIsVisible = False
            oMatRel.bContainerIsVisibleInOC = False
            oMatRel.bIsMasterForMaterialPlanning = False
            oMatRel.bUseMasterForMaterialPlanning = True
        Next oMatRel

        For Each oMatRel In Me.oContainerArea(enumSide.S_RIGHT).collDupMatRelation
            If Not oMatRel.oContainerArea Is Nothing Then
                oMatRel.sContAreaOID = oMatRel.oContainerArea.sOID()
                oMatRel.oContainerArea.RemoveContainer(oMatRel.sOID(), False, False)
                If oMatRel.bIsVisibleInContainerArea() Then
                    oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                    bRightChanged = True
                End If
            End If
            If Not oMatRel.oOutsideCorner Is Nothing Then
                oMatRel.sContAreaOID = oMatRel.oOutsideCorner.oContainerArea.sOID()
                oMatRel.oOutsideCorner.RemoveContainer(oMatRel.sOID(), False, False)
                If oMatRel.bIsVisibleInContainerArea() Then
                    oCViewController.Submit(oMatRel, enumHint.H_DELETE)
                    bRightChanged = True
                End If
            End If
            oMatRel.bContainerIsVisible = False
            oMatRel.bContainerIsVisibleInOC = False
            oMatRel.bIsMasterForMaterialPlanning = False
            oMatRel.bUseMasterForMaterialPlanning = True
        Next oMatRel

        ' place the masters
        For Each oMatRel In collMasterMatRel
            ' Each master is reset to plan for itself, with no master OID, no saved area OID, and
            ' visible.
            oMatRel.bIsMasterForMaterialPlanning = True
            oMatRel.bUseMasterForMaterialPlanning = False
            oMatRel.sMasterMatRelationOID = Nothing
            oMatRel.bContainerIsVisible = True
            oMatRel.sContAreaOID = Nothing
            ' A master without a place, which means a revived duplicate, goes to the outside
            ' corner of the side it came from. With neither shelf flag set, only the reference is
            ' set and AddMatRel is not called.
            If oMatRel.oOutsideCorner Is Nothing And oMatRel.oContainerArea Is Nothing Then
                If collDupLeft.IsItem(oMatRel.sOID()) Then
                    If bAddToShelf Or bAddToShelfOCrnrOnly Then
                        Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, True)
                    Else
                        oMatRel.oOutsideCorner = Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner
                    End If
                    bLeftChanged = True
                ElseIf collDupRight.IsItem(oMatRel.sOID()) Then
                    If bAddToShelf Or bAddToShelfOCrnrOnly Then
                        Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, True)
                    Else
                        oMatRel.oOutsideCorner = Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner
                    End If
                    bRightChanged = True
                End If
            ElseIf Not oMatRel.oContainerArea Is Nothing And Not oMatRel.bIsInShelf Then
                oCA = oMatRel.oContainerArea
                If bAddToShelf Then
                    oCA.RemoveContainer(oMatRel.sOID(), True, False)
                    oCA.AddMatRel(oMatRel, False, False, True, False, False, True, True)
                End If
            ElseIf Not oMatRel.oOutsideCorner Is Nothing And Not oMatRel.bIsInShelf Then
                oOutsideCorner = oMatRel.oOutsideCorner
                If bAddToShelf Or bAddToShelfOCrnrOnly Then
                    oOutsideCorner.RemoveContainer(oMatRel.sOID(), True, False)
                    oOutsideCorner.AddMatRel(oMatRel, False, False, True, False, False, True, True)
                End If
                If oOutsideCorner.eSide = enumSide.S_LEFT Then
                    bLeftChanged = True
                ElseIf oOutsideCorner.eSide = enumSide.S_RIGHT Then
                    bRightChanged = True
                End If
            End If
            ' A master that is not visible in its container area and not in a shelf gets an insert
            ' hint.
            If Not oMatRel.bIsVisibleInContainerArea() And Not oMatRel.bIsInShelf Then
                oCViewController.Submit(oMatRel, enumHint.H_INSERT)
            End If
        Next oMatRel

        ' Outside-corner positions on both sides are recalculated and redrawn only when
        ' bCalcOcsTpp is set.
        If bCalcOcsTpp Then
            Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oCViewController.Submit(Me.oContainerArea(enumSide.S_LEFT).oOutsideCorner, enumHint.H_UPDATE)
        End If
        If bCalcOcsTpp Then
            Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions(False, Nothing)
            oCViewController.Submit(Me.oContainerArea(enumSide.S_RIGHT).oOutsideCorner, enumHint.H_UPDATE)
        End If

        ' Only the temporary collections are emptied. The relations stay referenced by the areas
        ' and corners they were placed in.
        collAllMatRel.RemoveAll()
        collAllMatRel = Nothing
        collMasterMatRel.RemoveAll()
        collMasterMatRel = Nothing
        collDupLeft.RemoveAll()
        collDupLeft = Nothing
        collDupRight.RemoveAll()
        collDupRight = Nothing
    End Sub

#End Region ' MergeContainers

End Class 'CD_Station
