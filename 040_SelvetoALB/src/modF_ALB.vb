#Region " Imports "

Imports Microsoft.VisualBasic

#End Region

Module modF_ALB

	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''
	'''   Modulebeschreibung:
	'''       enthält Functions für ALB Anwendungsfälle
	'''
	'''''''''''''''''''''''''''''''''''''''''''''''''

#Region "AV Ansichten"
	''' <summary>
	''' Only gChangeAnsicht sets this, and it is True only in VM_FIXEDLENGTH. It is False until the
	''' first call.
	''' </summary>
	Private m_bAV100 As Boolean

	''' <summary>
	''' IsNothing is always False for an enum, so only VM_NOTHING toggles. The toggle swaps
	''' VM_FIXEDLENGTH and VM_TIME; VM_MAXTIME stays as it is.
	''' </summary>
	Public Sub gChangeAnsicht(Optional ByRef bValue As enumViewMode = enumViewMode.VM_NOTHING)
		'''''''''''''''''''''''''''''''''''''''''''''''
		'''
		'''    gChangeAnsicht: Umschaltungder globalen Anzeigemodies (norm - fix - max)
		'''       in der alten Anlage werden die einzelnen Processe dargestellt
		'''
		'''   Parameter: bValue
		'''                    enumViewMode folgende Werte + NOTHING: 
		'''                    - VM_FIXEDLENGTH
		'''                    - VM_TIME
		'''                    - VM_MAXTIME
		'''   Rückgabe:  keine 
		'''
		'''''''''''''''''''''''''''''''''''''''''''''''

		If IsNothing(bValue) Or bValue = enumViewMode.VM_NOTHING Then
			'--- toggle
			Select Case oCV_Balancing.eViewModeALBZeit
				Case enumViewMode.VM_FIXEDLENGTH
					'--- Zeit
					oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_TIME
				Case enumViewMode.VM_TIME
					'--- Fixed
					oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_FIXEDLENGTH
				Case enumViewMode.VM_MAXTIME
					'--- 100 prozent
					oCV_Balancing.eViewModeALBZeit = enumViewMode.VM_MAXTIME
			End Select
		Else
			' Any other value is stored as given. If it matches none of the three cases below, the
			' menu and m_bAV100 keep their old state, but the display is still switched.
			oCV_Balancing.eViewModeALBZeit = bValue
		End If

		'--- MainMenü Button checken
		With oCApp.frmmain
			Select Case oCV_Balancing.eViewModeALBZeit
				Case enumViewMode.VM_FIXEDLENGTH
					.mnuAnsALBZeit.Enabled = True
					.mnuAnsALBVor.Enabled = True
					.mnuAnsALBMaxZeit.Enabled = False
					' Button texts pass through TT before they are shown.
					.cmdAVOBreite.Text = TT("100%")
					m_bAV100 = True
				Case enumViewMode.VM_TIME
					.mnuAnsALBZeit.Enabled = False
					.mnuAnsALBVor.Enabled = True
					.mnuAnsALBMaxZeit.Enabled = False
					.cmdAVOBreite.Text = TT("Normal")
					m_bAV100 = False
				Case enumViewMode.VM_MAXTIME
					.mnuAnsALBZeit.Enabled = True
					.mnuAnsALBVor.Enabled = False
					.mnuAnsALBMaxZeit.Enabled = False
					.cmdAVOBreite.Text = TT("Fixed")
					m_bAV100 = False
			End Select
		End With

		'--- Ansicht umschalten
		Call oCV_Balancing.SwitchProcessDisplay(True)

	End Sub

	''' <summary>
	''' Nothing toggles between PM_WORKAREA and PM_HEIGHT; any other value is stored directly. A
	''' mode other than those two is left unchanged by the toggle.
	''' </summary>
	Public Sub gChangeProcessMode(Optional ByRef bValue As Object = Nothing)
		'''''''''''''''''''''''''''''''''''''''''''''''
		'''
		'''    gChangeProcessMode: Toggled die Processanzeige von Arbeitsbereich auf Arbeitshöhe
		'''       in der alten Anlage werden die einzelnen Processe dargestellt
		'''
		'''   Parameter: bValue :
		'''                        enumProcessMode folgende Werte
		'''                        - PM_WORKAREA
		'''                        - PM_HEIGHT
		'''   Rückgabe:  keine
		'''
		'''''''''''''''''''''''''''''''''''''''''''''''

		If IsNothing(bValue) Then
			Select Case oCV_Balancing.eProcessModeALBZeit
				Case enumProcessMode.PM_WORKAREA
					oCV_Balancing.eProcessModeALBZeit = enumProcessMode.PM_HEIGHT
				Case enumProcessMode.PM_HEIGHT
					oCV_Balancing.eProcessModeALBZeit = enumProcessMode.PM_WORKAREA
			End Select
		Else
			' Assigns from Object through implicit conversion to the enum.
			oCV_Balancing.eProcessModeALBZeit = bValue
		End If

		'--- MainMenü Button Checken
		With oCApp.frmmain
			Select Case oCV_Balancing.eProcessModeALBZeit
				Case enumProcessMode.PM_WORKAREA
					.mnuAnsALBHeight.Enabled = True
					.mnuAnsAlbWorkArea.Enabled = False
					.cmdProcessColor.Text = TT("Work area")
				Case enumProcessMode.PM_HEIGHT
					.mnuAnsALBHeight.Enabled = False
					.mnuAnsAlbWorkArea.Enabled = True
					.cmdProcessColor.Text = TT("Work height")
			End Select
		End With

		'--- Processhöhenanzeige umschalten
		oCViewController.SwitchProcessHeightDisplay()

	End Sub

	''' <summary>
	''' Always toggles and writes the matching lViewMode code: 2 for separated, 1 for average.
	''' gSetChangeMode reads these codes back, so the two must stay in sync.
	''' </summary>
	Public Sub gChangeMode(Optional ByRef bUpdateProcesses As Boolean = True)
		'''''''''''''''''''''''''''''''''''''''''''''''
		'''
		'''    gChangeMode: Toggled die Processanzeige von average auf seperated
		'''       in der alten Anlage werden die einzelnen Processe dargestellt
		'''
		'''   Parameter: bUpdateProcesses (optional) :
		'''                        Processe neu darstellen
		'''   Rückgabe:  keine
		'''
		'''''''''''''''''''''''''''''''''''''''''''''''

		Select Case oCV_Balancing.eViewModeALBMixmode
			Case enumViewModeMixMode.VG_AVERAGE
				oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED
				oCDAta.lViewMode = 2
			Case enumViewModeMixMode.VG_SEPERATED
				oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE
				oCDAta.lViewMode = 1
		End Select

		' bUpdateProcesses is passed through unchanged.
		Call oCV_Balancing.SwitchProcessDisplay(bUpdateProcesses)

	End Sub

	''' <summary>
	''' The string is compared as a number, so "2" and "1" match. Any other number leaves the mode
	''' unchanged but still sets the text, and non-numeric text raises InvalidCastException.
	''' </summary>
	Public Sub gSetChangeMode(ByRef sModeALBMixmode As String)

		'--- AV Setting richtig stellen
		Select Case sModeALBMixmode
			Case 2
				oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_SEPERATED
			Case 1
				oCV_Balancing.eViewModeALBMixmode = enumViewModeMixMode.VG_AVERAGE
		End Select
		Call oCV_Balancing.SetViewModeText()

	End Sub
#End Region

#Region " AV 100 prozent "

	'''''''''''''''''''''''''''''''''''''''''''''''''
	'''
	'''	   ValbAV100:
	'''        Wird für die Farbgebung, dem Durchlaufen
	''' 	   nach der Vorrangregel eingesetzt
	'''        Flag oder TLC auslesen
	''' 	   Wenn ja: Prozesse kleber zeichnen
	'''
	'''   Parameter: keine
	'''   Rückgabe:  boolean
	'''
	'''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function ValbAV100() As Boolean

		' Returns the state from the last gChangeAnsicht call.
		ValbAV100 = m_bAV100

	End Function
#End Region

End Module
