''' <summary>
''' Dialog that lets the user enter a new name for a working unit. It accepts the name only if it
''' differs from the text shown at load, is not empty, and matches no name in the list given at
''' construction. The caller reads DialogResult to learn the outcome. A companion comparer sorts
''' ListView items by the WorkingUnit stored in each item's Tag.
''' </summary>
Public Class DlgWorkingUnit

    Private m_WorkingUnits As List(Of WorkingUnitAssignment.WorkingUnit) = Nothing
    Private m_OldName As String = ""

    Public Sub New(ByRef workingUnits As List(Of WorkingUnitAssignment.WorkingUnit))
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_WorkingUnits = workingUnits
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Unchanged or empty text closes with Cancel rather than OK, so the caller sees OK only
        ' for a real, unique new name. A name clash keeps the dialog open and selects the text for
        ' correction.
        If m_OldName = TextBoxName.Text Or String.IsNullOrEmpty(TextBoxName.Text) Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf IsNameUnique() Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(TT("The name is not unique. Please correct."), TT("Name not unique"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TextBoxName.SelectAll()
            TextBoxName.Select()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgWorkingUnit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TW(Me, Nothing)
        ' The text present when the form loads is the baseline that the OK handler compares
        ' against.
        m_OldName = TextBoxName.Text
        TextBoxName.SelectAll()
        TextBoxName.Select()

    End Sub

    Private Function IsNameUnique() As Boolean
        For Each wu As WorkingUnitAssignment.WorkingUnit In m_WorkingUnits
            ' Exact, case-sensitive match against every unit's name, so the same name in different
            ' case counts as unique.
            If wu.Name.Equals(TextBoxName.Text) Then
                Return False
            End If
        Next
        Return True

    End Function

End Class

Public Class ListViewWorkingUnitComparer : Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)

        ' Each item's Tag must hold a WorkingUnit, as GetListViewItem sets it; the order then
        ' follows WorkingUnit.CompareTo.
        Dim wuX As WorkingUnitAssignment.WorkingUnit = CType(itemX.Tag, WorkingUnitAssignment.WorkingUnit)
        Dim wuY As WorkingUnitAssignment.WorkingUnit = CType(itemY.Tag, WorkingUnitAssignment.WorkingUnit)

        Return wuX.CompareTo(wuY)
    End Function

End Class
