' Steps a small status window through three displays: a countdown of waitTime seconds, a checking
' notice, and a result panel. Each display method sets its own label visibility and window height.
' The result panel shows before and after values with an OK or NG!! verdict, and its button closes
' the form.
Imports System.Threading

Public Class frmResult
    Dim lngWaitSec As Long

    Public Property waitTime()
        Get
            Return lngWaitSec
        End Get
        Set(ByVal value)
            lngWaitSec = value
        End Set
    End Property

    Private Sub ResultControls(ByVal blnState As Boolean)
        btnOK.Visible = blnState
        lblUpdateResult.Visible = blnState
        txtIDNbefore.Visible = blnState
        txtIDNafter.Visible = blnState
    End Sub

    Sub DoCountDown()
        Dim i As Integer
        ResultControls(False)
        Me.Height = 125
        lblWait.Visible = True
        lblCount.Visible = True
        lblChecking.Visible = False ' Add 2016/12/28 #2
        lblResult.Visible = False   ' Add 2016/12/28 #2

        ' The count includes 0, so a wait of 3 shows 3, 2, 1, 0 and takes about four seconds; a
        ' negative wait skips the loop.
        For i = lngWaitSec To 0 Step -1
            lblCount.Text = i.ToString & " sec."
            ' DoEvents lets the label repaint before Sleep blocks the calling thread for a second.
            Application.DoEvents()
            Thread.Sleep(1000)
        Next

        lblWait.Visible = False
        lblCount.Visible = False
    End Sub

    ' Add 2016/12/28 (#2)
    Public Sub DispChecking()
        Me.Height = 125
        lblCount.Visible = False
        lblWait.Visible = False
        lblChecking.Visible = True
        lblResult.Visible = False
    End Sub

    Public Function DispResult(ByVal intTargID As Integer, _
                                  ByVal intResult As Integer, _
                                  ByVal strOldIDN As String, _
                                  ByVal strIDN As String) As Integer
        Me.Height = 250
        lblWait.Visible = False
        lblCount.Visible = False
        lblChecking.Visible = False
        lblResult.Visible = True
        lblBeofre.Visible = True
        lblAfter.Visible = True

        txtIDNbefore.Text = "N/A"       ' Add 2016/1/4
        txtIDNafter.Text = "N/A"        ' Add 2016/1/4

        lblUpdateResult.Visible = True
        txtIDNbefore.Visible = True
        txtIDNafter.Visible = True

        ' Modified 2016/07/08
        If strOldIDN <> "" Then
            txtIDNbefore.Text = strOldIDN
        Else
            txtIDNbefore.Text = "N/A"
        End If


        ' Only result 0 fills the after box; any other code leaves N/A.
        If (intResult = 0) Then  ' Checking 0 (normal)
            lblUpdateResult.Text = "OK"
            txtIDNafter.Text = strIDN
        Else
            lblUpdateResult.Text = "NG!!"
        End If
        btnOK.Visible = True
        ' Always returns 0, whatever the result.
        Return 0
    End Function


    Private Sub frmResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
