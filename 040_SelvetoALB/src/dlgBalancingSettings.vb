' Shows and collects the settings for an automatic balancing run: the station choice rule, the
' process ranking rule and automatic height handling. SetShowMode must run before InitData,
' because it stores the mode that InitData reads and it sets the layout for that mode. InitData
' copies values from oCDAta and oGlobalSettings into the controls. cmdStarten_Click checks the
' data, writes the choices back and hides the form. The caller reads Tag afterwards: "TRUE",
' "FALSE" or "BACK".
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class dlgBalancingSettings
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set only by SetShowMode; InitData reads it to decide whether the read-only text boxes get
	''' filled.
	''' </summary>
	Private m_eMode As enumShowMode
	
	Friend Sub InitData(ByRef bBackVisible As Boolean)
		
		cmdBack.Visible = bBackVisible
		
		Select Case m_eMode
			
			Case enumShowMode.SM_E5
				
			Case enumShowMode.SM_NEW
				
			Case enumShowMode.SM_READONLY
				
				' Only SM_READONLY fills the line and process-graph boxes; SM_E5 and SM_NEW leave
				' them as they are.
				txtLine.Text = oCDAta.oLine.sName
				txtProzessGraph.Text = oCDAta.oCSettings.oProject.sProcName
				
				
				
		End Select 'm_eMode
		
		
		
		Select Case oCDAta.oCSettings.oBalancing.eProcSelection
				
			Case enumProcessSelection.SR_WEIGHT_SUM
				optRangwertRegel(0).Checked = True
			Case enumProcessSelection.SR_WEIGHT_MAX
				optRangwertRegel(1).Checked = True
				
			Case enumProcessSelection.SR_RANDOM
				optRangwertRegel(2).Checked = True
			' Any other value leaves the option buttons in their designed state.
			Case Else
				'keine Initialisierung, nur für FF
		End Select '.eProcSelection
		
		
		
		Select Case oCDAta.oCSettings.oBalancing.eWPSelection
				
			Case enumWPSelection.WPS_RANDOM
				optZufaellig.Checked = True
			' Both min-load values select the same button, so confirming the dialog afterwards
			' writes WPS_USE_MINLOAD even if WPS_ENUMERATE_MINIMUM was stored.
			Case enumWPSelection.WPS_USE_MINLOAD, enumWPSelection.WPS_ENUMERATE_MINIMUM
				optMinSTAZeit.Checked = True
			Case enumWPSelection.WPS_UNDEFINED
				MsgBox("dlgBalancingSettings::InitData Error")
			Case Else
				MsgBox("dlgBalancingSettings::InitData Error")
		End Select '.eWPSelection
		
		ChkheightMan.CheckState = VB.IIf(oGlobalSettings.bAutomaticHeightHandling, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		
	End Sub
	Public Sub SetShowMode(ByVal eMode As enumShowMode)
		m_eMode = eMode
		
		Select Case m_eMode
			
			Case enumShowMode.SM_E5
				Text = TT("Parameter for Automatic Balancing")
				
				
			Case enumShowMode.SM_NEW
				Text = TT("Parameters for new planning")
				
				
				' The height is given in twips and converted to pixels; at 96 DPI, 4900 twips is
				' 4900/15 ≈ 326.67, which CInt rounds to 327 pixels.
				Me.Height = CInt(VB6.TwipsToPixelsY(4900))
				' Both rule frames are hidden, so a confirm in this mode writes back whatever
				' state their buttons already hold.
				fraRegel.Visible = False
				fraStationswahl.Visible = False
				
				cmdStarten.Top = CInt(VB6.TwipsToPixelsY(4000))
				cmdStarten.Text = "OK"
				ToolTip1.SetToolTip(cmdStarten, TT("accept parameter(s)"))
				cmdAbbruch.Top = CInt(VB6.TwipsToPixelsY(4000))
				
			Case enumShowMode.SM_READONLY
				Text = TT("Planning-Parameter")
				
				Me.Height = CInt(VB6.TwipsToPixelsY(4500))
				fraRegel.Visible = False
				fraStationswahl.Visible = False
				
				cmdStarten.Visible = False
				cmdAbbruch.Top = CInt(VB6.TwipsToPixelsY(3700))
				cmdAbbruch.Text = TT("Cl&ose")
				VB6.SetDefault(cmdAbbruch, True)
				
				
				Call gSetAllTextsLocked(Me, True, "TextBox")
				
		End Select 'm_eMode
	End Sub
	
	
	Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
		
		Const cSUBNAME As String = "dlgBalancingSettings.cmdAbbruch_Click"
		
		
		' Tag is the only result the caller gets; Hide keeps the form alive so Tag can still be
		' read.
		Tag = "FALSE"
		Hide()
		
		
	End Sub
	
	
	Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
		
		Hide()
		Tag = "BACK"
		
		
	End Sub
	
	
	Private Sub cmdStarten_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStarten.Click
		
		Const cSUBNAME As String = "dlgBalancingSettings.cmdStarten_Click"
		
		On Error GoTo ErrorHandler
		
		Dim bOK As Boolean
		Dim nSumOfProcesses As Integer
		Dim oProductVariant As CD_ProductVariant
		
		' Adds up the process-graph counts over all variants; the run is refused only when every
		' variant has none.
		nSumOfProcesses = 0
		For	Each oProductVariant In oCDAta.colProductVariant
			nSumOfProcesses = oProductVariant.collProcessGraph.Count + nSumOfProcesses
		Next 
		If nSumOfProcesses = 0 Then
			MsgBox(TT("No Processes available!"), MsgBoxStyle.Critical, TT("Balancing not feasible"))
			Exit Sub
		End If
		
		' Takt time minus walk time must stay positive; for example, takt 60 and walk 60 gives 0,
		' which is rejected.
		If (oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime - oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime) <= 0 Then
			MsgBox(TT("Walk Time must not exceed Takt Time."), MsgBoxStyle.Critical, TT("Balancing not feasible"))
			Exit Sub
		End If
		
		
		' Each check that fails leaves Tag unchanged and keeps the dialog open, so no setting is
		' written back.
		If Not oCBalancing.CheckLoop() Then Exit Sub
		
		oCBalancing.IsDoubleMehrmann()
		
		If Not oCBalancing.IsGraphOk() Then Exit Sub
		
		oCBalancing.IsMehrmannOk()
		
		If Not oCBalancing.IsSameProcessInVariantOk() Then Exit Sub
		
		If optMinSTAZeit.Checked Then
			oCDAta.oCSettings.oBalancing.eWPSelection = enumWPSelection.WPS_USE_MINLOAD
		Else
			oCDAta.oCSettings.oBalancing.eWPSelection = enumWPSelection.WPS_RANDOM
		End If
		
		If optRangwertRegel(0).Checked Then
			oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_WEIGHT_SUM
		Else
			If optRangwertRegel(1).Checked Then
				oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_WEIGHT_MAX
			Else
				oCDAta.oCSettings.oBalancing.eProcSelection = enumProcessSelection.SR_RANDOM
			End If
		End If
		
		
		bOK = VB.IIf(ChkheightMan.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
		' bSaveUserData is flagged only when the height setting actually changed.
		If oGlobalSettings.bAutomaticHeightHandling <> bOK Then
			oGlobalSettings.bAutomaticHeightHandling = bOK
			oCDAta.oCSettings.oBalancing.bSaveUserData = True
		End If
' The normal path also falls through to this point; there Err.Number is zero, so only Tag and Hide
' run. After an error, Tag is still set to "TRUE".
ErrorHandler: 
		If Err.Number Then
			gReportError(cSUBNAME, Err.Number, Err.Description)
		End If
		Tag = "TRUE"
		Hide()
		
	End Sub
	
	
	Private Sub dlgBalancingSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Const cSUBNAME As String = "dlgBalancingSettings.Form_Load"
		
		oCApp.gCenterForm(Me)
		TW(Me, ToolTip1)
	End Sub
End Class
