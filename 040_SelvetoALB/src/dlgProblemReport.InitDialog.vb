Partial Public Class dlgProblemReport

    ''' <summary>
    ''' Fills title, message and details, keeps the designer caption of the details button for the
    ''' " >>"/" <<" suffixes (the Shown handler collapses the details). Expanded, the form
    ''' keeps at least MIN_DETAILS_HEIGHT more than collapsed.
    ''' </summary>
    Private Sub lInitDialog(ByVal sTitle As String, ByVal sMessage As String, ByVal sDetails As String)
        Me.Text = sTitle
        lblMessage.Text = sMessage
        txtDetails.Text = sDetails
        sDetailsButtonText = btnDetails.Text.Replace(sCollapsedDetailsSuffix, "")
        m_collapsedMinSize = Me.MinimumSize
        m_expandedMinSize = New Size(Me.MinimumSize.Width, Me.MinimumSize.Height + MIN_DETAILS_HEIGHT)
    End Sub

End Class
