Imports System.Drawing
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

    ' Balancing > Re-Arrange Material Area > Left Side: P1's bin SF-100 goes from the outside corner into the left
    ' material area of station 1; Project > Save writes its place
    Private Shared Sub ReArrangeLeftAndSave()
        StartBehindLicence()
        Assert.True(NodeRect(LeftAreaS1 & "_OTCORNER").Contains(NodeRect("SF-100")))
        oCApp.frmmain.LeftSideToolStripMenuItem.PerformClick()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
        Dim oAction As New CD_Action
        oAction.SetData(oCDAta, enumAction.A_SAVE_TO_E5)
        oCViewController.Modify(oAction)
    End Sub

    ' The next start shows the bin in the material area
    Private Shared Sub LoadAfterReArrange()
        StartBehindLicence()
        Assert.True(NodeRect(LeftAreaS1).Contains(NodeRect("SF-100")))
    End Sub

    <Fact>
    Public Sub ReArrangedBinIsSavedInTheMaterialArea()
        Dim sDb As String = Nothing
        Run("ReArrangeLeftAndSave", Nothing, sDb)
        Run("LoadAfterReArrange", Nothing, sDb)
    End Sub

End Class
