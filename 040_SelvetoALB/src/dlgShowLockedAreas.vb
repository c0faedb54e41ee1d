' Lets the user edit the locked areas of one container area in a grid of 20 rows, then checks them
' and writes them back. InitDialog must run first: it stores the container area, builds five
' columns, fills rows from the existing areas when the new locked-area feature is on, and pads the
' grid with blank rows. OK runs lSaveData, which either hands off to lSaveDataNew (rectangles with
' a name) or checks one-dimensional start/end pairs. Each path builds a temporary list, validates
' it, replaces the area's locked areas and sends delete, insert and update hints to the view
' controller. The caller reads Tag ("OK" or "CANCEL") after the dialog hides.
Option Strict Off
Option Explicit On
Imports RTTypes
Imports RTClassFactories 'needed for Class Factories
Imports System.Drawing

Friend Class dlgShowLockedAreas
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set only by InitDialog and read by both save paths, which dereference it without a check, so
	''' InitDialog has to run before OK is pressed.
	''' </summary>
	Private m_oContainerArea As CD_ContainerArea
	
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		' Tag carries the result back to the caller, and Hide keeps the form instance alive so the
		' caller can still read it.
		Me.Tag = "CANCEL"
		Me.Hide()
	End Sub
	
    ''' <summary>
    ''' Rebuilds the grid as a starting point. With the new locked-area feature on, row 1 becomes
    ''' one area at 0,0 sized to the default station length and mat area width, named with the
    ''' translated "Locked", followed by 19 blank rows. With the feature off, row 1 is not added, so
    ''' only 19 blank rows result.
    ''' </summary>
    Private Sub btnLockAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLockAll.Click
        Dim i, j As Integer
        gvLockedArea.Rows.Clear()
        For i = 1 To 20
            If i = 1 Then
                If oFeature.IsNewLockedArea Then
                    Dim lstr(4) As String
                    ' The array holds strings, so the numbers are converted implicitly under
                    ' Option Strict Off. Math.Round with 0 digits uses banker's rounding, so a
                    ' default of 1234.5 becomes "1234" and 1235.5 becomes "1236".
                    lstr(0) = 0
                    lstr(1) = 0
                    lstr(2) = Math.Round(oCDAta.oCSettings.oProject.DefaultStationLength, 0)
                    lstr(3) = Math.Round(oCDAta.oCSettings.oProject.DefaultMatAreaWidth, 0)
                    lstr(4) = modS_Language.TT("Locked")
                    gvLockedArea.Rows.Add(lstr)
                End If
            Else
                ' A row whose first cell is an empty string and whose other cells are empty reads
                ' as all zeros in lGetNumericValue, so the save paths skip it as unused.
                gvLockedArea.Rows.Add("")
            End If
        Next i
	End Sub
	
	
    ''' <summary>
    ''' Twenty blank rows read as zeros on save, so saving afterwards keeps no locked area.
    ''' </summary>
    Private Sub btnUnlockAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnUnlockAll.Click
        Dim i, j As Integer
        gvLockedArea.Rows.Clear()
        For i = 1 To 20
            gvLockedArea.Rows.Add("")
        Next i
	End Sub
	
    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		
		' The dialog closes only on a successful save. After a failed check a message has already
		' been shown, and the dialog stays open so the user can correct the rows. An exception
		' also leaves it open, because lSaveData then returns its default False.
		If lSaveData() = True Then
			Me.Tag = "OK"
			Me.Hide()
		End If
		
	End Sub
	
    Private Sub dlgShowLockedAreas_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
	End Sub
	
	''' <summary>
	''' The field points to the same object that is passed in, so the conversions below and any
	''' later save change the caller's container area directly.
	''' </summary>
	Public Sub InitDialog(ByRef oCA As CD_ContainerArea)
		Dim oLA As CD_LockedArea
		Dim i As Integer
		Dim lstr(4) As String
		
		oCApp.gCenterForm(Me)
		TW(Me, ToolTip1)
		Me.Icon = oCApp.frmmain.Icon
		' i is the 1-based number of the next row to fill. With 3 areas it ends at 4, and the
		' padding loop adds rows 4 to 20, giving 20 rows. With 20 or more areas no blank rows are
		' added.
		i = 1
		
		m_oContainerArea = oCA
		gvLockedArea.Visible = True
		gvLockedArea.Rows.Clear()
        ' Columns are cleared and recreated so that calling InitDialog again does not add
        ' duplicate columns. The order X, Y, length, width, name is the layout both save paths
        ' read by index, and the old path reads columns 0 and 1 as start and end.
        gvLockedArea.Columns.Clear()
        gvLockedArea.ColumnCount = 5
        gvLockedArea.ColumnHeadersVisible = True
        gvLockedArea.Columns(0).Name = modS_Language.TT("Start X [mm]")
        gvLockedArea.Columns(1).Name = modS_Language.TT("Start Y [mm]")
        gvLockedArea.Columns(2).Name = modS_Language.TT("Length [mm]")
        gvLockedArea.Columns(3).Name = modS_Language.TT("Width [mm]")
        gvLockedArea.Columns(4).Name = modS_Language.TT("Name")


		' The title shows the station name plus the translated side, with left and right chosen by
		' eSide.
		If m_oContainerArea.eSide = enumSide.S_LEFT Then
			Me.Text = modS_HelperFunctions.gFPrint(modS_Language.TT("Locked Areas for <%1 %2>"), m_oContainerArea.oStation.sName, modS_Language.TT("left"))
		Else
			Me.Text = modS_HelperFunctions.gFPrint(modS_Language.TT("Locked Areas for <%1 %2>"), m_oContainerArea.oStation.sName, modS_Language.TT("right"))
		End If
		
		' Only in the new mode are existing areas shown as rows. In the old mode the loop only
		' counts them, so the grid shows blank rows only, for example 17 rows when there are 3
		' areas.
		If oFeature.IsNewLockedArea Then
			For	Each oLA In m_oContainerArea.collLockedAreas
				' An area whose rectangle fields are all zero is converted from its start/end form
				' in place, before the user confirms. For example, lStart 100, lEnd 400 and area
				' width 2000 give StartX 100, Length 300 and Width 2000, and StartY stays 0.
				If oLA.lStartX = 0 And oLA.lStartY = 0 And oLA.lLength = 0 And oLA.lWidth = 0 Then
					oLA.lStartX = oLA.lStart
					oLA.lLength = oLA.lEnd - oLA.lStart
					oLA.lWidth = m_oContainerArea.pGeometry.Width
                End If
				lstr(0) = oLA.lStartX
				lstr(1) = oLA.lStartY
				lstr(2) = oLA.lLength
				lstr(3) = oLA.lWidth
				lstr(4) = oLA.sName
				gvLockedArea.Rows.Add(lstr)
				i = i + 1
			Next oLA
		Else
			For	Each oLA In m_oContainerArea.collLockedAreas
				i = i + 1
			Next oLA
		End If
		
		For i = i To 20
			gvLockedArea.Rows.Add("")
		Next i
		
		
	End Sub
	
	''' <summary>
	''' Returns True only when every row passes the checks and the data has been written. The old
	''' mode reads rows 1 to 20, taking column 0 as the start and column 1 as the end.
	''' </summary>
	Private Function lSaveData() As Boolean
        Dim lE, lS, i, j, lSW, lEW As Integer


        Try

            If oFeature.IsNewLockedArea Then
                lSaveData = lSaveDataNew()
                Exit Function
            End If

            Dim oLockedAreasList As New CD_LockedAreaColl
            Dim oLA As CD_LockedArea
            Dim oLA2 As CD_LockedArea
            Dim oLAtemp As CD_LockedArea

            ' Set to False up front so that every GoTo CleanUp after a failed check returns False.
            lSaveData = False
            ' Check locked areas
            For i = 1 To 20

                ' Reset for each row so a missing row counts as 0/0 and is not given the values of
                ' the previous row.
                lS = 0
                lE = 0
                ' Guards against a grid with fewer than 20 rows, since rows past the end are
                ' treated as empty.
                If i <= gvLockedArea.Rows.Count Then
                    If Not lGetNumericValue(gvLockedArea, i - 1, 0, lS) OrElse Not lGetNumericValue(gvLockedArea, i - 1, 1, lE) Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("No numeric value in row %1!"), i) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If
                End If

                ' A row counts only if its start or end is nonzero. It must have start ≤ end and
                ' end ≤ container length: with length 5000, a row of 4000-5200 is rejected.
                If lS > 0 Or lE > 0 Then
                    If lS > lE Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Start value must not be bigger than end value in row %1!"), i) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If

                    If lS < 0 Or lE > m_oContainerArea.pGeometry.Length Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Start value is smaller than 0 or end value is bigger than station length in row %1!"), i) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If

                    ' A temporary OID is used because this object only carries the values through
                    ' the checks. The stored areas are created later by CreateLockedArea.
                    oLA = New CD_LockedArea
                    oLA.sOID = oCDataMan.GetTempOID()
                    oLA.lStart = lS
                    oLA.lEnd = lE
                    oLockedAreasList.AddReference(oLA)

                End If
            Next i


            ' Each candidate area is tested against every material relation that has a container.
            ' The first collision shows a message and aborts without changing anything.
            If oFeature.IsAdvMatPlan Then
                'for MSIP advanced material planning, check if locked area collides with a material relationship.
                '                   A locked area colliding with a material relation => abort the subroutine
                '                      o notify the user that he must first correct the current problem
                For i = 1 To oLockedAreasList.Count
                    Dim oMatRelation As CD_MaterialRelation

                    oLA = oLockedAreasList.Item(i)

                    For Each oMatRelation In m_oContainerArea.collMatRelation
                        If (oMatRelation.HasContainer()) Then
                            If m_oContainerArea.IsMatRelnCollidinWithLockedAreas(oMatRelation, , oLA) Then
                                MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area") + " (%1)", oLA.lStart.ToString + "-" + oLA.lEnd.ToString) + " " + modS_Language.TT("colliding with other containers.") + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                GoTo CleanUp
                            End If
                        End If
                    Next oMatRelation
                Next
            End If

            ' check if Locked Areas overlapping
            For i = 1 To oLockedAreasList.Count - 1

                ' Only neighbouring rows are compared, so overlaps are found only when rows are in
                ' ascending start order. For example, 100-500 followed by 400-800 fails because
                ' 400 < 500, while 100-500 followed by 500-800 is accepted because the areas only
                ' touch.
                oLA = oLockedAreasList.Item(i)
                oLA2 = oLockedAreasList.Item(i + 1)

                If oLA2.lStart < oLA.lEnd Then
                    MsgBox(modS_Language.TT("Locked areas are overlapping!") + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                    GoTo CleanUp
                End If
            Next i

            ' Delete hints go out while the old areas are still in the collection, before
            ' RemoveAllLockedAreas empties it.
            For Each oLA In m_oContainerArea.collLockedAreas
                oCViewController.Submit(oLA, enumHint.H_DELETE)
            Next

            m_oContainerArea.RemoveAllLockedAreas()

            ' write data
            For Each oLA In oLockedAreasList

                ' Each stored area is created fresh from its start and end, and an insert hint is
                ' sent for it.
                oLAtemp = m_oContainerArea.CreateLockedArea(oLA.lStart, oLA.lEnd)
                oCViewController.Submit(oLAtemp, modMain.enumHint.H_INSERT)
            Next

            ' Positions are recalculated after the locked areas are replaced, so the calculation
            ' sees the new areas: first the fixed containers, using the station's retrieve
            ' sequence number, then the rest. The update hint follows.
            m_oContainerArea.CalcFixContainerPositions(m_oContainerArea.oStation.lRetrieveSeqNumber)
            m_oContainerArea.CalcContainerPositions()

            oCViewController.Submit(m_oContainerArea, enumHint.H_UPDATE)

            lSaveData = True

' Reached both after success and after a failed check, so the temporary list is emptied in both
' cases. An exception jumps straight to Catch and skips this step.
CleanUp:
            oLockedAreasList.RemoveAll()
            oLockedAreasList = Nothing

        Catch ex As Exception
            ' The error is reported and the function returns its default False, so the dialog
            ' stays open.
            gReportErrorEx(ex)
        End Try

    End Function


    ''' <summary>
    ''' Reads grid rows 0 to 19 by index. Column 0 is X (lS), column 1 is Y (lSW), column 2 is
    ''' length (lE) and column 3 is width (lEW). A grid with fewer rows throws on Rows(i), and the
    ''' error is reported by the Catch below.
    ''' </summary>
    Private Function lSaveDataNew() As Boolean
        Dim lE, lEW, lS, lSW, i, j As Integer
        Dim oLA As CD_LockedArea
        Dim oLA2 As CD_LockedArea
        Dim oLAtemp As CD_LockedArea
        Dim oLockedAreasList As New CD_LockedAreaColl
        Dim oRectLA As Rectangle
        Dim oRectLA2 As Rectangle
        Dim sMsge As String
        Dim lMsgStatus As Integer

        Try

            Dim oLockedAreasListTmp As New CD_LockedAreaColl()

            ' Set to False so every early exit to CleanUp reports failure.
            lSaveDataNew = False
            For i = 0 To 19
                If Not lGetNumericValue(gvLockedArea, i, 0, lS) Then
                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("No numeric value in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                    GoTo CleanUp
                End If
                If Not lGetNumericValue(gvLockedArea, i, 1, lSW) Then
                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("No numeric value in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                    GoTo CleanUp
                End If
                If Not lGetNumericValue(gvLockedArea, i, 2, lE) Then
                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("No numeric value in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                    GoTo CleanUp
                End If
                If Not lGetNumericValue(gvLockedArea, i, 3, lEW) Then
                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("No numeric value in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                    GoTo CleanUp
                End If

                ' A row is used if any of its four numbers is nonzero, and such a row must also
                ' have a name.
                If lS > 0 Or lE > 0 Or lSW > 0 Or lEW > 0 Then

                    sMsge = gvLockedArea.Rows(i).Cells(4).Value

                    If String.IsNullOrEmpty(sMsge) Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Name field cannot be empty in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If

                    ' The far edge must lie inside the container area. With length 6000, X 5000
                    ' plus length 1500 gives 6500 and is rejected, and Y plus width is checked
                    ' against the area width in the same way.
                    If lS + lE > m_oContainerArea.pGeometry.Length Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Effective Length of locked area in row %1 exceeds that of container area."), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If
                    If lSW + lEW > m_oContainerArea.pGeometry.Width Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Effective Width of locked area in row %1 exceeds that of container area."), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If

                    ' Each value on its own must lie between 0 and the matching dimension of the
                    ' container area.
                    If lS < 0 Or lSW < 0 Or lE < 0 Or lEW < 0 Or lS > m_oContainerArea.pGeometry.Length Or lSW > m_oContainerArea.pGeometry.Width Or lE > m_oContainerArea.pGeometry.Length Or lEW > m_oContainerArea.pGeometry.Width Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Start value is smaller than 0 or end value is bigger than station length in row %1!"), i + 1) & vbCrLf & modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If


                    ' lStart and lEnd are also filled, as X and X + length, so X 200 with length
                    ' 300 gives 200 and 500.
                    oLA = New CD_LockedArea
                    oLA.sOID = oCDataMan.GetTempOID()
                    oLA.lStartX = lS
                    oLA.lStartY = lSW
                    oLA.lLength = lE
                    oLA.lWidth = lEW
                    oLA.sName = sMsge
                    oLA.lStart = lS
                    oLA.lEnd = lS + lE

                    oLockedAreasList.AddReference(oLA)

                End If

            Next

            ' lSaveDataNew is private and called only when IsNewLockedArea is set, so this block
            ' always runs.
            If oFeature.IsAdvMatPlan Or oFeature.IsNewLockedArea Then
                'for MSIP advanced material planning, check if locked area collides with a material relationship.
                '                   A locked area colliding with a material relation => abort the subroutine
                '                      o notify the user that he must first correct the current problem
                For i = 1 To oLockedAreasList.Count
                    Dim oMatRelation As CD_MaterialRelation

                    oLA = oLockedAreasList.Item(i)

                    For Each oMatRelation In m_oContainerArea.collMatRelation
                        ' The relations checked are those holding a container that is not inside a
                        ' shelf, plus shelves themselves.
                        If (oMatRelation.HasContainer() And Not oMatRelation.bIsInShelf) Or oMatRelation.bIsShelf Then
                            If m_oContainerArea.IsMatRelnCollidinWithLockedAreas(oMatRelation, , oLA) Then
                                ' lMsgStatus picks the message. It is 1 when a non-shelf relation
                                ' has a material with a container, so the container is named.
                                ' Otherwise a shelf is named if it is one, or a generic message is
                                ' shown.
                                If Not oMatRelation.bIsShelf Then
                                    If IsSomething(oMatRelation.oMaterial) Then
                                        If IsSomething(oMatRelation.oMaterial.oContainer) Then
                                            lMsgStatus = 1
                                        Else
                                            lMsgStatus = 0
                                        End If
                                    Else
                                        lMsgStatus = 0
                                    End If
                                Else
                                    lMsgStatus = 0
                                End If
                                If lMsgStatus Then
                                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with container %2."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")", oMatRelation.oMaterial.oContainer.sName) + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                ElseIf oMatRelation.bIsShelf Then
                                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with shelf %2."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")", oMatRelation.oShelf.sName()) + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                Else
                                    MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with containers."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")") + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                End If
                                GoTo CleanUp
                            End If
                        End If
                    Next oMatRelation

                    ' For each candidate area, containers and shelves that run past the end of the
                    ' previous container area are also checked, because their overhang reaches
                    ' into this one.
                    Dim oPrevContainerArea As CD_ContainerArea
                    oPrevContainerArea = m_oContainerArea.GetPreviousContainerArea()
                    If IsSomething(oPrevContainerArea) Then
                        Dim oMatRelation2 As CD_MaterialRelation
                        For Each oMatRelation2 In oPrevContainerArea.collMatRelation
                            If (oMatRelation2.HasContainer() And Not oMatRelation2.bIsInShelf) Or oMatRelation2.bIsShelf Then
                                If oMatRelation2.pGeometry.X + oMatRelation2.GetTotalLength() > oPrevContainerArea.pGeometry.Length Then
                                    Dim rect1, rect2 As Rectangle
                                    rect1 = New Rectangle(oLA.lStartX, oLA.lStartY, oLA.lLength, oLA.lWidth)
                                    ' The overhang is modelled as a rectangle starting at X 0
                                    ' whose length is the part beyond the previous area. For
                                    ' example, a previous area of length 5000 and a relation at X
                                    ' 4600 with total length 700 give a rectangle of length 300.
                                    rect2 = New Rectangle(0, oMatRelation2.pGeometry.Y, oMatRelation2.pGeometry.X + oMatRelation2.GetTotalLength() - oPrevContainerArea.pGeometry.Length, oMatRelation2.GetTotalWidth)
                                    ' Rectangle.IntersectsWith uses strict comparisons, so
                                    ' rectangles that only share an edge, or have zero width or
                                    ' height, do not collide.
                                    If rect1.IntersectsWith(rect2) Then
                                        If Not oMatRelation2.bIsShelf Then
                                            If IsSomething(oMatRelation2.oMaterial) Then
                                                If IsSomething(oMatRelation2.oMaterial.oContainer) Then
                                                    lMsgStatus = 1
                                                Else
                                                    lMsgStatus = 0
                                                End If
                                            Else
                                                lMsgStatus = 0
                                            End If
                                        Else
                                            lMsgStatus = 0
                                        End If
                                        If lMsgStatus Then
                                            MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with container %2."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")", oMatRelation2.oMaterial.oContainer.sName) + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                        ElseIf oMatRelation2.bIsShelf Then
                                            MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with shelf %2."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")", oMatRelation2.oShelf.sName()) + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                        Else
                                            MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with containers."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")") + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                                        End If
                                        GoTo CleanUp
                                    End If
                                End If
                            End If
                        Next oMatRelation2
                    End If
                Next
            End If

            ' check if Locked Areas overlapping
            For i = 1 To oLockedAreasList.Count
                ' Every pair is compared, unlike the old path. For example, (0,0,100,100) and
                ' (100,0,50,50) only touch and are accepted.
                oLA = oLockedAreasList.Item(i)
                For j = i + 1 To oLockedAreasList.Count
                    oLA2 = oLockedAreasList.Item(j)
                    oRectLA = New Rectangle(oLA.lStartX, oLA.lStartY, oLA.lLength, oLA.lWidth)
                    oRectLA2 = New Rectangle(oLA2.lStartX, oLA2.lStartY, oLA2.lLength, oLA2.lWidth)
                    If oRectLA.IntersectsWith(oRectLA2) Then
                        MsgBox(modS_HelperFunctions.gFPrint(modS_Language.TT("Locked area %1 colliding with locked area %2."), oLA.sName & " (" & oLA.lStartX.ToString + "-" + oLA.lStartY.ToString + "-" + oLA.lLength.ToString + "-" + oLA.lWidth.ToString + ")", oLA2.sName & " (" & oLA2.lStartX.ToString + "-" + oLA2.lStartY.ToString + "-" + oLA2.lLength.ToString + "-" + oLA2.lWidth.ToString + ")") + vbCrLf + modS_Language.TT("Please adopt the data."), MsgBoxStyle.Information, modS_Language.TT("Invalid data"))
                        GoTo CleanUp
                    End If
                Next
            Next


            ' Existing areas that HasItem does not find in the new list get a delete hint and are
            ' then removed from the container area.
            For Each oLA In m_oContainerArea.collLockedAreas
                If oLockedAreasList.HasItem(oLA) = False Then
                    oCViewController.Submit(oLA, modMain.enumHint.H_DELETE)
                    m_oContainerArea.RemoveLockedArea(oLA)
                End If
            Next

            ' write data
            For Each oLA In oLockedAreasList

                ' Only list entries that the collection does not already report get created
                ' through CreateLockedAreaNew, followed by an insert hint.
                If m_oContainerArea.collLockedAreas.HasItem(oLA) = False Then
                    oLAtemp = m_oContainerArea.CreateLockedAreaNew(oLA.lStartX, oLA.lStartY, oLA.lLength, oLA.lWidth, oLA.sName)
                    oCViewController.Submit(oLAtemp, modMain.enumHint.H_INSERT)
                End If
            Next

            If Not oFeature.IsNewLockedArea Then
                m_oContainerArea.CalcFixContainerPositions(m_oContainerArea.oStation.lRetrieveSeqNumber)
                m_oContainerArea.CalcContainerPositions()
            End If
            ' The update hint is sent whether or not positions were recalculated.
            oCViewController.Submit(m_oContainerArea, enumHint.H_UPDATE)

            lSaveDataNew = True

CleanUp:
            oLockedAreasList.RemoveAll()
            oLockedAreasList = Nothing

        Catch ex As Exception
            gReportErrorEx(ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns False only for non-empty, non-numeric text, and leaves lValue unchanged in that
    ''' case. An empty or Nothing cell gives 0. Numeric text goes through CInt, which rounds half to
    ''' even, so "12.5" gives 12 and "13.5" gives 14. Values beyond the Integer range throw, and the
    ''' caller's Catch reports the error.
    ''' </summary>
    Private Function lGetNumericValue(ByVal gvLockedArea As System.Windows.Forms.DataGridView, ByVal lRow As Integer, ByVal lCol As Integer, ByRef lValue As Integer) As Boolean
        Dim sText As String

        ' Under Option Strict Off the cell's Object value is converted to String implicitly. A
        ' Nothing cell stays Nothing, and Len returns 0 for it.
        sText = gvLockedArea.Rows(lRow).Cells(lCol).Value
        If Len(sText) > 0 Then
            If Not IsNumeric(sText) Then
                lGetNumericValue = False
                Exit Function
            End If
            lValue = CInt(sText)
        Else
            lValue = 0
        End If
        lGetNumericValue = True

    End Function
End Class
