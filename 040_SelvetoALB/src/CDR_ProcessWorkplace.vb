' Represents one link between a process and a workplace, holding the server-side relation object,
' the process start time and two sequence numbers. Build wires both ends, then sets the start time
' through the property, so a change marks the process as needing an update. GetRelatedObject
' returns the opposite end of the link, and sKey combines both OIDs. TearDown drops the workplace
' and tears down the process.
Option Explicit On
Friend Class CDR_ProcessWorkplace
	Implements _CDDataObject
	
	Public oWorkplace As CD_Workplace
	Public oProcess As CD_Process
	Private mvardStartTime As Double
    Private Const m_rLevel As Single = 8 '<V4.9>
    ''' <summary>
    ''' Set by Build only when a non-negative position is passed, otherwise left at the Integer
    ''' default of zero.
    ''' </summary>
    Private m_lE5SequenceNumber As Integer
    ''' <summary>
    ''' Starts at -1, which lets callers tell "never set" apart from a real position.
    ''' </summary>
    Private m_lE5SequenceNumberTSA As Integer = -1

    ''' <summary>
    ''' The absolute position on DMActor besides this relation<V5.0.8/>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property lE5SequenceNumber() As Integer
        Get
            lE5SequenceNumber = m_lE5SequenceNumber
        End Get
        Set(ByVal Value As Integer)
            m_lE5SequenceNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The absolute position on DMActor besides this relation at TSA time ...since it may change because of drift correction<V5.0.8/>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property lE5SequenceNumberTSA() As Integer
        Get
            lE5SequenceNumberTSA = m_lE5SequenceNumberTSA
        End Get
        Set(ByVal Value As Integer)
            m_lE5SequenceNumberTSA = Value
        End Set
    End Property

	Friend Property dStartTime() As Double
		Get 
			dStartTime = mvardStartTime
		End Get
        Set(ByVal Value As Double)
			' Writes the new value only after the check, so the dirty flag is raised only for a
			' real change. oProcess must already be assigned, otherwise any change fails here.
			If mvardStartTime <> Value Then
				oProcess.eDirtyState = enumProDirtyState.PDS_UPDATE
			End If 
            mvardStartTime = Value
        End Set
	End Property
	
	''' <summary>
	''' Assigns oProcess before the start time because the dStartTime setter reaches into oProcess.
	''' The default of -1 for lAbsolutePosition leaves lE5SequenceNumber untouched, so a value of 0
	''' is applied but -1 is not. Always returns True.
	''' </summary>
	Public Function Build(ByRef oProcess As CD_Process, ByRef oWorkplace As CD_Workplace, ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation, ByVal dStartTime As Double, Optional ByRef lAbsolutePosition As Integer = -1) As Boolean
		Me.oProcess = oProcess
		Me.oWorkplace = oWorkplace
		
		' Without a given relation, a fresh one from CreateRelation is used, so
		' oServerRepresentation is set after Build.
		If oRelServerRepresentation Is Nothing Then
            oServerRepresentation = C_ProcessWorkplaceRelation.CreateRelation()
		Else
			oServerRepresentation = oRelServerRepresentation
		End If 
		
		Me.dStartTime = dStartTime
		If lAbsolutePosition > - 1 Then
			lE5SequenceNumber = lAbsolutePosition
		End If 
		Build = True
	End Function
	
	''' <summary>
	''' Given either end, yields the other. Any other type yields Nothing.
	''' </summary>
	Public Function GetRelatedObject(ByRef oObject As Object) As Object
		If TypeOf oObject Is CD_Process Then
			GetRelatedObject = oWorkplace
		ElseIf TypeOf oObject Is CD_Workplace Then 
			GetRelatedObject = oProcess
		Else
			GetRelatedObject = Nothing
		End If 
	End Function
	
	Public Property oServerRepresentation() As C_ProcessWorkplaceRelation
		Get
			oServerRepresentation = m_oRelServerRepresentation
		End Get
		Set(ByVal oRelServerRepresentation As C_ProcessWorkplaceRelation)
			m_oRelServerRepresentation = oRelServerRepresentation
		End Set
	End Property
	
	Private m_oRelServerRepresentation As C_ProcessWorkplaceRelation
	
	Public Function sKey() As String
		' For example, workplace "W1" and process "P7" give "W1_P7".
		sKey = oWorkplace.sOID & "_" & oProcess.sOID
	End Function
	
	Private Function _CDDataObject_eClass() As enumClassType Implements _CDDataObject.eClass
		_CDDataObject_eClass = enumClassType.CT_PROCESS_WP_RELATION
	End Function
	
	Private Function _CDDataObject_Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify
		' Modification through the generic interface is always refused for this relation.
		_CDDataObject_Modify = enumReturnValue.RV_FALSE
	End Function
	
	Private Function _CDDataObject_sName() As String Implements _CDDataObject.sName
		_CDDataObject_sName = ""
	End Function
	
	Private Function _CDDataObject_sOID() As String Implements _CDDataObject.sOID
        ' Returns Nothing rather than failing when no server relation has been attached yet.
        If m_oRelServerRepresentation Is Nothing Then 'V5.0.0.0 
            _CDDataObject_sOID = Nothing
        Else
        	_CDDataObject_sOID = m_oRelServerRepresentation.sOID
        End If 
	End Function
	
	Private Function _CDDataObject_sOIDReal() As String Implements _CDDataObject.sOIDReal
	End Function
	
	Public Function TearDown() As Boolean Implements _CDDataObject.TearDown
		TearDown = True
		
		' The workplace is only released, not torn down, while the process below is torn down in
		' full.
		oWorkplace = Nothing 'weak
		
		If IsSomething(oProcess) Then
			oProcess.TearDown()
			oProcess = Nothing
		End If 
	End Function
	
	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = 8
		End Get
	End Property
End Class
