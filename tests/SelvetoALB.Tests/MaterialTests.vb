Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports Selveto.ALB

''' <summary>
''' Material planning in E5 mode on the sample database (parts and parts bins of P1 and P2, free placement of part
''' bins). A part of E5ModeTests: the jobs run in its child process, right behind the licence check.
''' </summary>
Partial Public Class E5ModeTests

    ' The place of a node of the Balancing 2D view, found by its text or its tag
    Private Shared Function NodeRect(ByVal sTextOrTag As String) As RectangleF
        Return oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().Single(Function(n) n.Text = sTextOrTag Or CStr(n.Tag) = sTextOrTag).Rect
    End Function

    Private Const LeftAreaS1 As String = "$id$(100)"

    ' P1's bin SF-100 stands in the left material area of station 1, where the database places it; Balancing >
    ' Re-Arrange Material Area > Left Side keeps it there; Project > Save writes its place
    Private Shared Sub ReArrangeLeftAndSave()
        StartBehindLicence()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
        oCApp.frmmain.LeftSideToolStripMenuItem.PerformClick()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
    End Sub

    ' The next start shows the bin in the material area, with nothing moved in the layout; Re-Arrange and Save again
    ' write the same state over what the start read
    Private Shared Sub LoadAfterReArrange()
        StartBehindLicence()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
        Assert.Equal(0, oCDataMan.oCE5_Client.collMovedMatRelsInLayout.Count)
        oCApp.frmmain.LeftSideToolStripMenuItem.PerformClick()
        oCApp.frmmain.mnuProjekt_speichern.PerformClick()
    End Sub

    <Fact>
    Public Sub ReArrangedBinIsSavedInTheMaterialArea()
        RunAndSaveAgain("ReArrangeLeftAndSave", "LoadAfterReArrange")
    End Sub

    ' Runs the job that saves, then the job that starts again on what it saved and saves once more: that second save
    ' adds no object to the data file
    Private Shared Sub RunAndSaveAgain(ByVal sJob As String, ByVal sJobAfter As String)
        Dim sDb As String = Nothing
        Run(sJob, Nothing, sDb)
        Dim lObjects As Integer = XElement.Load(sDb).Elements("object").Count()
        Run(sJobAfter, Nothing, sDb)
        Assert.Equal(lObjects, XElement.Load(sDb).Elements("object").Count())
    End Sub

    ' Double-click on the bin (A_EDIT): dlgMaterialPlanning shows P1's material; its space along the line set from
    ' 0.80 m to 1.60 m doubles the bin in the 2D view
    Private Shared Sub MaterialPlanning()
        StartBehindLicence()
        Dim fWidth As Single = NodeRect("SF-100").Width
        Dim colShown As New List(Of String)
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "dlgMaterialPlanning" And f.Visible)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    colShown.AddRange({"lblAVO", "lblTTNR", "lblContainer", "txtFixLength"}.Select(Function(sName) oDlg.Controls.Find(sName, True)(0).Text))
                                    oDlg.Controls.Find("txtFixLength", True)(0).Text = "1.60"
                                    CType(oDlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                End Sub
        oTimer.Start()
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta.GetObjFromOID("$id$(154)"), enumAction.A_EDIT)
        oCViewController.Modify(oAction)
        Assert.Equal({"Weld side frame", "SF-100", "Bin SF-100", "0.80"}, colShown)
        Assert.InRange(NodeRect("SF-100").Width, 2 * fWidth - 2, 2 * fWidth + 2)
    End Sub

    ' Material area pop-up: Re-Arrange Material Area places P1's bin in the area, Rotate Partbins turns it, once
    Private Shared Sub MaterialAreaPopUp()
        StartBehindLicence()
        RightClick(LeftAreaS1, "mnuReArrangeMaterialArea")
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
        Dim oBin As RectangleF = NodeRect("SF-100")
        RightClick(LeftAreaS1, "mnuContainerAreaPopUpRotatePartbins")
        Assert.Equal({oBin.Height, oBin.Width}, {NodeRect("SF-100").Width, NodeRect("SF-100").Height})
    End Sub

    <Fact>
    Public Sub MaterialAreaPopUpCommandsRunOnce()
        Run("MaterialAreaPopUp")
    End Sub

    <Fact>
    Public Sub MaterialPlanningChangeShowsInThe2DView()
        Run("MaterialPlanning")
    End Sub

    ' The tags of the 2D view's locked area nodes
    Private Shared Function LockedNodes() As List(Of String)
        Return oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().Where(Function(n) n.Properties("UserData").Value = enumClassType.CT_LOCKED_AREA).Select(Function(n) CStr(n.Tag)).ToList()
    End Function

    ' A right click in the middle of the node (frmBalancing2D.lShowALBKontextMenu), then a click on the entry of the
    ' pop-up it opened
    Private Shared Sub RightClick(ByVal sTag As String, ByVal sItem As String)
        XmlModeTests.RightClick(oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().Single(Function(n) CStr(n.Tag) = sTag))
        Dim oItem As ToolStripMenuItem = CType(oCV_Balancing.oForm.GetType().GetProperty(sItem, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oCV_Balancing.oForm), ToolStripMenuItem)
        Assert.True(oItem.Enabled And oItem.Visible)
        oItem.Owner.Hide()
        oItem.PerformClick()
    End Sub

    Private Const RightAreaS1 As String = "$id$(101)"

    ' Material area pop-up on the empty right material area of station 1: Lock All locks it, Unlock on the locked area
    ' releases it; Lock All again, then Unlock All
    Private Shared Sub LockAndRelease()
        StartBehindLicence()
        RightClick(RightAreaS1, "mnuContainerAreaPopUpLockAll")
        Dim sLocked As String = LockedNodes().Single()
        Assert.StartsWith(RightAreaS1 & "@LOCKED@", sLocked)
        Assert.True(NodeRect(RightAreaS1).Contains(NodeRect(sLocked)))
        RightClick(sLocked, "mnuContainerAreaPopUpRelease")
        Assert.Empty(LockedNodes())
        RightClick(RightAreaS1, "mnuContainerAreaPopUpLockAll")
        RightClick(LockedNodes().Single(), "mnuContainerAreaPopUpReleaseAll")
        Assert.Empty(LockedNodes())
        Assert.Equal(0, CType(oCDAta.GetObjFromOID(RightAreaS1), CD_ContainerArea).collLockedAreas.Count)
    End Sub

    <Fact>
    Public Sub LockAllAndUnlockOfAMaterialArea()
        Run("LockAndRelease")
    End Sub

    ' Runs oJob on the dialog sForm once it is shown (a modal dialog blocks the caller)
    Private Shared Sub OnDialog(ByVal sForm As String, ByVal oJob As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = sForm And f.Visible)
                                    If oDlg Is Nothing Then Return
                                    oTimer.Stop()
                                    oJob(oDlg)
                                End Sub
        oTimer.Start()
    End Sub

    ' Material area pop-up: Parts bins and Shelves... lists the bin placed in the area; Locked Areas... on the empty
    ' right area locks its first 2 m
    Private Shared Sub MaterialAreaDialogs()
        StartBehindLicence()
        RightClick(LeftAreaS1, "mnuReArrangeMaterialArea")
        Dim colRows As New List(Of String)
        OnDialog("dlgMaterialArea", Sub(oDlg)
                                        colRows.AddRange(XmlModeTests.Texts(CType(oDlg.Controls.Find("lvContainer", True)(0), ListView)))
                                        CType(oDlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                    End Sub)
        RightClick(LeftAreaS1, "mnuContainerAreaPopUpShowContainers")
        Assert.Equal({"$id$(154)", "SF-100", "Side frame", "Bin SF-100"}, colRows.Take(4))
        OnDialog("dlgShowLockedAreas", Sub(oDlg)
                                           Dim oGrid As DataGridView = oDlg.Controls.Find("gvLockedArea", True)(0)
                                           oGrid.Rows(0).SetValues("0", "0", "2000", "1500", "Locked")
                                           CType(oDlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                       End Sub)
        RightClick(RightAreaS1, "mnuContainerAreaPopUpEditLockedAreas")
        Dim rArea As RectangleF = NodeRect(RightAreaS1)
        Dim rLocked As RectangleF = NodeRect(LockedNodes().Single())
        Dim dLength As Double = CType(oCDAta.GetObjFromOID(RightAreaS1), CD_ContainerArea).pGeometry.Length
        Assert.Equal(rArea.Left, rLocked.Left)
        Assert.InRange(rLocked.Width, rArea.Width * 2000 / dLength - 1, rArea.Width * 2000 / dLength + 1)
    End Sub

    <Fact>
    Public Sub MaterialAreaDialogsShowTheAreasBinsAndLockIt()
        Run("MaterialAreaDialogs")
    End Sub

    ' The X server's test extension: a real mouse on the display of the program
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal sName As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal pDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ByVal pDisplay As IntPtr, ByVal iScreen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal lDelay As UInteger) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ByVal pDisplay As IntPtr, ByVal iButton As UInteger, ByVal bPress As Boolean, ByVal lDelay As UInteger) As Integer

    Private Shared m_pDisplay As IntPtr

    ' An event of the real mouse, then the time the program takes to handle it
    Private Shared Sub MouseEvent(ByVal oEvent As Action(Of IntPtr), Optional ByVal iWait As Integer = 10)
        If m_pDisplay = IntPtr.Zero Then m_pDisplay = XOpenDisplay(IntPtr.Zero)
        oEvent(m_pDisplay)
        XFlush(m_pDisplay)
        For i As Integer = 1 To iWait
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Next
    End Sub

    ' The middle of the node on the screen, the pointer moved there
    Private Shared Function PointAt(ByVal sTag As String) As Point
        Dim oFlow As Lassalle.Flow.AddFlow = oCV_Balancing.oAddFlowALB
        oCV_Balancing.oForm.BringToFront()
        Dim r As RectangleF = NodeRect(sTag)
        Dim p As Point = oFlow.PointToScreen(New Point(CInt((r.X + r.Width / 2) * oFlow.Zoom.X - oFlow.ScrollPosition.X), CInt((r.Y + r.Height / 2) * oFlow.Zoom.Y - oFlow.ScrollPosition.Y)))
        MouseEvent(Sub(d) XTestFakeMotionEvent(d, -1, p.X, p.Y, 0))
        Return p
    End Function

    ' Drags the node with the left mouse button by dx (in the view's units), in steps, as a user does
    Private Shared Sub Drag(ByVal sTag As String, ByVal dx As Single)
        Dim pStart As Point = PointAt(sTag)
        MouseEvent(Sub(d) XTestFakeButtonEvent(d, 1, True, 0))
        For i As Integer = 1 To 10
            Dim x As Integer = pStart.X + CInt(dx * oCV_Balancing.oAddFlowALB.Zoom.X * i / 10)
            MouseEvent(Sub(d) XTestFakeMotionEvent(d, -1, x, pStart.Y, 0))
        Next
        MouseEvent(Sub(d) XTestFakeButtonEvent(d, 1, False, 0))
    End Sub

    ' Material area pop-up > Snap: a bin dragged near the end of its material area (within the snap distance of Base
    ' Data, 0.5 m in the sample) snaps onto it (frmBalancing2D's AddFlowALB.Paint while the drag repaints the view);
    ' dragged less far, past the shelf, it stays where dropped
    Private Shared Sub SnapContainers()
        StartBehindLicence()
        RightClick(LeftAreaS1, "mnuReArrangeMaterialArea")
        RightClick(LeftAreaS1, "mnuSnapContainers")
        Dim fLeft As Single = NodeRect(LeftAreaS1).Left
        Drag("SF-100", 250)
        Assert.InRange(NodeRect("SF-100").Left, fLeft + 245, fLeft + 255)
        Drag("SF-100", 70)
        Assert.Equal(NodeRect(LeftAreaS1).Right, NodeRect("SF-100").Right)
    End Sub

    <Fact>
    Public Sub DraggedBinSnapsOntoTheMaterialArea()
        Run("SnapContainers")
    End Sub

    ' P1's bin SF-100, dragged with the mouse by 100 inside the left material area of station 1 (free placement);
    ' Project > Save writes its place
    Private Shared Sub DragBinAndSave()
        StartBehindLicence()
        Drag("SF-100", 100)
        oCApp.frmmain.mnuProjekt_speichern.PerformClick()
    End Sub

    ' The next start shows the bin where it was dropped; dragged on and saved again, it is written over what the
    ' start read
    Private Shared Sub LoadAfterDrag()
        StartBehindLicence()
        Assert.InRange(NodeRect("SF-100").Left - NodeRect(LeftAreaS1).Left, 95, 105)
        Drag("SF-100", 50)
        oCApp.frmmain.mnuProjekt_speichern.PerformClick()
    End Sub

    <Fact>
    Public Sub DraggedBinIsSavedWhereItWasDropped()
        RunAndSaveAgain("DragBinAndSave", "LoadAfterDrag")
    End Sub

    ' P1's bin SF-100 (its container fits shelves of 2 levels) dragged onto the shelf: the question "move or put in the
    ' shelf", answered Cancel, leaves it where it was
    Private Shared Sub CancelledDropOnTheShelf()
        StartBehindLicence()
        Dim rBin As RectangleF = NodeRect("SF-100")
        Dim rShelf As RectangleF = NodeRect("Shelf S1")
        OnDialog("dlgMsgBox", Sub(oDlg) oDlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
        Drag("SF-100", rShelf.X + rShelf.Width / 2 - (rBin.X + rBin.Width / 2))
        oCV_Balancing.UpdateView(Nothing)
        Assert.Equal(rBin, NodeRect("SF-100"))
    End Sub

    <Fact>
    Public Sub CancelledDropOnTheShelfLeavesTheBin()
        Run("CancelledDropOnTheShelf", Sub(oDb) oDb.Elements("object").Single(Function(o) o.@id = "$id$(152)").Add(<attribute name="alb_shelfplanningattributes" type="string">2</attribute>, <attribute name="numberoflevels" type="int">2</attribute>))
    End Sub

    ' The texts of the bins of the 2D view
    Private Shared Function Bins() As List(Of String)
        Return oCV_Balancing.oAddFlowALB.Nodes.Cast(Of Lassalle.Flow.Node)().Where(Function(n) n.Properties("UserData").Value = enumClassType.CT_CONTAINER).Select(Function(n) n.Text).ToList()
    End Function

    ' P1 and P4 use the same part on station 1, each with its bin (planned while duplicated bins were allowed); with
    ' "no duplicated parts bins for identical parts in a station" on, Balancing > Merge Partbins > station 1, whole
    ' station leaves one
    Private Shared Sub MergePartbins()
        StartBehindLicence()
        Assert.Equal({"SF-100", "SF-100", "Shelf S1"}, Bins())
        oCDAta.oCSettings.oBalancing.eLogisticsPlanning = enumLogisticsPlanning.LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
        OnDialog("dlgMergePartBins", Sub(oDlg)
                                         CType(oDlg.Controls.Find("btnMergeConts", True)(0), Button).PerformClick()
                                         CType(oDlg.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                     End Sub)
        oCApp.frmmain.mnuALB.ShowDropDown()
        oCApp.frmmain.mnuALBMerge.PerformClick()
        Assert.Equal({"SF-100", "Shelf S1"}, Bins())
    End Sub

    ' Replaces sOld by sNew in the note attribute (the stored settings) of the database object sId
    Private Shared Sub ReplaceInNote(ByVal oDb As XElement, ByVal sId As String, ByVal sOld As String, ByVal sNew As String)
        Dim oNote As XElement = oDb.Elements("object").Single(Function(o) o.@id = sId).Elements("attribute").Single(Function(a) a.@name = "note")
        oNote.Value = oNote.Value.Replace(sOld, sNew)
    End Sub

    <Fact>
    Public Sub MergePartbinsMergesTheBinsOfOnePartInAStation()
        ' P4 (the part of P1) runs on workplace 2 of station 1 as well; duplicated bins allowed (note item 3)
        Run("MergePartbins", Sub(oDb)
                                 Dim oP1 As XElement = oDb.Elements("object").Single(Function(o) o.@id = "$id$(80)")
                                 Dim oP4 As New XElement(oP1)
                                 oP4.@id = "$id$(176)"
                                 For Each oAttr As XElement In oP4.Elements("attribute").Where(Function(a) a.Value = "$id$(0-70#0, 5)" Or a.Value = "$id$(46)")
                                     oAttr.Value = If(oAttr.Value = "$id$(46)", "$id$(47)", "$id$(0-73#0, 5)")
                                 Next
                                 oP4.Elements("attribute").Single(Function(a) a.@name = "nameshort").Value = "0|30"
                                 oDb.Add(oP4)
                                 ReplaceInNote(oDb, "$id$(20)", "0|286|3|", "0|286|0|")
                                 oDb.Elements("object").Single(Function(o) o.@id = "$id$(0-73#0, 5)").Add(<list name="proc_runningon_plant"><child id="$id$(176)"/></list>)
                                 oDb.Elements("object").Single(Function(o) o.@id = "$id$(47)").Add(<list name="proc_runningon_plant_reverse"><child id="$id$(176)"/></list>)
                             End Sub)
    End Sub

    ' Logistics planning "use master for same parts" (note item 3 = 2): P1 and P4 use the part SF-100, so the start
    ' leaves P1's material relation master and lets P4's follow it
    Private Shared Sub SamePartsMaster()
        StartBehindLicence()
        Dim PartOf = Function(sProcess As String) oCDAta.colProductVariant(1).GetProcessFromRealOID(sProcess).oContainerBunch.collMaterialRelation.Cast(Of CD_MaterialRelation)().Single(Function(r) r.oMaterial.sNumber = "SF-100")
        Dim oP1Rel As CD_MaterialRelation = PartOf("$id$(0-70#0, 5)")
        Dim oP4Rel As CD_MaterialRelation = PartOf("$id$(0-73#0, 5)")
        Assert.True(oP1Rel.bIsMasterForMaterialPlanning)
        Assert.False(oP4Rel.bIsMasterForMaterialPlanning)
        Assert.Equal(oP1Rel.sOID, oP4Rel.sMasterMatRelationOID)
    End Sub

    <Fact>
    Public Sub SamePartsModeLetsTheSecondRelationOfAPartFollowTheFirst()
        Run("SamePartsMaster", Sub(oDb)
                                   ReplaceInNote(oDb, "$id$(20)", "0|286|3|", "0|286|2|")
                               End Sub)
    End Sub

    ' Material planning without logistic data, P1's material relation of SF-100 saved with the colour code RED: the
    ' start loads P1's bin SF-100 and its second part BR-300 in the shelf, with no error reported
    Private Shared Sub ColourCodeWithoutLogistics()
        StartBehindLicence(Sub() CType(GetType(C_Feature).GetField("m_FeatureList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oFeature), C_FeatureColl).m_Col.Remove(enumFeature.F_MATERIAL_PLANING_LOGISTIK.ToString()))
        Assert.Equal({"SF-100", "BR-300"}, oCDAta.colProductVariant(1).GetProcessFromRealOID("$id$(0-70#0, 5)").oContainerBunch.collMaterialRelation.Cast(Of CD_MaterialRelation)().Select(Function(r) r.oMaterial.sNumber))
        Assert.Equal({"SF-100", "Shelf S1"}, Bins())
        Assert.DoesNotContain(colMessages, Function(s) s.Contains("LoadMaterial"))
    End Sub

    <Fact>
    Public Sub SavedColourCodeWithoutLogisticDataLoadsAllPartsOfTheProcess()
        Run("ColourCodeWithoutLogistics", Sub(oDb)
                                              ReplaceInNote(oDb, "$id$(154)", "|-|", "|RED|")
                                          End Sub)
    End Sub

    ' P1's bin SF-100 with logistic data (its part relation and its planning saved with the colour code RED): the copy of
    ' the work plan (the product variants dialog's copy button) leaves the original's list of the material's relations
    ' holding the original alone, and gives the copy a list of its own
    Private Shared Sub CopiedVariantKeepsTheLogisticDataOfTheOriginal()
        StartBehindLicence()
        Dim oRel As CD_MaterialRelation = CType(oCDAta.GetObjFromOID("$id$(154)"), CD_MaterialRelation)
        Assert.Same(oRel, oRel.collAllMatRelsForMaterial.Cast(Of CD_MaterialRelation)().Single())
        Dim oPV As CD_ProductVariant = oCDAta.CopyProductVariant(oCDAta.colProductVariant(1))
        oCDAta.colProductVariant.AddReference(oPV)
        oCDAta.colProductVariant(1).CopyProcesses(oPV)
        Assert.Same(oRel, oRel.collAllMatRelsForMaterial.Cast(Of CD_MaterialRelation)().Single())
        Dim oCopy As CD_MaterialRelation = oPV.GetProcessFromRealOID("$id$(0-70#0, 5)").oContainerBunch.collMaterialRelation.Cast(Of CD_MaterialRelation)().Single(Function(r) r.oMaterial.sNumber = "SF-100")
        Assert.DoesNotContain(oRel, oCopy.collAllMatRelsForMaterial.Cast(Of CD_MaterialRelation)())
    End Sub

    <Fact>
    Public Sub CopiedWorkPlanLeavesTheLogisticDataOfTheOriginal()
        Run("CopiedVariantKeepsTheLogisticDataOfTheOriginal", Sub(oDb)
                                                                  ReplaceInNote(oDb, "$id$(154)", "|-|", "|RED|")
                                                                  oDb.Elements("object").Single(Function(o) o.@id = "$id$(153)").Add(<attribute name="cust_colourcode" type="string">RED</attribute>)
                                                              End Sub)
    End Sub

    ' P2, not yet balanced, moved onto workplace 2 of station 1: its bin RF-200 comes to the station (outside corner of
    ' the material area, with free placement of part bins), and Re-Arrange Material Area > Left Side places it
    Private Shared Sub BinOfAMovedProcess()
        StartBehindLicence()
        Dim oAction As New CD_Action
        oAction.SetData(oCBalancing, enumAction.A_PROCESSMOVE, oCDAta.colProductVariant(1).GetProcessFromRealOID("$id$(0-71#0, 5)"), oCDAta.oLine.GetWorkplaceFromRealOID("$id$(47)"), -1)
        oCViewController.Modify(oAction)
        Assert.True(NodeRect(LeftAreaS1 & "_OTCORNER").Contains(NodeRect("RF-200")))
        oCApp.frmmain.LeftSideToolStripMenuItem.PerformClick()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("RF-200")))
    End Sub

    <Fact>
    Public Sub BinOfAMovedProcessComesToTheStation()
        Run("BinOfAMovedProcess")
    End Sub

    ' Double-click on the shelf of the left material area: dlgShelfPlanning shows the shelf, its levels and the bin
    ' BR-300 of P1 on level 1; a new name shows in the 2D view, and Project > Save writes it
    Private Shared Sub ShelfPlanning()
        StartBehindLicence()
        Dim colShown As New List(Of String)
        OnDialog("dlgShelfPlanning", Sub(oDlg)
                                          colShown.AddRange({"txtName", "lblLevels", "LblOuterGeom"}.Select(Function(sName) oDlg.Controls.Find(sName, True)(0).Text))
                                          colShown.AddRange(XmlModeTests.Texts(CType(oDlg.Controls.Find("lvContainers", True)(0), ListView)))
                                          oDlg.Controls.Find("txtName", True)(0).Text = "Shelf A"
                                          CType(oDlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                      End Sub)
        PointAt("Shelf S1")
        For i As Integer = 1 To 4
            MouseEvent(Sub(d) XTestFakeButtonEvent(d, 1, i Mod 2 = 1, 0), 3)
        Next
        Assert.Equal({"Shelf S1", "2", "2000 x 800 x 1800"}, colShown.Take(3))
        Assert.Equal({"Bin BR-300", "Bracket", "BR-300", "Weld side frame", "1"}, colShown.SkipWhile(Function(s) s <> "Bin BR-300").Take(5))
        Assert.Contains("Shelf A", ViewTexts())
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
    End Sub

    <Fact>
    Public Sub ShelfPlanningShowsTheShelfAndRenamesIt()
        Dim sDb As String = Nothing
        Run("ShelfPlanning", Nothing, sDb)
        Assert.Equal("Shelf A", XElement.Load(sDb).Elements("object").Single(Function(o) o.@id = "$id$(180)").Elements("attribute").Single(Function(a) a.@name = "name").Value)
    End Sub

    ' The shelf attributes as a stored balancing configuration gives them that names "shelflength" the length attribute of
    ' shelves: the shelf of the left material area of station 1 is loaded with the length held under that name
    Private Shared Sub ConfiguredShelfLength()
        StartBehindLicence()
        oConfig.GetPTAttributes(enumConfiguration.PT_SHELF).Item("length").SetData("length", "shelflength", "shelflength", False, False, -1, enumPageMode.PG_USERDEFINED, 0, enumDataType.TYPE_STRING, False, enumAlignment.AL_LEFT, 0)
        Dim oShelf As New CD_Shelf
        Assert.True(CBool(GetType(CE5_Load).GetMethod("lLoadShelfAttributes", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(E5Loader(), {oCDataMan.oCE5_Client.oQueryMachine.GetObjectById("$id$(180)"), oShelf})))
        Assert.Equal(2500, oShelf.pOuterGeometry.Length)
    End Sub

    <Fact>
    Public Sub ShelfIsLoadedWithTheConfiguredLengthAttribute()
        Run("ConfiguredShelfLength", Sub(oDb) oDb.Elements("object").Single(Function(o) o.@id = "$id$(180)").Add(<attribute name="shelflength" type="double">2500</attribute>))
    End Sub

    ' P1's bin SF-100 (its container fits shelves of 2 levels) put into the shelf of the left material area at level 1,
    ' where BR-300 leaves room: tried first (calc-only), it keeps its own level; then it stands on level 1
    Private Shared Sub BinAddedAtAShelfLevel()
        StartBehindLicence()
        Dim oShelf As CD_Shelf = oCDAta.collShelves.Item("$id$(180)")
        Dim oBin As CD_MaterialRelation = CType(oCDAta.GetObjFromOID("$id$(154)"), CD_MaterialRelation)
        Assert.Equal(enumShelfReturnValue.SRV_OK, oShelf.AddAtLevel(oBin, 1, True))
        Assert.Equal(0, oBin.lShelfLevel)
        Assert.Equal(enumShelfReturnValue.SRV_OK, oShelf.AddAtLevel(oBin, 1))
        Assert.Equal(1, oBin.lShelfLevel)
        Assert.True(oShelf.collMatRelation(1).IsItem(oBin.sOID))
        Assert.Equal(0, oShelf.collMatRelation(2).Count)
    End Sub

    <Fact>
    Public Sub BinAddedAtAShelfLevelStandsOnThatLevel()
        Run("BinAddedAtAShelfLevel", Sub(oDb) oDb.Elements("object").Single(Function(o) o.@id = "$id$(152)").Add(<attribute name="alb_shelfplanningattributes" type="string">2</attribute>, <attribute name="numberoflevels" type="int">2</attribute>))
    End Sub

    ' With automatic shelf handling, the shelf's only bin BR-300 taken out of the left material area: the emptied shelf
    ' goes with it
    Private Shared Sub EmptiedShelfIsRemoved()
        StartBehindLicence()
        oGlobalSettings.bAutomaticShelfHandling = True
        Dim oArea As CD_ContainerArea = CType(oCDAta.GetObjFromOID(LeftAreaS1), CD_ContainerArea)
        Dim oBin As CD_MaterialRelation = oArea.collMatRelation.Cast(Of CD_MaterialRelation)().Single(Function(m) m.bIsInShelf)
        oArea.RemoveContainer(oBin.sOID)
        Assert.False(oCDAta.collShelves.IsItem("$id$(180)"))
        Assert.False(oArea.collMatRelation.Cast(Of CD_MaterialRelation)().Any(Function(m) m.bIsShelf))
    End Sub

    <Fact>
    Public Sub RemovingTheLastBinOfAShelfRemovesTheShelf()
        Run("EmptiedShelfIsRemoved")
    End Sub

    ' The sample with a shelf library (the template of the project's master plan type set holds it): a rack of 3
    ' levels and one of 4; P1's bin BR-300 fits shelves of 2 and 3 levels
    Private Shared Sub AddShelfLibrary(ByVal oDb As XElement)
        oDb.Elements("object").Single(Function(o) o.@id = "$id$(4)").Add(<attribute name="ergoplantypeset_master" type="object">$id$(196)</attribute>, <list name="ergoplantype"><child id="$id$(197)"/></list>)
        oDb.Elements("object").Single(Function(o) o.@id = "$id$(193)").Add(<attribute name="alb_shelfplanningattributes" type="string">6</attribute>, <attribute name="numberoflevels" type="int">2</attribute>)
        oDb.Add(<object id="$id$(196)" table="ergoplantypeset"><list name="template"><child id="$id$(198)"/></list></object>,
                <object id="$id$(197)" table="ergoplantype"><attribute name="name" type="string">Shelf Library</attribute></object>,
                <object id="$id$(198)" table="ergocompplantdefault"><attribute name="name" type="string">Shelves</attribute><list name="Shelf Library"><child id="$id$(199)"/></list></object>,
                <object id="$id$(199)" table="ergocompplantdefault"><list name="nodes"><child id="$id$(200)"/><child id="$id$(201)"/></list></object>,
                <object id="$id$(200)" table="ergocompplantdefault">
                    <attribute name="name" type="string">Rack 3L</attribute>
                    <attribute name="numberoflevels" type="int">3</attribute>
                    <attribute name="length" type="double">2000</attribute>
                    <attribute name="width" type="double">800</attribute>
                    <attribute name="height" type="double">1800</attribute>
                    <attribute name="innerlength" type="double">1900</attribute>
                    <attribute name="floorheight" type="double">300</attribute>
                </object>,
                <object id="$id$(201)" table="ergocompplantdefault">
                    <attribute name="name" type="string">Rack 4L</attribute>
                    <attribute name="numberoflevels" type="int">4</attribute>
                    <attribute name="length" type="double">2000</attribute>
                    <attribute name="width" type="double">800</attribute>
                    <attribute name="height" type="double">2400</attribute>
                    <attribute name="innerlength" type="double">1900</attribute>
                    <attribute name="floorheight" type="double">300</attribute>
                </object>)
        oDb.@nextid = "202"
    End Sub

    ' Shelf pop-up > Replace with other shelf: while dlgChangeShelf shows, BR-300 is still in the shelf (its trial fit
    ' in the rack of 4 levels changes nothing); Cancel closes it with no choice made and the shelf stays; replaced once
    ' more, the rack chosen with OK takes its place
    Private Shared Sub ReplaceShelfAfterCancel()
        StartBehindLicence()
        Dim bInShelf As Boolean
        OnDialog("dlgChangeShelf", Sub(oDlg)
                                       bInShelf = CType(oCDAta.GetObjFromOID("$id$(192)"), CD_MaterialRelation).bIsInShelf
                                       CType(oDlg.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                   End Sub)
        RightClick("fatherMatRelOf$id$(180)", "mnuPopupMatReplaceShelfDlg")
        Assert.True(bInShelf)
        Assert.Equal({"SF-100", "Shelf S1"}, Bins())
        OnDialog("dlgChangeShelf", Sub(oDlg)
                                        CType(oDlg.Controls.Find("lvShelves", True)(0), ListView).Items(0).Selected = True
                                        CType(oDlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                    End Sub)
        RightClick("fatherMatRelOf$id$(180)", "mnuPopupMatReplaceShelfDlg")
        Assert.Equal({"SF-100", "Rack 3L"}, Bins())
        Assert.DoesNotContain(colMessages, Function(s) s.Contains("Exception"))
    End Sub

    <Fact>
    Public Sub CancelledShelfReplacementLeavesTheShelf()
        Run("ReplaceShelfAfterCancel", AddressOf AddShelfLibrary)
    End Sub

    ' Station 1 turns its bins; P1's bin SF-100 is turned, on a fixed area of 0.5 m along the line and 100 m across.
    ' Station properties with "Rotate containers" cleared: turned back the bin exceeds its material area, and No
    ' (retain the previous rotation) leaves it turned, with its fixed area
    Private Shared Sub StationRotationKeptByNo()
        StartBehindLicence()
        Dim oStation As CD_Station = oCDAta.oLine.collStations(1)
        oStation.bRotateContainers = True
        Dim oBin As CD_MaterialRelation = CType(oCDAta.GetObjFromOID("$id$(154)"), CD_MaterialRelation)
        oBin.bRotated = True
        oBin.bFix = True
        oBin.eSelectedTab = enumMaterialPlaningTab.MPTAB_FIXEDAREA
        oBin.dFixLength = 500
        oBin.dFixWidth = 100000
        OnDialog("dlgStation", Sub(oDlg)
                                   CType(oDlg.Controls.Find("ChkRotateContainersInStn", True)(0), CheckBox).Checked = False
                                   CType(oDlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                               End Sub)
        ' every question of the rotation answered No
        Dim oTimer As New Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDlg As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "dlgMsgBox" And f.Visible)
                                    If oDlg IsNot Nothing Then oDlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "No").PerformClick()
                                End Sub
        oTimer.Start()
        oStation.ShowRenameStationDialog()
        oTimer.Dispose()
        Assert.Equal({True, True}, {oBin.bRotated, oBin.bFix})
        Assert.Equal({500.0, 100000.0}, {oBin.dFixLength, oBin.dFixWidth})
    End Sub

    <Fact>
    Public Sub NoToTheStationRotationKeepsTheBinAndItsFixedArea()
        Run("StationRotationKeptByNo")
    End Sub

End Class
