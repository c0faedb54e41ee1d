' Shows a dialog for picking one product variant to add. It fills one list with candidate variants
' and another with the variants already present, then passes the chosen variant to
' oCDAta.UpdateAfterAddProVariant. Load calls InitDialog, which keys each candidate by its
' sOIDReal, and OK (or a double-click on the list) looks the selection up by the list item's Name.
' Without a process graph license, a variant with no real ID first gets a process graph child
' created under its process plan. The outcome is left in eResult and Tag for the caller once the
' dialog hides.
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib
Friend Class dlgLoadProductVariant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps sOIDReal to the variant; candidate list items use the same key as their Name, so the
    ''' lookup in btnOK_Click depends on the two staying in step.
    ''' </summary>
    Private m_collProductVariant As Dictionary(Of String, CD_ProductVariant)
    Private m_eResult As enumReturnValue

    Public ReadOnly Property eResult() As enumReturnValue
        Get
            eResult = m_eResult
        End Get
    End Property

    Public Sub New()

        m_collProductVariant = New Dictionary(Of String, CD_ProductVariant)
        ' Stays RV_FALSE unless OK is pressed with a selection, so leaving through Quit reports
        ' that nothing was loaded.
        m_eResult = enumReturnValue.RV_FALSE

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        Dim eRet As enumReturnValue
        Dim oProductVariant As CD_ProductVariant
        Dim oProcPlan As DOProjectRoot
        Dim oProcGraphNew As DOProjectRoot
        Dim oFile As String
        Dim oMsg As String
        Dim oDefaultSorting As String


        If lvListViewNewPV.SelectedIndices.Count = 0 Then
            MsgBox(TT("There is no product variant selected for adding.") & vbNewLine & _
                   TT("Please choose a product variant."), MsgBoxStyle.Exclamation, TT("Load product variant"))
        Else
            ' Set before the work below; the later failure paths overwrite it with RV_UNDO.
            m_eResult = enumReturnValue.RV_TRUE
            ' Only the first selected item is used.
            oProductVariant = m_collProductVariant(lvListViewNewPV.SelectedItems(0).Name)

            Me.Hide()

            ' Without the license, a variant whose real ID is temporary or empty gets a new
            ' process graph, but only if its process plan ID is not temporary and the plan is
            ' found.
            If Not oCApp.IsProcGraphLicenseAvailable Then
                If oCDataMan.IsTempID(oProductVariant.sOIDReal) Or String.IsNullOrEmpty(oProductVariant.sOIDReal) Then
                    If Not oCDataMan.IsTempID(oProductVariant.sOIDProcPlan) Then
                        oProcPlan = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(oProductVariant.sOIDProcPlan)
                        If Not oProcPlan Is Nothing Then
                            ' The value passed to NewChild is "processgraph|" followed by the
                            ' stored arrange setting when one exists; with no setting it stays
                            ' "processgraph|".
                            oFile = "processgraph" & "|"
                            oDefaultSorting = gGetKeyValue("Software\SELVETO\Ergoplan\processgraph", "arrange", -2147483646, True, False)
                            If Not String.IsNullOrEmpty(oDefaultSorting) Then
                                oFile = oFile + oDefaultSorting
                            End If
                            oProcGraphNew = oProcPlan.NewChild("processgraph", oFile)
                            If Not oProcGraphNew Is Nothing Then
                                oCDataMan.oCE5_Client.LockObject(oProcGraphNew, EPLockMode.epLockModeAlways, True)
                                ' The new graph's OID becomes both sOIDReal and sOID, replacing
                                ' the temporary or empty ID.
                                oProductVariant.sOIDReal = oProcGraphNew.GetAttribute("OID")
                                oProductVariant.sOID = oProductVariant.sOIDReal
                                oProductVariant.sProcGraphName = oProcGraphNew.GetAttribute("name")
                            Else

                                oMsg = TT("Error while creating Process Graph for ") + oProcPlan.GetAttribute("name")
                                MsgBox(oMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Nothing)
                                ' Tag "CANCEL" together with RV_UNDO tells the caller to back out;
                                ' returning here skips UpdateAfterAddProVariant.
                                Me.Tag = "CANCEL"
                                m_eResult = enumReturnValue.RV_UNDO
                                Return
                            End If
                        End If
                    End If
                End If
            End If

            eRet = oCDAta.UpdateAfterAddProVariant(oProductVariant, False)

            ' Both failure results from the update are reported as RV_UNDO, the same as a failed
            ' graph creation.
            If eRet = enumReturnValue.RV_FALSE Or eRet = enumReturnValue.RV_UNDO Then
                Me.Tag = "CANCEL"
                m_eResult = enumReturnValue.RV_UNDO
            End If
        End If


    End Sub

    Private Sub btnQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnQuit.Click

        Me.Hide()
        Me.Close()

    End Sub

    Private Sub dlgLoadProductVariant_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call oCApp.gCenterForm(Me)
        Call TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon

        Call InitDialog()
    End Sub

    Sub InitDialog()

        Dim oProductVariant As CD_ProductVariant
        Dim oLi As ListViewItem
        Dim oItem As CD_ProductVariant

        Call oCCallStack.Add("dlgLoadProductVariant::InitDialog")

        Call oCApp.SetHourglass(True)

        ' Rebuilt on each call; a candidate whose sOIDReal is already a key is skipped, so
        ' Dictionary.Add never sees a duplicate key.
        m_collProductVariant = New Dictionary(Of String, CD_ProductVariant)

        'fill listview of new proVariants
        For Each oProductVariant In oCDataMan.oCE5_Client.GetAdditionalProductVariants
            If Not m_collProductVariant.ContainsKey(oProductVariant.sOIDReal) Then
                oLi = New ListViewItem
                oLi.Name = oProductVariant.sOIDReal
                oLi.Text = oProductVariant.sName
                lvListViewNewPV.Items.Add(oLi)
                m_collProductVariant.Add(oProductVariant.sOIDReal, oProductVariant)
            End If
        Next oProductVariant

        'fill listview of already assigned pro variants
        For Each oItem In oCDAta.colProductVariant
            ' Each entry shows the name, the default cycle time and "min", e.g. a time of 2.5
            ' gives "Name   2.5 min".
            lvListViewAssignedPV.Items.Add(oItem.sName + "   " + CStr(oItem.dDefaultCylceTime) + " min")
        Next oItem

        ' Subtracts the scroll bar width so the single column still fits when a vertical scroll
        ' bar appears.
        ColumnHeader1.Width = lvListViewAssignedPV.ClientSize.Width - SystemInformation.VerticalScrollBarWidth

        Call oCApp.SetHourglass(False)
        Call oCCallStack.RemoveLast()

    End Sub

    ''' <summary>
    ''' A double-click runs the same path as pressing OK.
    ''' </summary>
    Private Sub lvListViewNewPV_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvListViewNewPV.DoubleClick
        btnOK_Click(btnOK(0), New System.EventArgs())
    End Sub
End Class
