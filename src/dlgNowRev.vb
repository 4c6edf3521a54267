''' <summary>
''' Shown for a 7481 with the revision it has now. OK goes on; Cancel stops the run as a failure.
''' </summary>
Public Class dlgNowRev

    Public Property Revision As String

    Private Sub dlgNowRev_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblRevision.Text = String.Format(lblRevision.Text, Revision)
    End Sub
End Class
