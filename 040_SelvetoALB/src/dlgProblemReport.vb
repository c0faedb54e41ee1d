Public Class dlgProblemReport

#Region "Member Variables"
    ''' <summary>
    ''' Values are row indexes into DialogTableLayout in designer order, so reordering its rows
    ''' means updating these.
    ''' </summary>
    Private Enum enumDlgRow
        MESSAGE = 0
        BUTTONS = 1
        DETAILS = 2
    End Enum

    Private Const sExpandedDetailsSuffix As String = " <<"
    Private Const sCollapsedDetailsSuffix As String = " >>"
    Private sDetailsButtonText As String

    Private Const MIN_DETAILS_HEIGHT As Integer = 150
    Private m_iDetailsHeight As Integer
    Private m_collapsedMinSize As Size
    Private m_expandedMinSize As Size

    Private m_bAreDetailsCollapsed As Boolean
#End Region


#Region "Constructors"
    'This form is a dialog so there are no real needs for a default constructor
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim strMessage As String, strDetails As String
        strMessage = "Ein Problem ist auf getreten: " & Environment.NewLine & _
                        "Es gibt eine gaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaanz lange zeile" & Environment.NewLine & _
                        "und viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele" & Environment.NewLine & _
                        "viele Zeilenumbrüche" & Environment.NewLine

        strDetails = strMessage & _
                        "und weil es Details sind noch mehr noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "noch mehr " & Environment.NewLine & _
                        "Zeilenumbrüche."

        Me.lInitDialog("Test Problem", strMessage, strDetails)
    End Sub

    Public Sub New(ByVal sTitle As String, ByVal sMessage As String, ByVal sDetails As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        lInitDialog(sTitle, sMessage, sDetails)
    End Sub

#End Region


#Region "Implementation"

    Private Sub lCollapseDetails()
        'store the current details height
        m_iDetailsHeight = DialogTableLayout.GetRowHeights()(enumDlgRow.DETAILS)
        ' The details height is read before any row style changes, because after collapsing the
        ' row measures 0 and expanding would restore nothing.
        Me.SuspendLayout()
        btnDetails.Text = sDetailsButtonText & sCollapsedDetailsSuffix
        txtDetails.Visible = False
        ' While collapsed, the buttons row takes the 100% share, so the form's spare height sits
        ' under the buttons instead of in an empty details row.
        DialogTableLayout.RowStyles.Item(enumDlgRow.BUTTONS).SizeType = Windows.Forms.SizeType.Percent
        DialogTableLayout.RowStyles.Item(enumDlgRow.BUTTONS).Height = 100
        DialogTableLayout.RowStyles.Item(enumDlgRow.DETAILS).Height = 0
        ' The minimum is lowered before shrinking so the expanded minimum cannot clamp the smaller
        ' height.
        Me.MinimumSize = m_collapsedMinSize
        ' The form shrinks by the details height recorded above, e.g. 262 - 146 = 116.
        Me.Size = New Size(Me.Width, Me.Height - m_iDetailsHeight)
        Me.ResumeLayout()
        m_bAreDetailsCollapsed = True
    End Sub

    Private Sub lExpandDetails()
        Me.SuspendLayout()
        btnDetails.Text = sDetailsButtonText & sExpandedDetailsSuffix
        txtDetails.Visible = True
        'resize dialog so that details have at least MIN_DETAILS_HEIGHT
        Dim iSpaceForBttns As Integer = ButtonsFlowPanel.Height + ButtonsFlowPanel.Margin.Top + ButtonsFlowPanel.Margin.Bottom
        ' This is the slack left in the buttons row below the panel. For example, a 110 tall row
        ' minus a 29 tall panel with 3 + 3 margin leaves 75.
        Dim iSpaceUnderBttns As Integer = DialogTableLayout.GetRowHeights()(enumDlgRow.BUTTONS) - iSpaceForBttns
        ' With 146 stored, the form grows by 146 - 75 = 71. If the slack already covers the
        ' details, the height is left as is.
        Dim iNewHeight As Integer = (m_iDetailsHeight - iSpaceUnderBttns)
        If (iNewHeight > 0) Then
            Me.Size = New Size(Me.Width, Me.Height + iNewHeight)
        End If
        'top line hides bottom details lines so that their heigth becomes 0
        DialogTableLayout.RowStyles.Item(enumDlgRow.BUTTONS).SizeType = Windows.Forms.SizeType.AutoSize
        'show details by setting row height to 100 
        DialogTableLayout.RowStyles.Item(enumDlgRow.DETAILS).Height = 100
        ' The expanded minimum is applied only after the form has grown to fit the details.
        Me.MinimumSize = m_expandedMinSize
        Me.ResumeLayout()
        m_bAreDetailsCollapsed = False
    End Sub

#End Region


#Region "Events"

    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        ' Both helpers set this flag last, so each click flips the state.
        If (m_bAreDetailsCollapsed) Then
            'expand details and toggle text to " <<"
            Me.lExpandDetails()
        Else
            'collapse details and toggle text to " >>"
            Me.lCollapseDetails()
        End If
    End Sub

    ' The details row has its real height only once the dialog is shown: it is measured and collapsed here.
    Private Sub dlgProblemReport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The form has grown to its content; from here on collapse and expand size it (an auto-sized form
        ' keeps its filled layout at the grown height under Mono, the buttons below the shrunk form).
        Me.AutoSize = False
        Me.lCollapseDetails()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#End Region

End Class
