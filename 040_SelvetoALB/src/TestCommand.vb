' Drop command that accepts any data and context, then shows a message box listing the drag's data
' formats and the context's runtime type.
Imports System.Windows.Forms

Public Class TestCommand
    Implements ICommand


    Public Function CanExecute(ByVal parameter As System.Windows.Forms.IDataObject, ByVal context As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public ReadOnly Property Effect() As System.Windows.Forms.DragDropEffects Implements ICommand.Effect
        Get
            ' All makes the extender's check (AllowedEffect And Effect) = AllowedEffect pass for
            ' whatever effect the drag allows.
            Return DragDropEffects.All
        End Get
    End Property

    Public Sub Execute(ByVal parameter As System.Windows.Forms.IDataObject, ByVal context As Object) Implements ICommand.Execute

        Dim msg As String = String.Empty


        msg = "Parameter formate im DragEvent: " & Environment.NewLine
        ' False leaves out formats reachable only through conversion, so only natively stored
        ' formats are listed.
        For Each format As String In parameter.GetFormats(False)
            msg &= format & ", "
        Next
        msg &= Environment.NewLine & Environment.NewLine & "Context : " & Environment.NewLine
        If context Is Nothing Then
            msg &= "Keine Kontextdaten vorhanden"
        Else
            msg &= context.GetType.ToString
        End If

        MessageBox.Show(msg, "Drag and drop test cmd", MessageBoxButtons.OK)

    End Sub

End Class
