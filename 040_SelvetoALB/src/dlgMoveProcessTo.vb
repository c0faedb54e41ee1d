' Implements a dialog where the user picks where a process should move: a workplace, or a process
' within one. ShowMySelf fills the combo with every workplace of every station in oCDAta.oLine,
' keeping collWorkPlace in the same order as the combo entries. Choosing a combo entry fills the
' list view with that workplace's active processes plus a bold sum row. After gShowDialog returns,
' OK sets Tag to "TRUE", and the OID in the chosen row's first column is resolved to a workplace
' or a process and returned through the ByRef arguments.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop

Friend Class dlgMoveProcessTo
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Filled in step with cmbWPList, so combo index i matches collection item i + 1.
    ''' </summary>
    Private collWorkPlace As CD_WorkplaceColl

    Public Function ShowMySelf(ByRef oNewWorkplace As CD_Workplace, ByRef oProcess2 As CD_Process) As Boolean

        Dim oStation As CD_Station
        Dim oWorkplace As CD_Workplace
        Dim oObject As Object
        Dim lCount As Integer
        Dim bOK As Boolean

        ' Hidden while it is being filled and shown again just before the dialog opens.
        lvWPList.Visible = False

        ' Cleared so an OK from an earlier showing cannot count as this one's result.
        Me.Tag = ""

        collWorkPlace = New CD_WorkplaceColl

        With Me
            .cmbWPList.Items.Clear()

            If oCDAta.oLine.collStations.Count > 0 Then

                For Each oStation In oCDAta.oLine.collStations
                    For Each oWorkplace In oStation.collWorkPlace
                        .cmbWPList.Items.Add(GetWPString(oWorkplace))
                        collWorkPlace.AddRefUnsorted(oWorkplace)
                        lCount = lCount + 1
                    Next oWorkplace
                Next oStation

            End If

        End With

        Call lFormatListViewCols()

        ' Selecting the first entry fires SelectedIndexChanged, which fills the list view. With no
        ' workplaces the list stays empty and ShowMySelf returns False.
        If cmbWPList.Items.Count > 0 Then cmbWPList.SelectedIndex = 0

        lvWPList.Visible = True


        ' Tag is read only after this returns; OK sets it to "TRUE", Cancel leaves it empty.
        Call gShowDialog(Me)

        If Me.Tag = "TRUE" Then

            'We have selected something in the workplace list, that will be the one we are looking for
            oObject = Nothing
            bOK = True
            ' With no usable selection the first row is taken instead. That is the first process,
            ' or the sum row if the workplace has none.
            If lvWPList.SelectedItems.Count > 0 Then
                oObject = oCDAta.GetObjFromOID(lvWPList.SelectedItems(0).Text)
                If oObject Is Nothing Then
                    If lvWPList.Items.Count > 0 Then oObject = oCDAta.GetObjFromOID(lvWPList.Items(0).Text)
                End If
            ElseIf lvWPList.Items.Count > 0 Then
                oObject = oCDAta.GetObjFromOID(lvWPList.Items(0).Text)
            End If

            If IsSomething(oObject) Then

                ' The sum row's OID is the workplace's own, so choosing it lands here.
                If TypeOf oObject Is CD_Workplace Then

                    oNewWorkplace = oObject
                    oProcess2 = Nothing

                ElseIf TypeOf oObject Is CD_Process Then

                    oProcess2 = oObject
                    ' A chosen process also returns the workplace it currently belongs to.
                    oNewWorkplace = oProcess2.oWorkplace

                Else
                    MsgBox("This case should not happen. DlgMoveto::Showmyself")
                End If

            Else

                bOK = False

            End If

        Else
            bOK = False

        End If

        ShowMySelf = bOK

    End Function

    Private Sub lFormatListViewCols()

        ' Column 0 holds each row's OID as the item text, so captions start at index 1.
        lvWPList.Columns(1).Text = TT("Seq.")
        lvWPList.Columns(2).Text = TT("No.")
        lvWPList.Columns(3).Text = TT("Description")
        lvWPList.Columns(4).Text = TT("Time")
        lvWPList.Columns(5).Text = TT("Start time")
        lvWPList.Columns(6).Text = TT("Weight")

    End Sub
    Private Sub lFillListViewRows()

        Dim oliMain As System.Windows.Forms.ListViewItem
        Dim oCh As System.Windows.Forms.ColumnHeader
        Dim oWorkplace As CD_Workplace
        Dim oProcess As CD_Process
        Dim oPW As CDR_ProcessWorkplace
        Dim lNumberofProcess As Integer
        Dim dSumTime As Double
        Dim vDummy As Object
        Dim bDummy As Boolean

        oCApp.SetHourglass(True)

        lvWPList.BeginUpdate()

        ' The combo index is 0-based and the collection 1-based, hence the + 1. A SelectedIndex of
        ' 2 reads collection item 3.
        oWorkplace = collWorkPlace(cmbWPList.SelectedIndex + 1)

        lvWPList.Items.Clear()

        lNumberofProcess = 0
        dSumTime = 0

        ' Only the workplace's active process relations are listed, numbered 1, 2, 3 in loop
        ' order.
        For	Each oPW In oWorkplace.GetActiveRelWPList.colProcessWorkplace

            oProcess = oPW.oProcess


            lNumberofProcess = lNumberofProcess + 1
            dSumTime = dSumTime + oProcess.dTime
            Call lFillListViewData(oProcess, lNumberofProcess)

        Next oPW

        'Add the sum row
        lNumberofProcess = lNumberofProcess + 1

        ' The sum row is keyed by the workplace OID, so selecting it resolves to the workplace.
        oliMain = lvWPList.Items.Add(oWorkplace.sOID)
        oliMain.SubItems.Add("")
        oliMain.SubItems.Add(TT("Sum:"))
        oliMain.SubItems.Add("")

        ' A zero total is shown blank. Otherwise three decimals are used, so 12.5 shows as
        ' "12.500".
        If dSumTime = 0 Then
            oliMain.SubItems.Add("")
        Else
            oliMain.SubItems.Add(VB6.Format(dSumTime, "0.000"))
        End If

        oliMain.SubItems.Add("")
        oliMain.SubItems.Add("")

        oliMain.Font = New Font(oliMain.Font, oliMain.Font.Style Or FontStyle.Bold)

        lvWPList.Update()

        For	Each oCh In lvWPList.Columns
            ' Column 0, the OID column, keeps its width. The others are sized to fit their
            ' headers.
            If oCh.Index <> 0 Then oCh.AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
        Next oCh

        ' Closes the BeginUpdate above, so the list is repainted once instead of after every added
        ' row.
        lvWPList.EndUpdate()

        oCApp.SetHourglass(False)

    End Sub


    Private Sub cmbWPList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWPList.SelectedIndexChanged
        Call lFillListViewRows()
    End Sub

    Private Sub lFillListViewData(ByRef oProcess As CD_Process, ByVal lNumber As Integer)

        Dim oliDetail As System.Windows.Forms.ListViewItem

        oliDetail = lvWPList.Items.Add(oProcess.sOID)
        oliDetail.SubItems.Add(lNumber)
        With oProcess
            oliDetail.SubItems.Add(.sNR)
            oliDetail.SubItems.Add(.sName)

            If .dTime = 0 Then
                oliDetail.SubItems.Add("")
            Else
                oliDetail.SubItems.Add(VB6.Format(.dTime, "0.000"))
            End If

            ' A start time of 0 is shown as blank rather than "0.000".
            If .GetStartTime(True) = 0 Then
                oliDetail.SubItems.Add("")
            Else
                oliDetail.SubItems.Add(VB6.Format(.GetStartTime(True), "0.000"))
            End If

            If .dCodeweight = 0 Then
                oliDetail.SubItems.Add("")
            Else
                ' The "%" format multiplies by 100, so dividing first shows a code weight of 45 as
                ' "45%".
                oliDetail.SubItems.Add(VB6.Format(.dCodeweight / 100, "0%"))
            End If

        End With


    End Sub


    Private Function GetWPString(ByRef oWorkplace As Selveto.ALB.CD_Workplace) As String

        GetWPString = ""

        If IsSomething(oWorkplace) Then

            ' Any of these four lock states adds "(blocked)" to the entry. The workplace is still
            ' listed and can be chosen.
            If oWorkplace.LockStatus = enumLockStatus.SS_DRIFT Or oWorkplace.LockStatus = enumLockStatus.SS_MANUAL_DRIFT Or oWorkplace.LockStatus = enumLockStatus.SS_LOCKED Or oWorkplace.LockStatus = enumLockStatus.SS_MANUALLYLOCKED Then
                GetWPString = oWorkplace.oStation.sName & " " & oWorkplace.oWorkArea.GetName(False) & " (blocked)"
            Else
                GetWPString = oWorkplace.oStation.sName & " " & oWorkplace.oWorkArea.GetName(False)
            End If

        End If

    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hides without setting Tag, so ShowMySelf returns False.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Tag = "TRUE"
        Me.Hide()
    End Sub

    Private Sub dlgMoveProcessTo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors while centering or loading tooltips are passed to gReportError instead of
        ' aborting the load.
        On Error GoTo ErrHandler

        Call oCApp.gCenterForm(Me)
        Call TW(Me, ToolTip1)

        Exit Sub
ErrHandler:
        Call gReportError("dlgMoveProcessTo", Err.Number, Err.Description)
    End Sub
End Class
