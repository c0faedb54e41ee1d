Option Strict Off
Option Explicit On
''' <summary>
''' Record for one data change: target object, action kind, an optional hint and two optional
''' untyped objects. SetData converts oObj to _CDDataObject late-bound, so an object that does not
''' implement it raises an InvalidCastException.
''' </summary>
Friend Class CD_Action
	Public oObject As _CDDataObject 'mandatory
	Public eAction As enumAction 'mandatory
	
	'kein dimension. für variable art konvertierung.
	Public oObject2 As Object 'not always needed
	Public oObject3 As Object 'not always needed
	
	Public lHint As Integer 'not always needed

    ''========================================
    ''Set Data of CD_Action: NAMING IS CRAP !!
    Public Function SetData(ByRef oObj As Object, Optional ByRef eAct As enumAction = enumAction.A_INFO, _
                             Optional ByRef oObj2 As Object = Nothing, Optional ByRef oObj3 As Object = Nothing, _
                             Optional ByRef lHin As Integer = -1) As CD_Action


        ''oObject is allways needed
        oObject = oObj
		eAction = eAct
        ''This must be, because otherwise this object is regarded as a copy.
        oObject2 = oObj2
        oObject3 = oObj3
        ' -1 is the default when no hint is given.
        lHint = lHin

        ' Returns Me so a new action can be set up and passed on in one expression.
        SetData = Me

	End Function
	
    ''' <summary>
    ''' Tears down the target object itself, not just the reference. Only call this when the action
    ''' owns that object. oObject2 and oObject3 are left untouched.
    ''' </summary>
    Public Function TearDown() As Boolean

        Dim bSucc As Boolean = True


        If IsSomething(oObject) Then
            oObject.TearDown()
            oObject = Nothing
        End If

        TearDown = bSucc
	
	End Function
End Class
