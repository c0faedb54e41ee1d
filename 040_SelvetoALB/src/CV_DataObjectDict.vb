' Keeps data objects paired with a hint, each keyed by the object's sOID joined to the hint's
' integer value, so one object can be held once per hint. Enumeration walks a cached list sorted
' by level and hint. Every change to the dictionary discards that cache so the next enumeration
' rebuilds it.
Option Explicit On
Imports System
Imports System.Collections.Generic
Friend Class CV_DataObjectDict
    Implements System.Collections.Generic.IEnumerable(Of C_Element)

	Private mDictionary As New System.Collections.Generic.Dictionary(Of String, C_Element)
	Private mValues As System.Collections.Generic.List(Of C_Element) = Nothing

	Private mValueComparer As New ElementComparer

	Public Class C_Element
		Private sKey As String
		Private oDataObject As _CDDataObject
		Private eHint As modMain.enumHint
		Public Sub New(ByRef oDataObject As _CDDataObject, ByRef eHint As modMain.enumHint)
			sKey = CV_DataObjectDict.buildKey(oDataObject.sOID, eHint)
			Me.oDataObject = oDataObject
			Me.eHint = eHint
		End Sub
		Public ReadOnly Property Key() As String
			Get
				Return sKey
			End Get
		End Property
		Public ReadOnly Property DataObject() As _CDDataObject
			Get
				Return oDataObject
			End Get
		End Property
		Public ReadOnly Property Hint() As modMain.enumHint
			Get
				Return eHint
			End Get
		End Property
	End Class

    Private Class ElementComparer
        Implements IComparer(Of C_Element)

        Public Function Compare(ByVal x As CV_DataObjectDict.C_Element, ByVal y As CV_DataObjectDict.C_Element) As Integer Implements System.Collections.Generic.IComparer(Of CV_DataObjectDict.C_Element).Compare
            ' Subtracting x's value from y's gives descending order: rLevel 2 with hint value 1
            ' scores 21 and comes before rLevel 1 with hint value 3, which scores 13.
            Return SortValue(y) - SortValue(x)
        End Function

        Private Function SortValue(ByVal element As C_Element) As Integer
            Return CInt(element.DataObject.rLevel * 10 + CInt(element.Hint))
        End Function
    End Class

    Public ReadOnly Property Count() As Integer
		Get
			Return mDictionary.Count
		End Get
	End Property

	Public Sub Add(ByVal oDataObject As _CDDataObject, ByVal eHint As modMain.enumHint)
		Add(New C_Element(oDataObject, eHint))
	End Sub

	Public Sub Add(ByRef oElement As C_Element)
		' A key that is already present is ignored, so the first element added for an object and
		' hint is kept rather than replaced.
		If Not mDictionary.ContainsKey(oElement.Key) Then
			mDictionary.Add(oElement.Key, oElement)
			mValues = Nothing
		End If
	End Sub

    Public Sub Remove(ByRef sKey As String)
        mDictionary.Remove(sKey)
		mValues = Nothing
	End Sub

	Public Sub RemoveObject(ByRef oDataObject As _CDDataObject)
		' Tries the key for each defined hint, since the object may be stored under any of them;
		' keys that are absent make Dictionary.Remove return False without an error.
		For Each iHint As Integer In System.Enum.GetValues(GetType(modMain.enumHint))
			Remove(buildKey(oDataObject.sOID, iHint))
		Next
		mValues = Nothing
	End Sub

	Public Sub RemoveAll()
		mDictionary.Clear()
		mValues = Nothing
	End Sub

	Public Function Clone() As CV_DataObjectDict
		Clone = New CV_DataObjectDict
		' The clone's cached list starts as Nothing, so it is sorted on first enumeration; both
		' dictionaries share the same element instances.
		Clone.mDictionary = New System.Collections.Generic.Dictionary(Of String, C_Element)(mDictionary)
    End Function

    Public Function GetGenericEnumerator() As IEnumerator(Of C_Element) Implements System.Collections.Generic.IEnumerable(Of C_Element).GetEnumerator

        ' The sort runs only after a change has cleared the cache.
        If mValues Is Nothing Then
            mValues = New System.Collections.Generic.List(Of C_Element)(mDictionary.Values)
            mValues.Sort(mValueComparer)
        End If

        Return mValues.GetEnumerator
    End Function

    Public Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetGenericEnumerator()
    End Function

    Private Shared Function buildKey(ByVal sOID As String, ByVal iHint As Integer) As String
        ' For example, sOID "A7" with hint value 2 gives the key "A7_2".
        Return sOID & "_" & CStr(iHint)
    End Function
End Class
