Option Strict Off
Option Explicit On

''' <summary>
''' Tool identified by sOID. It keeps every process it is assigned to in m_dictProcesses, keyed by
''' process sOID.
''' </summary>
Friend Class CD_Tool
    ''local variable(s) to hold property value(s)
    Private mvarsName As String
    Private mvarsNumber As String 'treated as unique
    Private mvarsOID As String
    Private mvardQuantity As Double

    ''In a station, tools are assigned to processes, and the mvarskeyFather
    ''and mvarskeyWorkplace are ''backreferences'' to the Process which
    ''the tool is assigned to, and the Workplace in which this Process physically is.
    
    ''Tools having a father of a Process disposes the feasibility to dynamically expand
    ''or shrink the number of tools in a station, for example.


    ''All the instances are stored and maintained in the collections within the instances of
    ''the Process and Workplace that the tool is assigned to, both for assigning
    ''existing tools to additional processes and for adding and deleting tools within
    ''a process.  That is: a tool is added to a process by changing the entries
    ''of the mvarsCol... collections in the StationData, so the Process is responsible
    ''to handle this.
    
    ''The Tool Collection of Workplaces is a pure info variable for each Workplace
    ''that is filled with the Tool Numbers that the Processes in the Workplace has.
    

    ''Dictionary of processes for faster access
    Private m_dictProcesses As New Dictionary(Of String, CD_Process)


    ''=======================================
    ''Clone: return a new instance of CD_Tool
    Friend Function Clone(ByRef oNewFather As CD_Process) As CD_Tool
        ' The clone gets the same OID, name, number and quantity, and is registered under
        ' oNewFather first.
        Dim oClnTool As New CD_Tool
        Call oClnTool.SetData(mvarsOID, mvarsName, mvarsNumber, mvardQuantity, oNewFather)

        ''also copy the dictionary so that FindProcess works:
        For Each oProc As CD_Process In m_dictProcesses.Values
            ' The check is needed because oNewFather may already be in the source dictionary, and
            ' Dictionary.Add raises an error on a duplicate key. The process objects are shared
            ' with the source, not copied.
            If Not oClnTool.dictProcesses.ContainsKey(oProc.sOID) Then
                oClnTool.dictProcesses.Add(oProc.sOID, oProc)
            End If
        Next

        Clone = oClnTool
	
    End Function
	
    Public ReadOnly Property dQuantity() As Double
	''any needed info can be derived from the fathers.
	Get
		dQuantity = mvardQuantity
	End Get
End Property

Friend ReadOnly Property sOID() As String
Get
	''any needed info can be derived from the fathers.
	''Infos directly derived from SO are:
	sOID = mvarsOID
End Get
End Property
	
Public ReadOnly Property sNumber() As String
Get
	
	''any needed info can be derived from the fathers.
	''Infos directly derived from SO are:
	sNumber = mvarsNumber
End Get
End Property
	
Public ReadOnly Property sName() As String
Get
	
	''any needed info can be derived from the fathers.
	''Infos directly derived from SO are:
	sName = mvarsName
End Get
End Property
	
	
	
''=============================
''set values of instance-members (set methode for data)
Friend Sub SetData(ByVal sOID As String, ByVal sName As String, _
            ByVal sNumber As String, ByVal dQuantity As Double, ByRef oFather As CD_Process)
	
    ' An empty sOID only triggers gDebugStop. The data is still stored.
    Dim sError As String
	
    If Len(sOID) = 0 Then
        sError = ""
        Call gDebugStop(sError)
    End If
	
    mvarsOID = sOID
    mvarsName = sName
    mvarsNumber = sNumber
    mvardQuantity = dQuantity
    ' A father already registered is not added again. oFather must not be Nothing, since its sOID
    ' is read.
    If Not m_dictProcesses.ContainsKey(oFather.sOID) Then
        m_dictProcesses.Add(oFather.sOID, oFather)
    End If

End Sub
''' <summary>
''' This overload leaves the process dictionary untouched.
''' </summary>
Friend Sub SetData(ByVal sOID As String, ByVal sName As String, _
			ByVal sNumber As String, ByVal dQuantity As Double)
	
    Dim sError As String

    If Len(sOID) = 0 Then
        sError = ""
        Call gDebugStop(sError)
    End If
	
    mvarsOID = sOID
    mvarsName = sName
    mvarsNumber = sNumber
    mvardQuantity = dQuantity
	
End Sub
	
''' <summary>
''' Drops only the process dictionary and does not tear down the processes. Clone or SetData with a
''' father fails afterwards.
''' </summary>
Public Function TearDown() As Boolean
    Dim bSucc As Boolean = True

    m_dictProcesses = Nothing

    TearDown = bSucc
End Function

    ''' <summary>
    ''' The setter stores the given dictionary itself, so later changes through either reference
    ''' show in both.
    ''' </summary>
    Friend Property dictProcesses() As Dictionary(Of String, CD_Process)
        Get
            dictProcesses = m_dictProcesses
        End Get
        Set(ByVal Value As Dictionary(Of String, CD_Process))
            m_dictProcesses = Value
        End Set
    End Property
End Class
