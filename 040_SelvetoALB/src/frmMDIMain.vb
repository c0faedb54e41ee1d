' Handles the main MDI window's toolbar and combo box events and routes each one to the shared
' data object oCDAta, the view objects and the global helper routines. Choosing an entry in the
' model combo switches the balancing view between showing all product variants and showing one
' active variant, then sends an action to oCViewController so the other views update too. The zoom
' combos turn a preset index into calls on whichever balancing, walkway, bar graph or resource bar
' graph view is active, picked by the active child form's Name. The walkway zoom presets take
' their extents from the last station of the line.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmMDIMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Handles SelectionChangeCommitted, so it runs only when the user commits a choice, not when
    ''' code sets the index. Index 0 means all models; every other item is a product variant OID.
    ''' </summary>
    Private Sub cmbModel_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbModel.SelectionChangeCommitted
        Dim bActiveModelWasSelected As Boolean = False


        ' And binds tighter than Or here. The handler exits either when show-all mode is already
        ' on and index 0 is picked, or when the picked OID equals sPVModelModeOID in any mode.
        If oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE And cmbModel.SelectedIndex = 0 Or oCDAta.sPVModelModeOID = cmbModel.Items(cmbModel.SelectedIndex) Then
            Exit Sub
        End If

        ' Selecting the variant that is already active while single-variant mode is on changes
        ' nothing, so the handler stops here.
        If oCDAta.GetActiveModel IsNot Nothing Then
            If oCDAta.GetActiveModel.sOID = cmbModel.Items(cmbModel.SelectedIndex()) And oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWACTIVEMODE Then
                Exit Sub
            End If
        End If
        If cmbModel.SelectedIndex = 0 Then
            oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE
        Else
            oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWACTIVEMODE
            ' Sets bActive to True only on variants whose OID matches the selection and clears it
            ' on all the others.
            Dim oPV As CD_ProductVariant
            For Each oPV In oCDAta.colProductVariant
                If oPV.sOID = cmbModel.Items(cmbModel.SelectedIndex()) Then
                    oPV.bActive = True
                Else
                    oPV.bActive = False
                End If
            Next
        End If
        'jetzt auch andere Views updaten

        'jetzt umstellen:
        oCV_Balancing.SWitchMultiViewmode()

        ' The mode is switched before this action is sent, so the views that oCViewController
        ' notifies see the new eViewModeMult and bActive flags.
        Dim oAction As CD_Action = New CD_Action
        oAction.SetData(oCDAta, enumAction.A_CHANGEMULTMODEVIEW, Nothing, Nothing, -1)
        oCViewController.Modify(oAction)


    End Sub

    ''' <summary>
    ''' Owner-draw handler. Items that are keys in colProductVariant are drawn as name and weight
    ''' percentage: dWeight 0.25 gives "Name (25 %)". Any other item is drawn as the translated "All
    ''' models".
    ''' </summary>
    Private Sub cmbmodel_drawitem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbModel.DrawItem
        ' The index is negative when there is no item to draw.
        If e.Index < 0 Then Exit Sub

        Dim oPV As New CD_ProductVariant
        Dim ownBrush As New System.Drawing.SolidBrush(e.ForeColor)
        If oCDAta.colProductVariant.IsItem(CStr(cmbModel.Items(e.Index))) Then
            ' IsItem was checked first, so this loop stops with oPV on the matching variant.
            For Each oPV In oCDAta.colProductVariant
                If oPV.sOID = cmbModel.Items(e.Index) Then
                    Exit For
                End If
            Next
            e.DrawBackground()
            e.Graphics.DrawString(oPV.sName & " (" & CStr(100 * oPV.dWeight) & " %)", cmbModel.Font, ownBrush, e.Bounds.X, e.Bounds.Y)
        Else
            e.DrawBackground()
            e.Graphics.DrawString(TT("All models"), cmbModel.Font, ownBrush, e.Bounds.X, e.Bounds.Y)
        End If
        ownBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Maps zoom preset index 0 to 5 to a view-specific zoom. Only balancing and walkway children
    ''' react to the presets, but index 1 opens the zoom dialog for any active child.
    ''' </summary>
    Private Sub cmbzoom_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbzoom.SelectedIndexChanged
        If ActiveMdiChild Is Nothing Then Exit Sub
        Dim dFactor As Double
        Dim iPivotLength As Integer
        Dim iScrollPosX, iScrollPosY As Integer

        ' The last station is the reference for every extent below, so at least one station must
        ' exist.
        If oCDAta.oLine.collStations.Count = 0 Then Exit Sub

        Dim station As CD_Station
        ' The collection is 1-based, so Item(Count) is the last station.
        station = oCDAta.oLine.collStations.Item(oCDAta.oLine.collStations.Count)
        Select Case cmbzoom.SelectedIndex
            Case 0 'Standard
                If ActiveMdiChild.Name = "frmBalancing2D" Then
                    oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_STANDARD)
                ElseIf ActiveMdiChild.Name = "frmWalkway2D" Then
                    oCV_Walkway2D.SetScrollZoom(-10000, -10000, 1, 0)
                End If
            Case 1 'zoom
                Dim dialog As New dlgZoom()
                dialog.Text = TT("Representation size of Balancing")
                ' The dialog gets a reference back to this form through frmmainView and is closed
                ' once the modal call returns.
                dialog.frmmainView = Me

                gShowDialog(dialog)

                dialog.Close()
            Case 2 ' from Workplace 1 to last WP

                If ActiveMdiChild.Name = "frmBalancing2D" Then
                    oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_WITH_MATERIAL_AREA)

                ElseIf ActiveMdiChild.Name = "frmWalkway2D" Then
                    ' Fits the line's length from the first workplace to the end of the last
                    ' station, plus fixed margins totalling 570. For example, Y 2000 and Width
                    ' 1430 give 4000; a view height of 1265 then gives factor (1265-265)/4000 =
                    ' 0.25.
                    iPivotLength = station.pGeometry.Y + station.pGeometry.Width + 10 + 500 + 60

                    dFactor = (oCV_Walkway2D.GetHeight - 265) / iPivotLength
                    oCV_Walkway2D.SetScrollZoom(-10000, 0, dFactor, 1)
                End If

            Case 3 'from WP1 to the end of padding/buffer (no arrows)

                If ActiveMdiChild.Name = "frmBalancing2D" Then
                    oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_WITHOUT_MATERIAL_AREA)

                ElseIf ActiveMdiChild.Name = "frmWalkway2D" Then
                    If oFeature.IsAdvMatPlan() Then
                        iScrollPosY = station.pGeometry.Y
                    Else
                        ' Without advanced material planning, scrolling starts at the first
                        ' workplace's offset inside the last station instead of at the station
                        ' itself.
                        iScrollPosY = station.pGeometry.Y + station.collWorkPlace.Item(1).pGeometry.Y
                    End If
                    ' The pivot is the gap between the far edge of the left container area and the
                    ' start of the right container area.
                    iPivotLength = station.oContainerArea(enumSide.S_RIGHT).pGeometry.Y - (station.oContainerArea(enumSide.S_LEFT).pGeometry.Y + station.oContainerArea(enumSide.S_LEFT).pGeometry.Width)


                    ' A zero gap would make the factor below divide by zero, so 1000 is used
                    ' instead.
                    If iPivotLength = 0 Then
                        iPivotLength = 1000
                        gDebugStop("")
                    End If


                    dFactor = (oCV_Walkway2D.GetHeight - 265) / iPivotLength
                    oCV_Walkway2D.SetScrollZoom(-10000, iScrollPosY, dFactor, 2)
                End If
            Case 4 'WholeWidth
                If ActiveMdiChild.Name = "frmBalancing2D" Then
                    oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_WHOLE_WIDTH)
                ElseIf ActiveMdiChild.Name = "frmWalkway2D" Then
                    ' Fits the whole width: the last station's X plus its Length plus a margin of
                    ' 60, scaled against the view width. Presets 4 and 5 compute this identically
                    ' for the walkway.
                    iPivotLength = station.pGeometry.X + station.pGeometry.Length + 60
                    dFactor = (oCV_Walkway2D.GetWidth - 265) / iPivotLength
                    oCV_Walkway2D.SetScrollZoom(0, 0, dFactor, 4)
                End If
            Case 5 'all
                If ActiveMdiChild.Name = "frmBalancing2D" Then
                    oCV_Balancing.AdjustViewForZoom(enumBalancing2DZoomModes.ZM_ALL)
                ElseIf ActiveMdiChild.Name = "frmWalkway2D" Then
                    iPivotLength = station.pGeometry.X + station.pGeometry.Length + 60

                    dFactor = (oCV_Walkway2D.GetWidth - 265) / iPivotLength
                    oCV_Walkway2D.SetScrollZoom(0, 0, dFactor, 4)
                End If
        End Select
    End Sub

    Private Sub cmbzoomBarChart_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbzoomBarChart.SelectedIndexChanged
        Try
            If oCDAta.oLine.collStations.Count = 0 Then Exit Sub
            If Not ActiveMdiChild Is Nothing AndAlso ActiveMdiChild.Name = "frmBarGraph" Then
                ' Writing the same index back does not raise SelectedIndexChanged again, because
                ' ComboBox raises the event only when the value changes.
                Dim i As Int16 = cmbzoomBarChart.SelectedIndex
                oCV_BarGraph.SetScrollZoom(i)
                cmbzoomBarChart.SelectedIndex = i

            Else
                Exit Sub
            End If


        Catch ex As Exception
            ' Exceptions are reported through gReportErrorEx rather than passed on to the caller.
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    Private Sub cmbzoomResourceBarChart_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbzoomResourceBarChart.SelectedIndexChanged
        Try
            If oCDAta.oLine.collStations.Count = 0 Then Exit Sub


            ' Acts only while the resource bar graph is the active child; otherwise the selection
            ' is ignored.
            If Not ActiveMdiChild Is Nothing AndAlso ActiveMdiChild.Name = "frmResourceBarGraph" Then
                Dim i As Int16 = cmbzoomResourceBarChart.SelectedIndex
                oCV_ResourceBarGraph.SetScrollZoom(i)
                cmbzoomResourceBarChart.SelectedIndex = i

            Else
                Exit Sub
            End If


        Catch ex As Exception
            gReportErrorEx(ex, False, 16)
        End Try
    End Sub

    ''' <summary>
    ''' Passes a 1-based display mode to both views when they exist, so combo index 0 becomes 1.
    ''' Only a NullReferenceException is caught and ignored; other exceptions propagate.
    ''' </summary>
    Private Sub cmbDisplayValue_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDisplayValue.SelectedIndexChanged
        Dim x As NullReferenceException

        Try
            If IsSomething(oCV_Balancing) Then
                oCV_Balancing.SwitchWorkstationDisplay(cmbDisplayValue.SelectedIndex + 1)
            End If

            If IsSomething(oCV_Walkway2D) Then
                oCV_Walkway2D.SwitchWorkstationDisplay(cmbDisplayValue.SelectedIndex + 1)
            End If
            Exit Sub
        Catch x

        End Try
    End Sub
    Private Sub cmdAVOBreite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAVOBreite.Click
        gChangeAnsicht(enumViewMode.VM_NOTHING)
    End Sub


    Private Sub cmdDrucken_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrucken.Click
        Dim sMethodName As String : sMethodName = "MDIfrmMain.cmddrucken_Click"
        Exit Sub
    End Sub

    ''' <summary>
    ''' For each open walkway window, every station's position is recalculated before gChangeMode
    ''' runs.
    ''' </summary>
    Private Sub cmdMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMode.Click
        Dim i As Short
        For i = 0 To Application.OpenForms.Count - 1
            If TypeOf (Application.OpenForms.Item(i)) Is frmWalkway2D Then
                Dim oStation As CD_Station
                For Each oStation In oCDAta.oLine.collStations
                    oStation.CalcPosition(False, 0, False)
                Next
            End If
        Next
        gChangeMode(True)
    End Sub

    Private Sub cmdProcessColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProcessColor.Click
        gChangeProcessMode(Nothing)
    End Sub

    Private Sub cmdUpdateFromE5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateFromE5.Click
        ' Reuses the menu handler, passing the menu item as the sender.
        mnuProjectUpdateFromE5_Click(mnuProjectUpdateFromE5, New System.EventArgs())
    End Sub

    Private Sub lblActivePV_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblActivePV.DoubleClick

        ' Double-clicking the active variant label sends A_CHANGE_PRODUCT_VARIANT_DATA to
        ' oCViewController with no extra arguments and -1.
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_CHANGE_PRODUCT_VARIANT_DATA, Nothing, Nothing, -1)
        oCViewController.Modify(oAction)
    End Sub
End Class
