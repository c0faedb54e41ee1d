' Holds a project's configurable settings and keeps the line layout in step with them. Setting the
' project's default station width, length or material-area width stores the value and then calls
' CalcPosition on every station in oCDAta.oLine.collStations. The length setter first adjusts each
' station's locked container lengths. C_Settings groups the balancing, project and walkway
' settings, answers the _CDDataObject interface and edits itself through modal dialogs.
' C_TimePremises returns its times rounded to five decimals, and its setd methods store a value
' and then rerun UpdateAfterBalance on workplaces of that same global line.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class C_SettingProject
    Public sUser As String
    Public sName As String
    Public sManuConcept As String
    Public sProcName As String
    Public sProcGraphName As String
    Public sResName As String

    Private mvarDefaultStationLength As Integer
    Private mvarDefaultStationWidth As Integer

    Private mvarDefaultMatAreaWidth As Integer
    Public sResTypeString As String

    ''' <summary>
    ''' Stores the new width first, then reruns CalcPosition(False, 0, False) on every station in
    ''' the global line. Assigning the value it already holds still triggers the full recalculation.
    ''' </summary>
    Friend Property DefaultStationWidth() As Integer
        Get
            DefaultStationWidth = mvarDefaultStationWidth
        End Get
        Set(ByVal Value As Integer)
            mvarDefaultStationWidth = Value
            Dim oStation As CD_Station
            For Each oStation In oCDAta.oLine.collStations
                oStation.CalcPosition(False, 0, False)
            Next
        End Set
    End Property

    Friend Property DefaultStationLength() As Integer
        Get
            DefaultStationLength = mvarDefaultStationLength
        End Get
        Set(ByVal Value As Integer)

            ' Lock lengths are adjusted only while the stored default is nonzero. When it is still
            ' zero, as before any assignment, each station's container areas are left untouched.
            If (Not (mvarDefaultStationLength = 0)) Then

                Dim oStation As CD_Station
                For Each oStation In oCDAta.oLine.collStations
                    ' A left lock below the old default is clamped down to the new value only if
                    ' it would exceed it. With an old default of 5000 and a new one of 4000, a
                    ' lock of 4500 becomes 4000 and a lock of 3000 stays. With a new value of
                    ' 6000, a lock of 4500 stays.
                    If oStation.oContainerArea(enumSide.S_LEFT).dLockLength < mvarDefaultStationLength Then
                        If oStation.oContainerArea(enumSide.S_LEFT).dLockLength >= Value Then
                            oStation.oContainerArea(enumSide.S_LEFT).dLockLength = Value
                        End If
                    Else
                        ' A lock exactly equal to the old default follows it to the new value, in
                        ' either direction. A lock above the old default, such as 6000 against
                        ' 5000, is never changed.
                        If oStation.oContainerArea(enumSide.S_LEFT).dLockLength = mvarDefaultStationLength Then
                            oStation.oContainerArea(enumSide.S_LEFT).dLockLength = Value
                        End If
                    End If
                    ' The right container area follows the same rules as the left, checked
                    ' independently.
                    If oStation.oContainerArea(enumSide.S_RIGHT).dLockLength < mvarDefaultStationLength Then
                        If oStation.oContainerArea(enumSide.S_RIGHT).dLockLength >= Value Then
                            oStation.oContainerArea(enumSide.S_RIGHT).dLockLength = Value
                        End If
                    Else
                        If oStation.oContainerArea(enumSide.S_RIGHT).dLockLength = mvarDefaultStationLength Then
                            oStation.oContainerArea(enumSide.S_RIGHT).dLockLength = Value
                        End If
                    End If
                Next
            End If
            ' Assigned only after the loop, because the comparisons above must see the old
            ' default.
            mvarDefaultStationLength = Value


            ' Positions are recalculated for every station, whether or not any lock length
            ' changed.
            Dim oStationNoLock As CD_Station
            For Each oStationNoLock In oCDAta.oLine.collStations
                oStationNoLock.CalcPosition(False, 0, False)
            Next
        End Set
    End Property

    Friend Property DefaultMatAreaWidth() As Integer
        Get
            DefaultMatAreaWidth = mvarDefaultMatAreaWidth
        End Get
        Set(ByVal Value As Integer)
            ' Like the width setter, this stores first and then recalculates all station
            ' positions.
            mvarDefaultMatAreaWidth = Value
            Dim oStation As CD_Station
            For Each oStation In oCDAta.oLine.collStations
                oStation.CalcPosition(False, 0, False)
            Next
        End Set
    End Property

    Private Function CDDataObject_eClass() As Short

    End Function

    ''' <summary>
    ''' Writes the backing fields directly instead of going through the property setters. As a
    ''' result, copying settings never adjusts lock lengths or recalculates station positions.
    ''' </summary>
    Public Sub SetData(ByRef oOriginal As C_SettingProject)
        sUser = oOriginal.sUser
        sName = oOriginal.sName
        sManuConcept = oOriginal.sManuConcept
        sProcName = oOriginal.sProcName
        sProcGraphName = oOriginal.sProcGraphName
        sResName = oOriginal.sResName
        mvarDefaultStationLength = oOriginal.DefaultStationLength
        mvarDefaultStationWidth = oOriginal.DefaultStationWidth
        mvarDefaultMatAreaWidth = oOriginal.DefaultMatAreaWidth
        sResTypeString = oOriginal.sResTypeString
        m_bShowMessageLayoutFixed = oOriginal.bShowMessageLayoutFixed
    End Sub

    Private m_bShowMessageLayoutFixed As Boolean

    Friend Property bShowMessageLayoutFixed() As Boolean
        Get
            bShowMessageLayoutFixed = m_bShowMessageLayoutFixed
        End Get
        Set(ByVal Value As Boolean)
            m_bShowMessageLayoutFixed = Value
        End Set
    End Property

    ''' <summary>
    ''' The layout-fixed message flag starts out True. The other fields keep their type defaults:
    ''' zero for the dimensions and Nothing for the strings.
    ''' </summary>
    Private Sub Class_Initialize()
        m_bShowMessageLayoutFixed = True
    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    ''' <summary>
    ''' Builds a fresh instance and copies every field into it through SetData, so the copy has no
    ''' side effects on the line.
    ''' </summary>
    Public Function Clone() As Object
        Dim oProject As New C_SettingProject
        oProject = New C_SettingProject
        oProject.SetData(Me)
        Return oProject
    End Function
End Class

Friend Class C_Settings
    Implements _CDDataObject
    ''' <summary>
    ''' Fixed level reported through the rLevel property of _CDDataObject.
    ''' </summary>
    Private Const m_rLevel As Single = 8.0#
    Private mvarsOIDReal As String
    Public oBalancing As C_SettingBalancing
    Public oProject As C_SettingProject
    Public oWalkways As C_SettingsWalkways
    Public lVialeVersion As Integer 'current viale version
    Public lReadVialeVersion As Integer 'viale version read from CDA file
    Private Function CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
        CDDataObject_sOIDReal = sOIDReal
    End Function

    Private Function CDDataObject_sName() As String Implements _CDDataObject.sName
        ' Always reports this fixed descriptive name and an empty sOID, with class type
        ' CT_NOTHING.
        CDDataObject_sName = "the settings object"
    End Function

    Private Function CDDataObject_eClass() As modMain.enumClassType Implements _CDDataObject.eClass
        CDDataObject_eClass = enumClassType.CT_NOTHING
    End Function

    Private Function CDDataObject_sOID() As String Implements _CDDataObject.sOID
        CDDataObject_sOID = ""
    End Function

    ''' <summary>
    ''' Starts as RV_FALSE, so a cancelled dialog or an unknown action reports no modification.
    ''' </summary>
    Private Function CDDataObject_Modify(ByRef oAction As CD_Action) As modMain.enumReturnValue Implements _CDDataObject.Modify
        CDDataObject_Modify = enumReturnValue.RV_FALSE
        Dim dlgGlobalSettings As dlgGlobalSettings
        Dim dlgWalkway As dlgWalkway
        Select Case oAction.eAction
            Case enumAction.A_CHANGE
                dlgGlobalSettings = New dlgGlobalSettings
                dlgGlobalSettings.LoadData()
                gShowDialog(dlgGlobalSettings)
                ' A dialog counts as accepted only when its Tag is the string "OK". Only then is
                ' SaveData called.
                If dlgGlobalSettings.Tag = "OK" Then
                    dlgGlobalSettings.SaveData()
                    ' A global-settings change reports RV_TRUE_NO_DATA_CHANGE, while a walkway
                    ' change below reports RV_TRUE.
                    CDDataObject_Modify = enumReturnValue.RV_TRUE_NO_DATA_CHANGE
                End If
                ' The dialog is closed whether or not it was accepted.
                dlgGlobalSettings.Close()

            Case enumAction.A_WALKWAY_OPTIONS
                dlgWalkway = New dlgWalkway
                dlgWalkway.LoadData()
                gShowDialog(dlgWalkway)
                If dlgWalkway.Tag = "OK" Then
                    dlgWalkway.SaveData()
                    CDDataObject_Modify = enumReturnValue.RV_TRUE
                End If
                dlgWalkway.Close()

            ' Any other action only shows a message box and returns RV_FALSE.
            Case Else
                MsgBox("Wrong Case in CSettings::CDDatObject_Modify")
        End Select
    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
    End Function

    ''' <summary>
    ''' Creates all three sub-settings objects, so none of them is Nothing right after construction.
    ''' </summary>
    Sub New()
        oBalancing = New C_SettingBalancing
        oProject = New C_SettingProject
        oWalkways = New C_SettingsWalkways
    End Sub

    ''' <summary>
    ''' Copies the version and real OID, then replaces the sub-objects that the new instance created
    ''' with clones of this instance's sub-objects. lReadVialeVersion is not copied and stays at
    ''' zero.
    ''' </summary>
    Public Function Clone() As C_Settings
        Dim oSettings As New C_Settings
        oSettings.lVialeVersion = lVialeVersion
        oSettings.sOIDReal = sOIDReal
        oSettings.oBalancing = oBalancing.Clone
        oSettings.oProject = oProject.Clone()
        oSettings.oWalkways = oWalkways.Clone

        Return oSettings

    End Function

    Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
        Get
            rLevel = m_rLevel
        End Get
    End Property

    Friend Property sOIDReal() As String
        Get
            sOIDReal = mvarsOIDReal
        End Get
        Set(ByVal Value As String)
            mvarsOIDReal = Value
        End Set
    End Property

End Class

''' <summary>
''' Plain value holder for walkway body dimensions and walking speed. Setting these values triggers
''' no recalculation.
''' </summary>
Friend Class C_SettingsWalkways
    Private m_lBodyInStationLength As Integer
    Private m_lBodyLength As Integer
    Private m_lBodyWidth As Integer
    Private m_dWalkSpeed As Double

    Friend Property lBodyInStationLength() As Integer
        Get
            lBodyInStationLength = m_lBodyInStationLength
        End Get
        Set(ByVal Value As Integer)
            m_lBodyInStationLength = Value
        End Set
    End Property
    Friend Property lBodyLength() As Integer
        Get
            lBodyLength = m_lBodyLength
        End Get
        Set(ByVal Value As Integer)
            m_lBodyLength = Value
        End Set
    End Property
    Friend Property lBodyWidth() As Integer
        Get
            lBodyWidth = m_lBodyWidth
        End Get
        Set(ByVal Value As Integer)
            m_lBodyWidth = Value
        End Set
    End Property
    Friend Property dWalkSpeed() As Double
        Get
            dWalkSpeed = m_dWalkSpeed
        End Get
        Set(ByVal Value As Double)
            m_dWalkSpeed = Value
        End Set
    End Property


    ''' <summary>
    ''' Copies all four values through the getters. These return the stored values unchanged, so the
    ''' copy is exact.
    ''' </summary>
    Public Function Clone() As C_SettingsWalkways
        Dim oSettingsWalkways As New C_SettingsWalkways

        oSettingsWalkways.lBodyInStationLength = lBodyInStationLength
        oSettingsWalkways.lBodyLength = lBodyLength
        oSettingsWalkways.lBodyWidth = lBodyWidth
        oSettingsWalkways.dWalkSpeed = dWalkSpeed

        Return oSettingsWalkways
    End Function

    Private Sub Class_Initialize()
        ' Defaults applied on construction through the property setters: 1000, 4000, 2000 and a
        ' speed of 0.2.
        lBodyInStationLength = 1000
        lBodyLength = 4000
        lBodyWidth = 2000
        dWalkSpeed = 0.2
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

End Class

''' <summary>
''' Time values whose getters round to five decimals. The plain property setters only store a value,
''' while the setd methods also refresh workplaces.
''' </summary>
Friend Class C_TimePremises
  Private mvardCycleTime As Double
  Private mvardWayTime As Double
  Private mvardWayTimeReduced As Double
  Private mvardSetupTime As Double
  Private mvardSetupTimeReduced As Double

  '********************************* Property ***********************************


  Public Function Clone() As C_TimePremises
    ' Copies through the rounding getters, so the clone holds values rounded to five decimals
    ' rather than the raw stored doubles.
    Dim oNewPremises As C_TimePremises
    oNewPremises = New C_TimePremises

    oNewPremises.dDefaultTaktTime = dDefaultTaktTime
    oNewPremises.dWayTime = dWayTime
    oNewPremises.dWayTimeReduced = dWayTimeReduced
    oNewPremises.dSetupTime = dSetupTime
    oNewPremises.dSetupTimeReduced = dSetupTimeReduced

    Return oNewPremises
  End Function

  ''' <summary>
  ''' Reads and writes the same field that setdCycleTime sets.
  ''' </summary>
  Friend Property dDefaultTaktTime() As Double
    Get
      ' For example, a stored 12.3456789 is returned as 12.34568. The raw value is kept unchanged.
      dDefaultTaktTime = Math.Round(mvardCycleTime, 5)
    End Get
    Set(ByVal Value As Double)
      ' Stores only. Unlike the setd methods, the property setters refresh no workplaces.
      mvardCycleTime = Value
    End Set
  End Property

  Friend Property dWayTime() As Double
    Get
      dWayTime = Math.Round(mvardWayTime, 5)
    End Get
    Set(ByVal Value As Double)
      mvardWayTime = Value
    End Set
  End Property

  Friend Property dWayTimeReduced() As Double
    Get
      dWayTimeReduced = Math.Round(mvardWayTimeReduced, 5)
    End Get
    Set(ByVal Value As Double)
      mvardWayTimeReduced = Value
    End Set
  End Property

  Friend Property dSetupTime() As Double
    Get
      dSetupTime = Math.Round(mvardSetupTime, 5)
    End Get
    Set(ByVal Value As Double)
      mvardSetupTime = Value
    End Set
  End Property

  Friend Property dSetupTimeReduced() As Double
    Get
      dSetupTimeReduced = Math.Round(mvardSetupTimeReduced, 5)
    End Get
    Set(ByVal Value As Double)
      mvardSetupTimeReduced = Value
    End Set
  End Property
  '********************************* Private ***********************************
  '********************************* Internal ***********************************
  ' Task 441
  Friend Sub setdCycleTime(ByVal vData As Double)

    ' Only stores the cycle time. No station or workplace is updated here.
    mvardCycleTime = vData

    Dim oWorkplace As CD_Workplace
    Dim oStation As CD_Station
  End Sub
  ''' <summary>
  ''' Stores the way time, then calls UpdateAfterBalance(True, False) on every workplace of every
  ''' station in the global line.
  ''' </summary>
  Friend Sub setdWayTime(ByVal vData As Double)
    Dim oWorkplace As CD_Workplace
    Dim oStation As CD_Station
    mvardWayTime = vData

    For Each oStation In oCDAta.oLine.collStations
      For Each oWorkplace In oStation.collWorkPlace
        oWorkplace.UpdateAfterBalance(True, False)
      Next
    Next
  End Sub
  Friend Sub setdWayTimeReduced(ByVal vData As Double)
    Dim oWorkplace As CD_Workplace
    Dim oStation As CD_Station

    ' Same update pass as setdWayTime, run after storing the reduced way time.
    mvardWayTimeReduced = vData

    For Each oStation In oCDAta.oLine.collStations
      For Each oWorkplace In oStation.collWorkPlace
        oWorkplace.UpdateAfterBalance(True, False)
      Next
    Next
  End Sub
  Friend Sub setdSetupTime(ByVal vData As Double)
    Dim oWorkplace As CD_Workplace
    Dim oStation As CD_Station

    mvardSetupTime = vData

    For Each oStation In oCDAta.oLine.collStations
      For Each oWorkplace In oStation.collWorkPlace
        ' Only some workplaces are refreshed. Without IsPMS, those whose process type is ST_AUTO
        ' are refreshed. With IsPMS, those named exactly "Maschine" are refreshed. All other
        ' workplaces keep their values until another update.
        If (((Not oFeature.IsPMS) And (oWorkplace.GetProcessType = enumStationType.ST_AUTO)) Or (oFeature.IsPMS And (oWorkplace.sName = "Maschine"))) Then
          oWorkplace.UpdateAfterBalance(True, False)  'task1718
        End If
      Next
    Next
  End Sub
End Class
