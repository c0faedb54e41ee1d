Partial Friend Class frmBalancing2D
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuContainerAreaPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopupMat As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuProcessPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuStationPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpStationInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpStationLockWorkplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParallelStationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationInsertDrift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationReleaseWorkplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpStationSupressMulticycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationRecreateMulticycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpStationShowWalkways As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationEditWorkplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopUpStationRenameWorkplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContainerAreaPopUpLockAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContainerAreaPopUpRelease As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContainerAreaPopUpReleaseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuContainerAreaPopUpEditLockedAreas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContainerAreaPopUpShowContainers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatFixSide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatFixPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatSeperator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopupMatSwitchSide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatSeperator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopupMatGrafik As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatInNewShelf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatRemoveShelf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatReplaceShelfDlg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupMatSeperator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopupMatEigenschaften As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPopupProcAllContainerToRight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPopupProcAllContainerToLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnbalanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationSeiteDerMaterialbereitstellung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpStationTools As System.Windows.Forms.ToolStripMenuItem
End Class
