' Shows one process for viewing and limited editing. LoadData fills the text fields, the
' material-supply and resource lists and the attribute grids from a CD_ProcessData, and skips the
' lists and grids for a CD_StandardProcess. Text-change and key-press handlers keep dependent
' fields in step: the value-adding and non-value-adding shares add up to 100, and process time
' follows the variant percentage and the maximum time. The material list's popup opens material
' planning or a graphic for the selected relation and applies edits directly to the model. OK
' checks planning completeness and total material length before hiding with Tag "OK", and SaveData
' writes MaxCar and master-planning choices back and notifies views.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Friend Class dlgProcess
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Holds the edited process. LoadData assigns it only for non-standard processes, so code that
	''' uses it assumes a regular process was loaded.
	''' </summary>
	Private m_oProcess As Selveto.ALB.CD_Process
	''' <summary>
	''' Set first in LoadData, because InitializeMiscCtrls and SetReadOnly branch on it.
	''' </summary>
	Private m_bIsStandardProcess As Boolean
	
	
	''' <summary>
	''' Mirrors the last value passed to SetReadOnly.
	''' </summary>
	Public bLocked As Boolean
	
	
	Private m_iActivePage As Short
	Private m_iActiveAttPage As Short
	''' <summary>
	''' Set when ergonomics option B is chosen, and turned into a project-wide dirty flag only when
	''' OK is clicked.
	''' </summary>
	Private m_bProcessDirty As Boolean
	''' <summary>
	''' Becomes True when a material-planning edit from the popup succeeds. It makes SaveData report
	''' a change and makes Cancel return "UNDO", because those edits were already applied to the
	''' model.
	''' </summary>
	Private m_bMaterialPlanningChanged As Boolean
	
	''' <summary>
	''' The type check decides the mode. A CD_StandardProcess gets only the general controls, while
	''' other processes also get their material, resource and attribute views. Translation runs
	''' last, so captions set during initialisation are translated as well.
	''' </summary>
	Public Sub LoadData(ByRef oProcess As CD_ProcessData)
        
        If TypeOf oProcess Is CD_StandardProcess Then
            m_bIsStandardProcess = True
        Else
            m_bIsStandardProcess = False
            m_oProcess = oProcess
        End If
        
        Call InitializeMiscCtrls(oProcess)
        If m_bIsStandardProcess = False Then
            Call InitializeLvMaterial(oProcess)
            Call InitializeLvBemi(oProcess)
            Call InitializeAttributeViews(oProcess)
        End If
        Call modS_Language.TW(Me, Me.ToolTip1)
        Call modS_Language.TranslateContextMenu(Me.contextMenu1)
	End Sub
	
	''' <summary>
	''' Fills captions, fields and feature-dependent visibility. It reads m_bIsStandardProcess and
	''' m_oProcess, so LoadData must set them first.
	''' </summary>
	Private Sub InitializeMiscCtrls(ByRef oProcess As CD_ProcessData)
        If oProcess.bIsStandardProcess = True Then
            Me.Text = gFPrint(TT("Standard Process %1"), oProcess.sNR)
        Else
            Me.Text = gFPrint(TT("Process %1"), oProcess.sNR)
        End If

        Me.grpName.Text = TT("Description")
        Me.txtAVO_nr.Text = oProcess.sNR
        
        InitializeTextName(oProcess)

        Me.TabControlLV.TabPages(0).Text = modS_Language.TT("Material Supply")
        Me.TabControlLV.TabPages(1).Text = modS_Language.TT("Resources")

        Me.TabControlMain.TabPages(0).Text = modS_Language.TT("General")
        Me.TabControlMain.TabPages(1).Text = modS_Language.TT("User defined")

        ' Tabs with nothing to show are removed rather than hidden. They are not restored if the
        ' dialog is loaded again.
        If oProcess.collProcessAttributes.Count = 0 Then
            Me.TabControlMain.TabPages.Remove(TabPageUsrAttr1)
        End If
        If IsSomething(oProcess.longTextAttribute) = False Then
            Me.TabControlMain.TabPages.Remove(TabPageUsrAttr2)
        End If

        If oFeature.IsFeatureSet(enumFeature.F_MAXCAR) Then
            Me.chkMaxCar.Visible = True
        Else
            Me.chkMaxCar.Visible = False
        End If

        If m_bIsStandardProcess = True Then
            Me.chkUseMasterForMatPlanning.Visible = False
            Me.chkMasterForMaterialPlanning.Visible = False
        Else
            ' The two master-planning check boxes reflect the process only when enhanced logistics
            ' is enabled. Otherwise they are hidden and keep their designer state.
            If oFeature.IsFeatureSet(enumFeature.F_ENHANCED_LOGISTICS) = True Then
                chkUseMasterForMatPlanning.CheckState = VB.IIf(m_oProcess.bUseMasterProcessForMaterialPlanning, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
                chkMasterForMaterialPlanning.CheckState = VB.IIf(m_oProcess.bIsMasterProcessForMaterialPlanning, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            Else
                Me.chkUseMasterForMatPlanning.Visible = False
                Me.chkMasterForMaterialPlanning.Visible = False
            End If
        End If

        ' In auto mode, ergonomics is forced to A, the variant is fixed at 100 percent and the
        ' time equals the maximum time, the same lock that optAuto_CheckedChanged applies.
        If oProcess.bAuto = False Then
            optAuto.Checked = False
        Else
            optAuto.Checked = True

            optErgoA.Checked = True
            optErgoA.Enabled = False
            optErgoB.Enabled = False
            optErgoC.Enabled = False
            txtVariante.Text = "100"
            txtVariante.Enabled = False
            txtZeit.Text = txtMaxZeit.Text
        End If

        Call gCVarToTextBox(oProcess.lStatFrom, txtStatVon)
        Call gCVarToTextBox(oProcess.lStatTo, txtStatBis)

        ' Any ergonomics string other than "B" or "C", including an empty one, selects option A.
        Select Case oProcess.GetErgoString()
            Case "B"
                optErgoB.Checked = True
            Case "C"
                optErgoC.Checked = True
            Case Else
                optErgoA.Checked = True
        End Select

        txtBodyPoints.Text = oProcess.oWorkArea.GetName(False)
        txtProcessHeight.Text = oProcess.GetWorkHeightText()

        chkMaxCar.CheckState = VB.IIf(oProcess.bMaxCar, CheckState.Checked, CheckState.Unchecked)

        txtCoderegel.Text = oProcess.sCoderule
        ' Assigning txtWS fires txtWS_TextChanged, which fills txtNWS with the complement. For
        ' example, 30 gives 70.00.
        txtWS.Text = oProcess.dValueAdding
        fraZeit.Text = TT("Process time")
        txtZeit.Text = VB6.Format(oProcess.dTime, "0.000")
        ' Assigning txtMaxZeit fires txtMaxZeit_TextChanged. When the variant and maximum time are
        ' both numeric, txtZeit is recomputed from them, so the time shown can differ from the
        ' line above.
        txtMaxZeit.Text = VB6.Format(oProcess.dMaxTime, "0.000")
        gCVarToTextBox(oProcess.dCodeweight, txtVariante, True)
        Me.Icon = oCApp.frmmain.Icon

        If Not oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS) Then
            Me.optErgoA.Visible = False
            Me.optErgoB.Visible = False
            Me.optErgoC.Visible = False
        End If

        If Not oFeature.IsFeatureSet(enumFeature.F_SHOW_PART_GRAPHIC) Then
            ' The second popup entry is the graphic command. It is hidden when part graphics are
            ' not licensed.
            Me.contextMenu1.Items(1).Visible = False
        End If

    End Sub

    Private Sub InitializeTextName(ByRef oProcess As CD_ProcessData)
        Me.txtName.Text = Trim(oProcess.sName)
        ' The OID label stays hidden. sAddInfo_Click would show its text.
        Me.sAddInfo.Visible = False
    End Sub
	
	''' <summary>
	''' Lists only relations that are the first logistic part and are used for the instance model.
	''' Each row is OID, part number, part name and "X" when the relation has a container. The OID
	''' column has width 0, so the OID travels with the row unseen and the popup handlers can find
	''' the relation again by matching it.
	''' </summary>
	Private Sub InitializeLvMaterial(ByRef oProcess As CD_Process)

        Dim oMatRel As CD_MaterialRelation
        Dim iCnt As Integer
        Dim elMat As System.Windows.Forms.ListViewItem
        Dim sSide As String

        Me.lvListMat.Tag = ""
        Me.lvListMat.FullRowSelect = True
        Me.lvListMat.View = System.Windows.Forms.View.Details
        lvListMat.Items.Clear()

        Me.lvListMat.Columns.Add(TT("OID"), 0, HorizontalAlignment.Center)
        ' A width of -2 makes WinForms size the column to its header, and lvListMat_Resize
        ' reapplies it.
        Me.lvListMat.Columns.Add(TT("Part Number"), -2, HorizontalAlignment.Center)
        Me.lvListMat.Columns.Add(TT("Part Name"), -2, HorizontalAlignment.Left)
        Me.lvListMat.Columns.Add(TT("Parts bin"), -2, HorizontalAlignment.Center)

        iCnt = 1
        For Each oMatRel In oProcess.oContainerBunch.collMaterialRelation
            If oMatRel.bIsFirstLogisticPart() And _
                oMatRel.bUsePartForInstanceModel Then
                elMat = lvListMat.Items.Add(oMatRel.sOID)
                If IsSomething(oMatRel.oMaterial) Then
                    ' A new item holds only its own text as subitem 0, so in practice the Insert
                    ' branches create columns 1 to 3.
                    If elMat.SubItems.Count > 1 Then
                        elMat.SubItems.Item(1).Text = oMatRel.oMaterial.sNumber
                    Else
                        elMat.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, oMatRel.oMaterial.sNumber))
                    End If
                    If elMat.SubItems.Count > 2 Then
                        elMat.SubItems.Item(2).Text = oMatRel.oMaterial.sName
                    Else
                        elMat.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, oMatRel.oMaterial.sName))
                    End If
                Else
                    ' A relation without material still gets empty number and name cells, so the
                    ' container marker stays in column 3.
                    elMat.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, ""))
                    elMat.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If
                If oMatRel.HasContainer() Then
                    sSide = "X"
                Else
                    sSide = ""
                End If

                If elMat.SubItems.Count > 3 Then
                    elMat.SubItems.Item(3).Text = sSide
                Else
                    elMat.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, sSide))
                End If

                iCnt = iCnt + 1
            End If
        Next oMatRel

    End Sub
	
	''' <summary>
	''' One row per tool in dictTools, showing quantity with one decimal, number and name. The rows
	''' are display-only; no handler edits them.
	''' </summary>
	Private Sub InitializeLvBemi(ByRef oProcess As CD_Process)
        Dim oTool As CD_Tool
        Me.lvListBemi.Tag = ""

        Me.lvListBemi.View = System.Windows.Forms.View.Details
		Me.lvListBemi.FullRowSelect = True


        lvListBemi.Items.Clear()
		
		'Definiere Columns auf lvListbemi
		Me.lvListBemi.Columns.Add(TT("Amount"), -2)
		Me.lvListBemi.Columns.Add(TT("Number"), -2)
		Me.lvListBemi.Columns.Add(TT("Description"), -2)

        For Each oTool In oProcess.dictTools.Values
            Dim elTool As System.Windows.Forms.ListViewItem

            elTool = Me.lvListBemi.Items.Add(VB6.Format(oTool.dQuantity, "0.0"))
            If elTool.SubItems.Count > 1 Then
                elTool.SubItems.Item(1).Text = oTool.sNumber
            Else
                elTool.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, oTool.sNumber))
            End If
            If elTool.SubItems.Count > 2 Then
                elTool.SubItems.Item(2).Text = oTool.sName
            Else
                elTool.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, oTool.sName))
            End If
        Next
    End Sub
	
	''' <summary>
	''' The general grid is always filled, and FillAttributesGrid hides it if nothing matches. The
	''' user-defined grid and the long-text tab are filled only when data exists, matching the tabs
	''' InitializeMiscCtrls kept.
	''' </summary>
	Private Sub InitializeAttributeViews(ByRef oProcess As CD_ProcessData)
        Me.fraZeit.Visible = True
        Me.fraRest.Visible = True
        Me.gvAttrGeneral.Visible = False
        Me.gvAttrGeneral.Visible = True
        Call FillAttributesGrid(Me.gvAttrGeneral, oProcess.collProcessAttributes, enumPageMode.PG_GENERAL)
        If oProcess.collProcessAttributes.Count > 0 Then
            Call FillAttributesGrid(Me.gvAttrUserDefined, oProcess.collProcessAttributes, enumPageMode.PG_USERDEFINED)
        End If
        If IsSomething(oProcess.longTextAttribute) Then
            ' A long-text attribute with an empty UI name leaves the tab caption and text box at
            ' their designer values.
            If Len(oProcess.longTextAttribute.sUiName) > 0 Then
                Me.TabPageUsrAttr2.Text = oProcess.longTextAttribute.sUiName
                longText.Text = oProcess.longTextAttribute.sValue
            End If
        End If
    End Sub
	
	Private Sub dlgProcess_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Starts every showing of the form with no pending material-planning edit, so Cancel
        ' reports "UNDO" only for edits made this time.
        m_bMaterialPlanningChanged = False
        Call modS_Language.TW(Me, Me.ToolTip1)

	End Sub
    ''' <summary>
    ''' Returns True only if the process number is filled, both value-adding shares are at most 100,
    ''' the time is a nonzero number and, when both station bounds are numeric, From does not exceed
    ''' To. For example, From 7 and To 3 shows a message and returns False. A non-numeric or zero
    ''' time returns False with no message.
    ''' </summary>
    Private Function lIsInputOk() As Boolean
        Dim dTime As Double
        lIsInputOk = False

        If txtAVO_nr.Text = "" Then
            MsgBox(TT("Please enter the proc.-no.!"), MsgBoxStyle.Critical, (TT("Error")))
            txtZeit.Focus()
            txtZeit.SelectionStart = 0
            txtZeit.SelectionLength = Len(txtZeit.Text)
            txtAVO_nr.Focus()
        ElseIf Val(Me.txtWS.Text) > 100 Or _
                Val(Me.txtNWS.Text) > 100 Then
            MsgBox(TT("Incorrect input for Value adding! Maximum 100%!"))
            txtWS.Focus()
        Else
            If IsNumeric(Me.txtZeit.Text) _
                            Then dTime = CDbl(Me.txtZeit.Text) _
                            Else dTime = 0

            If dTime = 0 Then
                If Val(txtMaxZeit.Text) = 0 Then
                Else
                End If
            Else
                If IsNumeric(Me.txtStatVon.Text) And _
                        IsNumeric(Me.txtStatBis.Text) Then
                    If CInt(Me.txtStatVon.Text) > CInt(Me.txtStatBis.Text) Then
                        MsgBox(TT("Please check the boundaries of the station link."), MsgBoxStyle.Exclamation, TT("incorrect input"))
                        txtStatVon.Focus()
                        Exit Function
                    End If
                End If

                lIsInputOk = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Locks every text box and the long text together. A standard process can never be confirmed,
    ''' so OK is disabled for it whatever the value.
    ''' </summary>
    Public Sub SetReadOnly(ByVal bValue As Boolean)
        Call gSetAllTextsLocked(Me, bValue)
        If m_bIsStandardProcess Then Me.cmdOk.Enabled = False
        If bValue Then
            cmdAbbruch.Visible = True
        Else
            cmdAbbruch.Text = TT("&Cancel")
        End If
        longText.ReadOnly = bValue
        bLocked = bValue
    End Sub

    ''' <summary>
    ''' Time = variant percent / 100 × maximum time. For example, variant 50 and maximum 2 give
    ''' "1.000". Nothing changes unless both fields are numeric.
    ''' </summary>
    Private Sub lUpdateZeit()
        If IsNumeric(Me.txtVariante.Text) Then
            Dim sng As Single
            sng = CSng(Me.txtVariante.Text) / 100
            If IsNumeric(Me.txtMaxZeit.Text) Then
                Me.txtZeit.Text = VB6.Format(sng * CSng(Me.txtMaxZeit.Text), "0.000")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Re-entry guard for lSetWertschoepfung. Writing one share box fires the other box's
    ''' TextChanged handler, which returns at once while this is True.
    ''' </summary>
    Private m_bExitSub As Boolean
    ''' <summary>
    ''' Keeps value-adding (WS) and non-value-adding (NWS) shares summing to 100. The changed side
    ''' drives the other, and both are then shown with two decimals. For example, typing 25 in txtWS
    ''' sets txtNWS to 75.00.
    ''' </summary>
    Public Sub lSetWertschoepfung(ByVal sAction As String)
        If m_bExitSub Then Exit Sub
        If sAction = "WS" Then
            m_bExitSub = True
            Me.txtNWS.Text = Str(100 - Val(Me.txtWS.Text))
        ElseIf sAction = "NWS" Then
            m_bExitSub = True
            Me.txtWS.Text = Str(100 - Val(Me.txtNWS.Text))
        End If
        ' These writes also raise TextChanged, but the guard is still set after a WS or NWS call,
        ' so they cannot loop.
        Me.txtNWS.Text = VB6.Format(Me.txtNWS.Text, "##0.00")
        Me.txtWS.Text = VB6.Format(Me.txtWS.Text, "##0.00")
        m_bExitSub = False
    End Sub

    ''' <summary>
    ''' Shows the attributes flagged for the dialog on the given page as Name/Value rows. The first
    ''' pass only counts matches, so a page with none hides the grid and leaves its old content
    ''' untouched.
    ''' </summary>
    Private Sub FillAttributesGrid(ByRef grid As DataGridView, ByRef collProcessAttributes As CD_ProcessUserAttributeColl, ByRef ePage As enumPageMode)
        Dim row As CD_ProcessUserAttribute
        Dim item As String()

        Dim rows As IList = New ArrayList(collProcessAttributes.Count)
        For Each row In collProcessAttributes
            If row.bShowInDialog = True And row.ePage = ePage Then
                rows.Add(row.iRow)
            End If
        Next row

        If rows.Count = 0 Then
            grid.Visible = False
            Exit Sub
        End If

        grid.Rows.Clear()
        grid.Columns.Clear()

        grid.ColumnCount = 2
        grid.ColumnHeadersVisible = True

        grid.Columns(0).Name = modS_Language.TT("Name")
        grid.Columns(1).Name = modS_Language.TT("Value")

        For Each row In collProcessAttributes
            If row.bShowInDialog = True And row.ePage = ePage Then
                ReDim item(2)
                item(0) = row.sUiName
                item(1) = row.sValue
                grid.Rows.Add(item)
            End If
        Next row
    End Sub

    ''' <summary>
    ''' Writes MaxCar and the master-material-planning switch back to m_oProcess. It returns True
    ''' when something changed or a popup edit succeeded, and then asks the views to refresh the
    ''' workplace. Later steps only ever raise the result to True.
    ''' </summary>
    Public Function SaveData() As Boolean
        Dim bMaxCar As Boolean
        Dim bChanged As Boolean
        Dim oColContainerAreas As New CD_ContainerAreaColl
        Dim bRecalculate As Boolean

        SaveData = False
        bMaxCar = m_oProcess.bMaxCar

        If chkMaxCar.CheckState = CheckState.Checked Then
            SaveData = m_oProcess.SetMaxCar(True)
        ElseIf chkMaxCar.CheckState = CheckState.Unchecked Then
            SaveData = m_oProcess.SetMaxCar(False)
        End If
        ' Drift is recomputed only when MaxCar actually changed and automatic drift insertion is
        ' enabled.
        If (m_oProcess.bMaxCar <> bMaxCar) And oFeature.IsFeatureSet(enumFeature.F_AUTO_INSERT_DRIFT) = True Then
            If IsSomething(m_oProcess.oWorkplace) Then
                m_oProcess.oWorkplace.UpdateDrift(False)
            End If
        End If

        ' Switching to master planning detaches each relation from its container area and clears
        ' its fixed position and side. It then links the relation to the master process relation
        ' with the same material OID and number, or to an empty OID when there is none.
        If chkUseMasterForMatPlanning.CheckState = CheckState.Checked Then
            If m_oProcess.bUseMasterProcessForMaterialPlanning = False Then
                m_oProcess.bUseMasterProcessForMaterialPlanning = True
                Dim oMasterProcess As CD_Process = m_oProcess.GetMasterProcessForMatPlanning()
                Dim oMaterialReation As CD_MaterialRelation
                For Each oMaterialReation In m_oProcess.oContainerBunch.collMaterialRelation
                    ' Each affected area is collected once, so its container positions are
                    ' recalculated after all relations have been removed.
                    If Not oColContainerAreas.IsItem(oMaterialReation.oContainerArea.sOID) Then oColContainerAreas.AddReference(oMaterialReation.oContainerArea)
                    oMaterialReation.oContainerArea = Nothing
                    oMaterialReation.bFixPos = False
                    oMaterialReation.bFixSide = False
                    oCViewController.Submit(oMaterialReation, enumHint.H_DELETE)
                    Dim oMasterMaterialRelation As CD_MaterialRelation = oMasterProcess.oContainerBunch.collMaterialRelation.GetItemByMaterialOIDAndNumber(oMaterialReation.oMaterial.sOID, oMaterialReation.oMaterial.sNumber)
                    If IsSomething(oMasterMaterialRelation) Then
                        oMaterialReation.sMasterMatRelationOID = oMasterMaterialRelation.sOID
                    Else
                        oMaterialReation.sMasterMatRelationOID = ""
                    End If
                Next

                Dim oContainerArea As CD_ContainerArea
                For Each oContainerArea In oColContainerAreas
                    oContainerArea.CalcContainerPositions(False)
                    oCViewController.Submit(oContainerArea, enumHint.H_UPDATE)
                Next
                SaveData = True
            End If
        Else
            ' Switching back re-adds any missing relation to the container area on the workplace's
            ' side of its station. It then recalculates every area the relations now belong to.
            If m_oProcess.bUseMasterProcessForMaterialPlanning = True Then
                m_oProcess.bUseMasterProcessForMaterialPlanning = False
                Dim oMaterialReation As CD_MaterialRelation
                For Each oMaterialReation In m_oProcess.oContainerBunch.collMaterialRelation
                    If IsSomething(m_oProcess.oWorkplace) Then
                        If Not m_oProcess.oWorkplace.oStation.oContainerArea(m_oProcess.oWorkplace.GetContainerAreaSide()).collMatRelation.IsItem(oMaterialReation.sOID) Then
                            m_oProcess.oWorkplace.oStation.oContainerArea(m_oProcess.oWorkplace.GetContainerAreaSide()).AddMatRel(oMaterialReation, False, False, True, False, False, True, True)
                        End If
                    End If
                    If IsSomething(oMaterialReation.oContainerArea) AndAlso Not oColContainerAreas.IsItem(oMaterialReation.oContainerArea.sOID) Then oColContainerAreas.AddReference(oMaterialReation.oContainerArea)
                    oMaterialReation.bFixPos = False
                    oMaterialReation.bFixSide = False
                Next
                Dim oContainerArea As CD_ContainerArea
                For Each oContainerArea In oColContainerAreas
                    oContainerArea.CalcContainerPositions(False)
                    oCViewController.Submit(oContainerArea, enumHint.H_UPDATE)
                Next
                SaveData = True
            End If
        End If
        If m_bMaterialPlanningChanged Then
            SaveData = True
        End If
        If SaveData Then
            If IsSomething(m_oProcess.oWorkplace) Then
                oCViewController.Submit(m_oProcess.oWorkplace, enumHint.H_UPDATE)
            End If
        End If

        oColContainerAreas = Nothing
    End Function

    ''' <summary>
    ''' Hides instead of closing, so the caller can still read Tag. "UNDO" signals that popup edits
    ''' were already applied to the model.
    ''' </summary>
    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click

        If m_bMaterialPlanningChanged Then
            Me.Tag = "UNDO"
        Else
            Me.Tag = ""
        End If

        Me.Hide()

    End Sub
	
	''' <summary>
	''' Finds the relation whose hidden OID matches the selected row and shows its graphic. A
	''' relation planned via the master process is first swapped for its material-planning relation.
	''' contextMenu1_Opening keeps the menu closed while the material list is focused with nothing
	''' selected.
	''' </summary>
	Public Sub mnuAVODlgPopupGrafik_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShowGraphicToolStripMenuItem.Click

        Dim bOK As Boolean
        Dim iCnt As Integer
        Dim oMatRel As CD_MaterialRelation = New CD_MaterialRelation
        Dim sMatReference As String

        bOK = False
        sMatReference = lvListMat.SelectedItems.Item(0).Text
        iCnt = 1
        ' If no OID matches, the loop leaves the last relation in oMatRel, so bOK alone decides
        ' whether anything is shown.
        For Each oMatRel In m_oProcess.oContainerBunch.collMaterialRelation
            If oMatRel.bIsFirstLogisticPart() Then
                If IsSomething(oMatRel.oMaterial) Then
                    If oMatRel.sOID = sMatReference Then
                        bOK = True
                        Exit For
                    End If
                End If
                iCnt = iCnt + 1
            End If
        Next

        If bOK Then
            If IsSomething(oMatRel) Then
                If oMatRel.bUseMasterForMaterialPlanning Then
                    oMatRel = oMatRel.GetMaterialForMaterialPlanning(True)
                End If
                oCV_Balancing.ShowGraphic(oMatRel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the material-planning editor for the selected relation, which is also reached by
    ''' double-clicking a row. The search uses the same filter as InitializeLvMaterial, so only rows
    ''' the list actually shows can match.
    ''' </summary>
    Public Sub mnuAVODlgPopupMatPlanung_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MaterialPlanningToolStripMenuItem.Click

        Dim bOK As Boolean
        Dim iCnt As Integer
        Dim oMatRel As CD_MaterialRelation = New CD_MaterialRelation
        Dim oObj As _CDDataObject
        Dim oAction As CD_Action = New CD_Action
        Dim sMatReference As String

        If lvListMat.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        sMatReference = lvListMat.SelectedItems.Item(0).Text
        iCnt = 1
        bOK = False
        For Each oMatRel In m_oProcess.oContainerBunch.collMaterialRelation
            If oMatRel.bIsFirstLogisticPart() And oMatRel.bUsePartForInstanceModel Then
                If IsSomething(oMatRel.oMaterial) Then
                    If oMatRel.sOID = sMatReference Then
                        bOK = True
                        Exit For
                    End If
                End If
                iCnt = iCnt + 1
            End If
        Next

        If bOK Then
            If IsSomething(oMatRel) Then
                If oMatRel.bUseMasterForMaterialPlanning = True Then
                    oMatRel = oMatRel.GetMaterialForMaterialPlanning(True)
                End If
                oObj = oMatRel
                oAction.eAction = enumAction.A_EDIT
                ' When OK is unavailable the dialog counts as read-only. Modify gets hint -1 and
                ' its result is ignored. Otherwise hint 0 is used, and a successful edit marks the
                ' dialog changed and enables OK.
                If Not cmdOk.Enabled Or Not cmdOk.Visible Then
                    oAction.lHint = -1
                    oObj.Modify(oAction)
                Else
                    oAction.lHint = 0
                    If oObj.Modify(oAction) Then
                        m_bMaterialPlanningChanged = True
                        cmdOk.Enabled = True
                    End If
                    oCApp.frmmain.BringToFront()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning auto mode on locks ergonomics to A and the variant to 100, so lUpdateZeit gives time
    ''' = maximum time. optMan_CheckedChanged unlocks the controls again.
    ''' </summary>
    Private Sub optAuto_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAuto.CheckedChanged
        If eventSender.Checked Then
            optErgoA.Checked = True
            optErgoA.Enabled = False
            optErgoB.Enabled = False
            optErgoC.Enabled = False
            txtVariante.Text = "100"
            txtVariante.Enabled = False
            txtZeit.Text = txtMaxZeit.Text
        End If
    End Sub

    Private Sub optErgoB_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optErgoB.CheckedChanged

        If eventSender.Checked Then
            m_bProcessDirty = True
            gDebugStop()
        End If

    End Sub

    Private Sub optMan_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMan.CheckedChanged
        If eventSender.Checked Then
            Dim sSub As String
            sSub = "dlgProcess.optman_Click"
            With Me
                .optErgoA.Enabled = True
                .optErgoB.Enabled = True
                .optErgoC.Enabled = True
                .txtVariante.Enabled = True
            End With
        End If
    End Sub

    Private Sub sAddInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sAddInfo.Click
        MsgBox(sAddInfo.Text, MsgBoxStyle.OkOnly, "OID")
    End Sub

    Private Sub txtWS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWS.TextChanged
        lSetWertschoepfung("WS")
    End Sub

    Private Sub txtNWS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNWS.TextChanged
        lSetWertschoepfung("NWS")
    End Sub

    ''' <summary>
    ''' Raises To to at least From while From is typed. For example, From 12 and To 5 set To to 12.
    ''' An empty box counts as 0.
    ''' </summary>
    Private Sub txtStatVon_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStatVon.TextChanged
        Dim from As Integer
        Dim till As Integer

        If txtStatVon.Text = String.Empty Then
            from = 0
        Else
            from = CInt(txtStatVon.Text)
        End If
        If txtStatBis.Text = String.Empty Then
            till = 0
        Else
            till = CInt(txtStatBis.Text)
        End If
        txtStatBis.Text = CStr(Maximum(from, till))
    End Sub

    ''' <summary>
    ''' Warns when some material relations are unplanned or when their total length exceeds the
    ''' project's default station length. Either warning can end the handler without closing.
    ''' Continuing copies the ergonomics dirty flag to the project and hides the dialog with Tag
    ''' "OK".
    ''' </summary>
    Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim sSub As String = "dlgProcess.cmdOK_Click"
        On Error GoTo ErrorHandler
        Dim iCntPas2d As Short = 0
        Dim iCntMatRel As Short = 0
        Dim dTotalLength As Double = 0.0
        Dim oMatRel As CD_MaterialRelation
        For Each oMatRel In m_oProcess.oContainerBunch.collMaterialRelation
            iCntMatRel += 1
            If oMatRel.bPlanned Then iCntPas2d += 1
            dTotalLength += oMatRel.GetTotalLength()
        Next
        ' For example, 4 relations with 3 planned triggers the warning. A process without
        ' relations skips this check.
        If iCntMatRel > 0 Then
            ' The number of planned relations is compared with the number of relations in the
            ' whole container bunch.
            If iCntPas2d < iCntMatRel Then
                Dim gb As MsgBoxResult = MsgBox(TT("Not all material positions are taken into account!") & vbNewLine & _
                                TT("Do you want to continue?"), _
                                MsgBoxStyle.YesNo, _
                                TT("Incomplete planning parameters"))
                If gb = MsgBoxResult.Yes Then
                    ' ok didn't change anything
                ElseIf gb = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else

            End If
        End If
        ' The total is summed over all relations, including unplanned ones.
        If dTotalLength > oCDAta.oCSettings.oProject.DefaultStationLength Then
            Dim gb As MsgBoxResult = MsgBox(TT("The planned material could not be placed!") & vbNewLine & _
                            TT("Do you want to continue?"), _
                            MsgBoxStyle.YesNo, _
                            TT("Material Area too small"))

            If gb = MsgBoxResult.Yes Then
                ' ok didn't change anything
            ElseIf gb = MsgBoxResult.No Then
                Exit Sub
            End If
        Else

        End If

        If m_bProcessDirty Then
            oCDAta.SetDirty(True)
        End If

        Me.Tag = "OK"

        Me.Hide()

        Exit Sub
' Any runtime error in the checks is reported, and the dialog stays open.
ErrorHandler:
        If Err.Number <> 0 Then
            gReportError("dlgProcess::cmdOK_Click", Err.Number, Err.Description)
        End If
    End Sub

    Private Sub txtVariante_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVariante.TextChanged
        lUpdateZeit()
    End Sub

    Private Sub txtMaxZeit_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxZeit.TextChanged
        lUpdateZeit()
    End Sub

    ''' <summary>
    ''' gKeyCheckOK sets KeyAscii to 0 to reject a key, and the rejected key is then marked handled
    ''' so it never reaches the box. The time, variant and share fields accept digits, the local
    ''' decimal separator and backspace. The station fields accept only digits and backspace.
    ''' </summary>
    Private Sub txtVariante_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtVariante.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtVariante, "1234567890" & gsDec_Sep() & vbBack, 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub txtMaxZeit_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxZeit.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtMaxZeit, "1234567890" & gsDec_Sep() & vbBack, 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub txtStatVon_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStatVon.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtStatVon, "1234567890" & vbBack, 4, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub txtStatBis_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStatBis.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtStatBis, "1234567890" & vbBack, 4, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub txtWS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWS.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtWS, "1234567890" & gsDec_Sep() & vbBack, 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub txtNWS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtNWS.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Call gKeyCheckOK(txtNWS, "1234567890" & gsDec_Sep() & vbBack, 5, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Both lists share one popup menu. It stays closed for the resource list, and for the material
    ''' list when no row is selected, since its commands need a material row.
    ''' </summary>
    Private Sub contextMenu1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles contextMenu1.Opening
        If Me.lvListBemi.Focused Then
            e.Cancel = True
            Exit Sub
        End If

        If (Me.lvListMat.SelectedItems.Count = 0) And (Me.lvListMat.Focused) Then
            e.Cancel = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Keeps the OID column hidden and fits the others to their headers after every resize.
    ''' </summary>
    Private Sub lvListMat_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvListMat.Resize
        Dim column As ColumnHeader

        For Each column In Me.lvListMat.Columns
            If column.Text = "OID" Then
                column.Width = 0
            Else
                column.Width = -2
            End If
        Next

    End Sub

    Private Sub lvListBemi_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvListBemi.Resize
        Dim column As ColumnHeader

        For Each column In Me.lvListBemi.Columns
            column.Width = -2
        Next

    End Sub

    ''' <summary>
    ''' Each click flips the sort direction. Without a custom sorter, WinForms sorts by the item
    ''' text, which is the hidden OID column, whichever header was clicked.
    ''' </summary>
    Private Sub lvListMat_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvListMat.ColumnClick
        If Me.lvListMat.Sorting = SortOrder.Ascending Then
            Me.lvListMat.Sorting = SortOrder.Descending
        Else
            Me.lvListMat.Sorting = SortOrder.Ascending
        End If
    End Sub

    Private Sub lvListMat_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvListMat.DoubleClick
        Call Me.mnuAVODlgPopupMatPlanung_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Shows a user-defined attribute value in full, titled with its column name. Header clicks,
    ''' which give index -1, and empty cells are ignored.
    ''' </summary>
    Private Sub gvAttrUserDefined_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gvAttrUserDefined.CellDoubleClick
        If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            Dim value As String = gvAttrUserDefined.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            If Not String.IsNullOrEmpty(value) Then
                Dim header As String = gvAttrUserDefined.Columns(e.ColumnIndex).Name
                MessageBox.Show(value, header)
            End If
        End If
    End Sub
End Class
