Public Class frmPairRequest
    ''' <summary>
    ''' The dialog is shown again for each request, so the unit's text is read every time it opens.
    ''' </summary>
    Private Sub frmPairRequest_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then lblModelInfo.Text = frmMain.sModelInfo
    End Sub
End Class
