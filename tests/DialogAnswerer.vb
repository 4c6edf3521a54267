''' <summary>
''' Answers the windows that a run opens, as a user would: each tick it hands every visible window
''' to the test's answer, which names the controls to click in turn (Nothing: leave it). Message
''' boxes are recorded and closed with OK.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private WithEvents tmrPoll As New Timer With {.Interval = 50}
    Private ReadOnly fnAnswer As Func(Of Form, String)
    Private ReadOnly lstDone As New List(Of Form)
    Friend ReadOnly Messages As New List(Of String)

    Sub New(ByVal answer As Func(Of Form, String))
        fnAnswer = answer
        tmrPoll.Start()
    End Sub

    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPoll.Tick
        lstDone.RemoveAll(Function(f) Not f.Visible)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not frm.Visible OrElse lstDone.Contains(frm) Then Continue For
            If frm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or
                                                            Reflection.BindingFlags.Instance).GetValue(frm)))
                lstDone.Add(frm)
                frm.BeginInvoke(Sub() frm.DialogResult = DialogResult.OK)
                Continue For
            End If
            Dim strClick As String = fnAnswer(frm)
            If strClick Is Nothing Then Continue For
            lstDone.Add(frm)
            ' Clicked after the tick returns: a window the click opens blocks, and no tick runs inside a tick.
            frm.BeginInvoke(Sub()
                                For Each strName As String In strClick.Split(","c)
                                    Dim ctl As Control = frm.Controls.Find(strName, True)(0)
                                    If TypeOf ctl Is RadioButton Then DirectCast(ctl, RadioButton).Checked = True Else DirectCast(ctl, Button).PerformClick()
                                Next
                            End Sub)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrPoll.Dispose()
    End Sub
End Class
