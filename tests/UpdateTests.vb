''' <summary>
''' Drives whole runs of frmDownload against the simulated instrument in MyUsb. SetUp fixes the
''' instrument and snapshots its calibration memory and relay counts. RunStart clicks btnStart while
''' DialogAnswerer answers each window. The asserts compare the instrument's IDN, mode, memory and
''' counters with that snapshot. MyUsb's trace is captured from Console, so Installed can list each
''' revision written, in order. xUnit builds a new instance for each test, so each test gets its own
''' form and trace.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    Private Const IDN_B00 As String = "TESTER,7481,100001,B00"
    Private ReadOnly frm As New frmDownload
    Private ReadOnly swTrace As New IO.StringWriter
    Private ReadOnly lstMessages As New List(Of String)
    Private bytOld() As Byte
    Private lngRelay() As Long

    ''' <summary>
    ''' Rows of (offset in old memory, offset in new image, byte count) for Merged; the two tables
    ''' differ only in the last count, &amp;H2E8 against &amp;H2EC.
    ''' </summary>
    Private Shared ReadOnly RANGE_A As Long(,) = {{&H4, &H4, &H414}, {&H418, &H420, &H38}, {&H450, &H460, &H470}, {&HA70, &HB10, &H2E8}}
    Private Shared ReadOnly RANGE_B As Long(,) = {{&H4, &H4, &H414}, {&H418, &H420, &H38}, {&H450, &H460, &H470}, {&HA70, &HB10, &H2EC}}

    Private Sub SetUp(ByVal intCount As Integer, ByVal strIdn As String, Optional ByVal blnADC As Boolean = True,
                      Optional ByVal blnDownloadMode As Boolean = False)
        ' Trace is on because Installed reads the revisions from MyUsb's "installed ..." lines.
        MyUsb.SetInstrument(intCount, strIdn, blnADC, blnDownloadMode, True)
        ' Snapshots taken before any run, for AssertUnchanged and Merged to compare against.
        bytOld = MyUsb.CalMemory.Clone()
        lngRelay = MyUsb.RelayCount.Clone()
    End Sub

    ' Answers as a user who goes on at every window; frmRecover gets the radio button named.
    Private Function GoOn(Optional ByVal strRecover As String = "rbB") As Func(Of Form, String)
        Return Function(f)
                   Select Case f.Name
                       Case "GuideStart_Form", "GuideIFchg_Form" : Return "btnOK"
                       Case "dlgNowRev" : Return "OK_Button"
                       ' The radio button is checked before OK is clicked, because frmRecover's OK
                       ' reads whichever button is checked; e.g. "rbB,btnOK".
                       Case "frmRecover" : Return strRecover & ",btnOK"
                   End Select
                   Return Nothing
               End Function
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    ' Starts a run from btnStart as the user does; returns the status bar text.
    Private Function RunStart(ByVal fnAnswer As Func(Of Form, String), Optional ByVal blnRecovery As Boolean = False) As String
        Dim twOut As IO.TextWriter = Console.Out
        ' Console output goes to swTrace for the run and is restored even if the run throws;
        ' swTrace keeps growing across runs in one test.
        Console.SetOut(swTrace)
        Try
            Using ans As New DialogAnswerer(fnAnswer)
                frm.Show()
                frm.cbDLmodeStart.Checked = blnRecovery
                ' The whole run happens inside this click; the modal windows it opens pump
                ' messages, so the answerer's timer keeps ticking until the run ends.
                frm.btnStart.PerformClick()
                ' Copied while the answerer still exists, since it is disposed at End Using.
                lstMessages.AddRange(ans.Messages)
                Return frm.ToolStripStatusLabel3.Text
            End Using
        Finally
            Console.SetOut(twOut)
        End Try
    End Function

    Private Function Installed() As String()
        ' Takes the three characters after "installed " on each trace line; e.g. "installed D04,
        ' normal mode" gives "D04".
        Return swTrace.ToString().Split({vbLf, vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Where(
            Function(s) s.StartsWith("installed ")).Select(Function(s) s.Substring(10, 3)).ToArray()
    End Function

    ' The memory an update leaves: calDtDef.bin, with each (from, to, size) range of the old memory.
    Private Function Merged(ByVal lngRange(,) As Long) As Byte()
        ' 6143 bytes, the same as &H17FF, the size of the simulated calibration memory.
        Dim bytNew(6142) As Byte
        GetType(frmDownload).Assembly.GetManifestResourceStream("DMM8update.calDtDef.bin").Read(bytNew, 0, 6143)
        For i As Integer = 0 To lngRange.GetUpperBound(0)
            ' For example, the row (&H418, &H420, &H38) copies old bytes &H418 to &H44F onto new
            ' bytes &H420 to &H457.
            Array.Copy(bytOld, lngRange(i, 0), bytNew, lngRange(i, 1), lngRange(i, 2))
        Next
        Return bytNew
    End Function

    ''' <summary>
    ''' Proves that nothing was written: same IDN and mode, debug mode off, and memory and counters
    ''' equal to the snapshot.
    ''' </summary>
    Private Sub AssertUnchanged(ByVal strIdn As String, Optional ByVal blnDownloadMode As Boolean = False)
        Assert.Equal(strIdn, MyUsb.Idn)
        Assert.Equal(blnDownloadMode, MyUsb.InDownloadMode)
        Assert.False(MyUsb.InDebugMode)
        Assert.Equal(bytOld, MyUsb.CalMemory)
        Assert.Equal(lngRelay, MyUsb.RelayCount)
    End Sub

    <Fact>
    Public Sub NormalUpdateOf7481B00CarriesCalibrationAndRelayCounts()
        SetUp(1, IDN_B00)
        Assert.Equal(Res.MSG_TERMINATED, RunStart(GoOn()))
        Assert.Equal("TESTER,7481,100001,D04", MyUsb.Idn)
        Assert.Equal({"D04"}, Installed())
        ' The default image with the B ranges carried over from the old memory.
        Assert.Equal(Merged(RANGE_B), MyUsb.CalMemory)
        ' MyUsb zeroes the counters at each install, so equality here means the run wrote the old
        ' counts back.
        Assert.Equal(lngRelay, MyUsb.RelayCount)
        Assert.False(MyUsb.InDebugMode)
        ' A successful run shows no message box.
        Assert.Empty(lstMessages)
    End Sub

    <Fact>
    Public Sub UpdateOf7481A00InstallsA02X0FirstThenD04()
        SetUp(1, "TESTER,7481,100001,A00")
        Assert.Equal(Res.MSG_TERMINATED, RunStart(GoOn()))
        ' A00 gets two installs, in this order, and its memory merges with the A table.
        Assert.Equal({"A02", "D04"}, Installed())
        Assert.Equal("TESTER,7481,100001,D04", MyUsb.Idn)
        Assert.Equal(Merged(RANGE_A), MyUsb.CalMemory)
    End Sub

    <Fact>
    Public Sub UpdateOf7482C00SendsNoRelayOrParameterCommands()
        SetUp(1, "TESTER,7482,200001,C00")
        Assert.Equal(Res.MSG_TERMINATED, RunStart(GoOn()))
        Assert.Equal("TESTER,7482,200001,D04", MyUsb.Idn)
        ' A 7482 carries over only one block of &HE00 bytes, from offset 4 to offset 4.
        Assert.Equal(Merged({{&H4, &H4, &HE00}}), MyUsb.CalMemory)
        ' All stay zero after the install clears them, because a 7482 run writes no counts back.
        Assert.All(MyUsb.RelayCount, Sub(n) Assert.Equal(0L, n))
        Assert.DoesNotMatch("RCNT|PCD|!XCV|!EHR", swTrace.ToString())
    End Sub

    <Theory>
    <InlineData("rbB", "B00 D04", True)>
    <InlineData("rbOther", "D04", False)>
    Public Sub RecoveryStartSendsTheChosenFileWithoutModeCommands(ByVal strChoice As String, ByVal strInstalled As String,
                                                               ByVal blnCalibration As Boolean)
        ' The instrument already waits in download mode, and the run starts with the recovery box
        ' checked.
        SetUp(1, IDN_B00, blnDownloadMode:=True)
        Assert.Equal(Res.MSG_TERMINATED, RunStart(GoOn(strChoice), True))
        Assert.Equal(strInstalled.Split(" "c), Installed())
        ' The first trace line must be an install, so no normal-mode command or mode change came
        ' before the first file.
        Assert.StartsWith("installed ", swTrace.ToString())
        Assert.Equal("TESTER,7481,100001,D04", MyUsb.Idn)
        ' Only the rbB choice reads calibration memory between its two installs; rbOther sends D04
        ' alone.
        Assert.Equal(blnCalibration, swTrace.ToString().Contains("!MR?"))
        ' Memory is checked only where calibration was read.
        If blnCalibration Then Assert.Equal(Merged(RANGE_B), MyUsb.CalMemory)
    End Sub

    <Theory>
    <InlineData(0, IDN_B00, True, "MSG_NO_USB")>
    <InlineData(2, IDN_B00, True, "MSG_MULTI_TARG")>
    <InlineData(1, IDN_B00, False, "MSG_LANG_ERR")>
    <InlineData(1, "TESTER,7481,100001,D04", True, "MSG_LATEST_VER")>
    Public Sub RefusalsStopWithTheirMessageAndLeaveTheInstrument(ByVal intCount As Integer, ByVal strIdn As String,
                                                                ByVal blnADC As Boolean, ByVal strMessage As String)
        ' No instrument, two instruments, SCPI language or a revision already at D04 must each end
        ' the run.
        SetUp(intCount, strIdn, blnADC)
        Assert.Equal(Res.MSG_FAILED, RunStart(GoOn()))
        ' Exactly one message box, compared with its resource text, ignoring trailing white space.
        Assert.Equal(Res.ResourceManager.GetString(strMessage), lstMessages.Single().TrimEnd())
        AssertUnchanged(strIdn)
    End Sub

    <Theory>
    <InlineData("GuideStart_Form", "btnCancel", False, "")>
    <InlineData("dlgNowRev", "Cancel_Button", False, "MSG_FAILED")>
    <InlineData("frmRecover", "btnCancel", True, "")>
    Public Sub CancelInADialogEndsTheRunBeforeAnythingIsSent(ByVal strForm As String, ByVal strButton As String,
                                                            ByVal blnRecovery As Boolean, ByVal strStatus As String)
        ' frmRecover appears only in a recovery start, so that row starts in download mode with
        ' the box checked.
        SetUp(1, IDN_B00, blnDownloadMode:=blnRecovery)
        Dim fnGoOn As Func(Of Form, String) = GoOn()
        ' Cancel in GuideStart_Form or frmRecover leaves the status empty; in dlgNowRev it shows
        ' MSG_FAILED.
        Assert.Equal(If(strStatus = "", "", Res.ResourceManager.GetString(strStatus)),
                     RunStart(Function(f) If(f.Name = strForm, strButton, fnGoOn(f)), blnRecovery))
        Assert.Empty(Installed())
        AssertUnchanged(IDN_B00, blnRecovery)
    End Sub

    <Fact>
    Public Sub CancelDuringTheCalibrationReadStopsTheRunAndTheNextRunGoesThrough()
        SetUp(1, IDN_B00)
        Dim fnGoOn As Func(Of Form, String) = GoOn()
        ' A frmCancel with its button hidden is passed to fnGoOn, which leaves it alone.
        Dim fnCancel As Func(Of Form, String) =
            Function(f) If(TypeOf f Is frmCancel AndAlso DirectCast(f, frmCancel).btnCancel.Visible, "btnCancel", fnGoOn(f))
        Assert.Equal(Res.MSG_FAILED, RunStart(fnCancel))
        Assert.Equal({Res.MSG_ABORT}, lstMessages)
        ' No !MW in the trace means the cancel came before any calibration write.
        Assert.DoesNotContain("!MW", swTrace.ToString())
        AssertUnchanged(IDN_B00)

        ' A second run on the same form and instrument must succeed, so the cancelled run left
        ' neither one stuck.
        Assert.Equal(Res.MSG_TERMINATED, RunStart(fnGoOn))
        Assert.Equal("TESTER,7481,100001,D04", MyUsb.Idn)
    End Sub

    <Fact>
    Public Sub ReceiverNotReadyAtTheFirstRequestStillEndsAsADownload()
        SetUp(1, IDN_B00)
        ' The first sendRequest in download mode reports not ready (state 0); later ones report
        ' ready.
        MyUsb.RequestsNotReady = 1
        Assert.Equal(Res.MSG_TERMINATED, RunStart(GoOn()))
        Assert.Equal({"D04"}, Installed())
        Assert.Empty(lstMessages)
    End Sub

    ' Debug-mode switches in order: calibration, relay count read, download mode, relay count write, parameter init.
    <Theory>
    <InlineData(-1, 1, "MSG_DLMODE_ERR", "")>
    <InlineData(-1, 2, "MSG_DLMODE_ERR", "")>
    <InlineData(-1, 4, "MSG_DLMODE_ERR", "D04")>
    <InlineData(-1, 5, "MSG_DLMODE_ERR", "D04")>
    <InlineData(0, 0, "MSG_RAM_FAIL", "")>
    Public Sub AFailedStepEndsTheRunAsFailed(ByVal intStuckByte As Integer, ByVal intFailingSwitch As Integer,
                                             ByVal strMessage As String, ByVal strInstalled As String)
        SetUp(1, IDN_B00)
        ' With 0, writes to the first calibration byte do not take; -1 leaves every byte writable.
        MyUsb.StuckCalByte = intStuckByte
        ' n makes the n-th !DB1 send fail, and 0 never fails; switches 4 and 5 come after the
        ' download, so D04 is already installed when they fail.
        MyUsb.DebugModeFailsAt = intFailingSwitch
        Assert.Equal(Res.MSG_FAILED, RunStart(GoOn()))
        Assert.Equal(Res.ResourceManager.GetString(strMessage), lstMessages.Single().TrimEnd())
        ' An empty string splits into no entries, so it stands for a run that installed nothing.
        Assert.Equal(strInstalled.Split({" "c}, StringSplitOptions.RemoveEmptyEntries), Installed())
    End Sub
End Class
