' Keeps bounded undo and redo histories of data snapshots, each paired with the action it belongs
' to. Both stacks are Collections with the newest unit at index 1, so pushes insert at the front
' and eviction drops the entry at index iMaxSize. PushAction records a snapshot and empties the
' redo history. Undo and Redo each pop a unit, push a snapshot of the current global data onto the
' opposite stack, then let the popped unit restore its data and refresh the views. Evicted or
' cleared units are torn down, which releases their data.
Option Strict Off
Option Explicit On

Friend Class C_ActStack

    Private colUndoStack As Collection
    Private colRedoStack As Collection

    ''' <summary>
    ''' Capacity of each stack, set to 10 in Class_Initialize; a push at this count evicts the
    ''' oldest entry first.
    ''' </summary>
    Public iMaxSize As Short

    Friend Function IsUndoEmpty() As Boolean
        If colUndoStack.Count = 0 Then
            IsUndoEmpty = True
        End If
    End Function

    Friend Sub ClearUndoStack()
        ' Index 1 is always the current top, so the loop drains from the front; each unit is torn
        ' down before removal so its data is released.
        While colUndoStack.Count <> 0
            colUndoStack.Item(1).TearDown()
            colUndoStack.Remove(1)
        End While
    End Sub

    Friend Function PopUndo() As C_ActStackUnit
        If Not IsUndoEmpty() Then
            PopUndo = colUndoStack.Item(1)
            colUndoStack.Remove(1)
        Else
            PopUndo = Nothing
        End If
    End Function

    Friend Sub PushUndo(ByRef oUnit As C_ActStackUnit, ByRef bClearRedo As Boolean)
        ' With iMaxSize 10 and ten entries, the unit at index 10, the oldest, is torn down and
        ' removed so the new one fits.
        If colUndoStack.Count = iMaxSize Then
            colUndoStack.Item(iMaxSize).TearDown()
            colUndoStack.Remove(iMaxSize)
        End If

        ' Collection.Add with a before index needs an existing item there, so an empty stack takes
        ' a plain Add.
        If colUndoStack.Count = 0 Then
            colUndoStack.Add(oUnit)
        Else
            colUndoStack.Add(oUnit, , 1)
        End If

        ' A False flag empties the redo history, as PushAction does for a fresh action; Redo
        ' passes True so the remaining redo entries survive.
        If Not bClearRedo Then
            ClearRedoStack()
        End If
    End Sub

    ''' <summary>
    ''' Only the top undo entry is checked, by looking up the shelf's sOID in that entry's shelf
    ''' collection.
    ''' </summary>
    Friend Function ChechInUndoData(ByRef oShlf As CD_Shelf) As Boolean
        ChechInUndoData = False
        If Not IsUndoEmpty() Then
            If modS_HelperFunctions.IsSomething(colUndoStack.Item(1)) Then
                If colUndoStack.Item(1).oData.collShelves.IsItem(oShlf.sOID) Then ChechInUndoData = True
            End If
        End If
    End Function

    Friend Function ChechInRedoData(ByRef oShlf As CD_Shelf) As Boolean
        ChechInRedoData = False
        If Not IsRedoEmpty() Then
            If modS_HelperFunctions.IsSomething(colRedoStack.Item(1)) Then
                If colRedoStack.Item(1).oData.collShelves.IsItem(oShlf.sOID) Then ChechInRedoData = True
            End If
        End If
    End Function

    Private Sub Class_Initialize()
        iMaxSize = 10
        colUndoStack = New Collection
        colRedoStack = New Collection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Friend Function IsRedoEmpty() As Boolean
        If colRedoStack.Count = 0 Then
            IsRedoEmpty = True
        End If
    End Function

    Friend Sub ClearRedoStack()
        While colRedoStack.Count <> 0
            colRedoStack.Item(1).TearDown()
            colRedoStack.Remove(1)
        End While
    End Sub

    Friend Function PopRedo() As C_ActStackUnit
        If Not IsRedoEmpty() Then
            PopRedo = colRedoStack.Item(1)
            colRedoStack.Remove(1)
        Else
            PopRedo = Nothing
        End If
    End Function

    Friend Sub PushRedo(ByRef oUnit As C_ActStackUnit)
        If colRedoStack.Count = iMaxSize Then
            colRedoStack.Item(iMaxSize).TearDown()
            colRedoStack.Remove(iMaxSize)
        End If

        If colRedoStack.Count = 0 Then
            colRedoStack.Add(oUnit)
        Else
            colRedoStack.Add(oUnit, , 1)
        End If
    End Sub

    Friend Sub PushAction(ByRef oAction As CD_Action, ByRef ocDataClone As CD_Data)
        Dim oUnit As New C_ActStackUnit
        oUnit.Create(ocDataClone, oAction)
        PushUndo(oUnit, False)
    End Sub

    Friend Sub Undo()
        Dim oUnit As C_ActStackUnit
        Dim oTempUnit As C_ActStackUnit

        oCApp.SetHourglass(True)

        oUnit = PopUndo
        If IsSomething(oUnit) Then
            oTempUnit = New C_ActStackUnit
            ' The current data is captured before UpdateView below replaces oCDAta with the popped
            ' snapshot, so Redo can return to this state.
            oTempUnit.Create(oCDAta, oUnit.oAction)
            PushRedo(oTempUnit)
            oUnit.UpdateView()
        End If

        oCApp.SetHourglass(False)
    End Sub

    Friend Sub Redo()
        Dim oUnit As C_ActStackUnit
        Dim oTempUnit As C_ActStackUnit

        oUnit = PopRedo()
        oCApp.SetHourglass(True)

        If IsSomething(oUnit) Then
            oTempUnit = New C_ActStackUnit
            oTempUnit.Create(oCDAta, oUnit.oAction)
            PushUndo(oTempUnit, True)
            oUnit.UpdateView()
        End If

        oCApp.SetHourglass(False)
    End Sub

    Public Function GetActionStackText() As String
        Dim sTemp As String
        Dim oUnit As C_ActStackUnit

        Dim objBuilder As New System.Text.StringBuilder

        sTemp = "Contents of Undo-Stack:"
        objBuilder.AppendLine(sTemp)
        ' Entries are listed newest first, because index 1 is the top of each stack.
        For Each oUnit In colUndoStack
            objBuilder.AppendLine(oUnit.sText)
        Next oUnit

        objBuilder.AppendLine()

        sTemp = "Contents of Redo-Stack:"
        objBuilder.AppendLine(sTemp)
        For Each oUnit In colRedoStack
            objBuilder.AppendLine(oUnit.sText)
        Next oUnit

        Return objBuilder.ToString

    End Function

End Class
