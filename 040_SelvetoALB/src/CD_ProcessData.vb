' Abstract base for process records that holds the descriptive, timing and ergonomic data shared
' by CD_Process and CD_TSA, exposed through Friend properties over protected fields. Several
' numeric getters round to five decimals. dMaxTime and dTime pick the estimated or the calculated
' time according to eValidTime. CopyAttributesTo and IsDataEqualTo work as a pair: the second
' compares the fields the first copies, and both wrap the name when data moves between a process
' and a TSA. ShowAVODialog hands the instance to the shared process dialog and turns the dialog's
' Tag into a return value.
Imports VB = Microsoft.VisualBasic
Friend MustInherit Class CD_ProcessData
	
	Protected m_sOID As String
    Protected m_sOIDReal As String
	Protected m_sName As String
	Protected m_sNrPrefix As String = "" 'z.B.: F Fifo
	Protected m_sNrMain As String = ""
	Protected m_eValidTime As enumValidTimeType
	Protected m_dCalculatedMaxTime As Double
	Protected m_dEstimatedMaxTime As Double
	Protected m_bAuto As Boolean
	Protected m_lStationFrom As Integer
	Protected m_lStationTo As Integer
	Protected m_dWorkHeight As Double
	Protected m_dAVOErgo As Double
	Protected m_dCodeWeight As Double
	Protected m_sCoderule As String
	Protected m_dAVO_WS As Double
	Protected m_sAUBenennung As String
	Protected m_sReihenfolgeFAKT As String
	''' <summary>
	''' Each instance starts with its own work area and attribute collection. CopyAttributesTo gives
	''' the target a clone of the work area rather than sharing it.
	''' </summary>
	Protected m_oWorkArea As CD_WorkArea = New CD_WorkArea
	Protected m_sProductionline As String
	Protected m_bMaxCar As Boolean
    ''' <summary>
    ''' Backs dTotalTimeAlternativeProcs; neither CopyAttributesTo nor IsDataEqualTo touches it.
    ''' </summary>
    Protected m_TotalProcTime As Double
	Protected m_bIsStandardProcess As Boolean
	Protected m_collProcessAttributes As CD_ProcessUserAttributeColl = New CD_ProcessUserAttributeColl
	Private m_dtModificationDate As Date
	
	Friend Property sOID() As String
		Get
			sOID = m_sOID
		End Get
		Set(ByVal Value As String)
			m_sOID = Value
		End Set
	End Property
	
    Friend Property sOIDReal() As String
		Get
            sOIDReal = m_sOIDREal
		End Get
		Set(ByVal Value As String)
            m_sOIDREal = Value
		End Set
    End Property

    ''' <summary>
    ''' Joins prefix and main number with a space, so F and 12 give F 12; without a prefix only the
    ''' main number is returned. Both fields start as empty strings.
    ''' </summary>
    Friend ReadOnly Property sNR() As String
        Get
            If m_sNrPrefix.Length > 0 Then
                Return m_sNrPrefix & " " & m_sNrMain
            Else
                Return m_sNrMain
            End If
        End Get
    End Property

    Property sNrPrefix() As String
        Get
            Return m_sNrPrefix
        End Get
        Set(ByVal Value As String)
            m_sNrPrefix = Value
        End Set
    End Property

    Property sNrMain() As String
        Get
            Return m_sNrMain
        End Get
        Set(ByVal Value As String)
            m_sNrMain = Value
        End Set
    End Property
	
	Friend Property sName() As String
		Get
			sName = m_sName
		End Get
		Set(ByVal Value As String)
			m_sName = Value
		End Set
	End Property
	
	Friend Property eValidTime() As enumValidTimeType
		Get
			eValidTime = m_eValidTime
		End Get
		Set(ByVal Value As enumValidTimeType)
			m_eValidTime = Value
		End Set
	End Property
	
	Friend Property dCalculatedMaxTime() As Double
		Get
            dCalculatedMaxTime = m_dCalculatedMaxTime
		End Get
		Set(ByVal Value As Double)
            m_dCalculatedMaxTime = Value
		End Set
	End Property
	
	Friend Property dEstimatedMaxTime() As Double
		Get
            dEstimatedMaxTime = m_dEstimatedMaxTime
		End Get
		Set(ByVal Value As Double)
            m_dEstimatedMaxTime = Value
		End Set
	End Property

    Friend Property dTotalTimeAlternativeProcs() As Double
        Get
            dTotalTimeAlternativeProcs = m_TotalProcTime
        End Get
        Set(ByVal Value As Double)
            m_TotalProcTime = Value
        End Set
    End Property
    
    Friend Property bAuto() As Boolean
		Get
            bAuto = m_bAuto
		End Get
		Set(ByVal Value As Boolean)
            m_bAuto = Value
		End Set
	End Property
	
	Friend Property lStatFrom() As Integer
		Get
            lStatFrom = m_lStationFrom
		End Get
		Set(ByVal Value As Integer)
            m_lStationFrom = Value
		End Set
	End Property
	
	Friend Property lStatTo() As Integer
		Get
            lStatTo = m_lStationTo
		End Get
		Set(ByVal Value As Integer)
            m_lStationTo = Value
		End Set
	End Property
	
	''' <summary>
	''' The setter ignores values outside 0 to 5 and keeps the old value, so setting 6 leaves it
	''' unchanged. The getter returns the value rounded to five decimals.
	''' </summary>
	Friend Property dWorkHeight() As Double
		Get
            dWorkHeight = System.Math.Round(m_dWorkHeight, 5)
		End Get
		Set(ByVal Value As Double)
            If Value <= 5 And Value >= 0 Then
                m_dWorkHeight = Value
            End If
		End Set
	End Property
	
	''' <summary>
	''' Classifies the rounded ergo weight: below 0.25 is A, below 0.5 is B, anything else is C. For
	''' example, 0.3 gives B.
	''' </summary>
	Friend Function GetErgoString() As String
		Dim dValue As Double
		dValue = GetErgoWeight
		
		If dValue < 0.25 Then
			GetErgoString = "A"
		ElseIf dValue < 0.5 Then 
			GetErgoString = "B"
		Else
			GetErgoString = "C"
		End If
	End Function
	
	Friend Function GetErgoWeight() As Double
        GetErgoWeight = System.Math.Round(m_dAVOErgo, 5)
	End Function
	
	Friend Function SetErgoWeight(ByVal dWeight As Double) As Double
        m_dAVOErgo = dWeight
	End Function
	
	Friend Property dCodeweight() As Double
		Get
            dCodeweight = System.Math.Round(m_dCodeWeight, 5)
		End Get
		Set(ByVal Value As Double)
            m_dCodeWeight = Value
		End Set
	End Property
	
	Friend Property sCoderule() As String
		Get
            sCoderule = m_sCoderule
		End Get
		Set(ByVal Value As String)
            m_sCoderule = Value
		End Set
	End Property
	
	Friend Property dValueAdding() As Double
		Get
            dValueAdding = System.Math.Round(m_dAVO_WS, 5)
		End Get
		Set(ByVal Value As Double)
            m_dAVO_WS = Value
		End Set
	End Property
	
	Friend Property sAUnaming() As String
		Get
            sAUnaming = m_sAUBenennung
		End Get
		Set(ByVal Value As String)
            m_sAUBenennung = Value
		End Set
	End Property
	
	Friend Property sSequencenumberFAKT() As String
		Get
            sSequencenumberFAKT = m_sReihenfolgeFAKT
		End Get
		Set(ByVal Value As String)
            m_sReihenfolgeFAKT = Value
		End Set
	End Property
	
	Friend Property oWorkArea() As CD_WorkArea
		Get
            oWorkArea = m_oWorkArea
		End Get
		Set(ByVal Value As CD_WorkArea)
            m_oWorkArea = Value
		End Set
	End Property
	
	Friend Property sProductionline() As String
		Get
            sProductionline = m_sProductionline
		End Get
		Set(ByVal Value As String)
            m_sProductionline = Value
		End Set
	End Property
	
	Friend Property bMaxCar() As Boolean
		Get
            bMaxCar = m_bMaxCar
		End Get
		Set(ByVal Value As Boolean)
            m_bMaxCar = Value
		End Set
	End Property
	
	Friend Property dtModificationDate() As Date
		Get
            dtModificationDate = m_dtModificationDate
		End Get
		Set(ByVal Value As Date)
            m_dtModificationDate = Value
		End Set
	End Property
	
	''' <summary>
	''' Reads and writes whichever stored time eValidTime selects. With an undefined valid time, the
	''' getter returns 0 and the setter clears both stored times and triggers a debug stop.
	''' </summary>
	Friend Property dMaxTime() As Double
		Get
			Select Case m_eValidTime
                Case enumValidTimeType.VTT_ESTIMATED
                    dMaxTime = System.Math.Round(m_dEstimatedMaxTime, 5)
                Case enumValidTimeType.VTT_CALCULATED
                    dMaxTime = System.Math.Round(m_dCalculatedMaxTime, 5)
                Case Else
                    Return 0
			End Select
		End Get
		Set(ByVal Value As Double)
			Select Case m_eValidTime
                Case enumValidTimeType.VTT_ESTIMATED
                    m_dEstimatedMaxTime = Value
                Case enumValidTimeType.VTT_CALCULATED
                    m_dCalculatedMaxTime = Value
                Case Else
                    m_dEstimatedMaxTime = 0
                    m_dCalculatedMaxTime = 0
                    gDebugStop("ValidTime of Process is not defined!!")
			End Select
		End Set
	End Property
	
	''' <summary>
	''' Weights the valid max time by the code weight as a percentage, so an estimated 60 with code
	''' weight 50 gives 30. With the default code weight of 100 it equals the max time.
	''' </summary>
	Friend ReadOnly Property dTime() As Double
		Get
			Select Case m_eValidTime
                Case enumValidTimeType.VTT_ESTIMATED
                    Return System.Math.Round(m_dEstimatedMaxTime * m_dCodeWeight / 100, 5)
                Case enumValidTimeType.VTT_CALCULATED
                    Return System.Math.Round(m_dCalculatedMaxTime * m_dCodeWeight / 100, 5)
                Case Else
                    Return 0
			End Select
		End Get
	End Property
	
	''' <summary>
	''' Returns the first user attribute on the notes page, or Nothing if there is none.
	''' </summary>
	ReadOnly Property longTextAttribute() As CD_ProcessUserAttribute
		Get
			Dim oAttr As CD_ProcessUserAttribute
			longTextAttribute = Nothing
			
			For Each oAttr In m_collProcessAttributes
                If oAttr.ePage = enumPageMode.PG_NOTES Then
                    longTextAttribute = oAttr
                    Exit For
                End If
            Next oAttr
		End Get
	End Property
	
	Property collProcessAttributes() As CD_ProcessUserAttributeColl
		Get
			collProcessAttributes = m_collProcessAttributes
		End Get
		Set(ByVal Value As CD_ProcessUserAttributeColl)
			m_collProcessAttributes = Value
		End Set
	End Property
	
	Friend Property bIsStandardProcess() As Boolean
		Get
			bIsStandardProcess = m_bIsStandardProcess
		End Get
		Set(ByVal Value As Boolean)
			m_bIsStandardProcess = Value
		End Set
	End Property
	
	''' <summary>
	''' Tests the raw code weight; new instances start at 100 and so return False.
	''' </summary>
	Friend Function IsOptionDependent() As Boolean
        If m_dCodeWeight < 100 Then
            IsOptionDependent = True
        Else
            IsOptionDependent = False
        End If
	End Function
	
	''' <summary>
	''' With bOnlyData, the target keeps its own sOID, sOIDReal and modification date, and only the
	''' content is overwritten. Raw field values are passed to the target's setters, so the work
	''' height still goes through its 0 to 5 range check.
	''' </summary>
	Friend Sub CopyAttributesTo(ByVal oToProcessData As CD_ProcessData, Optional ByVal bOnlyData As Boolean = False)
		Dim oAttr As CD_ProcessUserAttribute
		
		If Not bOnlyData Then 
			oToProcessData.sOID = m_sOID
            oToProcessData.sOIDReal = m_sOIDReal
		End If
		
		' When a process is copied into a TSA, the name is wrapped in the translated pattern TSA
		' for %1; every other combination copies the name unchanged.
		If TypeOf Me Is CD_Process And TypeOf oToProcessData Is CD_TSA Then 
			Dim a As String
			a = TT("TSA for %1")
            oToProcessData.sName = gFPrint(a, m_sName)
		Else
			oToProcessData.sName = m_sName
		End If
		oToProcessData.sNrPrefix = m_sNrPrefix
		oToProcessData.sNrMain = m_sNrMain
		oToProcessData.bMaxCar = m_bMaxCar
		oToProcessData.dEstimatedMaxTime = m_dEstimatedMaxTime
		oToProcessData.dCalculatedMaxTime = m_dCalculatedMaxTime
		oToProcessData.eValidTime = m_eValidTime
		oToProcessData.bAuto = m_bAuto
		oToProcessData.lStatFrom = m_lStationFrom
		oToProcessData.lStatTo = m_lStationTo
		oToProcessData.SetErgoWeight(m_dAVOErgo)
		oToProcessData.dCodeweight = m_dCodeWeight
		oToProcessData.dValueAdding = m_dAVO_WS
		oToProcessData.sCoderule = m_sCoderule
		oToProcessData.sAUnaming = m_sAUBenennung
		oToProcessData.sSequencenumberFAKT = m_sReihenfolgeFAKT
		oToProcessData.dWorkHeight = m_dWorkHeight
        oToProcessData.oWorkArea = m_oWorkArea.Clone()
		oToProcessData.sProductionline = m_sProductionline
		oToProcessData.bIsStandardProcess = m_bIsStandardProcess
		
		' The target's attributes are replaced. Only attributes that have a configuration
		' attribute are carried over, rebuilt from their value and non-RTF value.
		oToProcessData.collProcessAttributes.RemoveAll()
		For Each oAttr in m_collProcessAttributes
			If IsSomething(oAttr.oConfigAttr) Then
                oToProcessData.collProcessAttributes.Add( oAttr.oConfigAttr, oAttr.sValue, oAttr.sValueNonRTF)
			End If
		Next oAttr
		
		If Not bOnlyData Then
            oToProcessData.dtModificationDate = m_dtModificationDate
		End If
		
	End Sub
	
	''' <summary>
	''' Compares the fields that CopyAttributesTo copies. Doubles are read through their rounded
	''' getters and compared with a tolerance of 0.00001, and the work area is compared only by its
	''' center of gravity. OIDs, ergo weight, modification date and user attributes are not
	''' compared.
	''' </summary>
	Friend Function IsDataEqualTo(ByVal oProcessData As CD_ProcessData) As Boolean
		Dim sNameA As String
		Dim sNameB As String
		
		sNameA = sName
		sNameB = oProcessData.sName
		' Only when the types differ is the non-TSA side's name wrapped as TSA for %1, matching
		' what CopyAttributesTo writes, so a TSA copied from a process compares equal to it.
		If Not Me.GetType Is oProcessData.GetType Then 
			If TypeOf Me Is CD_TSA Then 
                sNameB = gFPrint(TT("TSA for %1"), oProcessData.sName)
				sNameA = sName
			ElseIf TypeOf oProcessData Is CD_TSA Then 
                sNameA = gFPrint(TT("TSA for %1"), Me.sName)
				sNameB = oProcessData.sName
			End If
		End If

        If sNameA <> sNameB _
            OrElse sNR <> oProcessData.sNR _
            OrElse eValidTime <> oProcessData.eValidTime _
            OrElse System.Math.Abs(dCalculatedMaxTime - oProcessData.dCalculatedMaxTime) > 0.00001 _
            OrElse System.Math.Abs(dEstimatedMaxTime - oProcessData.dEstimatedMaxTime) > 0.00001 _
            OrElse bAuto <> oProcessData.bAuto _
            OrElse lStatFrom <> oProcessData.lStatFrom _
            OrElse lStatTo <> oProcessData.lStatTo _
            OrElse System.Math.Abs(dWorkHeight - oProcessData.dWorkHeight) > 0.00001 _
            OrElse System.Math.Abs(dCodeweight - oProcessData.dCodeweight) > 0.00001 _
            OrElse sCoderule <> oProcessData.sCoderule _
            OrElse System.Math.Abs(dValueAdding - oProcessData.dValueAdding) > 0.00001 _
            OrElse sAUnaming <> oProcessData.sAUnaming _
            OrElse sSequencenumberFAKT <> oProcessData.sSequencenumberFAKT _
            OrElse System.Math.Abs(oWorkArea.GetCenterOfGravity.X - oProcessData.oWorkArea.GetCenterOfGravity.X) > 0.00001 _
            OrElse System.Math.Abs(oWorkArea.GetCenterOfGravity.Y - oProcessData.oWorkArea.GetCenterOfGravity.Y) > 0.00001 _
            OrElse sProductionline <> oProcessData.sProductionline _
            OrElse m_bIsStandardProcess <> oProcessData.bIsStandardProcess _
            OrElse bMaxCar <> oProcessData.bMaxCar Then
            Return False
        Else 
            Return True
		End If
	End Function
	
	''' <summary>
	''' Loads this instance into the shared dialog as read-only but with the max-car checkbox
	''' enabled. It then shows or enables the material-planning checkboxes according to the active
	''' logistics planning mode.
	''' </summary>
	Friend Function ShowAVODialog(ByVal bIsMasterProcessForMaterialPlanning As Boolean, Optional ByVal bHasIdenticalProcess As Boolean = False) As enumReturnValue
		
        dlgProcess.LoadData(Me)
        dlgProcess.SetReadOnly(True)
        dlgProcess.chkMaxCar.Enabled = True

        'enable the appropriate UI elements which are important for logistic planning
        'only when logistic planning is active
        Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            Case enumLogisticsPlanning.LP_NONE

                dlgProcess.chkMasterForMaterialPlanning.Visible = False
                dlgProcess.chkUseMasterForMatPlanning.Visible = False

            Case enumLogisticsPlanning.LP_ADVANCED

                ' In advanced mode the use-master checkbox can be changed only for a non-master
                ' process that has an identical process.
                If bIsMasterProcessForMaterialPlanning Then
                    'uncheck is not possible for masters, only when identical process is removed
                    dlgProcess.chkUseMasterForMatPlanning.Enabled = False
                ElseIf bHasIdenticalProcess Then
                    dlgProcess.chkUseMasterForMatPlanning.Enabled = True
                Else
                    dlgProcess.chkUseMasterForMatPlanning.Enabled = False
                End If

            Case enumLogisticsPlanning.LP_NEW

                dlgProcess.chkUseMasterForMatPlanning.Visible = False
                dlgProcess.chkMasterForMaterialPlanning.Visible = False

            Case Else
                dlgProcess.chkMasterForMaterialPlanning.Visible = False
                dlgProcess.chkUseMasterForMatPlanning.Visible = False
        End Select

        gShowDialog(dlgProcess)
        ' The dialog's Tag decides the result: empty gives RV_FALSE and UNDO gives RV_UNDO. OK
        ' gives RV_TRUE only if SaveData succeeds. Any other tag triggers a debug stop and counts
        ' as RV_TRUE. The dialog is closed in every case.
        If dlgProcess.Tag = "" Then
            ShowAVODialog = enumReturnValue.RV_FALSE
        ElseIf dlgProcess.Tag = "UNDO" Then
            ShowAVODialog = enumReturnValue.RV_UNDO
        ElseIf dlgProcess.Tag = "OK" Then
            If dlgProcess.SaveData Then
                ShowAVODialog = enumReturnValue.RV_TRUE
            Else
                ShowAVODialog = enumReturnValue.RV_FALSE
            End If
        Else
            gDebugStop("")
            ShowAVODialog = enumReturnValue.RV_TRUE
        End If
	
        dlgProcess.Close()
    End Function

    ''' <summary>
    ''' Buckets the raw stored height: exactly 0 is undefined, then up to 1, up to 2, up to 3, up to
    ''' 4, and above 4. For example, 2.5 gives medium.
    ''' </summary>
    Friend ReadOnly Property GetWorkHeightText() As String
        Get
            If m_dWorkHeight = 0 Then
                Return TT("undefined")
            ElseIf m_dWorkHeight <= 1 Then
                Return TT("very low")
            ElseIf m_dWorkHeight <= 2 Then
                Return TT("low")
            ElseIf m_dWorkHeight <= 3 Then
                Return TT("medium")
            ElseIf m_dWorkHeight <= 4 Then
                Return TT("high")
            Else
                Return TT("very high")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Defaults value adding and code weight to 100, so dTime equals dMaxTime, and max car to True.
    ''' The work height stays 0, which GetWorkHeightText shows as undefined.
    ''' </summary>
    Sub New()
        MyBase.New()
        dValueAdding = 100
        dCodeweight = 100
        bMaxCar = True
    End Sub
End Class
