''' <summary>
''' Runs LangSel under a message loop while DialogAnswerer clicks the chosen language button. It
''' records frmDownload's button texts and whether its picture is shown, then closes it with btnEnd.
''' No window may stay open afterwards, so LangSel must close itself once frmDownload returns.
''' </summary>
Public Class StartTests

    <Theory>
    <InlineData("btnEnglish", "Start", "End")>
    <InlineData("btnJapanese", "開始", "終了")>
    Public Sub LangSelOpensDownloadInTheChosenLanguage(ByVal strButton As String, ByVal strStart As String, ByVal strEnd As String)
        Dim lstSeen As New List(Of String)
        Dim blnPicture As Boolean
        Using ans As New DialogAnswerer(
            Function(f)
                If TypeOf f Is LangSel Then Return strButton
                Dim frm As frmDownload = TryCast(f, frmDownload)
                If frm Is Nothing Then Return Nothing
                lstSeen.Add(frm.btnStart.Text)
                lstSeen.Add(frm.btnEnd.Text)
                blnPicture = frm.PictureBox1.Visible AndAlso frm.PictureBox1.Image IsNot Nothing
                Return "btnEnd"
            End Function)
            Application.Run(New LangSel)
        End Using
        Assert.Equal({strStart, strEnd}, lstSeen)
        Assert.True(blnPicture)
        Assert.Empty(Application.OpenForms)
    End Sub
End Class
