' Shows a statistics window whose tab strip selects which product variant the statistics view
' reports on. The tabs are rebuilt from colProductVariant on load and on every activation, and the
' first tab stands for all variants together. Selecting a tab stores the variant key, asks
' oCV_Statistics to refresh, and moves the shared frames fraProjekt and fraArbeit onto that page.
' strPVKey exposes the stored key to the view, with an empty string meaning all variants.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class frmStatistik
    Inherits System.Windows.Forms.Form

    Private m_strCurrentPV As String

    ''' <summary>
    ''' Name of the first tab; the selection handler maps it to an empty key, so this text never
    ''' reaches the statistics view.
    ''' </summary>
    Private Const m_strKeyAllTogether As String = "KEY_ALL_THOGETHER"
    
    Private Sub cmdCloseDlg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCloseDlg.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilding the tabs on each activation resets the selection to the first tab.
    ''' </summary>
    Private Sub frmStatistik_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        AddProductVariantTabs()
        tabProductVariants.TabPages(0).Select()
        tabProductVariants.SelectedIndex = 0
        ' The handler is called directly so the view refreshes even when setting the index raises
        ' no change event.
        tabProductVariantsClickEvent(tabProductVariants, EventArgs.Empty)
        tabProductVariants.SelectedTab.Controls.Add(fraProjekt)
        tabProductVariants.SelectedTab.Controls.Add(fraArbeit)

    End Sub

    Private Sub frmStatistik_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon

        ' -- Start from here

        Me.Width = 506
        Me.Height = 482
        ' -- End here
        '--- ====================================================================

        m_strCurrentPV = ""

        ' The ergonomics labels stay visible only when that feature is enabled.
        If Not (oFeature.IsFeatureSet(enumFeature.F_ERGONOMICS)) Then
            Frame1.Visible = False
            lblErgoAT.Visible = False
            lblErgoBT.Visible = False
            lblErgoCT.Visible = False

            lblErgoA.Visible = False
            lblErgoB.Visible = False
            lblErgoC.Visible = False
        End If
        oCApp.frmmain.mnuAnsStatistik.Checked = True

        ' Tabs are built here too, so that TabPages(0) exists before it is selected.
        AddProductVariantTabs()

        tabProductVariants.TabPages(0).Select()

    End Sub

    Private Sub frmStatistik_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call SaveMDIWindowPosition(Me, True, False)

    End Sub
    Private Sub frmStatistik_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        oCV_Statistics.Visible = False
        oCApp.frmmain.mnuAnsStatistik.Checked = False
        ' With no pages left, the selection handler's guard stops it from reading SelectedTab.
        tabProductVariants.TabPages.Clear()

    End Sub

    ''' <summary>
    ''' With three variants this gives "Total" plus three tabs keyed by sOID. With one variant it
    ''' gives a single tab carrying that variant's name but the combined key. With none it gives
    ''' only "Total".
    ''' </summary>
    Private Sub AddProductVariantTabs()
        Dim oPV As CD_ProductVariant
        Dim strPVNane As String = ""
        Dim i As Integer

        tabProductVariants.TabPages.Clear()

        If oCDAta.colProductVariant.Count = 1 Then
            strPVNane = oCDAta.colProductVariant.Item(1).sName
        Else
            strPVNane = TT("Total")
        End If

        tabProductVariants.TabPages.Insert(0, m_strKeyAllTogether, strPVNane)

        strPVNane = ""

        If oCDAta.colProductVariant.Count > 1 Then
            For i = 1 To oCDAta.colProductVariant.Count
                oPV = oCDAta.colProductVariant.Item(i)
                strPVNane = oPV.sName
                tabProductVariants.TabPages.Insert(i, oPV.sOID, strPVNane)
                oPV = Nothing
            Next
        End If

    End Sub

    Private Sub tabProductVariantsClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabProductVariants.SelectedIndexChanged

        ' Guards against the empty tab strip left by Clear, where SelectedTab would be Nothing.
        If tabProductVariants.TabPages.Count = 0 Then Exit Sub

        ' Insert's key argument becomes the page Name, so this is either sOID or the combined key.
        m_strCurrentPV = tabProductVariants.SelectedTab.Name

        m_strCurrentPV = IIf(m_strCurrentPV = m_strKeyAllTogether, "", m_strCurrentPV)

        oCV_Statistics.UpdateView()

        ' Adding a control to a new parent removes it from the old one, so the frames follow the
        ' selected tab.
        tabProductVariants.SelectedTab.Controls.Add(fraProjekt)
        tabProductVariants.SelectedTab.Controls.Add(fraArbeit)

    End Sub

    ''' <summary>
    ''' Returns an empty string for the combined tab, including the single-variant case.
    ''' </summary>
    Friend Function strPVKey() As String
        
        strPVKey = m_strCurrentPV

    End Function

    ''' <summary>
    ''' Activating a form that is not active raises Activated, which rebuilds the tabs.
    ''' </summary>
    Private Sub frmStatistik_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Me.Activate()

    End Sub

    Private Sub Frame1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Frame1.MouseDown

        Me.Activate()

    End Sub

    Private Sub fraArbeit_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fraArbeit.MouseDown

        Me.Activate()

    End Sub

    Private Sub fraProjectInfo_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fraProjectInfo.MouseDown

        Me.Activate()

    End Sub

    Private Sub fraProjekt_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fraProjekt.MouseDown

        Me.Activate()

    End Sub

    Private Sub fraAuslastung_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fraAuslastung.MouseDown

        Me.Activate()

    End Sub

    ''' <summary>
    ''' Sets the menu check again after the form is displayed.
    ''' </summary>
    Private Sub frmStatistik_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        oCApp.frmmain.mnuAnsStatistik.Checked = True
    End Sub
End Class
