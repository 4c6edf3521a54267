''' <summary>
''' Lets the user pick Japanese or English, then shows frmDownload modally in that language while
''' this window is hidden, and closes itself once frmDownload returns.
''' </summary>
Public Class LangSel

    '選んだ言語で本体画面を開き、閉じたら終了する
    Private Sub OpenDownload(ByVal strCulture As String)
        ' Set on this thread before frmDownload is created, so the language test sees its button
        ' texts follow the choice.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(strCulture)
        Me.Hide()
        Using frm As New frmDownload
            frm.ShowDialog()
        End Using
        Me.Close()
    End Sub

    Private Sub btnJapanese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJapanese.Click
        OpenDownload("ja")
    End Sub

    Private Sub btnEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnglish.Click
        OpenDownload("en")
    End Sub
End Class
