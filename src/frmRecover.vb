''' <summary>
''' Recovery start: the user picks the board revision the instrument had. RecoverVerion comes
''' back "A", "B", "C", or "X" for 7482/other.
''' </summary>
Public Class frmRecover

    Public Property RecoverVerion As String

    Private Sub frmRecover_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each rb As RadioButton In Me.Controls.OfType(Of RadioButton)()
            If rb.Tag = RecoverVerion Then rb.Checked = True
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        RecoverVerion = Me.Controls.OfType(Of RadioButton)().First(Function(rb) rb.Checked).Tag
    End Sub
End Class
