Option Strict Off
Option Explicit On

''' <summary>
''' Pairs one data snapshot with the action that led to it and a readable description.
''' </summary>
Friend Class C_ActStackUnit

    Private mvaroCData As CD_Data
    Private mvaroAction As CD_Action
    'local variable(s) to hold property value(s)
    Private mvarsText As String 'local copy

    Friend ReadOnly Property sText() As String
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.sText
            sText = mvarsText
        End Get
    End Property

    Friend ReadOnly Property oAction() As CD_Action
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.oAction
            oAction = mvaroAction
        End Get
    End Property

    Friend ReadOnly Property oData() As CD_Data
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.oData
            oData = mvaroCData
        End Get
    End Property

    Friend Sub Create(ByRef ocDataClone As CD_Data, ByRef oAction As CD_Action)
        'sichern der uebergebenen Daten
        mvaroCData = ocDataClone
        mvaroAction = oAction

        Dim oProcess As CD_Process
        Dim oSourceProcess As CD_Process
        Dim oWorkplace As CD_Workplace

        ' Only these two actions get a text; any other action leaves sText unset.
        Select Case mvaroAction.eAction
            Case enumAction.A_AUTOREBALANCE
                mvarsText = "Recalculate again"
            Case enumAction.A_PROCESSMOVE
                ' The third object is either the process the moved one now precedes or, otherwise,
                ' the target workplace.
                If TypeOf oAction.oObject3 Is CD_Process Then
                    oProcess = oAction.oObject2
                    oSourceProcess = oAction.oObject3
                    mvarsText = modS_HelperFunctions.gFPrint("Process '%1' was moved before process '%2'.", oProcess.sNR, oSourceProcess.sNR)
                Else
                    oProcess = oAction.oObject2
                    oWorkplace = oAction.oObject3
                    mvarsText = modS_HelperFunctions.gFPrint("Process '%1' was moved to the last place of workplace '%2'.", oProcess.sNR, oWorkplace.sName)
                End If
        End Select

    End Sub

    Friend Sub UpdateView()
        oCViewController.Submit(mvaroCData, enumHint.H_UPDATE)
        ' The snapshot becomes the current data before the views are refreshed.
        oCDAta = mvaroCData
        oCViewController.UpdateViews()
    End Sub

    Public Function TearDown() As Boolean

        TearDown = True
        If IsSomething(mvaroCData) Then
            mvaroCData.TearDown()
            mvaroCData = Nothing
        End If
        ' The action is only released, not torn down, because Undo and Redo share it between
        ' units.
        If IsSomething(mvaroAction) Then
            mvaroAction = Nothing
        End If
    End Function
End Class
