''' <summary>
''' Checks frmResult after DoCountDown. Result 0 shows "OK" with the IDN from before and after.
''' Result 1 with an empty old IDN shows "NG!!" and "N/A" for both. The form must be 250 high, with
''' OK visible.
''' </summary>
Public Class ResultTests

    <Theory>
    <InlineData(0, "TESTER,7481,100001,B00", "OK", "TESTER,7481,100001,B00", "TESTER,7481,100001,D04")>
    <InlineData(1, "", "NG!!", "N/A", "N/A")>
    Public Sub DispResultShowsTheOutcomeAndBothIDNs(ByVal intResult As Integer, ByVal strOld As String, ByVal strShown As String,
                                                  ByVal strBefore As String, ByVal strAfter As String)
        Using frm As New frmResult
            frm.Show()
            frm.DoCountDown()
            Assert.Equal(0, frm.DispResult(1, intResult, strOld, "TESTER,7481,100001,D04"))
            Assert.Equal(250, frm.Height)
            Assert.Equal({strShown, strBefore, strAfter}, {frm.lblUpdateResult.Text, frm.txtIDNbefore.Text, frm.txtIDNafter.Text})
            Assert.True(frm.btnOK.Visible AndAlso frm.txtIDNafter.Visible)
        End Using
    End Sub
End Class
