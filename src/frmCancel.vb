''' <summary>
''' Progress window with an optional cancel button. ReadAndUpdateFlashData reuses one window for
''' reading, merging and writing; SendFile never shows the button.
''' </summary>
Public Class frmCancel

    Enum dispMsg
        ReadingData
        WritingData
    End Enum

    ''' <summary>
    ''' Only raised from the button click, for the owner to stop its work; the window does not close
    ''' itself here.
    ''' </summary>
    Public Event CanselClicked(ByVal sender As frmCancel, ByVal e As EventArgs)

    Private intCount As Integer                     '進捗 (バーの再描画は1%ごと)

    'バーを開始位置に戻す
    Public Sub SetMaxMin(ByVal intFrom As Integer, ByVal intEnd As Integer)
        ProgressBar1.Minimum = intFrom
        ProgressBar1.Maximum = intEnd
        ProgressBar1.Value = intFrom
        intCount = intFrom
    End Sub

    Public Sub ProgressInc(ByVal intStep As Integer)
        ' Clamped at Maximum, so overshooting steps still end on a full bar and Value is never set
        ' past Maximum.
        intCount = Math.Min(intCount + intStep, ProgressBar1.Maximum)
        ' Redraws once the unshown gap reaches 1% of the range, or at the end; e.g. range 0 to
        ' 6143 needs 100 × gap ≥ 6143, so every 62 steps.
        If (intCount - ProgressBar1.Value) * 100 >= ProgressBar1.Maximum - ProgressBar1.Minimum OrElse
           intCount = ProgressBar1.Maximum Then ProgressBar1.Value = intCount
    End Sub

    Public Sub SetCancelButton(ByVal blnShow As Boolean)
        btnCancel.Visible = blnShow
    End Sub

    Public Sub SetDispMessage(ByVal msg As dispMsg)
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmCancel))
        ' Looks up the key "dispMsg." plus the enum name, e.g. "dispMsg.ReadingData", in this
        ' form's resources for the current UI culture.
        lblMessage.Text = resources.GetString("dispMsg." & msg.ToString())
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent CanselClicked(Me, e)
    End Sub
End Class
