Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB
Imports V6_XMLTypeModel_xp3

''' <summary>
''' Jobs of the XML mode that run through a dialog: the menu command is clicked, and a timer of the dialog's
''' message loop works the dialog as a user would.
''' </summary>
Partial Public Class XmlModeTests

    ' Clicks the menu item; once the dialog of type T is open, oJob runs on it. Until the click returns, message
    ' boxes get their Cancel answer (else their default), so that an error ends the click instead of waiting.
    Private Shared Sub ClickWithDialog(Of T As Form)(ByVal oItem As ToolStripMenuItem, ByVal oJob As Action(Of T))
        Dim bDone As Boolean
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If oForm.GetType().Name = "MessageBoxForm" Then
                                            Dim oAnswer As IButtonControl = If(oForm.CancelButton, oForm.AcceptButton)
                                            oAnswer.PerformClick()
                                            Return
                                        End If
                                    Next
                                    Dim oDlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                    If bDone Or oDlg Is Nothing Then Return
                                    bDone = True
                                    oJob(oDlg)
                                End Sub
        oTimer.Start()
        oItem.PerformClick()
        oTimer.Dispose()
    End Sub

    ' Balancing > Base Data...: the dialog opens on the line's data, and a new takt time is taken over. User language
    ' German, whose translation of "Layout", "Anordnung", is itself a text of the file: the frame reads "Anordnung"
    <Fact>
    Public Sub BaseDataDialogSetsTheTaktTime()
        Load()
        oCApp.frmmain.Show()
        Dim colText As C_TranslatableTextColl = oCApp.colText
        oCApp.colText = New C_TranslatableTextColl
        oCApp.colText.Add("Layout", "Anordnung")
        oCApp.colText.Add("Anordnung", "Reihenfolge")
        Dim sFrame As String = ""
        Try
            ClickWithDialog(Of dlgProjectSettings)(oCApp.frmmain.mnuBaseDataSet, Sub(d)
                                                                                     sFrame = d.Frame2.Text
                                                                                     d.nudCycleTime.Value = 45
                                                                                     d.cmdStarten.PerformClick()
                                                                                 End Sub)
        Finally
            oCApp.colText = colText
        End Try
        Assert.Equal(45.0, oCDAta.oCSettings.oBalancing.oTimePremises.dDefaultTaktTime)
        Assert.Equal("Anordnung", sFrame)
    End Sub

    ' A menu strip with a separator before a menu item: the menu item is translated
    <Fact>
    Public Sub MenuStripWithASeparatorIsTranslated()
        Dim oStrip As New MenuStrip
        oStrip.Items.Add(New ToolStripSeparator)
        Dim oItem As ToolStripItem = oStrip.Items.Add("Layout")
        Dim colText As C_TranslatableTextColl = oCApp.colText
        oCApp.colText = New C_TranslatableTextColl
        oCApp.colText.Add("Layout", "Anordnung")
        Try
            translateControlTexts(oStrip)
        Finally
            oCApp.colText = colText
        End Try
        Assert.Equal("Anordnung", oItem.Text)
    End Sub

    ' View > Bar Chart in a window too low for bars and table: Balancing > Base Data..., which redraws the whole chart,
    ' leaves it empty; made tall enough again, the window draws it
    <Fact>
    Public Sub BarChartInALowWindowStaysEmptyUntilTallEnough()
        Load()
        oCApp.frmmain.Show()
        oCApp.frmmain.mnuBarGraph.Checked = False
        oCApp.frmmain.mnuBarGraph.PerformClick()
        Try
            oCV_BarGraph.oForm.Height = 100
            ClickWithDialog(Of dlgProjectSettings)(oCApp.frmmain.mnuBaseDataSet, Sub(d) d.cmdStarten.PerformClick())
            Assert.Equal(0, oCV_BarGraph.m_AddFlow.Nodes.Count)
            oCV_BarGraph.oForm.Height = 500
            Assert.NotEqual(0, oCV_BarGraph.m_AddFlow.Nodes.Count)
        Finally
            oCV_BarGraph.oForm.Close()
        End Try
    End Sub

    ' Tools > Options > Settings... > OK ends the dialog with Me.Hide(): the views take input again
    <Fact>
    Public Sub ViewsAreEnabledAfterTheSettingsDialog()
        Load()
        oCApp.frmmain.Show()
        oCV_ProcList.Show()
        Dim bOpened As Boolean
        ClickWithDialog(Of dlgGlobalSettings)(oCApp.frmmain.mnuExtrasOptionenEinstellungen, Sub(d)
                                                                                                 bOpened = True
                                                                                                 d.cmdOK.PerformClick()
                                                                                             End Sub)
        Assert.True(bOpened)
        Assert.True(oCV_ProcList.oForm.Enabled)
        Assert.True(oCApp.frmmain.Enabled)
    End Sub

    ' Project > Reload processes: a changed time and a new process in the file are taken over
    <Fact>
    Public Sub ReloadTakesOverTheChangesInTheFile()
        Dim sFile As String = Load()
        Dim oSerializer As New V6_XMLSerialization.V6_XMLSerializer
        Dim oProject As Project = oSerializer.ReadType(Of Project)(sFile)
        oProject.processSection.CollectionOfProcesses(1).Time = "55"
        oProject.processSection.CollectionOfProcesses.Add(New V6_XMLTypeModel_xp3.Process With {.ID = "P4", .Name = "Process 4", .Time = "12"})
        oSerializer.WriteType(Of Project)(oProject, sFile)
        oCApp.frmmain.Show()
        ClickWithDialog(Of dlgLoadedProcessses)(oCApp.frmmain.mnuProjectUpdateFromE5, Sub(d) d.cmdOk.PerformClick())
        Assert.Equal(55.0, Process("P2").dMaxTime)
        Assert.Equal("Process 4", Process("P4").sName)
        Assert.Equal(2, oCDAta.colProcessRelations.Count)
    End Sub

    ' Reload processes > Details >>: the dialog widens to its list of the changed processes
    <Fact>
    Public Sub ReloadDetailsShowTheChangedProcesses()
        Dim sFile As String = Load()
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<Time>20</Time>", "<Time>55</Time>"))
        oCApp.frmmain.Show()
        Dim bShown As Boolean
        ClickWithDialog(Of dlgLoadedProcessses)(oCApp.frmmain.mnuProjectUpdateFromE5, Sub(d)
                                                                                          d.btnDetails.PerformClick()
                                                                                          bShown = d.ClientRectangle.Contains(d.lvNewProc.Bounds)
                                                                                          d.cmdOk.PerformClick()
                                                                                      End Sub)
        Assert.True(bShown)
    End Sub

    ' Balancing > Product variants > Add product variant...: the file's one variant is loaded and listed as
    ' assigned, none is left to add
    <Fact>
    Public Sub AddProductVariantOffersNoFurtherVariant()
        Load()
        oCApp.frmmain.Show()
        Dim sLists As String = ""
        ClickWithDialog(Of dlgLoadProductVariant)(oCApp.frmmain.mnuAddProductVariant, Sub(d)
                                                                                         sLists = d.lvListViewNewPV.Items.Count & "/" & d.lvListViewAssignedPV.Items.Count
                                                                                         d.btnQuit(1).PerformClick()
                                                                                     End Sub)
        Assert.Equal("0/1", sLists)
    End Sub

    ' The file's variant added once more is refused with a message box: the main window takes input again
    <Fact>
    Public Sub MainWindowTakesInputAfterARefusedVariant()
        Load()
        oCApp.frmmain.Show()
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oBox As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                    If oBox IsNot Nothing Then oBox.AcceptButton.PerformClick()
                                End Sub
        oTimer.Start()
        Dim eResult As enumReturnValue = oCDAta.UpdateAfterAddProVariant(oCDAta.colProductVariant(1))
        oTimer.Dispose()
        Assert.Equal(enumReturnValue.RV_UNDO, eResult)
        Assert.True(oCApp.frmmain.Enabled)
    End Sub

    ' Balancing > Product variants > Properties...: the weight column and the buttons lie inside the dialog
    <Fact>
    Public Sub ProductVariantPropertiesShowWeightAndButtons()
        Load()
        oCApp.frmmain.Show()
        Dim bFits As Boolean
        ClickWithDialog(Of dlgChangeActivePV)(oCApp.frmmain.mnuProcessGraphData, Sub(d)
                                                                                     bFits = d.frFrame.ClientRectangle.Contains(d.Picture1.Bounds) And d.ClientRectangle.Contains(d.frFrame.Bounds) And d.ClientRectangle.Contains(d.btnCancel.Bounds)
                                                                                     d.btnCancel.PerformClick()
                                                                                 End Sub)
        Assert.True(bFits)
    End Sub

    ' The work areas of a new balancing (dlgCustomerWorkareas), 3 workplaces: areas 1 and 2 on the same body point
    ' saved with Continue, Back to area 2 and Continue again: each area once in the model and in the box's tooltip
    <Fact>
    Public Sub WorkAreaSavedAgainAfterBackIsKeptOnce()
        Load()
        Dim oDlg As New dlgCustomerWorkareas
        oDlg.Init(3, oCDAta.colAllowedWorkAreas)
        ' the buttons' handlers, as a click runs them
        Dim Click = Sub(sHandler As String) GetType(dlgCustomerWorkareas).GetMethod(sHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oDlg, {oDlg, EventArgs.Empty})
        For Each sName As String In {"Front", "Roof"}
            oDlg.chkBody(0).Checked = True
            oDlg.txtWorkareaname.Text = sName
            Click("cmdOK_Click")
        Next
        Click("cmdBack_Click")
        Click("cmdOK_Click")
        Assert.Equal({"Front", "Roof"}, oCDAta.colAllowedWorkAreas.Cast(Of CD_WorkArea)().Select(Function(a) a.GetName()))
        Assert.Equal("Front,Roof", oDlg.ToolTip1.GetToolTip(oDlg.chkBody(0)))
        oDlg.Dispose()
    End Sub

    ' Station pop-up > Rename Workplace, OK with the name left as it is while identical work areas are required: no
    ' message, the rename is done
    <Fact>
    Public Sub RenameWorkplaceKeepingItsNameIsAccepted()
        Load()
        oCDAta.bIdenticalWorkAreasForWorkplaces = True
        oCApp.frmmain.Show()
        Dim lMessages As Integer
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If oForm.GetType().Name = "MessageBoxForm" Then
                                            lMessages += 1
                                            oForm.AcceptButton.PerformClick()
                                            Return
                                        End If
                                    Next
                                    Dim oDlg As dlgRenameWorkplace = Application.OpenForms.OfType(Of dlgRenameWorkplace)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg IsNot Nothing Then oDlg.cmdOk.PerformClick()
                                End Sub
        oTimer.Start()
        Dim eResult As enumReturnValue = Workplace(1, 1).ShowRenameWorkplaceDialog()
        oTimer.Dispose()
        Assert.Equal(0, lMessages)
        Assert.Equal(enumReturnValue.RV_TRUE, eResult)
    End Sub

    ' Station 1 Right runs P2 past the takt time and locks Station 2 Right for its multi-cycle: Rename Workplace on the
    ' locked workplace shows the name of Station 1 Right, and OK with a new name renames both workplaces of the
    ' multi-cycle
    <Fact>
    Public Sub RenameOnALockedWorkplaceRenamesItsMultiCycle()
        Load()
        Process("P1").dMaxTime = 35
        Process("P2").dMaxTime = 28
        MoveProcess("P1", Workplace(1, 1))
        MoveProcess("P2", Workplace(1, 2))
        oCApp.frmmain.Show()
        ' the rename sorts the stations' workplaces by name
        Dim oHead As CD_Workplace = Workplace(1, 2)
        Dim oLocked As CD_Workplace = Workplace(2, 2)
        Dim sHead As String = oHead.oWorkArea.GetName(False)
        Dim sShown As String = Nothing
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As dlgRenameWorkplace = Application.OpenForms.OfType(Of dlgRenameWorkplace)().FirstOrDefault(Function(f) f.Visible)
                                    If oDlg Is Nothing Then Return
                                    sShown = oDlg.txtName.Text
                                    oDlg.txtName.Text = "Assembly"
                                    oDlg.cmdOk.PerformClick()
                                End Sub
        oTimer.Start()
        Dim eResult As enumReturnValue = oLocked.ShowRenameWorkplaceDialog()
        oTimer.Dispose()
        Assert.Equal(enumReturnValue.RV_TRUE, eResult)
        Assert.Equal(sHead, sShown)
        Assert.Equal("Assembly", oHead.oWorkArea.GetName(False))
        Assert.Equal("Assembly", oLocked.oWorkArea.GetName(False))
    End Sub

    ' Open line: a click on the listed line and OK hand back the line's OID
    <Fact>
    Public Sub OpenLineDialogGivesTheOidOfTheClickedLine()
        Load()
        oCApp.frmmain.Show()
        Dim oDlg As New dlgProjectOpen
        oDlg.InitDialog(enumDlgProjectOpenAction.DLG_PO_OPEN)
        oDlg.Show()
        oDlg.lvListView.Items(0).Selected = True
        oDlg.cmdClose.PerformClick()
        Assert.Equal("LineID", oDlg.Tag)
        oDlg.Dispose()
    End Sub

    ' Select line, with no line preselected: a click on the listed line enables OK
    <Fact>
    Public Sub SelectLineDialogEnablesOkForTheClickedLine()
        Load()
        oCApp.frmmain.Show()
        Dim oDlg As New dlgProjectOpen
        oDlg.InitDialog(enumDlgProjectOpenAction.DLG_PO_SELECT)
        oDlg.Show()
        Assert.False(oDlg.cmdClose.Enabled)
        oDlg.lvListView.Items(0).Selected = True
        Assert.True(oDlg.cmdClose.Enabled)
        oDlg.Dispose()
    End Sub

End Class

Partial Public Class StartTests

    ' A first start (no stored window places) opens the main window on the whole screen, and Exit stores that
    <Fact>
    Public Sub FirstStartFillsTheScreen()
        Dim oRun As RunResult = Run("/BDS:xml")
        Dim sRegistry As String = File.ReadAllText(Path.Combine(oRun.sHome, ".winapi-registry"))
        Assert.Contains("frmMDIMain\storedPosition" & vbTab & "width" & vbTab & "1" & vbTab & Screen.PrimaryScreen.Bounds.Width & "%00", sRegistry)
    End Sub

    ' Tools > Options > Settings..., Enable Undo changed, OK; then Project > Exit: the program ends through ExitApp (the
    ' settings of an XML-mode run have no store)
    <Fact>
    Public Sub ExitAfterChangedSettingsEnds()
        Dim oRun As RunResult = Run("/BDS:xml", Nothing, "", "mnuExtrasOptionenEinstellungen>chkEnableUndo")
        Assert.StartsWith("MSGBOX   Not all settings will become active immediately.", oRun.colLines(2))
        Assert.Equal({"MSGBOX Do you want to save the changes in 'L1'?"}, oRun.colLines.Skip(3))
    End Sub

End Class
