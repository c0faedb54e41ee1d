' Keeps an ordered set of CD_Process objects in a VB Collection, keyed by each process's sOID, and
' finds them by key, by 1-based index or by sOIDReal. Add builds a new process, while the
' AddReference methods insert an existing one. The insertion point can come from a start-time scan
' or from GetBeforePositionByWeight, whose result fits AddReference's lBeforePosition. The bulk
' operations run over the same collection to unbalance, tear down or log every process. TearDown
' leaves the instance without a collection, so it must be the last call made on it.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class CD_ProcessColl
	Implements System.Collections.IEnumerable
	
	Private mCol As Collection
	
	
	''' <summary>
	''' Adds without a key, so the entry can be reached only by index or enumeration, and the same
	''' object can be added more than once.
	''' </summary>
	Function AddReferenceWithoutKey(ByRef oProcess As CD_Process) As CD_Process
        mCol.Add(oProcess)
        AddReferenceWithoutKey = oProcess
	End Function
	
	
	''' <summary>
	''' With bAbsoluteByStartTime the caller's position is ignored and worked out again: the process
	''' goes before the first entry whose start time is strictly later. For example, start times 10,
	''' 20, 30 and a new 15 give position 2. lBeforePosition is ByRef, so the caller sees the
	''' computed value, and -1 means append.
	''' </summary>
	Function AddReference(ByRef oProcess As CD_Process, Optional ByRef lBeforePosition As Integer = -1, Optional ByRef bAbsoluteByStartTime As Boolean = False) As CD_Process
		Dim i As Integer
		Dim oPr As CD_Process
		
		If bAbsoluteByStartTime = True Then
			lBeforePosition = - 1
			If mCol.Count > 0 Then
				For i = 1 To mCol.Count
					oPr = mCol.Item(i)
                    If oProcess.GetStartTime(True) < oPr.GetStartTime(True) Then
						lBeforePosition = i
						Exit For
					End If
				Next i
			End If
		End If
		
		' A positioned insert does not check for an existing key, so a duplicate sOID raises an
		' error here. The append branch instead skips duplicates without error.
		If lBeforePosition > - 1 And mCol.Count > 0 Then
            mCol.Add(oProcess, oProcess.sOID,  lBeforePosition)
		Else
			If Not mCol.Contains(oProcess.sOID) Then
                mCol.Add(oProcess, oProcess.sOID)
			End If
		End If
		AddReference = oProcess
	End Function
	
	
	''' <summary>
	''' The process is keyed by the given sOID. When oCDataMan reports sOID as a temporary ID of a
	''' same process, Init receives the mapped OID as its second argument. A duplicate sOID makes
	''' Collection.Add raise an error.
	''' </summary>
	Function Add(ByRef sOID As String, sName As String, sNrMain As String, ByRef oCDData As CD_Data) As CD_Process
		Dim oProcess As CD_Process
		
		Dim sUseOID As String
		
		sUseOID = sOID
		If oCDataMan.IsSameProcID(sOID) Then
			sUseOID = oCDataMan.GetOIDOfSameProcTempID(sOID)
		End If
		
		oProcess = New CD_Process
		oProcess.Init(sOID, sUseOID, oCDData, sName, sNrMain, False, Nothing)
		
        mCol.Add(oProcess, sOID)
        Add = oProcess
	End Function
	
	
	'  returns the index of the process before which the CD_Process can be inserted w.r.t. weightime
	'  If the CD_Process should be inserted at the end of the list, -1 will be returned
	Function GetBeforePositionByWeightOLD(ByVal dWeighttime As Double) As Integer
        Dim i As Integer
        Dim o As CD_Process
		Dim oAltProc As CD_Process
		Dim j As Integer
		
		GetBeforePositionByWeightOLD = - 1
		For i = 1 To mCol.Count
            o = mCol.Item(i)
            ' When the alternative-option feature is on, each alternative process of the current
            ' entry that is also in this collection is taken out and re-added directly after that
            ' entry, which groups alternatives behind their main process while the scan runs.
            If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then 'Wenn Wahlvarianten und SPi
                For Each oAltProc In o.GetAlternativeProc(Nothing)
                    If IsItem(oAltProc.sOID) Then
                        Remove(oAltProc.sOID)
                        mCol.Add(oAltProc, oAltProc.sOID, , o.sOID)
                    End If
                Next oAltProc
            End If

            If o.dWeighttime < dWeighttime Then
                ' The moves above can shift o, so its index is looked up again.
                For j = 1 To mCol.Count
                    If mCol.Item(j) Is o Then Exit For
                Next j
                GetBeforePositionByWeightOLD = j
                Exit For
            End If
        Next i
	End Function
	
    '  returns the index of the process before which the CD_Process can be inserted w.r.t. weightime
    '  If the CD_Process should be inserted at the end of the list, -1 will be returned
    Function GetBeforePositionByWeight(ByVal dWeighttime As Double) As Integer
        Dim i As Integer
        Dim o As CD_Process

        ' Returns the index of the first entry whose weight time is strictly below dWeighttime.
        ' For example, weights 5, 3, 1 with dWeighttime 3 give 3, so a new process goes after
        ' entries of equal weight. In a list kept in descending weight order this preserves that
        ' order.
        GetBeforePositionByWeight = -1
        For i = 1 To mCol.Count
            o = mCol.Item(i)
            If o.dWeighttime < dWeighttime Then
                GetBeforePositionByWeight = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown key instead of raising an error; the integer overload does
    ''' the same for indexes outside 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sKey As String) As CD_Process
        Get
            If mCol.Contains(sKey) Then
                Item = mCol.Item(sKey)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As CD_Process
        Get
            If mCol.Count >= iIndex And iIndex > 0 Then
                Item = mCol.Item(iIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	
	''' <summary>
	''' The implicit return value starts at 0 on each call, so the scan always runs. It yields the
	''' largest dWorkHeight, or 0 for an empty collection.
	''' </summary>
	Friend ReadOnly Property dMaxProcHeight() As Double
		Get
            If dMaxProcHeight = 0 Then
                Dim oProcess As CD_Process
                For Each oProcess In mCol
                    If oProcess.dWorkHeight > dMaxProcHeight Then
                        dMaxProcHeight = oProcess.dWorkHeight
                    End If
                Next oProcess
            End If
		End Get
	End Property
	
	Function ContainsRealOID(ByRef sRealOID As String) As Boolean
		Dim o As CD_Process
		
		For Each o In mCol
			If sRealOID = o.sOIDReal Then
				ContainsRealOID = True
				Exit Function
			End If
		Next o
		
		ContainsRealOID = False
	End Function
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
	
	''' <summary>
	''' Returns Nothing when the key is absent; when the key exists, the error-guarded second lookup
	''' yields the same object.
	''' </summary>
	Function GetObjFromOID(sOID As String) As CD_Process
		Dim oProcess As CD_Process
		
		GetObjFromOID = Nothing
		
		If mCol.Contains(sOID) Then
			GetObjFromOID = mCol.Item(sOID)
		Else
			GetObjFromOID = Nothing
			Exit Function
		End If
		
		On Error Resume Next
		
		oProcess = mCol.Item(sOID)
		GetObjFromOID = oProcess
		If Err.Number <> 0 Then
			GetObjFromOID = Nothing
			Err.Clear()
		End If
		
		On Error GoTo 0
		
	End Function
	
	''' <summary>
	''' Linear scan that returns the first process whose sOIDReal matches, or Nothing if none does;
	''' sOIDReal is not a collection key.
	''' </summary>
	Friend Function GetObjFromRealOID(ByVal sOIDReal As String) As CD_Process
		Dim o As CD_Process
		
		GetObjFromRealOID = Nothing
		
		For Each o In mCol
			If o.sOIDReal = sOIDReal Then
				GetObjFromRealOID = o
				Exit For
			End If
		Next o
	End Function
	
	
	Sub Remove(ByRef vntIndexKey As Object)
		'used when removing element
		'from the collection
		'vntIndexKey contains either the Index
		'or Key, to the collection,
		'this is why it is declared as a Variant
		'Syntax: x.Remove(xyz)
		
		mCol.Remove(vntIndexKey)
	End Sub
	
	
	''' <summary>
	''' Whether advanced material planning is active decides which removal routine runs; every
	''' process gets the same all-False flags.
	''' </summary>
	Function UnbalanceAll() As Boolean
		Dim o As CD_Process
		
		For Each o In mCol
			If oFeature.IsAdvMatPlan Then
				Call o.BalanceRemoveProcessNew(False, False, False)
			Else
				Call o.BalanceRemoveProcess(False, False)
			End If
		Next o
	End Function
	
	''' <summary>
	''' Removes from the end so the indexes still to be removed stay valid during the loop.
	''' </summary>
	Sub RemoveAll()
		Dim i As Short
		For i = mCol.Count To 1 Step - 1
			mCol.Remove(i)
		Next i
	End Sub
	
	
	Private Sub Class_Initialize()
		'creates the collection when this class is created
		mCol = New Collection
	End Sub
	Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
	
	Private Sub Class_Terminate()
		'destroys collection when this class is terminated
		mCol = Nothing
	End Sub
	
	Sub Dump()
		Dim oProcess As CD_Process
		Dim iCount As Integer
		
		oCApp.Log("++++++++++++  DumpProcesses  +++++++++++++++", "PROC_DUMP")
		
		oCApp.Log("weight" & vbTab & "time" & vbTab & "number" & vbTab & "name", "PROC_DUMP")
		For Each oProcess In mCol
			iCount = iCount + 1
			' The leading X marks entries whose weight time and time differ when both are
			' formatted to two decimals.
			oCApp.Log(IIf(Not Format(oProcess.dWeighttime, "00.00") = Format(oProcess.dTime, "00.00"), "X ", "  ") + Format(oProcess.dWeighttime, "00.00") + vbTab + VB6.Format(oProcess.dTime, "00.00") + vbTab + oProcess.sNR + vbTab + oProcess.sName, "PROC_DUMP")
		Next oProcess
		oCApp.Log("--------------------------------------------", "PROC_DUMP")
		oCApp.Log(gFPrint("Count %1", iCount), "PROC_DUMP")
		oCApp.Log("++++++++++++++++++++++++++++++++++++++++++++", "PROC_DUMP")
	End Sub
	
	''' <summary>
	''' Any error from the lookup is cleared and reported as False.
	''' </summary>
	Function IsItem(sKey As String) As Boolean
		On Error Resume Next
		
		IsItem = mCol.Contains(sKey)
		If Err.Number <> 0 Then
			Err.Clear()
			IsItem = False
		End If
		
		On Error GoTo 0
	End Function
	
	''' <summary>
	''' Each process is torn down before the collection reference is dropped; after this the
	''' instance holds no collection.
	''' </summary>
	Function TearDown() As Boolean
		Dim oProcess As CD_Process
		
		TearDown = True
		
		For Each oProcess In mCol
			Call oProcess.TearDown()
		Next oProcess
		
		mCol = Nothing
	End Function
End Class
