' Shows a list of candidate parent objects and lets the user pick one. InitDialog fills the list
' with each object's name and keeps its OID at the same position in a parallel collection. OK
' loads the chosen object by that OID and hides the dialog with Tag "OK"; Cancel hides it with Tag
' "CANCEL". Callers read the object through GetParentObject.
Option Strict Off
Option Explicit On
Friend Class dlgSelectParentOfLine
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-based OIDs, where entry i belongs to list item i - 1, so the list and this collection
    ''' must be filled and cleared together.
    ''' </summary>
    Private m_collIDList As New Collection

    Private m_bdoParentObject As ERGOPLANDOIMPLLib.DOProjectRoot

	Public Function GetParentObject() As ERGOPLANDOIMPLLib.DOProjectRoot
		' Only meaningful when Tag is "OK"; otherwise it may be Nothing.
		GetParentObject = m_bdoParentObject
	End Function

	Public Sub InitDialog(ByRef enumObjectList As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject)

		Dim oObject As ERGOPLANDOIMPLLib.DOProjectRoot 

		Dim i As Integer
		Dim strName As String
		Dim strOID As String
		
		' Reset parent object
		m_bdoParentObject = Nothing
		
        ' Removed from the end because each Remove shifts later entries down: with 3 entries, a
        ' forward loop would ask for index 3 when only 1 remains.
        For i = m_collIDList.Count To 1 Step -1
            m_collIDList.Remove(i)
        Next i
        lvParentObjects.Items.Clear()
		
		oObject = enumObjectList.GetSingleNext
        ' Reading stops at the first object the helper rejects, so an empty enumeration leaves the
        ' list empty.
        Do While modS_HelperFunctions.IsSomethingBDO(oObject)
            strName = oObject.GetAttribute("name")
            strOID = oObject.GetAttribute("OID")
            lvParentObjects.Items.Add(strName)
            m_collIDList.Add(strOID)
            oObject = enumObjectList.GetSingleNext
        Loop
    End Sub

	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		Dim bSelection As Boolean
		Dim i As Integer
		Dim lObjectID As Integer
		Dim strOID As String
		
		modMain.oCApp.SetHourglass(True)
		' Is something loaded?
		For i = 1 To lvParentObjects.Items.Count
			' List positions are zero-based, so i - 1 matches collection entry i, and Exit For
			' keeps i on the first selected item.
			If lvParentObjects.GetSelected(i - 1) Then
				bSelection = True
				Exit For
			End If
		Next 
		If bSelection Then
			strOID = m_collIDList.Item(i)
            m_bdoParentObject = modMain.oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(strOID)


            ' On a failed load the dialog stays open, so the user can retry or cancel.
            If modS_HelperFunctions.IsSomethingBDO(m_bdoParentObject) Then
                Me.Tag = "OK"
                Me.Hide()
            Else
                MsgBox(modS_Language.TT("The select parent object could not be loaded!") & vbNewLine & modS_Language.TT("Please try again."))
            End If
        Else
            MsgBox(modS_Language.TT("There is no product variant selected for adding.") & vbNewLine & modS_Language.TT("Please choose a product variant."), MsgBoxStyle.Exclamation, modS_Language.TT("Load product variant"))
        End If
        modMain.oCApp.SetHourglass(False)
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Tag = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub dlgSelectParentOfLine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        modS_Language.TW(Me, ToolTip1)
    End Sub

    Public Sub SetText(ByRef oPV As CD_ProductVariant)
        Me.Text = modS_Language.TT("Select parent component of work plan")
        ' %1 is filled with the product variant's name.
        Me.Label1.Text = modS_HelperFunctions.gFPrint(modS_Language.TT("The line %1 has more than one parent component. Please select the parent component of the copied line."), oPV.sName)
    End Sub
End Class
