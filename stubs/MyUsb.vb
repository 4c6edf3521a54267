'*******************************************************************************************
' Stand-in for the instrument and its USB driver, which are not here. It simulates one
' instrument (every connected USB ID answers as the same one) in memory for one run of the
' program. Set up at first use from the environment:
'   DMM8_USB_COUNT  instruments connected, 0, 1 or 2 (1)
'   DMM8_IDN        the *IDN? reply "maker,model,serial,revision" (SIMULATED,7481,100001,B00)
'   DMM8_LANG       command language, ADC or SCPI (ADC)
'   DMM8_DLMODE     1: waiting in download mode, as left by a failed update (0)
'   DMM8_TRACE      1: print each command line and each change of mode or revision (0)
' Tests set the same state with SetInstrument, and faults with the three fields below it.
'*******************************************************************************************
Module MyUsb

    Const ADDR_CALMEM As Long = &H7000000
    Const SIZE_CALMEM As Integer = &H17FF
    Const CNT_RELAY As Integer = 29

    Friend Connected As Integer
    Friend Idn As String
    Friend LanguageIsADC As Boolean
    Friend InDownloadMode As Boolean
    Friend InDebugMode As Boolean
    Friend Trace As Boolean
    Friend CalMemory() As Byte
    Friend RelayCount() As Long
    Friend RequestsNotReady As Integer              'sendRequest が受信準備中と答える回数
    Friend StuckCalByte As Integer                  '書込みが効かない校正メモリの位置 (-1:なし)
    Friend DebugModeFailsAt As Integer              '何回目の !DB1 の送信が失敗するか (0:なし)

    Private blnSetUp As Boolean
    Private blnSession(1) As Boolean                'セッション開始済み (0:通常 1:ダウンロード)
    Private lstOpen As New List(Of Integer)
    Private quReply As New Queue(Of String)
    Private strInstalling As String = ""
    Private intDebugRequests As Integer

    Friend Sub SetInstrument(ByVal intCount As Integer, ByVal strIdn As String, ByVal blnADC As Boolean,
                             ByVal blnDownloadMode As Boolean, ByVal blnTrace As Boolean)
        Dim i As Integer
        Connected = intCount
        Idn = strIdn
        LanguageIsADC = blnADC
        InDownloadMode = blnDownloadMode
        InDebugMode = False
        Trace = blnTrace
        RequestsNotReady = 0
        StuckCalByte = -1
        DebugModeFailsAt = 0
        intDebugRequests = 0
        ReDim CalMemory(SIZE_CALMEM - 1)
        For i = 0 To SIZE_CALMEM - 1
            CalMemory(i) = CByte((i * 37 + 11) Mod 256)
        Next
        ReDim RelayCount(CNT_RELAY - 1)
        For i = 0 To CNT_RELAY - 1
            RelayCount(i) = 1000 + i * 17
        Next
        blnSession(0) = False
        blnSession(1) = False
        lstOpen.Clear()
        quReply.Clear()
        blnSetUp = True
    End Sub

    Private Function EnvOr(ByVal strName As String, ByVal strDefault As String) As String
        EnvOr = Environ(strName)
        If EnvOr = "" Then EnvOr = strDefault
    End Function

    Private Sub SetUpOnce()
        If blnSetUp Then Return
        SetInstrument(CInt(EnvOr("DMM8_USB_COUNT", "1")), EnvOr("DMM8_IDN", "SIMULATED,7481,100001,B00"),
                      EnvOr("DMM8_LANG", "ADC").ToUpper = "ADC", EnvOr("DMM8_DLMODE", "0") = "1",
                      EnvOr("DMM8_TRACE", "0") = "1")
    End Sub

    Private Sub TraceLine(ByVal s As String)
        If Trace Then Console.WriteLine(s)
    End Sub

    Private Function Mode(ByVal blnDL As Boolean) As Integer
        Return If(blnDL, 1, 0)
    End Function

    Public Function USBstart(ByVal blnDL As Boolean, ByVal intTimeout As Integer) As Integer
        SetUpOnce()
        If Connected = 0 Then Return 1
        blnSession(Mode(blnDL)) = True
        Return 0
    End Function

    Public Function USBend(ByVal blnDL As Boolean) As Integer
        blnSession(Mode(blnDL)) = False
        lstOpen.RemoveAll(Function(h) (h > 100) = blnDL)
        Return 0
    End Function

    ' ハンドルは ID (ダウンロードモードは ID + 100)
    Public Function USBopen(ByVal blnDL As Boolean, ByVal intID As Integer, ByRef intHandle As Integer) As Integer
        If Not blnSession(Mode(blnDL)) OrElse intID < 1 OrElse intID > Connected OrElse InDownloadMode <> blnDL Then Return 1
        intHandle = intID + If(blnDL, 100, 0)
        lstOpen.Add(intHandle)
        Return 0
    End Function

    Public Function USBclose(ByVal blnDL As Boolean, ByVal intHandle As Integer) As Integer
        Return If(lstOpen.Remove(intHandle), 0, 1)
    End Function

    Private Function IsOpen(ByVal intHandle As Integer) As Boolean
        Return lstOpen.Contains(intHandle) AndAlso InDownloadMode = (intHandle > 100)
    End Function

    Public Function USBread(ByVal intHandle As Integer, ByRef strText As String) As Integer
        If Not IsOpen(intHandle) OrElse quReply.Count = 0 Then Return 1
        strText = quReply.Dequeue()
        Return 0
    End Function

    Public Function ScanTargID(ByRef buf() As Byte, ByRef intCount As Integer) As Integer
        Dim lngCount As Long
        ScanTargID = USBscanDev(buf, lngCount)
        intCount = CInt(lngCount)
    End Function

    Public Function USBscanDev(ByRef buf() As Byte, ByRef lngCount As Long) As Integer
        Dim i As Integer
        SetUpOnce()
        For i = 0 To Math.Min(Connected, buf.Length) - 1
            buf(i) = CByte(i + 1)
        Next
        lngCount = Connected
        Return 0
    End Function

    Public Function sendRequest(ByVal intRequest As Integer, ByVal intHandle As Integer, ByRef bytState As Byte) As Integer
        If Not IsOpen(intHandle) OrElse Not InDownloadMode Then Return 1
        bytState = If(RequestsNotReady > 0, 0, 1)
        RequestsNotReady -= 1
        Return 0
    End Function

    Public Function USBwrite(ByVal blnDL As Boolean, ByVal intHandle As Integer, ByVal strText As String) As Integer
        If Not IsOpen(intHandle) OrElse (intHandle > 100) <> blnDL Then Return 1
        If blnDL Then Return TakeRecord(strText)
        If strText.StartsWith("!DB1") Then
            intDebugRequests += 1
            If intDebugRequests = DebugModeFailsAt Then Return 1
        End If
        TraceLine("> " & strText.TrimEnd(ControlChars.Lf))

        ' コマンドと引数はカンマ区切り　引数の数はコマンドで決まる
        Dim strPart() As String = strText.TrimEnd(ControlChars.Lf, ControlChars.Cr).Split(","c)
        Dim i As Integer = 0
        Dim intArgs As Integer
        Do While i < strPart.Length
            Dim strCmd As String = strPart(i).Trim()
            Select Case True
                Case strCmd.StartsWith("!XCV")
                    intArgs = 2
                Case strCmd.StartsWith("!DB"), strCmd.StartsWith("!MW"), strCmd.StartsWith("RCNT "), strCmd.StartsWith("PCD ")
                    intArgs = 1
                Case Else
                    intArgs = 0
            End Select
            Dim strArg() As String = strPart.Skip(i + 1).Take(intArgs).ToArray()
            i += 1 + intArgs
            Execute(strCmd, strArg)
        Loop
        Return 0
    End Function

    Private Sub Execute(ByVal strCmd As String, ByVal strArg() As String)
        Select Case True
            Case strCmd = "*IDN?"
                quReply.Enqueue(Idn)
            Case strCmd = "*OPC?"
                quReply.Enqueue("1")
            Case strCmd = "ERR?"
                quReply.Enqueue(If(LanguageIsADC, "+000,""No error""", "0,""No error"""))
            Case strCmd = "!DB1" OrElse strCmd = "!DB0"
                Dim strField() As String = Idn.Split(","c)
                Dim sha1obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
                Dim strHash As String = BitConverter.ToString(sha1obj.ComputeHash(
                    System.Text.Encoding.ASCII.GetBytes(strField(1) & strField(2)))).Replace("-", "")
                If strArg.Length = 1 AndAlso strArg(0).Trim(""""c) = strHash Then
                    InDebugMode = (strCmd = "!DB1")
                    TraceLine("debug mode " & If(InDebugMode, "on", "off"))
                End If
            Case Not InDebugMode
                ' デバッグモード以外では受け付けない
            Case strCmd.StartsWith("!MR?")
                quReply.Enqueue(CalMemory(CInt(Convert.ToInt64(strCmd.Substring(4), 16) - ADDR_CALMEM)).ToString())
            Case strCmd.StartsWith("!MW")
                Dim intAddr As Integer = CInt(Convert.ToInt64(strCmd.Substring(3), 16) - ADDR_CALMEM)
                If intAddr <> StuckCalByte Then CalMemory(intAddr) = Convert.ToByte(strArg(0), 16)
            Case strCmd.StartsWith("RCNT?")
                quReply.Enqueue(RelayCount(CInt(strCmd.Substring(5)) - 1).ToString())
            Case strCmd.StartsWith("RCNT ")
                RelayCount(CInt(strCmd.Substring(5)) - 1) = CLng(strArg(0))
            Case strCmd = "!FUP"
                InDownloadMode = True
                InDebugMode = False
                TraceLine("download mode")
        End Select
    End Sub

    ' Sレコード1行　チェックサム確認　S0=書込むリビジョン　S7/S8/S9=書込み完了
    Private Function TakeRecord(ByVal strLine As String) As Integer
        Dim bytRec() As Byte
        Try
            If Not strLine.StartsWith("S") OrElse strLine.Length Mod 2 <> 0 Then Return 1
            bytRec = Enumerable.Range(0, (strLine.Length - 2) \ 2).Select(
                Function(n) Convert.ToByte(strLine.Substring(2 + n * 2, 2), 16)).ToArray()
        Catch ex As FormatException
            Return 1
        End Try
        If bytRec.Length < 4 OrElse bytRec(0) <> bytRec.Length - 1 OrElse
           (bytRec.Sum(Function(b) CInt(b)) And &HFF) <> &HFF Then Return 1

        Select Case strLine(1)
            Case "0"c
                strInstalling = System.Text.Encoding.ASCII.GetString(bytRec, 3, bytRec.Length - 4)
            Case "7"c, "8"c, "9"c
                Dim strField() As String = Idn.Split(","c)
                strField(3) = strInstalling
                Idn = String.Join(",", strField)
                InDownloadMode = False
                InDebugMode = False
                For i As Integer = 0 To CNT_RELAY - 1
                    RelayCount(i) = 0
                Next
                TraceLine("installed " & strInstalling & ", normal mode")
        End Select
        Return 0
    End Function

End Module
