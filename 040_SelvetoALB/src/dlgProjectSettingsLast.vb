' Lets the user view and edit the balancing time values, default station and material area
' geometry, logistics planning method and advanced material planning options of the current
' planning, then validates them and writes them back. InitData fills the controls from oCDAta
' settings, turning stored millimetres into metres and the stored drift fraction into a
' percentage, and keeps a snapshot of the advanced material planning values. cmdStarten_Click
' checks the input, copies the control values into the m_ fields, writes the advanced material
' planning values into the balancing settings at once, runs CheckLogicConsistency and reports the
' outcome through Tag before hiding. SaveData then reads those m_ fields, so it has meaning only
' after a successful OK, and repositions stations, material relations and locked areas whose
' geometry was changed.
Imports System.Globalization
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class dlgProjectSettings
    Inherits System.Windows.Forms.Form

#Region "Global Declarations"

    ''' <summary>
    ''' Show mode set by SetShowMode; InitData reads it to decide whether line and project names are
    ''' copied into the text boxes.
    ''' </summary>
    Private m_eMode As modS_HelperFunctions.enumShowMode 'Ausgabe-Mode
    ''' <summary>
    ''' The m_d/m_i working values below are copied from the controls in cmdStarten_Click, checked
    ''' by CheckLogicConsistency and stored by SaveData; they hold nothing useful before OK is
    ''' clicked.
    ''' </summary>
    Private m_dTaktzeit As Double
    Private m_dWegezeit As Double
    ''' <summary>
    ''' Reduced walk time, stored by SaveData through setdWayTimeReduced and passed to IsTimeOK with
    ''' the takt and walk times.
    ''' </summary>
    Private m_dWegezeitred As Double
    Private m_dRuestzeit As Double
    Private m_dCalculationPeriod As Double
    ''' <summary>
    ''' Multi-cycle maximum from nudMaxCap; narrowed with CShort when handed to IsTimeOK.
    ''' </summary>
    Private m_iMaxKap As Integer
    ''' <summary>
    ''' Drift bound in percent as shown in the control; SaveData divides it by 100 before storing,
    ''' and CheckLogicConsistency rejects 100 or less.
    ''' </summary>
    Private m_dDriftBound As Double
    Private m_iIndex As Integer
    ''' <summary>
    ''' Station length and material area width in metres; compared with the stored millimetre
    ''' defaults by multiplying by 1000.
    ''' </summary>
    Private m_dStationsLaenge As Double
    Private m_dMatStreifenBreite As Double
    ''' <summary>
    ''' Set by the ValueChanged handlers of first station, drift bound and the geometry fields; when
    ''' true SaveData submits an update for the whole data object instead of one per workplace.
    ''' </summary>
    Private m_bChangeStation As Boolean
    ''' <summary>
    ''' Set on OK so CheckInput also runs the takt/calculation period comparison; CheckInput clears
    ''' it again after a successful pass.
    ''' </summary>
    Private m_bOKClicked As Boolean

    ''' <summary>
    ''' Advanced material planning values chosen in the dialog, captured in cmdStarten_Click and
    ''' written to the balancing settings at the end of SaveData.
    ''' </summary>
    Private m_chkFreePmtPb As Integer
    Private m_NoRows As Integer
    Private m_WlkWyRows As Double
    Private m_SnpDist As Double
    Private m_Snp As Integer
    Private m_InCnstMatArea As Integer
    ''' <summary>
    ''' Colour for marking inconsistent material areas; also keeps the last colour while the colour
    ''' box is blanked, so it can be shown again when advanced planning is switched back on.
    ''' </summary>
    Private m_Clr As System.Drawing.Color

    ''' <summary>
    ''' Snapshot taken by InitData of the stored advanced material planning values; SaveData
    ''' compares the free placement snapshot with the value already written by cmdStarten_Click to
    ''' find an on/off switch.
    ''' </summary>
    Private m_chkFreePmtPbOld As Integer
    Private m_NoRowsOld As Integer
    Private m_WlkWyRowsOld As Double
    Private m_SnpDistOld As Double
    Private m_SnpOld As Integer
    Private m_InCnstMatAreaOld As Integer
    Private m_ClrOld As System.Drawing.Color

    ''' <summary>
    ''' Raised while InitData assigns the advanced material planning controls and lowered when it
    ''' has finished.
    ''' </summary>
    Private m_Initializing As Boolean
    ' For calculation period vs takt time against user input
    Private m_cycleTime As Double
#End Region

#Region "Form specific Subs"

    ''' <summary>
    ''' Runs when the form loads: shows or hides feature-dependent controls, locks the capacity and
    ''' drift fields for PMS, and either enables the advanced material planning panel or packs the
    ''' dialog into its compact layout.
    ''' </summary>
    Private Sub dlgProjectSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Called with the form and its tooltip component before any control is hidden or
        ' relabelled.
        TW(Me, ToolTip1)

        'Show calculation period
        If oFeature.IsFeatureSet(enumFeature.F_CALCULATION_PERIOD) = True Then
            nudCalcPeriod.Visible = True
            lblCalcPeriod.Visible = True
        End If
        'Anzeige dieses Panels von Flag abhängig machen
        If Not oFeature.IsFeatureSet(enumFeature.F_ENHANCED_LOGISTICS) Then
            ' The logistics frame and combo are hidden without the enhanced logistics feature;
            ' SaveData then stores LP_NONE whenever the method counts as changed.
            fraLogisticsPlanning.Visible = False
            cmbLogisticsPlanning.Visible = False
        End If

        ' In PMS mode capacity, cycle time and drift bound cannot be edited, and the takt labels
        ' get their takt wording.
        If oFeature.IsPMS Then
            lblMaxKap.Enabled = False
            nudMaxCap.Enabled = False
            nudCycleTime.Enabled = False
            nudMaxCap.Visible = False
            Label2.Enabled = False
            nudDriftBound.Enabled = False
            nudDriftBound.Visible = False

            'Change take-time to takt-time
            fraTakt.Text = modS_Language.TT("Takt")
            lblTakt.Text = modS_Language.TT("Takt time [min]")
            lblMaxKap.Text = modS_Language.TT("Max. capacity [value * takt time]")

        End If
        ' Without automatic drift insertion the drift field is only disabled; unlike the PMS case
        ' it stays visible.
        If Not oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) Then
            Label2.Enabled = False
            nudDriftBound.Enabled = False
        End If
        ' With the advanced material planning feature the panel stays in place and its controls
        ' are enabled according to the checkbox; otherwise RestoreOldDialog hides it and moves the
        ' remaining controls up.
        If oFeature.IsFeatureSet(enumFeature.F_ADVANCED_MATERIAL_PLANNING) Then
            ToggleAllAdvMatplanSettings()

        Else
            RestoreOldDialog()
        End If

        ' Gives the cycle time field the focus; its Enter handler then records the current cycle
        ' time for lCompareTaktPeriod.
        nudCycleTime.Focus()

    End Sub

#End Region

    ''' <summary>
    ''' Loads every control from the current planning data and must run before the dialog is shown.
    ''' It also sets the upper limits of the time fields, builds the logistics planning list and
    ''' snapshots the advanced material planning values that SaveData later compares against.
    ''' </summary>
    Friend Sub InitData()
        '----------------------------------------------------------------------
        'Function: InitData
        'Description:
        'Parameters:
        'Return:
        'Created: 23.06.2011
        'Changed:
        'Comment:
        '----------------------------------------------------------------------
        Dim oDOProjectRoot As ERGOPLANDOIMPLLib.DOProjectRoot
        ' Maximum value read from the type configuration; it stays 0 when no matching type or
        ' attribute is found.
        Dim dMAxLength As Double
        Dim oTypeColl As EPIPDCLIENTLib.IEnumBaseDataObject
        Dim vTypeName As Object
        Dim vTypeSubName As Object
        Dim oTheType As EPIPDCLIENTLib.IEPType
        Dim oTheAttribute As EPIPDCLIENTLib.IEPAttribute
        Dim sTemp As String
        Dim iWidth As Integer

        ' Only the E5 mode copies line name, manufacturing concept and process graph name; new and
        ' read-only modes leave those text boxes as they are.
        Select Case m_eMode
            Case modS_HelperFunctions.enumShowMode.SM_READONLY
            Case modS_HelperFunctions.enumShowMode.SM_NEW
            Case modS_HelperFunctions.enumShowMode.SM_E5
                txtLine.Text = oCDAta.oLine.sName
                txtBezeichnung.Text = oCDAta.oCSettings.oProject.sManuConcept
                txtProzessGraph.Text = oCDAta.oCSettings.oProject.sProcName
        End Select

        Dim oCfgFact As ERGOPLANDOIMPLLib.EPConfigFactory
        ' The config factory turns a type name taken from the project tree into a type object.
        oCfgFact = oCDataMan.oCE5_Client.GetConfigFactory

        ' The XML source has no project object: no type is found, and the maxima are those for that case.
        If Not oCDataMan.oCE5_Client.oBDO_Project Is Nothing Then
            ' Without a project object no type collection is built, so oTheType stays Nothing and
            ' the time maxima fall through to the large default set further down.
            oDOProjectRoot = oCDataMan.oCE5_Client.oBDO_Project.GetAttribute("ergoplantypeset")
            oTypeColl = oDOProjectRoot.GetChildren("ergoplantype")
        End If

        'Limit due to solver
        If Not oTypeColl Is Nothing Then

            Dim projectRoot As ERGOPLANDOIMPLLib.DOProjectRoot
            ' GetSingleNext returns the next child each time and Nothing when the collection is
            ' exhausted, which ends the loop.
            projectRoot = oTypeColl.GetSingleNext
            While Not projectRoot Is Nothing


                ' A type is taken when the child's process name attribute equals the line name
                ' from the configuration; if several match, the last match wins, because the loop
                ' does not stop.
                If projectRoot.GetAttribute(oConfig.GetPTAtt(enumConfiguration.PT_PROCESS, "name")) = _
                    oConfig.GetPTValue(enumConfiguration.PT_LINE, "name") Then

                    vTypeName = projectRoot.GetAttribute("configtypename")
                    oTheType = oCfgFact.GetType(vTypeName, vTypeSubName)

                End If
                projectRoot = oTypeColl.GetSingleNext
            End While

        End If
        If Not oTheType Is Nothing Then
            oTheAttribute = oTheType.GetAttribute("name")
            If Not oTheAttribute Is Nothing Then
                ' Property 13 of the type's name attribute gives the upper limit used for every
                ' time field below.
                dMAxLength = oTheAttribute.GetProperty(13)

                ' Example: a property of 8000 limits cycle time, calculation period, both walk
                ' times and idle time to 8000, and the next block leaves it there because it is
                ' above 5000.
                nudCycleTime.Maximum = dMAxLength
                nudCalcPeriod.Maximum = dMAxLength
                nudAdditionMultiCycle.Maximum = dMAxLength
                nudSingleCycle.Maximum = dMAxLength
                nudIdleTimeAutomaticStation.Maximum = dMAxLength
            End If
        End If

        ' Builds the default maximum as text with the current culture's decimal separator, so the
        ' implicit conversion to Decimal parses it under that culture: "999999999.9999" with a
        ' point separator, "999999999,9999" with a comma.
        sTemp = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        sTemp = "999999999" & sTemp & "9999"
        'Performance Tuning: Lower the maximum number for response time of solver
        If IsNothing(oTheType) Or dMAxLength <= 5000 Then
            ' Reached when no type was found or its limit is 5000 or less; example: a limit of
            ' 3000 is first applied above and then replaced here by 999999999.9999.
            nudCycleTime.Maximum = sTemp
            nudCalcPeriod.Maximum = sTemp
            nudAdditionMultiCycle.Maximum = sTemp
            nudSingleCycle.Maximum = sTemp
            nudIdleTimeAutomaticStation.Maximum = sTemp
        End If


        ' Stored defaults are in millimetres and the fields show metres; example: 6000 shows as 6.
        ' SaveData multiplies by 1000 again. Each assignment can raise ValueChanged, which sets
        ' m_bChangeStation and may disable chkFixLayout; both are corrected further down.
        nudStationLength.Value = New Decimal(oCDAta.oCSettings.oProject.DefaultStationLength / 1000)
        nudStationWidth.Value = New Decimal(oCDAta.oCSettings.oProject.DefaultStationWidth / 1000)
        nudMaterialAreaWidth.Value = New Decimal(oCDAta.oCSettings.oProject.DefaultMatAreaWidth / 1000)


        ' A fixed layout locks the three geometry fields; chkFixLayout_CheckStateChanged keeps
        ' this rule when the box is toggled later.
        If oCDAta.bFixLayout Then
            nudStationLength.Enabled = False
            nudStationWidth.Enabled = False
            nudMaterialAreaWidth.Enabled = False
        Else
            nudStationLength.Enabled = True
            nudStationWidth.Enabled = True
            nudMaterialAreaWidth.Enabled = True
        End If

        ' The cycle time comes from the active model in variant matrix planning and from the
        ' balancing time premises otherwise.
        If oGlobalSettings.ePlanningMode = enumPlanningMode.PM_VARIANT_MATRIX Then
            nudCycleTime.Value = New Decimal(oCDAta.GetActiveModel.dDefaultCycleTime)
        Else
            nudCycleTime.Value = New Decimal(oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime)
        End If

        ' Setting cycle time and calculation period fires lCompareTaktPeriod; the stored
        ' calculation period is assigned after the cycle time so it is the value left in the
        ' field.
        nudCalcPeriod.Value = New Decimal(oCDAta.oCSettings.oBalancing.dCalculationPeriod)

        ' Values below 1 are shown as 1; example: a stored multi-cycle maximum of 0 appears as 1.
        nudMaxCap.Value = New Decimal(Math.Max(oCDAta.oCSettings.oBalancing.lMultiCycleMaximum, 1))
        nudSingleCycle.Value = New Decimal(oCDAta.oCSettings.oBalancing.oTimePremises.dWayTime)
        nudAdditionMultiCycle.Value = New Decimal(oCDAta.oCSettings.oBalancing.oTimePremises.dWayTimeReduced)
        nudIdleTimeAutomaticStation.Value = New Decimal(oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTime)
        ' The stored drift bound is a fraction shown as percent; example: 1.2 shows as 120, which
        ' passes the greater-than-100 check in CheckLogicConsistency.
        nudDriftBound.Value = New Decimal(oCDAta.oCSettings.oBalancing.dSchranke * 100)
        ' Station numbering offset, also clamped to at least 1.
        nudFirstStation.Value = New Decimal(Math.Max(oCDAta.oCSettings.oBalancing.lNumberOffset, 1))

        chkFixLayout.Checked = oCDAta.bFixLayout

        ' Fixing the layout is blocked while unsaved changes exist and the layout is not fixed;
        ' this runs after the geometry values are set, so it overrides any disabling done by their
        ' ValueChanged handlers.
        If oCDAta.IsDirty And Not oCDAta.bFixLayout Then
            chkFixLayout.Enabled = False
            ToolTip1.SetToolTip(Frame2, TT("To fix the layout you have to save first."))
        Else
            chkFixLayout.Enabled = True
            ToolTip1.SetToolTip(Frame2, "")
        End If

        ' Entries are inserted by position so that, without the DC configuration feature, the list
        ' index equals the logistics planning enum value.
        cmbLogisticsPlanning.Items.Insert(0, TT("Do not handle duplicate parts bins"))
        cmbLogisticsPlanning.Items.Insert(1, TT("No duplicate parts bins for Same Processes/Parts"))
        If Not oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
            cmbLogisticsPlanning.Items.Insert(2, TT("No duplicate parts bins for Same Parts"))
        End If

        Dim i As Integer
        ' Dropdown width follows the text length of the longest entry: length times 5 minus 10;
        ' example: 60 characters give 290 pixels.
        i = Len(TT("No duplicate parts bins for same parts inside material area"))
        i = i * 5 - 10
        cmbLogisticsPlanning.DropDownWidth = i

        ' With the DC configuration feature the same-parts entry is left out, so the station and
        ' material area entries sit one index lower than without it.
        If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) Then
            cmbLogisticsPlanning.Items.Insert(2, TT("No duplicate parts bins for same Part inside Station"))
            cmbLogisticsPlanning.Items.Insert(3, TT("No duplicate parts bins for same parts inside material area"))
        Else
            cmbLogisticsPlanning.Items.Insert(3, TT("No duplicate parts bins for same Part inside Station"))
            cmbLogisticsPlanning.Items.Insert(4, TT("No duplicate parts bins for same parts inside material area"))
        End If

        ' Stored values outside LP_NONE to the material area value select the LP_NONE index; valid
        ' values are mapped to list positions.
        If Not oFeature.IsPMS Or oFeature.IsFeatureSet(enumFeature.F_PART_AND_MODULE_SUPPLIER) Then
            Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                Case Is < enumLogisticsPlanning.LP_NONE, Is > enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                    cmbLogisticsPlanning.SelectedIndex = enumLogisticsPlanning.LP_NONE
                Case Else
                    If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) = False Then
                        cmbLogisticsPlanning.SelectedIndex = oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                    Else
                        ' With DC configuration, values above the same-station value are moved
                        ' down one index to match the shortened list; SaveData adds the one back
                        ' when storing.
                        iWidth = Int(oCDAta.oCSettings.oBalancing.eLogisticsPlanning)
                        If iWidth > enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                            cmbLogisticsPlanning.SelectedIndex = iWidth - 1
                        Else
                            cmbLogisticsPlanning.SelectedIndex = oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                        End If
                    End If
            End Select
        Else
            ' For PMS without the part and module supplier feature the stored value is used as
            ' index directly, without the DC shift.
            Select Case oCDAta.oCSettings.oBalancing.eLogisticsPlanning
                Case Is < enumLogisticsPlanning.LP_NONE, Is > enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
                    cmbLogisticsPlanning.SelectedIndex = enumLogisticsPlanning.LP_NONE
                Case Else
                    cmbLogisticsPlanning.SelectedIndex = oCDAta.oCSettings.oBalancing.eLogisticsPlanning
            End Select
        End If

        ' Cleared after all value assignments above, because setting the fields through their
        ' ValueChanged handlers would otherwise report a station change the user never made.
        m_bChangeStation = False

        'Advance Material Planning
        'Initializing = False , because it need to be marked in CheckAdvPlang
        'and ColorBox.backcolor in this statement will be re-initiated
        'so here is track by explicit assignment of initializing flag
        m_Initializing = True
        'Free placement of PartPB
        chkAdvMatPlanning.CheckState = oCDAta.oCSettings.oBalancing.m_chkFreePlacement


        'No. of rows per material area
        nudRowsMatArea.Value = oCDAta.oCSettings.oBalancing.m_NoOfRows

        'Walkway btw rows (m)
        nudRowGap.Value = oCDAta.oCSettings.oBalancing.m_WalkWy

        'Maximum grid distance for material flow (m)
        chkSnap.CheckState = oCDAta.oCSettings.oBalancing.m_Snap

        ' Snap distance is loaded even when snapping is off; ToggleAllAdvMatplanSettings and
        ' OnCheckSnapChange only decide whether it can be edited.
        nudSnapDist.Value = oCDAta.oCSettings.oBalancing.m_SnapDist

        'Mark inconsistent material area
        chkMarkIncMatArea.CheckState = oCDAta.oCSettings.oBalancing.m_MarkMatArea

        ' These snapshot values are taken after the controls are filled, from the stored settings;
        ' cmdStarten_Click later overwrites the stored settings, so only these copies keep the
        ' values from before the dialog.
        m_chkFreePmtPbOld = oCDAta.oCSettings.oBalancing.m_chkFreePlacement
        m_NoRowsOld = oCDAta.oCSettings.oBalancing.m_NoOfRows
        m_WlkWyRowsOld = oCDAta.oCSettings.oBalancing.m_WalkWy
        m_SnpOld = oCDAta.oCSettings.oBalancing.m_Snap
        m_SnpDistOld = oCDAta.oCSettings.oBalancing.m_SnapDist
        m_InCnstMatAreaOld = oCDAta.oCSettings.oBalancing.m_MarkMatArea
        m_Initializing = False

    End Sub

    ''' <summary>
    ''' Hides the advanced material planning frame and places the remaining frames, fields and
    ''' buttons at fixed pixel positions and sizes, making the dialog compact when the advanced
    ''' feature is absent.
    ''' </summary>
    Private Sub RestoreOldDialog()
        '----------------------------------------------------------------------
        'Function: RestoreOldDialog
        'Description: Restore Old dialog box
        'Parameters:
        'Return:
        'Created: 21.10.2010
        'Changed:
        'Comment:
        '----------------------------------------------------------------------

        'Hiding frmaeAdvMatpln
        FrameAdvMatpln.Hide()

        'Setting the old size of FrameIni
        Frame1.Size = New System.Drawing.Size(325, 113)

        ' First row: label and first station field; the following rows hold station length and
        ' width, material area width and drift bound.
        lblErsteStation.Location = New System.Drawing.Point(6, 15)
        lblErsteStation.Size = New System.Drawing.Size(118, 14)

        nudFirstStation.Location = New System.Drawing.Point(246, 13)
        nudFirstStation.Size = New System.Drawing.Size(73, 20)

        '2ND ROW 
        Label6.Location = New System.Drawing.Point(6, 40)
        Label6.Size = New System.Drawing.Size(93, 14)
        'Length of the default station (in meters)
        nudStationLength.Location = New System.Drawing.Point(105, 38)
        nudStationLength.Size = New System.Drawing.Size(57, 20)
        lblStationsBreite.Location = New System.Drawing.Point(165, 40)
        lblStationsBreite.Size = New System.Drawing.Size(91, 14)
        'Width of the default station (in meters)
        nudStationWidth.Location = New System.Drawing.Point(262, 38)
        nudStationWidth.Size = New System.Drawing.Size(57, 20)

        '3RD ROW
        'width of the default material area (in meters)
        Label5.Location = New System.Drawing.Point(6, 65)
        Label5.Size = New System.Drawing.Size(168, 14)
        'width of the default material area (in meters)
        nudMaterialAreaWidth.Location = New System.Drawing.Point(246, 63)
        nudMaterialAreaWidth.Size = New System.Drawing.Size(73, 20)

        '4TH ROW
        'Drift bound
        Label2.Location = New System.Drawing.Point(6, 90)
        Label2.Size = New System.Drawing.Size(80, 14)
        nudDriftBound.Location = New System.Drawing.Point(246, 88)
        nudDriftBound.Size = New System.Drawing.Size(73, 20)

        'Setting the old size of FrameLayout
        Frame2.Location = New System.Drawing.Point(8, 392)

        ' Layout and logistics frames move up to where the hidden advanced frame started, and the
        ' buttons sit below them.
        Frame2.Size = New System.Drawing.Size(321, 40)

        chkFixLayout.Location = New System.Drawing.Point(6, 17)
        chkFixLayout.Size = New System.Drawing.Size(297, 17)

        'Setting the old size of FrameLogisticsPlanning
        fraLogisticsPlanning.Location = New System.Drawing.Point(8, 432)
        fraLogisticsPlanning.Size = New System.Drawing.Size(321, 49)

        'Setting the old size of LogisticsPlanningMethod
        cmbLogisticsPlanning.Location = New System.Drawing.Point(6, 19)
        cmbLogisticsPlanning.Size = New System.Drawing.Size(309, 22)

        cmdStarten.Location = New System.Drawing.Point(192, 488)
        cmdStarten.Size = New System.Drawing.Size(67, 25)
        cmdAbbruch.Location = New System.Drawing.Point(264, 488)
        cmdAbbruch.Size = New System.Drawing.Size(67, 25)

    End Sub

    ''' <summary>
    ''' Validates the captured dialog values against the planning data and returns True only when
    ''' the end is reached; every early exit leaves the result False and removes the call stack
    ''' entry pushed at the start. Blocking checks come first; the two loops over alternative
    ''' processes only show warnings and do not change the result.
    ''' </summary>
    Private Function CheckLogicConsistency(Optional ByVal bSuppressMaterialMessage As Boolean = False) As Boolean
        ' The function result defaults to False, so each Exit Function before the final assignment
        ' reports failure.
        Dim sMessage As String
        Dim cStation As CD_Station
        Dim c As Integer
        Dim oVariant As CD_ProductVariant
        Dim oLockedArea As CD_LockedArea
        Dim oLockedArea1 As CD_LockedArea
        Dim oProcess As CD_Process
        Dim oAltProcess As CD_Process
        Dim sMessageHead As String
        Dim sMessageHead2 As String

        ' Pushed here and removed on each of the exits below, so the call stack stays balanced
        ' whichever check ends the function.
        oCCallStack.Add("CheckLogicConsistency")

        ' Test, ob Prozesse vorhanden sind
        For Each oVariant In oCDAta.colProductVariant
            ' Counts processes over all product variants; balancing is refused when the total is
            ' 0.
            c = c + oVariant.collProcessGraph.Count
        Next
        If c = 0 Then
            ' Keine Prozesse vorhanden
            sMessage = TT("No Processes available!")
            MsgBox(sMessage, MsgBoxStyle.Exclamation, TT("Balancing not feasible"))
            oCCallStack.RemoveLast()
            Exit Function
        End If
        ' Wegezeit größer als Taktzeit?
        If (m_dTaktzeit - m_dWegezeit <= 0) Then
            ' Rejected when walk time is not below takt time; example: takt 60 and walk 60 give 0,
            ' which fails.
            MessageBox.Show(TT("Walk Time must not exceed Takt Time."), _
                            TT("Balancing not feasible"), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            nudCycleTime.Focus()
            oCCallStack.RemoveLast()
            Exit Function
        End If

        ' Negative takt or walk time is rejected separately from the comparison above.
        If m_dTaktzeit < 0 Or m_dWegezeit < 0 Then
            MessageBox.Show(TT("The allowed time for Takt time or walk time may not be negative."), _
                            TT("Balancing not feasible"), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            oCCallStack.RemoveLast()
            Exit Function
        End If

        ' Time and space checks are delegated to the balancing object, which reports its own
        ' messages; the parameter suppresses the material message when free placement is checked.
        If oCBalancing.IsTimeOK(m_dTaktzeit, m_dWegezeit, m_dWegezeitred, CShort(m_iMaxKap)) = False Then
            oCCallStack.RemoveLast()
            Exit Function
        End If

        If oCBalancing.IsSpaceOK(m_dStationsLaenge, m_dMatStreifenBreite, bSuppressMaterialMessage) = False Then
            oCCallStack.RemoveLast()
            Exit Function
        End If

        ' Drift bound is in percent here; 100 or less fails, example: 100 fails, 101 passes.
        If m_dDriftBound <= 100.0 Then
            MessageBox.Show(TT("The drift area must be larger than 100%."), Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            oCCallStack.RemoveLast()
            Exit Function
        End If

        'Check DefaultStationLength > Len(Locked Area)

        Dim DefaultMatAreaWidth As Integer
        Dim DefaultStationLength As Integer

        ' Old defaults in millimetres, read before SaveData overwrites them.
        DefaultMatAreaWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
        DefaultStationLength = oCDAta.oCSettings.oProject.DefaultStationLength

        ' Locked areas are checked only with the new locked area feature and only when the
        ' material area width or station length shrinks; example: stored length 6000 against a new
        ' 5.5 m gives 6000 > 5500.
        If oFeature.IsNewLockedArea AndAlso _
           (oCDAta.oCSettings.oProject.DefaultMatAreaWidth > m_dMatStreifenBreite * 1000 _
           Or oCDAta.oCSettings.oProject.DefaultStationLength > m_dStationsLaenge * 1000) Then

            For Each cStation In oCDAta.oLine.collStations

                'Left Material Area

                For Each oLockedArea In cStation.oContainerArea(enumSide.S_LEFT).collLockedAreas
                    ' Locked areas with the full old default size are skipped here, because
                    ' SaveData resizes those to the new defaults.
                    If oLockedArea.lLength <> oCDAta.oCSettings.oProject.DefaultStationLength _
                        Or oLockedArea.lWidth <> oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then

                        ' Example: with a new length of 5.5 m, an area starting at 4000 with
                        ' length 2000 ends at 6000 > 5500 and is rejected.
                        If oLockedArea.lStartX + oLockedArea.lLength > m_dStationsLaenge * 1000 Then

                            sMessage = gFPrint(TT("Effective length of a locked area exceeds that of left material area of %1."), _
                                               oLockedArea.oFatherMatRel.oContainerArea.oStation.sName) & vbNewLine _
                                        & TT("Please adopt the data.")

                            MsgBox(sMessage, MsgBoxStyle.Information, TT("Invalid data"))

                            oCCallStack.RemoveLast()
                            Exit Function
                        End If

                        ' On the left side SaveData shifts positions by the width difference, so
                        ' an area whose start Y is smaller than the reduction would end up
                        ' outside; example: width 1000 to 0.8 m reduces by 200, and start Y 150 is
                        ' rejected.
                        If oCDAta.oCSettings.oProject.DefaultMatAreaWidth > m_dMatStreifenBreite * 1000 Then
                            If oLockedArea.lWidth <> oCDAta.oCSettings.oProject.DefaultMatAreaWidth _
                                AndAlso oCDAta.oCSettings.oProject.DefaultMatAreaWidth - m_dMatStreifenBreite * 1000 > oLockedArea.lStartY _
                                Then

                                sMessage = gFPrint(TT("Effective width of a locked area exceeds that of left material area of %1."), _
                                                   oLockedArea.oFatherMatRel.oContainerArea.oStation.sName) & vbNewLine _
                                          & TT("Please adopt the data.")

                                MsgBox(sMessage, MsgBoxStyle.Information, TT("Invalid data"))

                                oCCallStack.RemoveLast()
                                Exit Function
                            End If
                        End If
                    End If
                Next
                'Right Material Area

                For Each oLockedArea1 In cStation.oContainerArea(enumSide.S_RIGHT).collLockedAreas
                    ' Right side uses the same skip rule for full-size areas as the left side.
                    If oLockedArea1.lLength <> oCDAta.oCSettings.oProject.DefaultStationLength _
                        Or oLockedArea1.lWidth <> oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then

                        If oLockedArea1.lStartX + oLockedArea1.lLength > m_dStationsLaenge * 1000 Then
                            sMessage = gFPrint(TT("Effective length of a locked area exceeds that of right material area of %1."), _
                                               oLockedArea1.oFatherMatRel.oContainerArea.oStation.sName) & vbNewLine _
                                      & TT("Please adopt the data.")

                            MsgBox(sMessage, MsgBoxStyle.Information, TT("Invalid data"))

                            oCCallStack.RemoveLast()
                            Exit Function
                        End If

                        If oLockedArea1.lWidth <> oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then

                            ' On the right the far edge must fit the new width; example: start Y
                            ' 600 plus width 300 is 900, more than a new width of 800, and is
                            ' rejected.
                            If oLockedArea1.lStartY + oLockedArea1.lWidth > m_dMatStreifenBreite * 1000 Then

                                sMessage = gFPrint(TT("Effective width of a locked area exceeds that of right material area of %1."), _
                                                   oLockedArea1.oFatherMatRel.oContainerArea.oStation.sName) & vbNewLine _
                                          & TT("Please adopt the data.")

                                MsgBox(sMessage, MsgBoxStyle.Information, TT("Invalid data"))

                                oCCallStack.RemoveLast()
                                Exit Function
                            End If
                        End If
                    End If
                Next


            Next
        End If

        ' Warns when a linked process and one of its alternatives are linked to different start
        ' stations; Exit For leaves only the alternatives loop, so one warning at most per
        ' process, and the check goes on.
        For Each oVariant In oCDAta.colProductVariant

            For Each oProcess In oVariant.collProcessGraph

                If oProcess.HasStationLinkeage Then
                    For Each oAltProcess In oProcess.GetAlternativeProc()
                        If oAltProcess.HasStationLinkeage() Then
                            If oAltProcess.lStatFrom <> oProcess.lStatFrom Then
                                sMessageHead = TT("Consistency violation during automatic balancing!") & vbNewLine & vbNewLine & _
                                                TT("The Station linkage of some alternative processes is different!") & vbNewLine
                                sMessage = sMessageHead & gFPrint(TT("Process: %1 (No. %2) - Station linkage %3-%4"), Trim(oProcess.sName), oProcess.sNR, oProcess.lStatFrom, oProcess.lStatTo) + vbNewLine + vbNewLine
                                sMessage = sMessage & gFPrint(TT("The result of the automatic balancing will possibly be incorrect."))
                                MessageBox.Show(Me, sMessage, TT("Consistency violation during automatic balancing"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit For
                            End If
                        End If
                    Next
                End If

            Next
        Next

        ' Warns when a process's work area does not overlap that of an alternative; like the
        ' previous loop this does not make the function fail.
        For Each oVariant In oCDAta.colProductVariant

            For Each oProcess In oVariant.collProcessGraph
                'If any alternative process body points different, throw an error msg
                For Each oAltProcess In oProcess.GetAlternativeProc()
                    If oProcess.oWorkArea.IsOverlapping(oAltProcess.oWorkArea) = False Then
                        sMessageHead2 = TT("Consistency violation during automatic balancing!") & vbNewLine & vbNewLine & _
                                            TT("The body points of alternative processes is different!") & vbNewLine
                        sMessage = sMessageHead2 & gFPrint(TT("Process: %1 (No. %2) - %3"), Trim(oProcess.sName), oProcess.sNR, oProcess.oWorkArea.GetName()) + vbNewLine + vbNewLine

                        sMessage = sMessage & gFPrint(TT("The result of the automatic balancing will possibly be incorrect."))
                        MessageBox.Show(Me, sMessage, TT("Consistency violation during automatic balancing"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit For
                    End If
                Next
            Next

        Next


        ' Reached only after every blocking check has passed.
        CheckLogicConsistency = True
        oCCallStack.RemoveLast()

    End Function

    ''' <summary>
    ''' Writes the captured dialog values into the planning data and adapts the layout to changed
    ''' geometry. Change flags are computed against stored values before they are overwritten; old
    ''' default sizes are kept in locals because the later shifts use the difference between old and
    ''' new. Stations, material relations, locked areas and bins are then repositioned, and the
    ''' method returns RV_TRUE when it completes.
    ''' </summary>
    Friend Function SaveData() As enumReturnValue
        ' Flags for station length, station width, material area width and logistics method that
        ' differ from the stored values.
        Dim bLengthNOK As Boolean = False
        Dim bWidthNOK As Boolean = False
        Dim bLogistPlanNOK As Boolean = False
        Dim bIsValueChanged As Boolean = False
        Dim cStation As CD_Station
        Dim Geometry As CD_Workplace
        Dim i As Integer
        Dim iTmpolP As Integer
        Dim c As CD_Station
        Dim cMatRel As CD_MaterialRelation
        Dim cMatRel1 As CD_MaterialRelation
        Dim oLockedArea As CD_LockedArea
        Dim oLockedArea1 As CD_LockedArea

        ' Shows the wait cursor for the rest of the update.
        Me.Cursor = Cursors.WaitCursor


        ' Compared in whole millimetres; example: 5.5 m gives 5500, which against a stored 6000
        ' sets the length flag.
        If CInt(nudStationLength.Value * 1000) <> oCDAta.oCSettings.oProject.DefaultStationLength Then
            bLengthNOK = True
        End If
        If CInt(nudStationWidth.Value * 1000) <> oCDAta.oCSettings.oProject.DefaultStationWidth Then
            bWidthNOK = True
        End If

        If CInt(nudMaterialAreaWidth.Value * 1000) <> oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
            bIsValueChanged = True
        End If

        ' The stored method is mapped to a list index in the same way InitData does before
        ' comparing.
        If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) = False Then
            If cmbLogisticsPlanning.SelectedIndex <> oCDAta.oCSettings.oBalancing.eLogisticsPlanning Then
                bLogistPlanNOK = True
            End If
        Else
            iTmpolP = Int(oCDAta.oCSettings.oBalancing.eLogisticsPlanning)
            If iTmpolP > enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                iTmpolP = iTmpolP - 1
            End If
            If cmbLogisticsPlanning.SelectedIndex <> iTmpolP Then
                bLogistPlanNOK = True
            End If
        End If

        oCDAta.oCSettings.oBalancing.sName = txtBezeichnung.Text

        oCDAta.bFixLayout = chkFixLayout.Checked

        ' Time values come from the m_ fields set in cmdStarten_Click, not from the controls.
        oCDAta.oCSettings.oBalancing.oTimePremises.setdCycleTime(m_dTaktzeit)
        ' set calculation Period

        oCDAta.oCSettings.oBalancing.dCalculationPeriod = m_dCalculationPeriod
        oCDAta.oCSettings.oBalancing.SetMultiCycleMaximum(m_iMaxKap)

        oCDAta.oCSettings.oBalancing.oTimePremises.setdWayTime(m_dWegezeit)

        oCDAta.oCSettings.oBalancing.oTimePremises.setdWayTimeReduced(m_dWegezeitred)

        oCDAta.oCSettings.oBalancing.oTimePremises.setdSetupTime(m_dRuestzeit)

        ' The reduced setup time is always stored as 0.
        oCDAta.oCSettings.oBalancing.oTimePremises.dSetupTimeReduced = 0

        oCDAta.oCSettings.oBalancing.lNumberOffset = m_iIndex

        Dim DefaultMatAreaWidth As Integer
        Dim DefaultStationLength As Integer

        ' Old defaults captured before the next lines replace them; every delta below is new minus
        ' these values.
        DefaultMatAreaWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
        DefaultStationLength = oCDAta.oCSettings.oProject.DefaultStationLength

        ' Metres from the fields back to millimetres; example: 0.8 becomes 800.
        oCDAta.oCSettings.oProject.DefaultMatAreaWidth = nudMaterialAreaWidth.Value * 1000
        oCDAta.oCSettings.oProject.DefaultStationLength = nudStationLength.Value * 1000
        oCDAta.oCSettings.oProject.DefaultStationWidth = nudStationWidth.Value * 1000

        ' Percent back to fraction; example: 120 becomes 1.2.
        oCDAta.oCSettings.oBalancing.SetdSchranke(m_dDriftBound / 100)

        ' Without a station-related change each workplace geometry is refreshed one by one; with
        ' one the whole data object is refreshed.
        If Not m_bChangeStation Then
            For Each cStation In oCDAta.oLine.collStations
                For Each Geometry In cStation.collWorkPlace
                    oCViewController.Submit(Geometry, enumHint.H_UPDATE)
                Next Geometry
            Next cStation
        Else
            oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
        End If


        ' With advanced planning or free placement, every bin in both outside corners gets its Y
        ' reset; the collections are indexed from 1.
        If oFeature.IsAdvMatPlan Or m_chkFreePmtPb = System.Windows.Forms.CheckState.Checked Then
            'All bin positions need to revert back to defaults
            For Each c In oCDAta.oLine.collStations

                For i = 1 To c.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Count
                    cMatRel = c.oContainerArea(enumSide.S_LEFT).oOutsideCorner.collMatRelation.Item(i)
                    cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                Next i

                For i = 1 To c.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Count
                    cMatRel = c.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.collMatRelation.Item(i)
                    cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                Next i
            Next
        End If

        'Update code change: Regardless of if DCs has been enabled or not,
        'we move partsbins from bay bottom up in taking part of setting the
        'default material area width
        If oCDAta.oLine.collStations.Count > 0 Then
            ' Stations are laid end to end from 0; example: length 5000 gives X positions 0, 5000,
            ' 10000, and each matrix is rebuilt after its position changes.
            If bLengthNOK Then
                i = 0
                For Each c In oCDAta.oLine.collStations
                    c.pGeometry.RealX = i * (oCDAta.oCSettings.oProject.DefaultStationLength)
                    c.pGeometry.InitTransformationMatrix()
                    i += 1
                Next c
            End If

            'If field width has changed
            If bIsValueChanged Or bWidthNOK Then
                i = 0
                For Each c In oCDAta.oLine.collStations
                    ' Left area Y is half the station width minus half the material width and the
                    ' right area is the mirror; example: station 4000, material 1000 gives 1500
                    ' and -1500.
                    c.oContainerArea(enumSide.S_LEFT).pGeometry.RealY = (oCDAta.oCSettings.oProject.DefaultStationWidth / 2) - (oCDAta.oCSettings.oProject.DefaultMatAreaWidth / 2)
                    c.oContainerArea(enumSide.S_LEFT).pGeometry.InitTransformationMatrix()
                    c.oContainerArea(enumSide.S_RIGHT).pGeometry.RealY = c.oContainerArea(enumSide.S_LEFT).pGeometry.RealY * -1
                    c.oContainerArea(enumSide.S_RIGHT).pGeometry.InitTransformationMatrix()

                    i += 1
                    ' Left material relations move by the width difference, are clamped at 0, and
                    ' are reset when they no longer fit; example: old 1000, new 800: Y 300 becomes
                    ' 100, Y 150 becomes 0.
                    For Each cMatRel In c.oContainerArea(enumSide.S_LEFT).collMatRelation
                        ' With advanced planning sizes are recalculated only when the width
                        ' shrinks, and shelf and locked relations are skipped; without it only
                        ' fixed-position relations are moved.
                        If oFeature.IsAdvMatPlan Then
                            If Not cMatRel.bIsLockedArea And Not cMatRel.bIsInShelf Then
                                If oCDAta.oCSettings.oProject.DefaultMatAreaWidth < DefaultMatAreaWidth Then
                                    cMatRel.RecalcMaterialAreaSize()
                                End If
                                cMatRel.pGeometry.Y = cMatRel.pGeometry.Y + (oCDAta.oCSettings.oProject.DefaultMatAreaWidth - DefaultMatAreaWidth)

                                If cMatRel.pGeometry.Y < 0 Then
                                    cMatRel.pGeometry.Y = 0
                                End If

                                If cMatRel.pGeometry.Y + cMatRel.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                    cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                                End If
                            End If

                            ' Locked relations are moved only when their width differs from the
                            ' old default width, and their start Y follows the relation's new Y.
                            If oFeature.IsNewLockedArea And cMatRel.bIsLockedArea Then
                                If Not (cMatRel.oLockedArea.lLength = DefaultStationLength And cMatRel.oLockedArea.lWidth = DefaultMatAreaWidth) _
                                    And Not cMatRel.oLockedArea.lWidth = DefaultMatAreaWidth Then
                                    If oCDAta.oCSettings.oProject.DefaultMatAreaWidth < DefaultMatAreaWidth Then
                                        cMatRel.RecalcMaterialAreaSize()
                                    End If
                                    cMatRel.pGeometry.Y = cMatRel.pGeometry.Y + (oCDAta.oCSettings.oProject.DefaultMatAreaWidth - DefaultMatAreaWidth)

                                    If cMatRel.pGeometry.Y < 0 Then
                                        cMatRel.pGeometry.Y = 0
                                    End If

                                    If cMatRel.pGeometry.Y + cMatRel.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                        cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                                    End If

                                    cMatRel.oLockedArea.lStartY = cMatRel.pGeometry.Y
                                End If

                            End If

                        Else
                            ' Without advanced planning only fixed-position relations are moved,
                            ' and their size is always recalculated first.
                            If Not cMatRel.bIsLockedArea And cMatRel.bFixPos And Not cMatRel.bIsInShelf Then
                                cMatRel.RecalcMaterialAreaSize()
                                cMatRel.pGeometry.Y = cMatRel.pGeometry.Y + (oCDAta.oCSettings.oProject.DefaultMatAreaWidth - DefaultMatAreaWidth)

                                If cMatRel.pGeometry.Y < 0 Then
                                    cMatRel.pGeometry.Y = 0
                                End If
                                If cMatRel.pGeometry.Y + cMatRel.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                    cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                                End If
                            End If

                            If oFeature.IsNewLockedArea And cMatRel.bIsLockedArea Then
                                If Not (cMatRel.oLockedArea.lLength = DefaultStationLength And cMatRel.oLockedArea.lWidth = DefaultMatAreaWidth) _
                                    And Not cMatRel.oLockedArea.lWidth = DefaultMatAreaWidth Then
                                    cMatRel.RecalcMaterialAreaSize()
                                    cMatRel.pGeometry.Y = cMatRel.pGeometry.Y + (oCDAta.oCSettings.oProject.DefaultMatAreaWidth - DefaultMatAreaWidth)
                                    If cMatRel.pGeometry.Y < 0 Then
                                        cMatRel.pGeometry.Y = 0
                                    End If
                                    If cMatRel.pGeometry.Y + cMatRel.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                        cMatRel.ResetYCoordinate(enumSide.S_NOTHING)
                                    End If
                                    cMatRel.oLockedArea.lStartY = cMatRel.pGeometry.Y
                                End If
                            End If
                        End If


                    Next cMatRel

                    ' Right relations are not shifted; one that sticks out is pushed back inside;
                    ' example: new width 800, total width 300, Y 600 becomes 500.
                    For Each cMatRel1 In c.oContainerArea(enumSide.S_RIGHT).collMatRelation
                        If oFeature.IsAdvMatPlan Then
                            If Not cMatRel1.bIsLockedArea And Not cMatRel1.bIsInShelf Then
                                If oCDAta.oCSettings.oProject.DefaultMatAreaWidth < DefaultMatAreaWidth Then
                                    cMatRel1.RecalcMaterialAreaSize()
                                End If
                                If cMatRel1.pGeometry.Y + cMatRel1.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                    cMatRel1.pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - cMatRel1.GetTotalWidth
                                End If
                            End If
                        Else
                            If Not cMatRel1.bIsLockedArea And cMatRel1.bFixPos And Not cMatRel1.bIsInShelf Then
                                cMatRel1.RecalcMaterialAreaSize()
                                If cMatRel1.pGeometry.Y + cMatRel1.GetTotalWidth > oCDAta.oCSettings.oProject.DefaultMatAreaWidth Then
                                    cMatRel1.pGeometry.Y = oCDAta.oCSettings.oProject.DefaultMatAreaWidth - cMatRel1.GetTotalWidth
                                End If
                            End If
                        End If

                    Next cMatRel1

                Next c
            End If

            ' One message covers the combination of length and width changes; the other two cover
            ' each change alone.
            If bLengthNOK And (bIsValueChanged Or bWidthNOK) Then
                Dim sbMsgBox As New System.Text.StringBuilder

                With sbMsgBox
                    .AppendLine(TT("You have changed station geometry."))
                    .Append(TT("When you save the stations and their material areas will be set back to their original position in the layout."))
                    System.Windows.Forms.MessageBox.Show(sbMsgBox.ToString(), Text, _
                                                                  MessageBoxButtons.OK, _
                                                                  MessageBoxIcon.Warning)
                End With

                sbMsgBox = Nothing
            ElseIf bLengthNOK Then
                MsgBox(TT("You have changed the station length.") & vbCrLf & _
                       TT("When you save the stations will be set back to their original position in the layout.") _
                       , MsgBoxStyle.Exclamation, Nothing)
            ElseIf bIsValueChanged Or bWidthNOK Then
                MsgBox(TT("You have changed the station width or material area width.") & vbCrLf & _
                       TT("When you save the material areas will be set back to their original position in the layout.") _
                       , MsgBoxStyle.Exclamation, Nothing)
            End If

            'Iterate with the locked areas, so they fit into the new station length
            oCDAta.UpdateLockedAreasToNewStationLength()
        End If

        ' cmdStarten_Click has already written the new free placement state into the settings, so
        ' a difference from the InitData snapshot means the user switched it in this dialog.
        If Not m_chkFreePmtPbOld = oCDAta.oCSettings.oBalancing.m_chkFreePlacement Then

            ' Switching free placement on recalculates both outside corners, redistributes merged
            ' bins and refreshes the view.
            If m_chkFreePmtPbOld = System.Windows.Forms.CheckState.Unchecked And _
               oCDAta.oCSettings.oBalancing.m_chkFreePlacement = System.Windows.Forms.CheckState.Checked Then

                ' oOutsideCorner is being re-calculated when m_chkFreePmtPbOld = System.Windows.Forms.CheckState.Checked
                ' to take into account of the current mat relation which need to cater for height, therefore need to recalculate oOutsideCorner here
                For Each cStation In oCDAta.oLine.collStations
                    cStation.oContainerArea(enumSide.S_LEFT).CalcOutsideCornerPosition()
                    cStation.oContainerArea(enumSide.S_RIGHT).CalcOutsideCornerPosition()
                Next
                'redistribute merged part bin after old balancing parameters is back
                oCDAta.ReDistMergedPBsFrmOldBal()
                oCViewController.Submit(oCDAta, enumHint.H_UPDATE)

            End If

            ' Switching it off reassigns containers to the areas, recalculates positions and
            ' forces the logistics method to be reapplied below.
            If m_chkFreePmtPbOld = System.Windows.Forms.CheckState.Checked And _
                        oCDAta.oCSettings.oBalancing.m_chkFreePlacement = System.Windows.Forms.CheckState.Unchecked Then

                For Each cStation In oCDAta.oLine.collStations
                    cStation.AssignAllOCContainersToCA()
                    cStation.CalcContainerPositions(True)
                Next
                oCViewController.Submit(oCDAta, enumHint.H_UPDATE)
                bLogistPlanNOK = True

            End If
        End If

        ' Captured advanced values are written again here, together with the colour, which only
        ' this method stores.
        oCDAta.oCSettings.oBalancing.m_chkFreePlacement = m_chkFreePmtPb
        oCDAta.oCSettings.oBalancing.m_NoOfRows = m_NoRows
        oCDAta.oCSettings.oBalancing.m_WalkWy = CDec(m_WlkWyRows)
        oCDAta.oCSettings.oBalancing.m_Snap = m_Snp
        oCDAta.oCSettings.oBalancing.m_SnapDist = m_SnpDist
        oCDAta.oCSettings.oBalancing.m_MarkMatArea = m_InCnstMatArea
        oCDAta.oCSettings.oBalancing.m_color = m_Clr

        ' When the logistics method changed, the list index is stored, with the DC shift undone
        ' (index above the station value plus one), and material planning attributes are rebuilt
        ' with the variant matching the advanced planning state.
        If bLogistPlanNOK Then
            'set enhanced logistics
            If oFeature.IsFeatureSet(enumFeature.F_ENHANCED_LOGISTICS) = True Then

                'check whether enable DC_CONFIG (F1 or F2 licence)
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = cmbLogisticsPlanning.SelectedIndex
                If oFeature.IsFeatureSet(enumFeature.F_DC_CONFIG) = True Then
                    If cmbLogisticsPlanning.SelectedIndex > enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION Then
                        oCDAta.oCSettings.oBalancing.eLogisticsPlanning = cmbLogisticsPlanning.SelectedIndex + 1
                    End If
                End If
                'When switching OFF of advance material planning, recalculate
                'MAREA
                If oFeature.IsAdvMatPlan Then
                    oCDAta.InitMaterialPlanningAttributesForAllProcsNew(True)
                Else
                    oCDAta.InitMaterialPlanningAttributesForAllProcs(True, True)
                End If
            Else
                ' Without enhanced logistics the stored method becomes LP_NONE.
                oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_NONE
            End If
        End If

        ' Growing width with unchanged or larger length recalculates bin positions in the outside
        ' corners; shrinking width or length rearranges both material areas of every station
        ' instead.
        If oFeature.IsAdvMatPlan Then

            'Snapping of PartBins if change of LockedArea 
            'to Default MatAeraWidth and length
            If oCDAta.oCSettings.oProject.DefaultMatAreaWidth > DefaultMatAreaWidth _
               And oCDAta.oCSettings.oProject.DefaultStationLength >= DefaultStationLength Then

                For Each cStation In oCDAta.oLine.collStations
                    For Each cMatRel In cStation.oContainerArea(enumSide.S_LEFT).collMatRelation

                    Next

                    If oFeature.IsAdvMatPlan Then
                        cStation.oContainerArea(enumSide.S_LEFT).oOutsideCorner.CalcContainerPositions()
                        cStation.oContainerArea(enumSide.S_RIGHT).oOutsideCorner.CalcContainerPositions()
                    End If

                Next cStation
            Else
                If oCDAta.oCSettings.oProject.DefaultMatAreaWidth < DefaultMatAreaWidth _
                    Or oCDAta.oCSettings.oProject.DefaultStationLength < DefaultStationLength Then

                    For Each cStation In oCDAta.oLine.collStations
                        oCDAta.lRearrangeMatArea(cStation.oContainerArea(enumSide.S_RIGHT), True)
                        oCDAta.lRearrangeMatArea(cStation.oContainerArea(enumSide.S_LEFT), True)
                    Next

                End If
            End If

        End If


        ' Locked areas that had the full old default size are reset to the origin and resized to
        ' the new defaults, with their relation's geometry; those with the old default width but
        ' another length only take the new width.
        If oFeature.IsNewLockedArea Then
            For Each c In oCDAta.oLine.collStations

                For Each oLockedArea In c.oContainerArea(enumSide.S_LEFT).collLockedAreas

                    If oLockedArea.lLength = DefaultStationLength _
                        And oLockedArea.lWidth = DefaultMatAreaWidth Then

                        oLockedArea.lStartX = 0
                        oLockedArea.lStartY = 0
                        oLockedArea.lLength = oCDAta.oCSettings.oProject.DefaultStationLength
                        oLockedArea.lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
                        oLockedArea.lStart = 0
                        oLockedArea.lEnd = oCDAta.oCSettings.oProject.DefaultStationLength

                        oLockedArea.oFatherMatRel.pGeometry.X = 0
                        oLockedArea.oFatherMatRel.pGeometry.Y = 0
                        oLockedArea.oFatherMatRel.pGeometry.Length = oCDAta.oCSettings.oProject.DefaultStationLength
                        oLockedArea.oFatherMatRel.pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oCViewController.Submit(oLockedArea, enumHint.H_UPDATE)
                    End If

                    If Not oLockedArea.lLength = DefaultStationLength _
                        And oLockedArea.lWidth = DefaultMatAreaWidth Then

                        oLockedArea.lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oLockedArea.oFatherMatRel.pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oCViewController.Submit(oLockedArea, enumHint.H_UPDATE)
                    End If

                Next

                For Each oLockedArea1 In c.oContainerArea(enumSide.S_RIGHT).collLockedAreas

                    If oLockedArea1.lLength = DefaultStationLength _
                        And oLockedArea1.lWidth = DefaultMatAreaWidth Then

                        oLockedArea1.lStartX = 0
                        oLockedArea1.lStartY = 0
                        oLockedArea1.lLength = oCDAta.oCSettings.oProject.DefaultStationLength
                        oLockedArea1.lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth
                        oLockedArea1.lStart = 0
                        oLockedArea1.lEnd = oCDAta.oCSettings.oProject.DefaultStationLength

                        oLockedArea1.oFatherMatRel.pGeometry.X = 0
                        oLockedArea1.oFatherMatRel.pGeometry.Y = 0
                        oLockedArea1.oFatherMatRel.pGeometry.Length = oCDAta.oCSettings.oProject.DefaultStationLength
                        oLockedArea1.oFatherMatRel.pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oCViewController.Submit(oLockedArea1, enumHint.H_UPDATE)
                    End If

                    If Not oLockedArea1.lLength = DefaultStationLength _
                        And oLockedArea1.lWidth = DefaultMatAreaWidth Then

                        oLockedArea1.lWidth = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oLockedArea1.oFatherMatRel.pGeometry.Width = oCDAta.oCSettings.oProject.DefaultMatAreaWidth

                        oCViewController.Submit(oLockedArea1, enumHint.H_UPDATE)
                    End If

                Next

            Next
        End If


        ' Runs last so inconsistency marks reflect all of the changes above.
        oCDAta.MarkAllInconsistentMatArea()

        SaveData = enumReturnValue.RV_TRUE
    End Function 'SaveData

    ''' <summary>
    ''' Stores the mode and adapts title, size, buttons and visible fields. Heights are given in
    ''' twips and converted; at 96 DPI 15 twips make one pixel, so 4900 twips come to about 327
    ''' pixels.
    ''' </summary>
    Public Sub SetShowMode(ByVal eMode As modS_HelperFunctions.enumShowMode)

        m_eMode = eMode
        Select Case m_eMode
            Case modS_HelperFunctions.enumShowMode.SM_E5
                Text = TT("Parameter for Automatic Balancing")
            Case modS_HelperFunctions.enumShowMode.SM_NEW
                Text = TT("Parameters for new planning")
                ' New planning mode makes the dialog shorter, hides the first station field and
                ' shows a name field preset to NewPlanning.
                Me.Height = VB6.TwipsToPixelsY(4900)
                cmdStarten.Top = VB6.TwipsToPixelsY(4000)
                cmdStarten.Text = "OK"
                ToolTip1.SetToolTip(cmdStarten, TT("accept parameter(s)"))
                cmdAbbruch.Top = VB6.TwipsToPixelsY(4000)

                nudFirstStation.Visible = False
                With txtBezeichnung
                    .Visible = True
                    .Text = "NewPlanning"
                    .Top = VB6.TwipsToPixelsY(4000)
                End With
                lblErsteStation.Visible = False
                lblBez.Visible = True
                lblBez.Top = VB6.TwipsToPixelsY(3800)
            ' Read-only mode hides the OK button, turns Cancel into the default Close button and
            ' locks every text box.
            Case modS_HelperFunctions.enumShowMode.SM_READONLY
                Text = TT("Planning-Parameter")
                Me.Height = VB6.TwipsToPixelsY(4500)
                cmdStarten.Visible = False
                cmdAbbruch.Top = VB6.TwipsToPixelsY(3700)
                cmdAbbruch.Text = TT("Cl&ose")
                VB6.SetDefault(cmdAbbruch, True)
                nudFirstStation.Visible = False
                txtBezeichnung.Visible = False
                lblErsteStation.Visible = False
                lblBez.Visible = False
                gSetAllTextsLocked(Me, True, "TextBox")
        End Select ' Mode-Weiche

    End Sub 'SetShowMode

#Region "UserInput"

    ''' <summary>
    ''' Tag is the result channel for the caller: FALSE here, TRUE or UNDO from cmdStarten_Click.
    ''' Hide keeps the form instance, so its values can still be read.
    ''' </summary>
    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
        Me.Tag = "FALSE"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Validates the input, captures the values, writes the advanced planning settings and runs the
    ''' consistency check; any validation failure returns without hiding, so the dialog stays open.
    ''' </summary>
    Private Sub cmdStarten_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStarten.Click
        Dim sMethodeName As String = "dlgProjectSettings.cmdStarten_Click"

        oCCallStack.Add(sMethodeName)
        ' Runtime errors jump to the label below, which reports them and sets UNDO.
        On Error GoTo cmdStarten_Click_Err
        ' Ask if calculation period < taktzeit
        m_bOKClicked = True
        ' CheckInput runs first and may set the calculation period to the cycle time, so the
        ' values read after it already include that choice.
        If Not CheckInput() Then
            oCCallStack.RemoveLast()
            Exit Sub
        End If

        m_dTaktzeit = nudCycleTime.Value
        m_dCalculationPeriod = nudCalcPeriod.Value
        m_dWegezeit = nudSingleCycle.Value
        m_dWegezeitred = nudAdditionMultiCycle.Value
        m_iMaxKap = nudMaxCap.Value
        m_dDriftBound = nudDriftBound.Value
        m_dRuestzeit = nudIdleTimeAutomaticStation.Value
        m_iIndex = nudFirstStation.Value
        m_dStationsLaenge = nudStationLength.Value
        m_dMatStreifenBreite = nudMaterialAreaWidth.Value

        ' Check states are stored as integers: Unchecked 0, Checked 1, Indeterminate 2.
        m_chkFreePmtPb = chkAdvMatPlanning.CheckState         'free PMTPB placement
        m_NoRows = nudRowsMatArea.Value                      'no. of rows in a material area
        m_WlkWyRows = nudRowGap.Value                        'Walkway between rows of PMTPB in m
        m_SnpDist = nudSnapDist.Value                        'Snap at distance in m
        m_Snp = chkSnap.CheckState                           ' to snap parts bin for material usage

        m_InCnstMatArea = chkMarkIncMatArea.CheckState        'Inconsistent Material Area

        ' Bitwise And of the two states; with both Checked it is 1 And 1 = 1, so the colour box
        ' colour is captured.
        If m_chkFreePmtPb And m_InCnstMatArea Then
            m_Clr = ColorBox.BackColor
        End If

        ' Written before the consistency check; if the check fails these settings are already
        ' stored even though the dialog stays open.
        oCDAta.oCSettings.oBalancing.m_chkFreePlacement = chkAdvMatPlanning.CheckState
        oCDAta.oCSettings.oBalancing.m_NoOfRows = nudRowsMatArea.Value
        oCDAta.oCSettings.oBalancing.m_WalkWy = nudRowGap.Value
        oCDAta.oCSettings.oBalancing.m_Snap = chkSnap.CheckState
        oCDAta.oCSettings.oBalancing.m_SnapDist = nudSnapDist.Value
        oCDAta.oCSettings.oBalancing.m_MarkMatArea = chkMarkIncMatArea.CheckState


        ' With free placement the material message of the space check is suppressed.
        If chkAdvMatPlanning.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Not CheckLogicConsistency(True) Then
                oCCallStack.RemoveLast()
                Exit Sub
            End If
        Else
            If Not CheckLogicConsistency() Then
                oCCallStack.RemoveLast()
                Exit Sub
            End If
        End If

' The normal path also reaches this label; Err.Number is then 0, so the result is TRUE and the
' dialog hides.
cmdStarten_Click_Err:
        If Err.Number <> 0 Then
            gReportError(sMethodeName, Err.Number, Err.Description)
            Me.Tag = "UNDO"
        Else
            Me.Tag = "TRUE"
        End If
        Me.Hide()
        oCCallStack.RemoveLast()
    End Sub

    ''' <summary>
    ''' A fixed layout also disables the logistics method, not only the geometry fields.
    ''' </summary>
    Private Sub chkFixLayout_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFixLayout.CheckStateChanged
        If chkFixLayout.CheckState = CheckState.Checked Then
            nudStationWidth.Enabled = False
            nudStationLength.Enabled = False
            nudMaterialAreaWidth.Enabled = False
            cmbLogisticsPlanning.Enabled = False
        Else
            nudStationWidth.Enabled = True
            nudStationLength.Enabled = True
            nudMaterialAreaWidth.Enabled = True
            cmbLogisticsPlanning.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Both the calculation period and the cycle time run the same comparison whenever either
    ''' changes.
    ''' </summary>
    Private Sub nudCalcPeriod_nudCycleTime_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudCalcPeriod.ValueChanged, nudCycleTime.ValueChanged

        lCompareTaktPeriod()

    End Sub

    ''' <summary>
    ''' Changing the first station index marks a station change for the refresh choice in SaveData.
    ''' </summary>
    Private Sub nudFirstStation_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudFirstStation.ValueChanged

        m_bChangeStation = True

    End Sub

    ' field width has changed 
    Private Sub nudMaterialAreaWidth_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudMaterialAreaWidth.ValueChanged

        ' Geometry changes block fixing the layout until the data is saved, unless the layout is
        ' already fixed.
        m_bChangeStation = True
        If chkFixLayout.CheckState = CheckState.Unchecked Then
            chkFixLayout.Enabled = False
            ToolTip1.SetToolTip(Frame2, TT("To fix the layout you have to save first."))
        End If

    End Sub

    Private Sub nudDriftBound_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudDriftBound.ValueChanged

        ' The drift bound also counts as a station change, so SaveData refreshes the whole data
        ' object.
        m_bChangeStation = True

    End Sub

    'Station Width changed
    Private Sub nudStationWidth_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudStationWidth.ValueChanged

        m_bChangeStation = True
        If chkFixLayout.CheckState = CheckState.Unchecked Then
            chkFixLayout.Enabled = False
            ToolTip1.SetToolTip(Frame2, TT("To fix the layout you have to save first."))
        End If

    End Sub

    ' station length has changed 
    Private Sub nudStationLength_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudStationLength.ValueChanged

        m_bChangeStation = True
        If chkFixLayout.CheckState = CheckState.Unchecked Then
            chkFixLayout.Enabled = False
            ToolTip1.SetToolTip(Frame2, TT("To fix the layout you have to save first."))
        End If

    End Sub

    ''' <summary>
    ''' Each numeric field's Enter records the current cycle time, the baseline lCompareTaktPeriod
    ''' uses, and then selects the field's text.
    ''' </summary>
    Private Sub nudSelectAllOnEnter(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles nudCalcPeriod.Enter, nudIdleTimeAutomaticStation.Enter, nudStationLength.Enter, nudSingleCycle.Enter, nudStationWidth.Enter, nudMaxCap.Enter, nudMaterialAreaWidth.Enter, nudFirstStation.Enter, nudDriftBound.Enter, nudCycleTime.Enter, nudAdditionMultiCycle.Enter
        If Not TypeOf sender Is NumericUpDown Then
            Exit Sub
        End If
        ' For calculation period vs takt time against user input
        m_cycleTime = nudCycleTime.Value
        Dim nud As NumericUpDown = CType(sender, NumericUpDown)
        ' Selects as many characters as the value's text form; example: 12.5 selects 4.
        nud.Select(0, nud.Value.ToString.Length)
    End Sub
    ''' <summary>
    ''' Plays the exclamation sound and moves the focus to the field that failed.
    ''' </summary>
    Private Sub FocusFalseInput(ByVal nud As NumericUpDown)
        My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
        nud.Focus()
    End Sub
    ''' <summary>
    ''' Checks the geometry fields and, only after OK, offers to set the calculation period to the
    ''' cycle time. It returns True once the geometry passes, whichever answer is given to the
    ''' prompt.
    ''' </summary>
    Public Function CheckInput() As Boolean
        CheckInput = False
        ' Both material areas must fit inside the station width; example: station 3, material 1.5
        ' gives 3 <= 3, which fails.
        If nudStationWidth.Value <= nudMaterialAreaWidth.Value * 2 Then
            Dim sbMsgBox As New System.Text.StringBuilder

            With sbMsgBox
                .AppendLine(TT("The material areas width is larger than the station width!"))
                .Append(TT("Please change the value."))
                System.Windows.Forms.MessageBox.Show(sbMsgBox.ToString(), Text, _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Warning)
            End With

            sbMsgBox = Nothing

            FocusFalseInput(nudMaterialAreaWidth)
        ElseIf nudStationLength.Value <= 0 Then
            FocusFalseInput(nudStationLength)
        ElseIf nudStationWidth.Value <= Math.Max(0, nudMaterialAreaWidth.Value * 2) Then
            FocusFalseInput(nudStationWidth)
        ElseIf nudMaterialAreaWidth.Value <= 0 Then
            FocusFalseInput(nudMaterialAreaWidth)
        Else
            ' The period is brought up to date before the prompt; values are compared rounded to 5
            ' decimals, so 60.000001 and 60 count as equal.
            If m_bOKClicked Then
                lCompareTaktPeriod()
                ' if calculation period < taktzeit 
                If Math.Round(nudCycleTime.Value, 5) <> Math.Round(nudCalcPeriod.Value, 5) Then
                    Dim dr As System.Windows.Forms.DialogResult
                    dr = MessageBox.Show(TT("The calculation period is different to the Takt time") & vbNewLine & _
                                       TT("Shall the calculation period be adopted to the takt time?"), _
                                       TT("Parameter for Automatic Balancing"), _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Warning)
                    If dr = Windows.Forms.DialogResult.Yes Then
                        nudCalcPeriod.Value = nudCycleTime.Value
                    End If
                End If
            End If
            ' The OK flag is cleared so the prompt does not repeat unless OK is clicked again.
            CheckInput = True
            m_bOKClicked = False
        End If
    End Function

    ''' <summary>
    ''' A calculation period at or below the recorded cycle time follows the current cycle time;
    ''' example: recorded 60, period 60, cycle changed to 70 gives period 70, while a period of 100
    ''' stays.
    ''' </summary>
    Private Sub lCompareTaktPeriod()
        If Math.Round(m_cycleTime, 5) >= Math.Round(nudCalcPeriod.Value, 5) Then
            nudCalcPeriod.Value = nudCycleTime.Value
        End If
    End Sub
    ''' <summary>
    ''' Checking the box enables the colour box and shows the stored colour, or DarkOrange when the
    ''' stored one equals the default control colour; unchecking blanks and disables it.
    ''' </summary>
    Private Sub MarkInconsistentMatArea_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMarkIncMatArea.CheckStateChanged

        Dim cd As System.Windows.Forms.ColorDialog
        Dim ex As Exception

        If chkMarkIncMatArea.CheckState = CheckState.Checked Then
            cd = New System.Windows.Forms.ColorDialog()
            ColorBox.Enabled = True

            ' Colours are compared by ARGB value, so a colour equal to the default back colour
            ' counts as no chosen colour.
            If Not oCDAta.oCSettings.oBalancing.m_color.ToArgb = System.Windows.Forms.Control.DefaultBackColor.ToArgb Then
                m_Clr = oCDAta.oCSettings.oBalancing.m_color
            Else
                m_Clr = Color.DarkOrange
            End If

            ' An empty colour is replaced by DarkOrange in the settings and the box.
            Try

                If m_Clr.IsEmpty Then
                    oCDAta.oCSettings.oBalancing.m_color = Color.DarkOrange
                    m_Clr = Color.DarkOrange
                    ColorBox.BackColor = m_Clr
                Else
                    ColorBox.BackColor = m_Clr
                End If

            Catch ex

                ' A transparent colour is refused by the control; only this exception, found by
                ' its message, falls back to DarkOrange, and any other is thrown again.
                If ex.Message.Contains("Control does not support transparent background colors.") Then
                    oCDAta.oCSettings.oBalancing.m_color = Color.DarkOrange
                    m_Clr = Color.DarkOrange
                    ColorBox.BackColor = m_Clr
                Else
                    Throw ex
                End If

            End Try

        Else
            ColorBox.BackColor = System.Windows.Forms.Control.DefaultBackColor
            ColorBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens a colour dialog; on OK the chosen colour goes into the box and m_Clr, and cancelling
    ''' keeps the old colour.
    ''' </summary>
    Private Sub OnClickColorBox(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ColorBox.MouseClick

        Dim cd As New System.Windows.Forms.ColorDialog

        ColorBox.Hide()
        ColorBox.Show()
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBox.BackColor = cd.Color
            m_Clr = cd.Color
        End If
        ColorBox.Hide()
        ColorBox.Show()
    End Sub

    ''' <summary>
    ''' Each change of the advanced planning checkbox switches its dependent controls.
    ''' </summary>
    Private Sub OnCheckAdvPlang(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdvMatPlanning.CheckStateChanged

        ToggleAllAdvMatplanSettings()

    End Sub

    ''' <summary>
    ''' Enables or disables the advanced planning controls to match the checkbox; the snap distance
    ''' also depends on the snap box and the colour box on the mark box.
    ''' </summary>
    Private Sub ToggleAllAdvMatplanSettings()

        If chkAdvMatPlanning.CheckState = CheckState.Unchecked Then
            nudRowsMatArea.Enabled = False
            nudRowGap.Enabled = False
            nudSnapDist.Enabled = False
            chkSnap.Enabled = False
            chkMarkIncMatArea.Enabled = False
            ColorBox.Enabled = False
            ' The colour is saved before blanking the box, so the block below can show it again
            ' when the feature is switched back on.
            m_Clr = ColorBox.BackColor
            ColorBox.BackColor = System.Windows.Forms.Control.DefaultBackColor

        Else
            nudRowsMatArea.Enabled = True
            nudRowGap.Enabled = True
            chkSnap.Enabled = True
            If chkSnap.CheckState = CheckState.Checked Then
                nudSnapDist.Enabled = True
            Else
                nudSnapDist.Enabled = False
            End If

            chkMarkIncMatArea.Enabled = True

            ' The colour box is enabled and coloured only when marking is checked; otherwise it
            ' keeps its disabled state.
            If chkMarkIncMatArea.CheckState = CheckState.Checked Then
                ColorBox.Enabled = True
                ColorBox.BackColor = m_Clr
            End If

        End If

    End Sub

    ''' <summary>
    ''' The snap distance is editable only while snapping is checked.
    ''' </summary>
    Private Sub OnCheckSnapChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSnap.CheckStateChanged

        If chkSnap.CheckState = CheckState.Checked Then
            nudSnapDist.Enabled = True
        Else
            nudSnapDist.Enabled = False
        End If
    End Sub

#End Region

End Class
