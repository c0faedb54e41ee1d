' Edits the locked areas of one container area as up to twenty start/end rows in a spread grid.
' InitDialog must be called first. It stores the container area, titles the form with the station
' name and side, and fills the rows from the existing locked areas. On OK, lSaveData checks every
' row. Only if all checks pass does it replace the old locked areas, recalculate container
' positions and submit view hints. The caller reads Tag ("OK" or "CANCEL") after the form hides
' itself.
Option Strict Off
Option Explicit On
Friend Class dlgShowLockedAreasNormal
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set by InitDialog; lSaveData reads its geometry, material relations, locked areas and
	''' station, so saving before InitDialog has nothing to work on.
	''' </summary>
	Private m_oContainerArea As CD_ContainerArea
	
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		
		' Hide keeps the instance alive so the caller can still read Tag.
		Me.Tag = "CANCEL"
		Me.Hide()
		
	End Sub
	
	
	Private Sub btnLockAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLockAll_Adv.Click
		Dim i As Integer
		' Replaces the grid with a single area from 0 to the rounded project default station
		' length and clears rows 2 to 20; nothing is stored until OK saves.
		sprList.Row = 1
		sprList.Col = 1
		sprList.Text = 0
		sprList.Col = 2
		sprList.Text = System.Math.Round(oCDAta.oCSettings.oProject.DefaultStationLength, 0)
		
		For i = 2 To 20
			sprList.Row = i
			sprList.Col = 1
			sprList.Text = ""
			sprList.Col = 2
			sprList.Text = ""
		Next 
		
	End Sub
	
	
	Private Sub btnUnlockAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnUnlockAll_Adv.Click
		Dim i As Integer
		
		For i = 1 To 20
			sprList.Row = i
			sprList.Col = 1
			sprList.Text = ""
			sprList.Col = 2
			sprList.Text = ""
		Next 
		
	End Sub
	
	
	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		
		' When validation fails the form stays open so the user can correct the rows.
		If lSaveData = True Then
			Me.Tag = "OK"
			Me.Hide()
		End If
		
	End Sub
	
	
	Private Sub dlgShowLockedAreas_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
	End Sub
	
	Public Sub InitDialog(ByRef oCA As CD_ContainerArea)
		Dim i As Integer
		Dim oLA As CD_LockedArea
		
		oCApp.gCenterForm(Me)
		TW(Me, ToolTip1)
		
		Me.Icon = oCApp.frmmain.Icon
		
		i = 1
		m_oContainerArea = oCA
		
		If m_oContainerArea.eSide = enumSide.S_LEFT Then
			Me.Text = gFPrint(TT("Locked Areas for <%1 %2>"), m_oContainerArea.oStation.sName, TT("left"))
		Else
			Me.Text = gFPrint(TT("Locked Areas for <%1 %2>"), m_oContainerArea.oStation.sName, TT("right"))
		End If
		
		' Rows are filled from 1 in collection order, and lSaveData reads back only rows 1 to 20.
		For	Each oLA In m_oContainerArea.collLockedAreas
			sprList.Row = i
			sprList.Col = 1
			sprList.Text = oLA.lStart
			sprList.Col = 2
			sprList.Text = oLA.lEnd
			i = i + 1
		Next oLA
		
	End Sub
	
	Private Function lSaveData() As Boolean
		
		Dim i As Integer
        Dim oLocked As CD_LockedAreaColl
		Dim lStart As Integer
		Dim lEnd As Integer
		Dim oLA As CD_LockedArea
		Dim oLAbefore As CD_LockedArea
		Dim oLAafter As CD_LockedArea
		Dim oLayoutRel As CD_MaterialRelation
		
		Dim iCurrentValue As Integer
		Dim bReturn As Boolean
		
		Try
			
            ' Temporary collection, so the container area stays untouched until every check has
            ' passed; it is emptied at Exit_here on success and on failure alike.
            oLocked = New CD_LockedAreaColl
			
			'Get new data and free old data
			bReturn = False
			
            ' save data
            For i = 1 To 20
                If Not lGetNumericValue(sprList, i, 1, lStart) Then
                    MsgBox(gFPrint(TT("No numeric value in row %1!"), i) & vbCrLf & TT("Please adopt the data."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TT("Invalid data"))
                    GoTo Exit_here
                End If

                If Not lGetNumericValue(sprList, i, 2, lEnd) Then
                    MsgBox(gFPrint(TT("No numeric value in row %1!"), i) & vbCrLf & TT("Please adopt the data."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TT("Invalid data"))
                    GoTo Exit_here
                End If
                ' Blank cells read as 0, so a row that is blank or 0/0 is skipped. A row like
                ' 0/500 is kept, while 300/0 fails the next check.
                If lStart > 0 Or lEnd > 0 Then
                    If lStart > lEnd Then
                        MsgBox(gFPrint(TT("Start value must not be bigger than end value in row %1!"), i) & vbCrLf & TT("Please adopt the data."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TT("Invalid data"))
                        GoTo Exit_here
                    ElseIf lStart < 0 Or lEnd > (m_oContainerArea.pGeometry.Length) Then
                        MsgBox(gFPrint(TT("Start value is smaller than 0 or end value is bigger than station length in row %1!"), i) & vbCrLf & TT("Please adopt the data."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TT("Invalid data"))
                        GoTo Exit_here
                    End If

                    oLA = New CD_LockedArea
                    ' The temporary OID belongs only to this validation copy; the stored areas are
                    ' created anew by CreateLockedArea below.
                    oLA.sOID = oCDataMan.GetTempOID
                    oLA.lStart = lStart
                    oLA.lEnd = lEnd
                    oLocked.AddReference(oLA)
                End If
            Next i

            'check if advanced material planning is on and if there are material relations that collide with the locked area
            If oFeature.IsAdvMatPlan() Then
                Dim iLock As Integer
                For iLock = 1 To oLocked.Count()
                    oLA = oLocked.Item(iLock)
                    For Each oLayoutRel In m_oContainerArea.collMatRelation
                        If oLayoutRel.HasContainer Then
                            ' Every candidate area is tested against each material relation that
                            ' has a container, and the first collision aborts the save.
                            If m_oContainerArea.IsMatRelnCollidinWithLockedAreas(oLayoutRel, , oLA) Then
                                MsgBox((gFPrint(TT("Locked area") + " (%1)", oLA.lStart.ToString + "-" + oLA.lEnd.ToString) + " " + _
                                    TT("colliding with other containers.") + vbCrLf + _
                                    TT("Please adopt the data.")), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
                                    TT("Invalid data"))
                                GoTo Exit_here
                            End If
                        End If
                    Next
                Next iLock

            End If

            'Check for overlapping areas
            For iCurrentValue = 1 To oLocked.Count - 1
                oLAbefore = oLocked.Item(iCurrentValue)
                oLAafter = oLocked.Item(iCurrentValue + 1)
                If oLAafter.lStart < oLAbefore.lEnd Then
                    MsgBox(TT("Locked areas are overlapping!") & vbCrLf & TT("Please adopt the data."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TT("Invalid data"))
                    GoTo Exit_here
                End If
            Next

            ' Delete hints go out while the old objects are still in the collection, before
            ' RemoveAllLockedAreas empties it.
            For Each oLA In m_oContainerArea.collLockedAreas
                oCViewController.Submit(oLA, enumHint.H_DELETE)
            Next oLA

            m_oContainerArea.RemoveAllLockedAreas()

            For	Each oLA In oLocked
                oLAbefore = m_oContainerArea.CreateLockedArea(oLA.lStart, oLA.lEnd)
                oCViewController.Submit(oLAbefore, enumHint.H_INSERT)
            Next oLA

            ' Positions are recalculated only after the new areas exist, so they are computed
            ' against the new locked areas.
            m_oContainerArea.CalcFixContainerPositions(m_oContainerArea.oStation.lRetrieveSeqNumber())
            m_oContainerArea.CalcContainerPositions()

            'change status !
            oCViewController.Submit(m_oContainerArea, enumHint.H_UPDATE)

            bReturn = True

Exit_here:

            oLocked.RemoveAll()
            oLocked = Nothing
			lSaveData = bReturn
			
		Catch ex As Exception
			' After an error the function keeps its default result False, so the dialog stays
			' open.
			gReportErrorEx(ex)
		End Try
		
	End Function
	
	
    ''' <summary>
    ''' Text that is blank gives 0 and True. Text that is not numeric gives False and leaves lValue
    ''' unchanged. CInt rounds to even, so "12.5" becomes 12.
    ''' </summary>
    Private Function lGetNumericValue(ByVal sprSpread As AxFPSpread.AxvaSpread, ByVal lRow As Integer, ByVal lCol As Integer, ByRef lValue As Integer) As Boolean
		
        Dim sValue As String
			
		sprSpread.Row = lRow
		sprSpread.Col = lCol
        sValue = sprSpread.Text
			
        If Len(sValue) > 0 Then
            If Not IsNumeric(sValue) Then
                lGetNumericValue = False
                Exit Function
            Else
                lValue = CInt(sValue)
            End If
        Else
            lValue = 0
        End If
			
			
		lGetNumericValue = True
		
	End Function
	
	
	''' <summary>
	''' Selects the single cell at lRow and lCol in block mode, highlights its whole text and beeps.
	''' </summary>
	Private Sub lSelectCell(ByRef sprSpread As AxFPSpread.AxvaSpread, ByVal lRow As Integer, ByVal lCol As Integer)
		Dim sText As String
		
		sprSpread.RetainSelBlock = True
		sprSpread.BlockMode = True
		
		sprSpread.Col = lCol
		sprSpread.Col2 = lCol
		sprSpread.Row = lRow
		sprSpread.Row2 = lRow
		sprSpread.Select()
		sText = sprSpread.Text
		sprSpread.SelStart = 0
		sprSpread.SelLength = Len(sText)
		Beep()
		
	End Sub
	
	
	Private Sub sprList_Advance(ByVal eventSender As System.Object, ByVal eventArgs As AxFPSpread._DSpreadEvents_AdvanceEvent) Handles sprList.Advance
		
	End Sub
End Class
