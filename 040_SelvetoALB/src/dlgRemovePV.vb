' Lets the user choose product variants of the current balancing and remove them. Load fills the
' list in collection order with name, weight as percent, default cycle time and main/active
' markers, so list index i matches collection item i+1. Remove gathers the confirmed variants
' first and deletes them afterwards, then resorts the rest by weight and submits an update. The
' form hides rather than closes and leaves "OK" or "CANCEL" in Tag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dlgRemovePV
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Tag = "CANCEL"
		Me.Hide()
	End Sub
	
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        Dim lPVIndex As Integer
        Dim PV As CD_ProductVariant
        Dim dWeight As Double

        Dim sVariantName As String = ""
        Dim lVariants As New List(Of CD_ProductVariant)

        ' Blocks removing every variant: with 3 variants and 3 selected, 3 <= 3 refuses.
        If oCDAta.colProductVariant.Count <= lisPV.SelectedIndices.Count Then
            MsgBox(TT("The balancing must contain at least 1 product variant.") & vbNewLine & TT("You cannot remove all variants!"), MsgBoxStyle.Critical, TT("Remove product variant"))
            Exit Sub
        End If

        'Get all variants selected by the user
        For Each lPVIndex In lisPV.SelectedIndices

            sVariantName = ""
            ' The collection is 1-based while list indices start at 0, so index 0 maps to item 1.
            PV = oCDAta.colProductVariant.Item((lPVIndex + 1))

            If PV.bMainVariant = True Then
                sVariantName = sVariantName + " |" + TT("PV_M")
            End If
            If PV.bActive = True Then
                sVariantName = sVariantName + " |" + TT("PV_A")
            End If

            ' Weight is stored as a fraction, so 0.25 shows as 25.
            dWeight = PV.dWeight * 100

            Dim sProdVar As String = PV.sName & "   (" & dWeight & " %)   (" & PV.dDefaultCylceTime & " min)" & sVariantName
            ' Each variant is confirmed separately; answering No keeps just that one.
            If MsgBoxResult.Yes = MsgBox(gFPrint(TT("Do you really want to remove the product variant %1?"), sProdVar), MsgBoxStyle.YesNo + MsgBoxStyle.Question, TT("Remove product variant")) Then
                lVariants.Add(PV)
            End If

        Next lPVIndex

        'Delete the selected variants
        For Each PV In lVariants
            ' Deletion waits until all selections are read, so list indices still match collection
            ' positions during the first loop.
            oCDAta.RemovePV(PV)
        Next

        'Resort the productvariants by weight
        oCDAta.colProductVariant.ReSortProductVarByWeight()

        'Update the view (actually only for the calculator)
        oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

        Me.Hide()
        Me.Tag = "OK"
    End Sub

    Private Sub dlgRemovePV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim PV As CD_ProductVariant
        Dim dWeight As Double

        Dim sVariantName As String = ""

        oCApp.gCenterForm(Me)

        ' set langugage...
        TW(Me, Me.ToolTip1)

        'list all exisiting product variants
        For Each PV In oCDAta.colProductVariant
            sVariantName = ""
            If PV.bMainVariant = True Then
                sVariantName = sVariantName + " |" + TT("M_PV")
            End If
            If PV.bActive = True Then
                sVariantName = sVariantName + " |" + TT("A_PV")
            End If

            dWeight = PV.dWeight * 100

            lisPV.Items.Add(PV.sName & "   (" & dWeight & " %)   (" & PV.dDefaultCylceTime & " min)" & sVariantName)
        Next

        ' Requires at least one variant in the collection, or selecting index 0 fails.
        lisPV.SelectedIndex = 0
    End Sub

    Private Sub lisPV_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lisPV.DoubleClick
        ' A double-click runs the same checks and confirmations as the Remove button.
        cmdRemove_Click(cmdRemove, New System.EventArgs())
    End Sub

    Private Sub lisPV_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lisPV.MouseClick
    End Sub


End Class
