' Shows the resource list as an MDI child of the main window that centres itself on load, sets up
' its tooltips and takes the main window's icon, and updates the menu when activated.
Option Strict Off
Option Explicit On

Friend Class frmRessourceList
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
        Me.MdiParent = oCApp.frmmain
    End Sub

#Region "Checking Form's Position on Loading"

    Private m_closed As Boolean
    Private Sub frmRessourceList_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' Writes the incoming Cancel flag back unchanged, so closing goes ahead as requested.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmRessourceList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The window position is saved after the form has closed, whereas the bar graph form saves
        ' it while closing.
        Call SaveMDIWindowPosition(Me, True, False)
    End Sub

    Private Sub frmRessourceList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Asks the view controller to update the main menu for this view whenever the list becomes
        ' the active window.
        oCViewController.UpdateMenu("Ressourceliste")

    End Sub

    Private Sub frmRessourceList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        oCApp.gCenterForm(Me)
        TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon
    End Sub

#End Region

End Class
