Option Strict Off
Option Explicit On

Imports E5PdcExport = EPIPDCLIENTLib
Imports E5Xsystems = CSObjectCacheLib

Friend Class dlgCustomerWorkareas
	Inherits System.Windows.Forms.Form
	
	Private m_colWorkAreaBackup As CD_WorkAreaColl 'This collection is needed if user presses cancel after back button
	Private m_ActualWorkArea As Integer
	Private m_WorkAreaNumber As Integer
	
	
	Public Sub Init(ByVal lNumberOfWorkareas As Integer, ByRef colAllowedWorkAreas As CD_WorkAreaColl)
		m_WorkAreaNumber = lNumberOfWorkareas
		' Keeps the work areas present at Init, so Cancel can put them back after cmdOK_Click has
		' emptied the model collection.
		CopyWorkAreaColl(colAllowedWorkAreas)
		lCreateCheckBoxes()
		m_ActualWorkArea = 1
		lInitInterface()
		ResetInputControls()
	End Sub
	
	''' <summary>
	''' Returns False when no box is ticked or no boxes exist.
	''' </summary>
	Private Function IsAtLeastOneBPChecked() As Boolean
		Dim i As Integer
		
		For i = 0 To chkBody.UBound
			If chkBody(i).CheckState = CheckState.Checked Then
				IsAtLeastOneBPChecked = True
				Exit For
			End If
		Next 
		
	End Function
	
	Private Function IsEachBPUsed() As Boolean
	'Returns True if every body point is used
		Dim oBP As CD_BodyPoint
		Dim oTestBP As CD_BodyPoint
		Dim oWorkArea As CD_WorkArea
		Dim i As Integer
		Dim bBPFound As Boolean
		
		' A body point counts as used if any saved area contains it or its checkbox is ticked for
		' the current area.
		For	Each oBP In modMain.oCDAta.colAllowedBodyPoints
			bBPFound = False
			For	Each oWorkArea In modMain.oCDAta.colAllowedWorkAreas
				For	Each oTestBP In oWorkArea.collBodyPoints
					If oBP.sKey = oTestBP.sKey Then
						bBPFound = True
						Exit For
					End If
				Next 
				If bBPFound = True Then Exit For
			Next 
			'either the important body point was found through the above loops
			'or the user selected by hand (underneath)
			'if not found -> check the manually entered checkboxes for this BP
			If bBPFound = False Then
				For i = 0 To chkBody.UBound
					If Me.chkBody(i).Tag = oBP.sKey Then
						If Me.chkBody(i).CheckState = System.Windows.Forms.CheckState.Checked Then
							bBPFound = True
							Exit For
						End If
					End If
				Next 
			End If
			'if not found yet return false
			If bBPFound = False Then
				Return False
			End If
		Next 
		Return True 'Final return if all BPs were found
	End Function
	
	Private Sub lCreateCheckBoxes()
		'This sub creates on runtime a lot of checkboxes and positions one
		'on each place where a BP ie defined
		
		'declaration section
		Dim oBodyPoint As CD_BodyPoint
		Dim chkBox As System.Windows.Forms.CheckBox
		Dim i As Integer
		Dim iImgHeight As Integer
		Dim iImgWidth As Integer
		
		'init section
		i = 1
		iImgHeight = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Me.imgBodyPoints.Height)
		iImgWidth = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Me.imgBodyPoints.Width)
		For Each oBodyPoint In modMain.oCDAta.colAllowedBodyPoints
			'1. Finde den Punkt im Stylebild, suche den dazugehoerigen Bodypoint
			'   darstellung
			'.... checkboxes anlegen
			If i > 1 Then Me.chkBody.Load((CShort(i - 1)))
			chkBox = Me.chkBody.Item(i - 1)
			With chkBox
				.Height = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(200)
				.Width = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(200)
				' Checkbox positions are percentages of the picture size, centred on the point. At
				' 96 DPI (15 twips per pixel), the 138 px high picture is 2070 twips, so
				' Position.Y = 50 gives 1035 twips below the picture top, less half the checkbox
				' height.
				.Top = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(System.Math.Round(iImgHeight * oBodyPoint.Position.Y / 100) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Me.imgBodyPoints.Top) - (Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Height) / 2))
				.Left = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(System.Math.Round(iImgWidth * oBodyPoint.Position.X / 100) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Me.imgBodyPoints.Left) - (Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(.Width) / 2))
				.Visible = True
				.Text = ""
				' The body point key is kept in Tag. IsEachBPUsed and cmdOK_Click look the body
				' point up by it.
				.Tag = oBodyPoint.sKey
				.BringToFront()
			End With
			i = i + 1
		Next oBodyPoint
	End Sub
	
	Private Sub lInitInterface()
		'Update interface elements with model data
		Me.LblWANumber.Text = modS_HelperFunctions.gFPrint(modS_Language.TT("Number of workplaces per station: %1"), CStr(m_WorkAreaNumber))
		Me.lblCurTimes.Text = modS_HelperFunctions.gFPrint(modS_Language.TT("Actual workplace: %1"), CStr(m_ActualWorkArea))
		' The button reads Continue until the last area, then OK.
		If m_ActualWorkArea < m_WorkAreaNumber Then
			Me.cmdOk.Text = modS_Language.TT("&Continue")
		Else
			Me.cmdOk.Text = modS_Language.TT("&OK")
		End If
		
		If m_ActualWorkArea > 1 Then
			Me.cmdBack.Enabled = True
		Else
			Me.cmdBack.Enabled = False
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Hide rather than close, so the form and its Tag stay readable after the dialog returns.
		RestoreWorkAreaCol()
		Me.Tag = "CANCEL"
		Me.Hide()
	End Sub
	
	Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
		Dim i As System.Int16
		Dim oWorkArea As CD_WorkArea
		Dim oBodyPoint As CD_BodyPoint
		Dim bUsed As Boolean
		Dim sUsedItem As String
		Dim sName As String
		m_ActualWorkArea = m_ActualWorkArea - 1
		oWorkArea = modMain.oCDAta.colAllowedWorkAreas.Item(m_ActualWorkArea)
		Me.fraColor.BackColor = System.Drawing.ColorTranslator.FromOle(oWorkArea.lColor)
		sName = oWorkArea.GetName()
		Me.txtWorkareaname.Text = sName
		For i = 0 To Me.chkBody.UBound
			bUsed = False
			For Each oBodyPoint In oWorkArea.collBodyPoints
				If oBodyPoint.sKey = Me.chkBody.Item(i).Tag Then
					bUsed = True
					Exit For
				End If
			Next
			If bUsed Then
				Me.chkBody.Item(i).CheckState = CheckState.Checked
				' The area is edited again, so its number and name are taken off the box.
				Me.chkBody.Item(i).Text = Microsoft.VisualBasic.Left(Me.chkBody.Item(i).Text, Len(Me.chkBody.Item(i).Text) - Len(CStr(m_ActualWorkArea)))
				' An area saved without a name added only its comma.
				sUsedItem = Me.ToolTip1.GetToolTip(Me.chkBody.Item(i))
				If Microsoft.VisualBasic.Right(sUsedItem, Len(sName)) = sName Then sUsedItem = Microsoft.VisualBasic.Left(sUsedItem, Len(sUsedItem) - Len(sName))
				If Microsoft.VisualBasic.Right(sUsedItem, 1) = "," Then sUsedItem = Microsoft.VisualBasic.Left(sUsedItem, Len(sUsedItem) - 1)
				Me.ToolTip1.SetToolTip(Me.chkBody.Item(i), sUsedItem)
			Else
				Me.chkBody.Item(i).CheckState = CheckState.Unchecked
			End If
		Next 
		' The area is saved again on Continue, so it leaves the model here.
		Do While modMain.oCDAta.colAllowedWorkAreas.Count >= m_ActualWorkArea
			modMain.oCDAta.colAllowedWorkAreas.Remove(modMain.oCDAta.colAllowedWorkAreas.Count)
		Loop
		lInitInterface()
	End Sub
	
	Private Sub cmdColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcolor.Click
		On Error Resume Next
		
		Dim eResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
		eResult = modMain.oCApp.frmmain.cdgProjektColor.ShowDialog(modMain.oCApp.frmmain)
		modMain.oCApp.frmmain.BringToFront()
		
		' Any error keeps the previous colour. Only an error-free dialog call closed with OK copies
		' the chosen colour.
		If Err.Number = 32755 Then
			Err.Clear()
		ElseIf Err.Number <> 0 Then 
			Err.Clear()
		ElseIf eResult = System.Windows.Forms.DialogResult.OK Then
			Me.fraColor.BackColor = modMain.oCApp.frmmain.cdgProjektColor.Color
		End If
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim bPUsed As Boolean
		Dim i As Integer
		Dim oBodyPoint As CD_BodyPoint
		Dim oWorkArea As CD_WorkArea
		Dim sTemp As String
		Dim sBPNames As String
		Dim sUsedItem As String
		
		If IsAtLeastOneBPChecked = False Then 'Bodypoint selected?
			MsgBox(modS_Language.TT("You have to select at least one body location!"))
			Exit Sub
		End If
		
		' Coverage is checked only when the last area is confirmed. It counts body points in areas
		' already saved plus the boxes ticked now.
		If m_ActualWorkArea = m_WorkAreaNumber Then 'Check if every BP is used
			If Not IsEachBPUsed Then
				sTemp = modS_Language.TT("Not every body location was used at least once. Please correct your selection!")
				sTemp = sTemp & vbNewLine & modS_Language.TT("Hint: The missing body locations are preset now.")
				MsgBox(sTemp)
				Me.ResetInputControls()
				SetMissingBPCheckBoxes()
				Exit Sub
			End If
		End If
		
		If m_ActualWorkArea = 1 Then
			If modMain.oCDAta.colAllowedWorkAreas.Count > 0 Then
				'Workareas are saved to the model only after finishing the workarea-defining process
				'If dlg is canceled, the old WAs have to be restored
				modMain.oCDAta.colAllowedWorkAreas.RemoveAll()
			End If
		End If
		
		sTemp = modMain.oCDataMan.GetTempOID()
		' The colour is stored as an OLE colour value under a temporary OID.
		oWorkArea = modMain.oCDAta.colAllowedWorkAreas.Add(System.Drawing.ColorTranslator.ToOle(Me.fraColor.BackColor), sTemp)
		oWorkArea.SetName(Me.txtWorkareaname.Text)
		
		'take the bodypoints into the workarea
		For i = 0 To Me.chkBody.UBound
			If Me.chkBody.Item(i).CheckState = CheckState.Checked Then
				oBodyPoint = modMain.oCDAta.colAllowedBodyPoints.Item(Me.chkBody.Item(i).Tag)
				oWorkArea.AddBodyPoint(oBodyPoint)
				' The number of each work area that used this box is appended to its text, e.g.
				' "13" for areas 1 and 3. cmdBack_Click takes the last number off this text
				' again.
				Me.chkBody.Item(i).Text = Me.chkBody.Item(i).Text & m_ActualWorkArea
				
				' Tooltips collect the names of every area using the box, comma-separated, e.g.
				' "Front,Roof".
				sUsedItem = Me.ToolTip1.GetToolTip(Me.chkBody.Item(i))
				If sUsedItem = "" Then
					sUsedItem = Me.txtWorkareaname.Text
				Else
					sUsedItem = sUsedItem & "," & Me.txtWorkareaname.Text
				End If
				Me.ToolTip1.SetToolTip(Me.chkBody.Item(i), sUsedItem)
			End If
		Next 
		
		'Body points in work area put
		If m_ActualWorkArea = m_WorkAreaNumber Then
			'all WAs defined, exit proc
			Me.Tag = "OK"
			Me.Hide()
		Else
			'another WA has to be defined
			m_ActualWorkArea = m_ActualWorkArea + 1
			Me.ResetInputControls()
			If m_ActualWorkArea = m_WorkAreaNumber Then
				' On the last area, uncovered body points are ticked in advance.
				SetMissingBPCheckBoxes()
			End If
			lInitInterface()
		End If
	End Sub
	
	Private Sub ResetInputControls()
		Dim i As Short
		
		For i = 0 To Me.chkBody.UBound
			Me.chkBody(i).CheckState = System.Windows.Forms.CheckState.Unchecked
		Next 
		Me.txtWorkareaname.Text = ""
		Me.fraColor.BackColor = System.Drawing.ColorTranslator.FromOle(GREY)
	End Sub
	
	Private Sub dlgCustomerWorkareas_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim sFN As String = "dlgCustomerWorkareas.Form_Load"
		Dim AliasPath As String
		
		On Error GoTo ErrHandler
		
		'move form to mid of screen
		modMain.oCApp.gCenterForm(Me)
		TW((Me), ToolTip1)
		
		AliasPath = modMain.oCDataMan.oCE5_Client.GetDirectoryPathForPictures()
		AliasPath = AliasPath & "balancing_car.bmp"
		
		' If the file is missing, the designer image stays in place.
		If System.IO.File.Exists(AliasPath) = True Then
			' Read through System.IO, which takes the backslash the picture folder ends with
			Me.imgBodyPoints.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(AliasPath)))
		Else
			MsgBox(modS_Language.TT("File does not exist!"))
		End If
		
ExitHere: 
		Exit Sub
		
ErrHandler: 
		If Err.Number Then
			Call modS_HelperFunctions.gReportError(sFN, Err.Number, Err.Description)
		End If
		Resume ExitHere
	End Sub
	
	Private Sub CopyWorkAreaColl(ByRef colAllowedWorkAreas As CD_WorkAreaColl)
		Dim oWorkArea As CD_WorkArea
		
		m_colWorkAreaBackup = New CD_WorkAreaColl
		For	Each oWorkArea In colAllowedWorkAreas
			m_colWorkAreaBackup.AddReference(oWorkArea)
		Next 
	End Sub
	
	Private Sub RestoreWorkAreaCol()
		Dim oWorkArea As CD_WorkArea
		
		modMain.oCDAta.colAllowedWorkAreas.RemoveAll()
		For	Each oWorkArea In m_colWorkAreaBackup
			modMain.oCDAta.colAllowedWorkAreas.AddReference(oWorkArea)
		Next 
	End Sub
	
	Private Sub SetMissingBPCheckBoxes()
	'sets the checkboxes of the missing BPs
		Dim oBodyPoint As CD_BodyPoint
		Dim oTestBodyPoint As CD_BodyPoint
		Dim oWorkArea As CD_WorkArea
		Dim bFound As Boolean
		Dim i As Short
		
		'Durchlaufe alle benoetigten bodypoints
		For	Each oBodyPoint In modMain.oCDAta.colAllowedBodyPoints
			bFound = False
			'durchlaufe alle workareas
			For	Each oWorkArea In modMain.oCDAta.colAllowedWorkAreas
				'durchlaufe alle Bodypoints der WA
				For	Each oTestBodyPoint In oWorkArea.collBodyPoints
					If oBodyPoint.sKey = oTestBodyPoint.sKey Then
						bFound = True
						Exit For
					End If
				Next oTestBodyPoint
				If bFound = True Then Exit For
			Next oWorkArea
			If bFound = False Then
				' This relies on the checkboxes being created in the same order as
				' colAllowedBodyPoints, so index i matches the i-th body point. i starts at 0.
				Me.chkBody(i).CheckState = System.Windows.Forms.CheckState.Checked
			End If
			i = i + 1
		Next oBodyPoint
	End Sub
	
	Private Sub txtWorkareaname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWorkareaname.TextChanged
	End Sub
End Class
