Option Strict Off
Option Explicit On
Imports ERGOPLANDOIMPLLib
Friend Class CE5_AttributeColl
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	Public Function Add(ByVal sAttribute As String, ByVal eType As modS_HelperFunctions.enumDataType, ByVal vDefault As Object) As CE5_Attribute
        
        'create a new object
        Dim objNewMember As CE5_Attribute
        objNewMember = New CE5_Attribute
        Dim nRet As Boolean
		
		' An existing name returns the stored member unchanged, and the new type and default are
		' ignored. Keys of a Visual Basic Collection are case-insensitive, so names differing only
		' in case count as the same attribute.
		nRet = IsItem(sAttribute)
		If nRet Then
			Add = mCol.Item(sAttribute)
		Else
			If IsReference(eType) Then
				objNewMember.eType = eType
			Else
				objNewMember.eType = eType
			End If
			
			If IsReference(vDefault) Then
				objNewMember.vDefault = vDefault
			Else
				objNewMember.vDefault = vDefault
			End If
			objNewMember.sAttribute = sAttribute
				
			'add to collection
			mCol.Add(objNewMember, sAttribute)
			
			'return the object created
			Add = objNewMember
		End If
		'destroy the object
		objNewMember = Nothing
		
	End Function
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CE5_Attribute
		Get
			'used when referencing an element in the collection
			'vntIndexKey contains either the Index or Key to the collection,
			'this is why it is declared as a Variant
			'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			'used when retrieving the number of elements in the
			'collection. Syntax: Debug.Print x.Count
			Count = mCol.Count
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function
	
	Public Function IsItem(ByRef sKey As String) As Boolean
		IsItem = mCol.Contains(sKey)
	End Function
	
	Public Sub Remove(ByRef vntIndexKey As Object)
		'used when removing an element from the collection
		'vntIndexKey contains either the Index or Key, which is why
		'it is declared as a Variant
		'Syntax: x.Remove(xyz)
		mCol.Remove(vntIndexKey)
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
	
	Public Function gGetAttributes(ByRef oObject As DOProjectRoot) As Collection
        
        Dim sAttributes(1) As String
        Dim oData(1, 1) As Object
        Dim nStep As Short
		
        Dim oColl As Collection
		
		On Error GoTo ErrH
		
		'Dimension String Array
		ReDim sAttributes(Count - 1)
		ReDim oData(Count - 1, 2)
		
		For nStep = 0 To Count - 1
			' The collection is 1-based while the arrays are 0-based, so row nStep holds item
			' nStep + 1.
			sAttributes(nStep) = Item(nStep + 1).sAttribute
		Next nStep
		
		oColl = New Collection
		
		'Get Attributes and Build Collection
		oData = oObject.GetAttributes(sAttributes)
		
		For nStep = 0 To Count - 1
			
			' The entry is looked up by the name returned in column 0, so results are matched by
			' key rather than by their position in the request.
			If Item(oData(nStep, 0)).eType = modS_HelperFunctions.enumDataType.TYPE_OBJECT Then
				oData(nStep, 1) = modS_HelperFunctions.SetAttributeVal(oObject, oData(nStep, 1), oData(nStep, 0), Item(oData(nStep, 0)).vDefault, Item(oData(nStep, 0)).eType)
				
			Else
				oData(nStep, 1) = modS_HelperFunctions.SetAttributeVal(oObject, oData(nStep, 1), oData(nStep, 0), Item(oData(nStep, 0)).vDefault, Item(oData(nStep, 0)).eType)
			End If
			
			' Results are keyed by attribute name. A name that is already present raises an error,
			' which goes to the error handler.
			oColl.Add(oData(nStep, 1), oData(nStep, 0))
		Next nStep
		
		gGetAttributes = oColl
		
ErrExit: 
		Exit Function
ErrH: 
		
		Dim nErrNum As Integer
		Dim sAttribList As String
		
		nErrNum = Err.Number
		
		sAttribList = ""
		
		' It is not known here which attribute failed, so every requested name is logged.
		For nStep = 0 To Count - 1
			sAttribList = sAttribList & IIf(Len(sAttribList) > 0, ", ", "") & Item(nStep + 1).sAttribute
		Next nStep
		
		oCApp.Log(sAttribList, "gGetAttributes Error")
		
		Err.Raise(9999, "gGetAttributes",  , nErrNum)
		
	End Function
	
	Public Function gSetAttributes(ByRef oObject As DOProjectRoot) As Boolean
		'new err handling
        Try
            gSetAttributes_New(oObject)
            ' Failures are reported here and turned into a False result rather than passed on.
            ' Configuration problems go to their own report.
            gSetAttributes = True

        Catch e As ConfigurationProblemException
            gReportProblem(e)
            gSetAttributes = False
        Catch e As Exception
            gReportErrorEx(e, False, 16)
            gSetAttributes = False
        End Try

    End Function

    Public Sub gSetAttributes_New(ByRef oObject As DOProjectRoot)
        'the functions handles the non writable attributes in a more extensive way.
        'At first all attributes are filled with the values and then written.
        'afterwards the the error array is checked and if there are errors
        'an exception UnwritableAttributeException will be thrown with all
        'attributes that could not be written.
        'The exception UnwritableAttributeException is a class because there could be more
        'information added to it like the name and the value of the attribute 
        'that could not be written.
        Dim oData(Count - 1, 2) As Object
        Dim oError(Count - 1, 2) As Object
        Dim nStep As Integer
        Dim bError As Boolean
		
        Dim oAttributeException As CE_AttributesNotWrittenException
		
        Dim ex As Exception

		For nStep = 1 To Count
			
			' Row nStep - 1 holds item nStep, because the arrays are 0-based and the collection is
			' 1-based.
			oData(nStep - 1, 0) = Item(nStep).sAttribute
			
			Select Case Item(nStep).eType
				
				Case modS_HelperFunctions.enumDataType.TYPE_BOOL
					oData(nStep - 1, 1) = Item(nStep).vDefault
				Case modS_HelperFunctions.enumDataType.TYPE_NUMBER
					' Numeric defaults are always sent with "." as the decimal separator, whatever
					' the current culture. For example, under a culture using ",", the default
					' "2,5" is sent as "2.5".
					oData(nStep - 1, 1) = Replace(Item(nStep).vDefault, Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
				Case Else
					oData(nStep - 1, 1) = Item(nStep).vDefault
			End Select
			
		Next nStep
		
		Try
			
			oError = oObject.SetAttributes(oData)
			
			'check for error
			
			bError = False
			oAttributeException = New CE_AttributesNotWrittenException
			
			For nStep = 0 To Count - 1
				' Column 0 of the returned array holds the attribute name. Column 1 holds a
				' status, and any nonzero value marks an attribute that was not written.
				If oError(nStep, 1) <> 0 Then
					bError = True
					oAttributeException.AppendAttribute(oError(nStep, 0))
				End If
			Next nStep
			
			If bError Then
				Throw oAttributeException
			End If
			
		Catch eNotWritten As CE_AttributesNotWrittenException
			Throw
		Catch ex
            oAttributeException = New CE_AttributesNotWrittenException(ex)
            For nStep = 1 To Count
                oAttributeException.AppendAttribute(Item(nStep).sAttribute)
            Next nStep
            Throw oAttributeException
        End Try
		
    End Sub
	
	Public Sub RemoveAll()
		Dim i As Short
		Dim lCount As Short
		
		lCount = CShort(mCol.Count)
		
		' Removing from the end keeps the remaining indexes valid while the loop runs.
		For i = lCount To 1 Step -1
			mCol.Remove(CInt(i))
		Next i
		
	End Sub
End Class
