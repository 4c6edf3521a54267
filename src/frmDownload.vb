' Runs a firmware update of a single USB-attached meter from a Windows form. It checks that
' exactly one target is present and queries its identity and revision with text commands. It can
' carry calibration bytes and relay counters across the update, then streams an embedded firmware
' script to the target line by line. btnStart_Click sets the order of steps. Each helper opens and
' closes its own handle through MyUsb, and most start the USB session only when myDLinf.blnOnline
' is False. The shared myDLinf record carries IDs, identity text and revision between steps, and
' CanselSend links the progress dialog's cancel button to the copy and send loops.
Imports System.Reflection
Imports System.IO


Public Class frmDownload


    Const CHAN_NUM As Integer = 4
    ''' <summary>
    ''' Milliseconds slept after each MyUsb.USBstart, before the first open, so the session is up
    ''' before the device is addressed.
    ''' </summary>
    Const WAIT_USB_START As Long = 100
    ''' <summary>
    ''' Matched with Contains against the revision field parsed from the identity reply; a match
    ''' ends btnStart_Click before any download.
    ''' </summary>
    Const VER_LATEST As String = "D04"

    '現在のリビジョン確認 （ID?コマンドで発行）
    Const ADCCMD As String = "ERR?"
    ''' <summary>
    ''' Compared with only the first ADCRES.Length characters of the reply to "*CLS,ERR?", so a
    ''' trailing terminator or extra text does not affect the match; the doubled quotes become
    ''' literal quote characters.
    ''' </summary>
    Const ADCRES As String = "+000,""No error"""


    ''' <summary>
    ''' One copy range for ReadAndUpdateFlashData: lngIdxFrom indexes the bytes read back from the
    ''' target, lngIdxTo indexes the defaults buffer, and lngSize is the byte count; for example
    ''' (&amp;H418, &amp;H420, &amp;H38) copies read bytes 0x418..0x44F into buffer slots
    ''' 0x420..0x457.
    ''' </summary>
    Structure MVRNG
        Dim lngIdxFrom As Long
        Dim lngIdxTo As Long
        Dim lngSize As Long

        Sub New(ByVal idxFrom As Long, ByVal idxTo As Long, ByVal size As Long)
            lngIdxFrom = idxFrom
            lngIdxTo = idxTo
            lngSize = size
        End Sub

    End Structure

    '書き換え用ファイル名
    Const FILE_TEMPVER As String = "ROM_A02X0.s"       '実在しないリビジョン
    ''' <summary>
    ''' Joined to LoadFilePath, but SendFile and countFileLine keep only the file name and load the
    ''' embedded resource named "DMM8update." plus that name, so the folder part has no effect.
    ''' </summary>
    Const FILE_UPDATE As String = "ROM_D04.s"       'アップデート対象　最新リビジョン
    ''' <summary>
    ''' Defaults file loaded by ReadBinFile into the buffer that is patched and written back; bytes
    ''' outside the copy ranges keep the values from this file.
    ''' </summary>
    Const FILE_CALDFLT As String = "calDtDef.bin"

    ''' <summary>
    ''' Chosen in btnStart_Click by the revision letter A, B or C; FILE_RECOVER_A is also what a
    ''' 7481 revision A board receives before the main update.
    ''' </summary>
    Const FILE_RECOVER_A As String = "ROM_A02X0.s"
    Const FILE_RECOVER_B As String = "ROM_B00.s"
    Const FILE_RECOVER_C As String = "ROM_C00.s"

    'キャリブデータコピー用
    Const ADDR_RAMCAL As Long = &H7000000
    ''' <summary>
    ''' Byte count for the read, patch and write passes and for ReadBinFile's buffer; the device
    ''' address starts at ADDR_RAMCAL and is sent in lowercase hex, so the first read is
    ''' "!MR?7000000" and the last covers ADDR_RAMCAL + 0x17FE.
    ''' </summary>
    Const SIZE_CALDTRAM As Long = &H17FF


    Const CNT_RELAYCNT As Long = &H22                 'リレー累積カウント
    ''' <summary>
    ''' Sets how many relay counters ReadRelayCount keeps: ReDim to CNT_RELAYOLDCNT - 1 gives 29
    ''' slots, queried as "RCNT?1" through "RCNT?29".
    ''' </summary>
    Const CNT_RELAYOLDCNT As Long = &H1D              '古いリレー累積カウント　リンギングカウント　廃止前はこの番地
    ''' <summary>
    ''' Set True only after every counter was read; WriteRelayCount does nothing while it is False.
    ''' </summary>
    Dim BlnRelayCntSaved As Boolean                   'リレーカウントの保存可否 (保存dする場合はTrue)
    Dim LngSavedRelayCnt() As Long                    'リレーカウントの保存用

    ''' <summary>
    ''' Filled with the application folder plus "\Resources" on form load when empty; only the file
    ''' names built from it matter for resource lookup.
    ''' </summary>
    Dim LoadFilePath As String

    'Needed for later firmware update
    '書き換えターゲットによって異なる

    Structure DLINFO
        ''' <summary>
        ''' Filled by CheckConected or CheckSingleTarget with the ID found by the scan, and used for
        ''' every open in normal (non-download) mode.
        ''' </summary>
        Dim intTargID As Integer                'USB Device handle
        ''' <summary>
        ''' Set to 1 on form load and used only by SendFile, which opens with the download-mode flag
        ''' set; it is never changed by the scans.
        ''' </summary>
        Dim intDLtargID As Integer              'DL時接続時のID
        ''' <summary>
        ''' Set to the result of SetDownloadMode and to 1 when ReadTargetVersion fails; nothing in
        ''' this class branches on it.
        ''' </summary>
        Dim intResult As Integer                'TRUEならエラーあり　まだ使用されていない
        Dim strIDNres As String                 '初期取得したID　必ずアップデート時に設定
        Dim strOldIDNres As String

        ''' <summary>
        ''' Decides which extra steps run: ReadRelayCount, WriteRelayCount, InitParms and
        ''' WriteCorrectCoeff act only when it contains "7481", and the recovery path sets it to
        ''' "7481" or "7482" directly.
        ''' </summary>
        Dim strProduct As String                'id1 商品名＝ターゲットメモリ特定にも利用(未使用)
        ''' <summary>
        ''' Its first letter picks the move list in ReadAndUpdateFlashData and the A/B handling in
        ''' btnStart_Click; it comes from field 3 of the identity reply with CR and LF removed, or
        ''' from the recovery dialog.
        ''' </summary>
        Dim strOldRev As String                 'id3 = リビジョンレベル
        ''' <summary>
        ''' Tells each helper whether MyUsb.USBstart has already run; SetDownloadMode, SendFile and
        ''' the cleanup in btnStart_Click reset it after ending the session.
        ''' </summary>
        Dim blnOnline As Boolean            'USB開始しているならtrue
    End Structure

    ''' <summary>
    ''' Passed ByRef to almost every helper, so changes to blnOnline, the IDs and identity fields
    ''' persist between steps of one run and across runs of the form.
    ''' </summary>
    Dim myDLinf As DLINFO


    '基板評価モード（DBG） - (旧）試験装置搭載モード遷移の際読むべきアドレス一覧

    '7481用　（未使用）
    Dim moveList_A() As MVRNG =
        {
            New MVRNG(&H4, &H4, &H414),
            New MVRNG(&H418, &H420, &H38),
            New MVRNG(&H450, &H460, &H470),
            New MVRNG(&HA70, &HB10, &H2E8)
            }
    ''' <summary>
    ''' Differs from moveList_A only in the size of the last range (0x2EC instead of 0x2E8); each
    ''' range keeps source and destination inside the 0x17FF-byte buffers, e.g. (&amp;HA70,
    ''' &amp;HB10, &amp;H2EC) ends at source 0xCDB and destination 0xDFB.
    ''' </summary>
    Dim moveList_B() As MVRNG =
        {
            New MVRNG(&H4, &H4, &H414),
            New MVRNG(&H418, &H420, &H38),
            New MVRNG(&H450, &H460, &H470),
            New MVRNG(&HA70, &HB10, &H2EC)
            }
    ''' <summary>
    ''' A single range that copies 0xE00 bytes from read offset 4 to the same offset 4 in the
    ''' defaults buffer.
    ''' </summary>
    Dim moveList_C() As MVRNG =
        {
            New MVRNG(&H4, &H4, &HE00)
            }

    'キャリブレーションデータ　書込後保存コマンド
    'パラメータコピーを確実に行うため　XWR→XBC (NO LOGFNL)
    Dim StrCalSaveCmd() As String =
        {
            "CAL1,*OPC?",
            "XWR,*OPC?",
            "CAL0,*OPC?"
        }

    '旧バージョン補正コマンド
    Dim StrRevD02correct() As String =
        {
            "CAL1,*OPC?",
            "!XCV4,8,0.99991,*OPC?",
            "!XCV3,8,0.99997,*OPC?",
            "XWR,*OPC?",
            "CAL0,*OPC?"
        }

    '****************************************************************************
    '* Form events
    '****************************************************************************

    Private Sub CancelClickEvent(ByVal sender As frmCancel, ByVal e As EventArgs)
        ' Read by the copy loops in ReadAndUpdateFlashData and the send loop in SendFile after
        ' each step; btnStart_Click clears it at the start of every run.
        CanselSend = True
    End Sub

    ''' <summary>
    ''' Ends any open session, requires exactly one target, then (unless blnSkipModeChg is True)
    ''' reads the identity and switches the target into download mode, waits through a 13-count
    ''' dialog, sends strFname, and waits through a 16-count dialog. Any failure jumps to End1 with
    ''' 1; success returns 0.
    ''' </summary>
    Private Function ExecDownload(ByVal blnSkipModeChg As Boolean, ByRef infDL As DLINFO, ByVal strFname As String) As Integer
        Dim resStatus As Integer = 0
        Dim intErr As Integer = 0

        ' The scan and the download-mode send use their own sessions, so a session left open by an
        ' earlier step is ended first.
        If infDL.blnOnline = True Then
            MyUsb.USBend(False)
            infDL.blnOnline = False
        End If

        ' On success this writes the single scanned ID into infDL.intTargID, which the later open
        ' calls use.
        intErr = CheckSingleTarget(infDL.intTargID)
        If (intErr <> 0) Then
            MsgBox(My.Resources.MSG_MULTI_TARG, MsgBoxStyle.Information)
            resStatus = 1
            GoTo End1
        End If

        If (blnSkipModeChg = False) Then
            'DBモードログにするかチェック
            resStatus = ReadTargetVersion(infDL, infDL.strOldIDNres)
            If (resStatus <> 0) Then GoTo End1

            '基板チェンジモード制御コマンド(DBコマンド発行)
            resStatus = SetDownloadMode(infDL)
            If (resStatus <> 0) Then GoTo End1

            'プログレスバー代わりにラベル書き換えとwaitをいれる
            Dim ObjSwitch As New frmResult
            ObjSwitch.StartPosition = FormStartPosition.CenterScreen
            ' Gives the target time to reset into download mode before SendFile starts polling it.
            ObjSwitch.waitTime = 13
            ObjSwitch.Show()
            ObjSwitch.DoCountDown()
            ObjSwitch.Close()
        End If

        'USB1.1 なら5分ほどかかるポン

        'ファイル送信
        resStatus = SendFile(infDL, strFname, 0)
        If (resStatus <> 0) Then GoTo End1

        'リセットする？
        Dim resObj As New frmResult
        resObj.StartPosition = FormStartPosition.CenterScreen
        resObj.Show()
        ' The second countdown lets the target finish after the last line before the session is
        ' ended.
        resObj.waitTime = 16        '(15) + 1
        resObj.DoCountDown()
        resObj.Close()
        resObj.Dispose()

        '****************
    End1:
        ' Reached on every path, success or failure, so the download-mode session is always ended
        ' before returning.
        MyUsb.USBend(True)
        Return (resStatus)
    End Function

    '*******************************************************************************************
    '      ID補正プロセス前チェックコマンド ch
    '*******************************************************************************************
    ''' <summary>
    ''' 単数ターゲットのチェックを行う
    ''' </summary>
    ''' <returns>無事なら０/エラーなら１</returns>
    ''' <remarks>いきなり繰り返すとターゲット側が追いつかないので注意</remarks>
    Private Function CheckSingleTarget(ByRef intIDconnected As Integer) As Integer
        ' Starts at 1 so a scan error, no target or more than one target all return 1; only a
        ' successful scan with a count of exactly 1 returns 0 and sets the ID from the first
        ' buffer byte. For example a count of 2 returns 1 and leaves intIDconnected unchanged.
        Dim resStatus As Integer = 1
        Dim ALLres As Integer = 0
        Dim strBuf() As Byte
        Dim cnt As Integer
        ' The 100-byte buffer bounds how many IDs ScanTargID can report; only the first byte is
        ' used.
        strBuf = New Byte(99) {}    '適当な数
        'Check A ID for all target
        ALLres = MyUsb.ScanTargID(strBuf, cnt)
        If (ALLres = 0) Then
            If (cnt = 1) Then
                resStatus = 0
                intIDconnected = strBuf(0)
            End If
        End If

        Return (resStatus)
    End Function

    '*******************************************************************************************
    '      単純SCPIコマンドチェックコマンド
    '*******************************************************************************************
    Private Function CheckLanguageIsADC(ByRef infDL As DLINFO, ByRef blnLangIsADC As Boolean) As Integer
        ' Sends "*CLS,ERR?" and sets blnLangIsADC True when the reply starts with ADCRES;
        ' blnLangIsADC is left as the caller set it on any failure. The return value reports only
        ' transport errors, not the language result.
        Dim resStatus As Integer = 0
        Dim strResponse As String = ""
        Dim resID As Integer = 0
        'チェックコマンドはERR?コマンド
        'ADC版7481　はわからない　7482は返事がないはず

        If (infDL.blnOnline = False) Then
            ' Starts the session only if it is not running, and leaves it running on return with
            ' blnOnline True so later helpers reuse it.
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo CheckEnd
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        '基板オープン
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                   "  USB ID: " & infDL.intTargID, _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
        End If

        'タイプ判定コマンド（必ず発行）
        If (resStatus = 0) Then
            ' *CLS clears the error queue first, so ERR? should report the no-error reply on a
            ' target that understands these commands.
            resStatus = MyUsb.USBwrite(False, resID, "*CLS,ERR?" & ControlChars.Lf)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR & vbCrLf & _
                       "  command : ERR?", _
                       MsgBoxStyle.Exclamation)
                resStatus = 1
            End If
        End If

        ' The short pauses between write and read recur through the class and give the target time
        ' to prepare its reply.
        Threading.Thread.Sleep(5)

        If (resStatus = 0) Then
            resStatus = MyUsb.USBread(resID, strResponse)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_RCV_ERR & vbCrLf & _
                       "  command : ERR?", _
                       MsgBoxStyle.Exclamation)
                resStatus = 1
            End If
        End If
        Threading.Thread.Sleep(5)
        'ADC版の応答(はず)

        If (resStatus = 0) Then
            '文字列の切り出し
            strResponse = Microsoft.VisualBasic.Left(strResponse, ADCRES.Length)
            ' Ordinal comparison, so case and characters must match exactly; e.g. a reply of
            ' +000,"No error" plus a line feed is cut to its first 15 characters and matches.
            If (strResponse.Equals(ADCRES, StringComparison.Ordinal)) Then
                blnLangIsADC = True
            Else
                'ERR?の返事が想定外(上に同じ)
                blnLangIsADC = False
            End If
        End If

        'USBクローズ
        MyUsb.USBclose(False, resID)

CheckEnd:           '*******************************************************************************************

        Return (resStatus)
    End Function

    '単純リセットのテスト
    Private Function CheckInterfaceIsUSB(Optional ByVal intTargID As Integer = 1) As Integer
        ' Starts a session, tries to open intTargID (default 1) and ends the session again,
        ' returning 0 only when the open succeeded; btnStart_Click calls it repeatedly to see
        ' whether the target is reachable over USB again.
        Dim resStatus As Integer = 0
        Dim resID As Integer = 0

        'USBマルチターゲットのテスト

        resStatus = MyUsb.USBstart(False, 3)

        If (resStatus = 0) Then
            resStatus = MyUsb.USBopen(False, intTargID, resID)
            If (resStatus <> 0) Then
                resStatus = 1
                Threading.Thread.Sleep(10)
                MyUsb.USBclose(False, resID)
            End If
            MyUsb.USBend(False)
        Else
            resStatus = 1
        End If
        Return (resStatus)
    End Function

    '*******************************************************************************************
    '   現在ファームウェアID(IDN?)・リビジョン情報取得
    '（基本機種名(ID1)・リビジョン(ID3)・各チャンネル補正情報記録量(ID4)を取得する）
    '*******************************************************************************************
    ''' <summary>
    ''' IDN読み取りを行う
    ''' </summary>
    ''' <returns>無事なら０/エラーなら１</returns>
    ''' <remarks>いきなり繰り返すとターゲット側が追いつかないので注意</remarks>
    Private Function ReadTargetVersion(ByRef infDL As DLINFO, ByRef strIDNres As String) As Integer
        ' Sends "*IDN?" and returns the reply in strIDNres. When infDL.intTargID is 0 or less the
        ' device is not touched, 0 is returned and strIDNres keeps its old value.
        Dim resStatus As Integer = 0
        Dim resID As Integer = 0

        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo ReadVersion_End
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        ' The ID is set by the single-target scan, so a positive value means a target was found.
        If (infDL.intTargID > 0) Then
            resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                       "USB ID: " & infDL.intTargID, _
                       MsgBoxStyle.Exclamation)
                resStatus = 1
            End If

            If (resStatus = 0) Then
                resStatus = MyUsb.USBwrite(False, resID, "*IDN?" & ControlChars.Lf)
                If (resStatus <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_SEND_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                End If
            End If

            Threading.Thread.Sleep(5)

            If (resStatus = 0) Then
                ' Cleared before the read so a failed read does not leave the previous reply in
                ' place.
                strIDNres = ""
                resStatus = MyUsb.USBread(resID, strIDNres)
                If (resStatus <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                End If
            End If

            Threading.Thread.Sleep(5)
            ' Any failure in the open, write or read is also recorded in the shared record.
            If (resStatus = 1) Then infDL.intResult = 1

            MyUsb.USBclose(False, resID)
        End If
        '*******************************************************************************************
ReadVersion_End:

        Return (resStatus)      '初期化失敗時エラー１
    End Function

    '*******************************************************************************************
    '      接続ターゲットチェック
    '*******************************************************************************************
    Private Function CheckConected(ByRef intID As Integer) As Integer
        ' Requires exactly one device from USBscanDev: zero gives the no-USB message, more than
        ' one gives the multiple-target message, and both return 1 without changing intID. Exactly
        ' one copies the first buffer byte into intID.
        Dim resStatus As Integer = 0
        Dim buf(0) As Byte
        Dim pCount As Long = 0

        MyUsb.USBscanDev(buf, pCount)

        If (pCount = 0) Then
            MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
            resStatus = 1

        ElseIf (pCount > 1) Then
            MsgBox(My.Resources.MSG_MULTI_TARG, MsgBoxStyle.Exclamation)
            resStatus = 1
        Else
            intID = buf(0)

        End If

        Return (resStatus)
    End Function

    '*******************************************************************************************
    '      SCPIコマンド補助関数
    '*******************************************************************************************
    Private Sub MakeSHA1hash(ByVal strKey As String, ByRef strHash As String)
        ' The key is converted to ASCII bytes (non-ASCII characters become '?'), hashed with SHA-1
        ' to 20 bytes, and BitConverter's dash-separated hex is stripped of dashes, giving 40
        ' uppercase hex characters.
        Dim bs As Byte() = System.Text.Encoding.ASCII.GetBytes(strKey)

        Dim sha1obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim bytHash As Byte()

        bytHash = sha1obj.ComputeHash(bs)

        strHash = BitConverter.ToString(bytHash).Replace("-", "")
    End Sub

    ''' <summary>
    ''' Splits the identity reply at commas and joins fields 1 and 2 with no separator; a reply
    ''' "W,X,Y,Z" gives the key "XY". A reply with fewer than three fields throws an index error.
    ''' </summary>
    Private Function GetHashKeyFromIDNres(ByVal strIDN As String) As String
        Dim idnFields() As String
        idnFields = Split(strIDN, ",")

        GetHashKeyFromIDNres = idnFields(1) & idnFields(2)

    End Function

    '*******************************************************************************************
    '   ファームウェア書換モード移行コマンド発行ルーチン
    '*******************************************************************************************
    Private Function SetDownloadMode(ByRef infDL As DLINFO) As Integer
        ' Queries the identity, keeps it in strOldIDNres, hashes fields 1 and 2, sends "!DB1" with
        ' the quoted hash, waits on *OPC?, then sends "!FUP" with no reply read. Each step must
        ' succeed before the next is sent.
        Dim resStatus As Integer = 0
        Dim resID As Integer = 0
        Dim strResponse As String = ""

        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo DL_End
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        ' The handle is opened after the session check so the same handle serves the whole command
        ' chain.
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                   "USB ID: " & infDL.intTargID, _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        Threading.Thread.Sleep(5)

        'ID Query
        resStatus = MyUsb.USBwrite(False, resID, "*IDN?" & ControlChars.Lf)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "ID Query", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        Threading.Thread.Sleep(5)

        'dummy read
        'returns identifier strings
        resStatus = MyUsb.USBread(resID, strResponse)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "IDN応答受信", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        '変更前機種名(ID1）とファームウェアバージョン(ID3)を取得
        infDL.strOldIDNres = strResponse
        '7481,13246,A00,...

        '2)読み取った情報からキーを生成
        '製品名(7481など） 製造番号 まで
        Dim strKey As String
        ' The hash is built from the reply just read, so it always matches the target that is
        ' currently open.
        strKey = GetHashKeyFromIDNres(strResponse)

        Dim sha1fromDMM As String = ""

        '1)キーを元にハッシュデータを作る
        MakeSHA1hash(strKey, sha1fromDMM)

        '3)DMMの認証に用いるコマンドを発行　DBG1,"ハッシュ文字列"
        resStatus = MyUsb.USBwrite(False, resID, "!DB1," & Chr(34) & sha1fromDMM & Chr(34) & ControlChars.Lf)
        '4)DMM側からACK(7E)が帰ってくる
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "DBGモード移行", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        Threading.Thread.Sleep(5)

        'dummy read
        'returns identifier strings
        resStatus = MyUsb.USBwrite(False, resID, "*OPC?" & ControlChars.Lf)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "OPC", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        Threading.Thread.Sleep(5)

        resStatus = MyUsb.USBread(resID, strResponse)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "OPC応答受信", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        Threading.Thread.Sleep(5)

        '5)FUPコマンド発行
        '他のDB/FUPコマンドは受け付けられない
        '(負荷組込み後に実行）
        resStatus = MyUsb.USBwrite(False, resID, "!FUP" & ControlChars.Lf)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "FUPコマンド", MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo DL_End
        End If

        '*******************************************************************************************
DL_End:
        ' Every path closes the handle and ends the session and clears blnOnline, so the next step
        ' (SendFile) starts a fresh session in download mode.
        infDL.intResult = resStatus
        MyUsb.USBclose(False, resID)
        MyUsb.USBend(False)
        infDL.blnOnline = False
        Return (resStatus)
    End Function

    '*******************************************************************************************
    '   Wr/Xw ファイル送信
    '*******************************************************************************************
    Private CanselSend As Boolean
    ''' <summary>
    ''' Reassigned to a new dialog by SendFile and ReadAndUpdateFlashData; both update its progress
    ''' and close or dispose it on exit.
    ''' </summary>
    WithEvents mCancelReceive As frmCancel

    ''' <summary>
    ''' Loads the embedded script named after strFileName, starts a download-mode session, opens
    ''' intDLtargID, polls the receiver, then writes each non-empty line in order and advances the
    ''' progress bar. A write failure or cancel stops with 1; lngDelay is the sleep in milliseconds
    ''' after each line.
    ''' </summary>
    Private Function SendFile(ByRef infDL As DLINFO, ByVal strFileName As String, ByVal lngDelay As Long) As Integer
        Dim resStatus As Integer = 0
        Dim resID As Integer
        Dim StateOfReceiver As Byte
        Dim usbSendResult As Integer = 0

        Dim forFrom As Integer
        Dim forEnd As Integer

        Dim SendFname As String                'センドファイル 約尾名
        SendFname = Path.GetFileName(strFileName)

        Dim NowAssembly As Assembly = Assembly.GetExecutingAssembly
        ' Only the file name is used, so the script must be embedded under "DMM8update." plus that
        ' name; the folder in strFileName is ignored.
        Dim FileFromMyResource As New StreamReader(NowAssembly.GetManifestResourceStream("DMM8update." & SendFname))

        '＊キャンセルボタン制御クラス　wrの代わりに使う
        mCancelReceive = New frmCancel
        mCancelReceive.StartPosition = FormStartPosition.CenterScreen
        mCancelReceive.Show()

        'キャンセルボタンを制御クラスに登録する
        forFrom = 0
        ' countFileLine increments once more for the final Nothing read, so a 3-line script sets a
        ' maximum of 4.
        forEnd = countFileLine(strFileName)
        MyRightMsg(SendFname)
        mCancelReceive.SetMaxMin(forFrom, forEnd)

        '******************************************************************************************
        If (infDL.blnOnline = False) Then
            ' The True flag selects the download-mode variant of the session, matching the
            ' USBend(True) at the end.
            resStatus = MyUsb.USBstart(True, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo SendFile_end
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
        End If

        '*******************************************************************************************
        If (infDL.intDLtargID > 0) Then
            ' Skipped when intDLtargID is 0 or less; the form's load handler sets it to 1.
            usbSendResult = MyUsb.USBopen(True, infDL.intDLtargID, resID)
            If (usbSendResult <> 0) Then
                MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                       "USB ID: " & infDL.intDLtargID, _
                       MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo SendFile_end
            End If
            infDL.blnOnline = True
        End If


        Dim ix As Integer = 0
        Do
            ' Polls up to three times (ix 0, 1, 2), 500 ms apart, and leaves early when the call
            ' returns something other than 1 with the receiver state equal to 1; after the loop a
            ' non-zero last result counts as a control-transfer failure and no lines are sent.
            usbSendResult = MyUsb.sendRequest(1, resID, StateOfReceiver)
            If (usbSendResult <> 1) Then
                If (StateOfReceiver = &H1) Then
                    resStatus = 0
                    Exit Do
                End If
                resStatus = 1
            End If
            MyGlobal.Sleep(500)     'Requestを待つ
            System.Windows.Forms.Application.DoEvents()

            ix += 1
        Loop While (ix <= 2)

        If (usbSendResult <> 0) Then
            MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf & "USB control transfer", MsgBoxStyle.Exclamation)
            resStatus = 1
        Else

            '******************************************************************************************
            Dim leftStr As String
            System.Windows.Forms.Application.DoEvents()
            ' VB compares a string with Nothing as with an empty string, so an empty line ends the
            ' loop just as the end of the stream does; the non-empty test below makes sure neither
            ' is sent.
            Do
                leftStr = FileFromMyResource.ReadLine()    '読込前に終了判断せねば。。。
                My.Application.DoEvents()

                If (leftStr <> "") Then
                    If (MyUsb.USBwrite(True, resID, leftStr) <> 0) Then
                        '失敗したら終了
                        MsgBox(My.Resources.MSG_SEND_ERROR, MsgBoxStyle.Exclamation)
                        MyLeftMsg(My.Resources.MSG_SEND_ERROR)
                        resStatus = 1
                        GoTo SendFile_end
                    End If

                    '表示と
                    MyLeftMsg(leftStr)
                    My.Application.DoEvents()
                    '進捗
                    mCancelReceive.ProgressInc(1)
                    '******************************************************************************************
                    If (CanselSend = True) Then
                        ' Cancel is checked after each written line, so the line just sent stays
                        ' sent and the rest are skipped.
                        MyLeftMsg(My.Resources.MSG_ABORT)
                        My.Application.DoEvents()
                        resStatus = 1
                        GoTo SendFile_end
                    End If

                    ' ExecDownload passes 0 here, which makes this a zero-length sleep.
                    Threading.Thread.Sleep(lngDelay)
                End If

            Loop Until (leftStr = Nothing)
            MyLeftMsg(My.Resources.MSG_TERMINATED)
        End If

SendFile_end:
        ' Runs on every path: the dialog and reader are released and the download-mode session is
        ' ended, so blnOnline is False on return.
        mCancelReceive.Close()
        mCancelReceive.Dispose()
        FileFromMyResource.Dispose()
        MyUsb.USBend(True)

        infDL.blnOnline = False
        Return (resStatus)
    End Function

    '現在識別番号読込
    Private Function QueryIDN(ByVal infDL As DLINFO, ByRef strIDNres As String) As Integer
        ' infDL is passed by value here, so setting blnOnline below changes only this copy and the
        ' caller's record keeps its previous value. The full reply, terminator included, is
        ' returned in strIDNres only on success.
        Dim resStatus As Integer = 0
        Dim resID As Integer
        Dim strData As String = ""

        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo QueryIDN_End
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                   "USB ID: " & infDL.intTargID, _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo QueryIDN_End
        End If

        Threading.Thread.Sleep(5)

        '識別番号問い合わせコマンド（必ず発行）
        resStatus = MyUsb.USBwrite(False, resID, "*IDN?" & ControlChars.Lf)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_SEND_ERR & vbCrLf & _
                   "  command : *IDN?", _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo QueryIDN_End
        End If

        Threading.Thread.Sleep(5)

        resStatus = MyUsb.USBread(resID, strData)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_RCV_ERR & vbCrLf & _
                   "  command : *IDN?", _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo QueryIDN_End
        End If
        ' The raw reply is handed back; btnStart_Click removes CR and LF from the revision field
        ' after splitting.
        strIDNres = strData
        resStatus = 0

QueryIDN_End:
        MyUsb.USBclose(False, resID)
        Return (resStatus)
    End Function

    ''' <summary>
    ''' Switches the target's debug mode with "!DB1" (blnDBmode True) or "!DB0" plus the hash of
    ''' identity fields 1 and 2, then waits on *OPC?. blnNoDispErr suppresses every message box; the
    ''' handle is closed but the session is left running.
    ''' </summary>
    Private Function ChangeMode(ByRef infDL As DLINFO, ByVal blnDBmode As Boolean, Optional ByVal blnNoDispErr As Boolean = False) As Integer
        Dim resStatus As Integer = 0
        Dim forResult As Integer = 0
        Dim resID As Integer = 0
        Dim strData As String = ""

        '  変数

        Dim strKey As String, sha1fromDMM As String
        Dim DBGmode As String

        ' Only the command prefix differs between the two modes; the same hash is sent either way.
        If (blnDBmode) Then
            DBGmode = "!DB1,"
        Else
            DBGmode = "!DB0,"
        End If


        '******************************************************************************************
        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
                GoTo CHGOUT1
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If


        '******************************************************************************************
        '基板オープン
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            If (blnNoDispErr = False) Then
                MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & "USB ID: " & infDL.intTargID, _
                       MsgBoxStyle.Exclamation)
            End If
            resStatus = 1
            GoTo CHGOUT1
        End If

        ' From here each step runs only while forResult is 0, so the first failed write or read
        ' skips the rest and sets resStatus to 1.
        Threading.Thread.Sleep(5)
        '******************************************************************************************
        If forResult = 0 Then
            '識別番号(模擬ID)問い合わせコマンド（必ず発行）
            forResult = MyUsb.USBwrite(False, resID, "*IDN?" & ControlChars.Lf)
            ' forResult carries the step chain while resStatus holds the value returned to the
            ' caller.
            If (forResult <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_SEND_ERR & vbCrLf & " command: *IDN?", MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
            End If
            Threading.Thread.Sleep(5)
        End If

        '模擬ID自動取得
        If (forResult = 0) Then
            forResult = MyUsb.USBread(resID, strData)
            '部隊変更失敗
            If (forResult <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_RCV_ERR & vbCrLf & " command: *IDN?", MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
            End If
        End If
        '******************************************************************************************
        If forResult = 0 Then
            '2)読み取った情報からキーを生成
            strKey = GetHashKeyFromIDNres(strData)

            '3)生成したキーを元にハッシュデータを作る
            sha1fromDMM = ""
            ' The key comes from the reply just read, so the hash always belongs to the connected
            ' target.
            MakeSHA1hash(strKey, sha1fromDMM)

            '4)DMMの認証に用いるコマンドを発行　DBG1,"ハッシュ文字列"
            forResult = MyUsb.USBwrite(False, resID, DBGmode & Chr(34) & sha1fromDMM & Chr(34) & ControlChars.Lf)
            If (forResult <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_DLMODE_ERR & vbCrLf, MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
            End If
        End If
        'もどす(ダミー）
        '******************************************************************************************
        Threading.Thread.Sleep(5)
        '******************************************************************************************
        '待ち部分
        If forResult = 0 Then
            ' *OPC? makes the target finish the mode change before its reply can be read.
            forResult = MyUsb.USBwrite(False, resID, "*OPC?" & ControlChars.Lf)
            If (forResult <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_SEND_ERR & vbCrLf & " command: *OPC?", MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
            End If
            Threading.Thread.Sleep(5)
        End If

        'モード変更待ち終了
        If forResult = 0 Then
            ' The reply content is not checked; only a successful read counts.
            forResult = MyUsb.USBread(resID, strData)
            '変更失敗
            If (forResult <> 0) Then
                If (blnNoDispErr = False) Then
                    MsgBox(My.Resources.MSG_RCV_ERR & vbCrLf & " command: *OPC?", MsgBoxStyle.Exclamation)
                End If
                resStatus = 1
            End If
        End If
        '******************************************************************************************
CHGOUT1:
        '******************************************************************************************
        MyUsb.USBclose(False, resID)

        Return (resStatus)
    End Function

    ''' <summary>
    ''' Shows errors, unlike SetNormalMode; used before each debug-mode step (flash copy, relay
    ''' counts, parameter init, coefficients).
    ''' </summary>
    Private Function SetDebugdMode(ByRef infDL As DLINFO) As Integer
        Return (ChangeMode(infDL, True))
    End Function

    ''' <summary>
    ''' Runs quietly because btnStart_Click calls it during cleanup after every run, including
    ''' failed ones and runs where the target is not reachable.
    ''' </summary>
    Private Function SetNormalMode(ByRef infDL As DLINFO) As Integer
        Return (ChangeMode(infDL, False, True))
    End Function

    ''' <summary>
    ''' Returns 1 unless the embedded resource was opened and read, then 0; any error jumps to
    ''' READBIN1OUT. ReDim replaces the caller's array with SIZE_CALDTRAM zeroed bytes, so bytes not
    ''' filled by Read stay zero.
    ''' </summary>
    Private Function ReadBinFile(ByVal strFname As String, ByRef bytRead() As Byte) As Integer
        Dim FileName As String
        Dim fromResource As BinaryReader

        ReadBinFile = 1
        Dim NowAssembly As Assembly = Assembly.GetExecutingAssembly

        '************************************************************************************************
        On Error GoTo READBIN1OUT

        FileName = Path.GetFileName(strFname)
        ' As elsewhere, only the file name is used to find the embedded resource.
        fromResource = New BinaryReader(NowAssembly.GetManifestResourceStream("DMM8update." & FileName))      '得失敗

        ReDim bytRead(SIZE_CALDTRAM - 1)                                    '約6k
        fromResource.Read(bytRead, 0, bytRead.Length)

        ReadBinFile = 0
        '************************************************************************************************
READBIN1OUT:
        fromResource.Close()
        fromResource.Dispose()
        '************************************************************************************************
    End Function

    ''' <summary>
    ''' Copies calibration data from the old firmware into the layout of a fresh defaults image. It
    ''' reads SIZE_CALDTRAM bytes from target RAM, copies the ranges of the move list for the
    ''' revision letter into the defaults buffer, writes the buffer back byte by byte with read-back
    ''' checks, then sends the save commands.
    ''' </summary>
    Private Function ReadAndUpdateFlashData(ByRef infDL As DLINFO) As Integer

        Dim resStatus As Integer = 0
        '************************************************************************************************
        Dim resID As Integer
        '************************************************************************************************
        'テスト段階最新の格納データ数は　087E　07FE

        Dim TgtRngList() As MVRNG          '移送用データリスト

        '対象データは　Dボード製造後登録する　リビジョンによる分岐部分は別
        Select Case Strings.Left(infDL.strOldRev, 1)
            Case "A"
                ' The move list is cloned per call, so the shared field arrays are never altered
                ' by this method.
                TgtRngList = CType(moveList_A.Clone, MVRNG())
            Case "B"
                TgtRngList = CType(moveList_B.Clone, MVRNG())
            Case "C"
                TgtRngList = CType(moveList_C.Clone, MVRNG())
            ' A revision letter other than A, B or C jumps straight to RAMCLIN5 and returns 0
            ' without contacting the device or closing a handle.
            Case Else
                '該当しない場合は移動なし　特別処理別
                GoTo RAMCLIN5
        End Select

        Dim curRdIdx As Long
        Dim curRdPos As Long, endRdPos As Long
        Dim nowCopySize As Long
        Dim bytData As Byte
        Dim strCmd As String, strResponse As String = ""

        Dim AryRngIdx As Long

        '7482　基板チェンジモード遷移コマンド発行             '旧リビジョン
        '旧リビジョン A,B
        resStatus = SetDebugdMode(infDL)
        ' The target must be in debug mode for the memory read and write commands below.
        If (resStatus <> 0) Then GoTo RAMCLIN10

        '読み取り開始インデックス

        'DBGモード移行問題についてテスト
        curRdIdx = 0                                            ''すでモードチェンジ済み
        'RamInfのカレントポインタリセット

        '書込は２を呼んだとき行う SIZE_CALDTRAM
        'RamInfのカレントポインタリセット
        nowCopySize = SIZE_CALDTRAM

        'キャリブデータ　逐次コピー ADDR_RAMCAL
        '0長調整のためのデータバッファ
        Dim CALBUF() As Byte
        ' ReadBinFile replaces this array with its own buffer of the same size.
        ReDim CALBUF(SIZE_CALDTRAM - 1)                     'バッファ確保する

        'キャリブデータファイル読込
        Dim LoadFileName As String
        LoadFileName = LoadFilePath & "\" & FILE_CALDFLT
        ' The defaults file supplies every byte that the move list does not overwrite.
        If (ReadBinFile(LoadFileName, CALBUF) <> 0) Then
            resStatus = 1
            GoTo RAMCLIN10
        End If

        '基板オープン
        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        ' One handle serves all reads, writes and save commands; RAMCLIN10 closes it on every
        ' later path.
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & "USB ID: " & infDL.intTargID, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo RAMCLIN10
        End If
        Threading.Thread.Sleep(5)

        '新しく＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
        'ダイアログを呼ぶプログレスバーを応用したもの
        mCancelReceive = New frmCancel
        mCancelReceive.StartPosition = FormStartPosition.CenterScreen                       'プロパティからは設定できない

        'キャンセルボタンを制御クラスに登録する
        mCancelReceive.SetMaxMin(0, SIZE_CALDTRAM)
        mCancelReceive.SetCancelButton(True)
        mCancelReceive.SetDispMessage(frmCancel.dispMsg.ReadingData)
        ' The handler sets CanselSend, which each loop below checks after every byte.
        AddHandler mCancelReceive.CanselClicked, AddressOf CancelClickEvent

        mCancelReceive.Show()
        Application.DoEvents()
        ' Gives the dialog time to appear and accept clicks before the long read loop starts.
        Threading.Thread.Sleep(100)     'すぐに押下できない問題対応
        '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊

        'RAM読み込み
        curRdIdx = 0
        ' curRdPos is the device address and curRdIdx the buffer index and they advance together,
        ' so buffer byte i comes from address 0x7000000 + i; e.g. i = 0x418 is read with
        ' "!MR?7000418".
        curRdPos = ADDR_RAMCAL
        nowCopySize = SIZE_CALDTRAM

        ' Holds the old firmware's bytes; only the move-list ranges are taken from it.
        Dim curRdDat(SIZE_CALDTRAM - 1) As Byte ' 0x17FFbyteをバッファ
        'データを読み込む
        Do While (nowCopySize <> 0)
            'データ読み込み
            strCmd = "!MR?" & Convert.ToString(curRdPos, 16)      '指定アドレス
            ' One query per byte, so the read pass sends 0x17FF commands.
            If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            '部隊変更失敗

            If (resStatus = 0) Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RAMCLIN10
                End If
            End If
            '読んだデータの保存（オリジナル RAM数値は書き換えない）
            curRdDat(curRdIdx) = Byte.Parse(strResponse)
            ' The reply is parsed as decimal text, so a non-numeric reply throws rather than being
            ' stored.
            Application.DoEvents()

            'インデックスを進める
            curRdPos += 1
            curRdIdx += 1
            Application.DoEvents()
            'STOP - データ長を減らす
            nowCopySize -= 1
            'プログレスバーを動かす
            mCancelReceive.ProgressInc(1)
            Application.DoEvents()

            If (CanselSend = True) Then
                MsgBox(My.Resources.MSG_ABORT, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            Application.DoEvents()
        Loop

        '終了後プログレスバーを消す　書込み用プログレスバーを表示
        mCancelReceive.Hide()
        ' The same dialog is reused for the patch and write passes with the same maximum.
        mCancelReceive.SetMaxMin(0, SIZE_CALDTRAM)
        mCancelReceive.SetCancelButton(True)
        mCancelReceive.SetDispMessage(frmCancel.dispMsg.WritingData)
        mCancelReceive.Show()

        '新しいデータでキャリブデータを上書き 表示なし
        '上書きは初期データを使う

        For AryRngIdx = 0 To UBound(TgtRngList)
            ' Copies lngSize bytes from the read data into the buffer at the destination offset;
            ' for (&H450, &H460, &H470) read bytes 0x450..0x8BF land in buffer slots 0x460..0x8CF.
            curRdPos = TgtRngList(AryRngIdx).lngIdxFrom     'データソースは旧データ
            endRdPos = TgtRngList(AryRngIdx).lngIdxTo
            nowCopySize = TgtRngList(AryRngIdx).lngSize

            Do While (nowCopySize <> 0)
                'データ移し変え
                CALBUF(endRdPos) = curRdDat(curRdPos)       'バッファへの保存

                'インデックスを進める
                nowCopySize -= 1
                endRdPos += 1
                curRdPos += 1

                Application.DoEvents()
                'プログレスバーを動かす
                mCancelReceive.ProgressInc(1)
                Application.DoEvents()

                If (CanselSend = True) Then
                    MsgBox(My.Resources.MSG_ABORT, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RAMCLIN10
                End If
                Application.DoEvents()
            Loop
        Next

        '書込み用プログレスバーを表示
        mCancelReceive.SetMaxMin(0, SIZE_CALDTRAM)
        mCancelReceive.SetCancelButton(False)
        mCancelReceive.Show()

        '書き込み
        curRdIdx = 0
        curRdPos = ADDR_RAMCAL
        nowCopySize = SIZE_CALDTRAM

        '新しいデータを書き込む
        Do While (nowCopySize <> 0)
            ' The address and value are sent in hex without a prefix; buffer byte 200 at the first
            ' address becomes "!MW7000000,c8".
            strCmd = "!MW" & Convert.ToString(curRdPos, 16) & "," & Convert.ToString(CALBUF(curRdIdx), 16)     '指定アドレス
            If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            '部隊変更失敗

            '念のためアドレスでRAM含め確認する 必要なし
            strCmd = "!MR?" & Convert.ToString(curRdPos, 16)
            ' Each written byte is read back at once, so a mismatch stops the write at the first
            ' bad address.
            If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            If (resStatus = 0) Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RAMCLIN10
                End If
                '確認失敗
                bytData = Byte.Parse(strResponse)
                ' The decimal read-back must equal the byte just written; e.g. writing c8 needs
                ' the reply 200.
                If (bytData <> CALBUF(curRdIdx)) Then
                    MsgBox(My.Resources.MSG_RAM_FAIL, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RAMCLIN10
                End If
            End If

            'インデックスを進める
            curRdPos += 1
            curRdIdx += 1
            Application.DoEvents()
            'STOP - データ長を減らす
            nowCopySize -= 1  '書き込み済みにする
            Application.DoEvents()
            'プログレスバーを動かす
            mCancelReceive.ProgressInc(1)

            If (CanselSend = True) Then
                MsgBox(My.Resources.MSG_ABORT, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
        Loop

        'フォーム終了　キャンセルアプリの解放
        mCancelReceive.Close()

        '保存/初期化コマンドを発行（実行するか？）
        MyLeftMsg(My.Resources.MSG_SAVING_DATA)

        '！！！最後にパラメータを保存しておくかを確認する
        For AryRngIdx = 0 To UBound(StrCalSaveCmd)
            ' Each save command ends in "*OPC?", so a reply is read after every one and the next
            ' command waits until the target has finished the previous one.
            If (MyUsb.USBwrite(False, resID, StrCalSaveCmd(AryRngIdx) & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RAMCLIN10
            End If
            '部隊変更失敗

            If (resStatus = 0) And StrCalSaveCmd(AryRngIdx).Contains("?") Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RAMCLIN10
                End If
            End If
            'フラッシュ書込失敗
            Application.DoEvents()
        Next
        ' Shown only after every save command was sent and answered.
        MyLeftMsg(My.Resources.MSG_SAVE_DONE)
        '************************************************************************************************
RAMCLIN10:
        '************************************************************************************************
        MyUsb.USBclose(False, resID)

        '************************************************************************************************
        If (mCancelReceive IsNot Nothing) Then
            ' Disposing also closes the dialog when an error or cancel skipped the Close call
            ' above.
            mCancelReceive.Dispose()
        End If


' Reached directly when no move list applies; no handle or dialog exists on that path.
RAMCLIN5:


        Return (resStatus)
    End Function
    '********************************************************************************************

    '   リレーカウントを読取
    Private Function ReadRelayCount(ByRef infDL As DLINFO) As Integer

        Dim resStatus As Integer = 0
        '************************************************************************************************
        Dim resID As Integer
        Dim strCmd As String, strResponse As String = ""
        Dim IntRlyIdx As Long
        '************************************************************************************************
        ' The flag and array are reset first, so a failed or skipped read leaves nothing for
        ' WriteRelayCount to restore.
        BlnRelayCntSaved = False        ' 保存フラグはリセット
        ReDim LngSavedRelayCnt(0)      ' 配列指定子を0へ
        '**************************************************************************************
        ' Only a product field containing "7481" keeps relay counts; any other product returns 0
        ' at once.
        If (infDL.strProduct.Contains("7481") = False) Then GoTo RLYCLIN100       '7481のみ対応　それ以外はコマンド未対応
        '************************************************************************************************

        MyLeftMsg("")
        MyRightMsg("")

        'リビジョン移送コマンド発行
        MyLeftMsg(My.Resources.MSG_SAVING_RELAY_CNT)
        Application.DoEvents()

        ' The "RCNT?" query is issued only after the switch to debug mode.
        resStatus = SetDebugdMode(infDL)
        If (resStatus <> 0) Then GoTo RLYCLIN99
        '**************************************************************************************

        'リレーカウントはまず数を読み取る
        ReDim LngSavedRelayCnt(CNT_RELAYOLDCNT - 1)    ' 7481に対し指定子は28/29
        ' Zero-fills every slot so a partly read array holds zeros, though BlnRelayCntSaved stays
        ' False on any failure.
        For IntRlyIdx = 0 To UBound(LngSavedRelayCnt)
            LngSavedRelayCnt(IntRlyIdx) = 0
        Next

        '最初に接続のみ行う　（USBを切断しない限り、１度の接続で複数コマンドの発行が可能なため）
        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RLYCLIN99
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & "USB ID: " & infDL.intTargID, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo RLYCLIN99
        End If

        System.Threading.Thread.Sleep(5)

        For IntRlyIdx = 0 To UBound(LngSavedRelayCnt)
            ' Counter numbers are 1-based: slot 0 is queried as "RCNT?1".
            strCmd = "RCNT?" & Convert.ToString(IntRlyIdx + 1)
            If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RLYCLIN99
            End If
            '部隊変更失敗

            If (resStatus = 0) Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RLYCLIN99
                End If
            End If

            ' Parsed as a decimal Long; a non-numeric reply throws instead of being stored.
            LngSavedRelayCnt(IntRlyIdx) = Long.Parse(strResponse)
            Application.DoEvents()
        Next

        '読んだリレー数は有効
        BlnRelayCntSaved = True
        ' Reached only when all 29 counters were read and parsed.
        MyLeftMsg(My.Resources.MSG_SAVE_DONE)

RLYCLIN99:
        MyUsb.USBclose(False, resID)

RLYCLIN100:
        Return (resStatus)

    End Function

    ''' <summary>
    ''' Writes back the counters saved by ReadRelayCount as "RCNT n,value", each followed by *OPC?
    ''' and its reply. Returns 0 without contacting the target when nothing was saved or the product
    ''' does not contain "7481".
    ''' </summary>
    Private Function WriteRelayCount(ByRef infDL As DLINFO) As Integer

        Dim resStatus As Integer = 0

        Dim resID As Integer
        Dim strCmd As String, strResponse As String = ""
        Dim IntRlyIdx As Long

        ' Checking the saved flag first means a failed or skipped read never causes zero counts to
        ' be written.
        If (BlnRelayCntSaved = False) Then GoTo RLYSAVE100
        If (infDL.strProduct.Contains("7481") = False) Then GoTo RLYSAVE100      '7481のみでターゲットコマンド対応

        MyLeftMsg("")
        MyRightMsg("")

        'リビジョン移送コマンド発行
        MyLeftMsg(My.Resources.MSG_WRITING_RELAY_CNT)
        Application.DoEvents()

        ' Debug mode must be set again because the download reset the target.
        resStatus = SetDebugdMode(infDL)
        If (resStatus <> 0) Then GoTo RLYSAVE99

        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RLYSAVE99
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & "USB ID: " & infDL.intTargID, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo RLYSAVE99
        End If
        '接続完了
        System.Threading.Thread.Sleep(5)

        'リセット後確認のためリレー動作をモニターする
        For IntRlyIdx = 0 To UBound(LngSavedRelayCnt)
            ' The 1-based number and the saved decimal value, e.g. slot 2 holding 1520 sends "RCNT
            ' 3,1520".
            strCmd = "RCNT " & Convert.ToString(IntRlyIdx + 1) & "," & LngSavedRelayCnt(IntRlyIdx).ToString

            If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo RLYSAVE99
            End If

            '旧リレー累積カウントにより　校正を反映
            '新リレー累計カウントには全処理の後　７つで一セットになるコマンド反映が必要
            '
            If (resStatus = 0) Then
                strCmd = "*OPC?"
                ' Waiting on *OPC? after each counter keeps the target from being flooded with
                ' writes.
                If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
                    MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RLYSAVE99
                End If
            End If

            If (resStatus = 0) Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    GoTo RLYSAVE99
                End If
            End If

            Application.DoEvents()
        Next

        'とりあえず読み込まれるか様子見　反映されれば次の校正コマンドは不要（と思われる）

        MyLeftMsg(My.Resources.MSG_RELAY_DONE)

RLYSAVE99:
        MyUsb.USBclose(False, resID)

RLYSAVE100:
        Return (resStatus)

    End Function

    ''' <summary>
    ''' For products containing "7481", puts the target in debug mode and sends "CAL1,PCD 0,0",
    ''' "*OPC?", "CAL0,*OPC?" and "!EHR,*OPC?", reading a reply after each query; other products
    ''' return 0 at once.
    ''' </summary>
    Private Function InitParms(ByRef infDL As DLINFO) As Integer

        Dim resStatus As Integer = 0
        Dim resID As Integer
        Dim strCmd As String, strResponse As String = ""

        If (infDL.strProduct.Contains("7481") = False) Then GoTo ALLINIT100       '7481のみで関係コマンド実行　あと未対応

        MyLeftMsg("")
        MyRightMsg("")

        MyLeftMsg(My.Resources.MSG_INIT_PARAM)
        Application.DoEvents()


        'リビジョン移送コマンド発行
        resStatus = SetDebugdMode(infDL)
        If (resStatus <> 0) Then GoTo ALLINIT99

        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo ALLINIT99
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        '基板切り離し
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & _
                   "USB ID: " & infDL.intTargID, _
                   MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If
        '接続完了
        Threading.Thread.Sleep(5)

        'リンギングカウントはSCPIコマンド設定のみができればOK
        'ノーマルモードと違い、取得できないパラメータは全て反映できるものとする

        '全モード共通
        'CAL1,PCD 0,0 全パラメータ初期化
        strCmd = "CAL1,PCD 0,0"
        ' The command has no query, so the *OPC? below provides the reply that confirms it has
        ' finished.
        If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
            MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        strCmd = "*OPC?"
        If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
            MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        If (MyUsb.USBread(resID, strResponse) <> 0) Then
            MsgBox(My.Resources.MSG_RCV_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        'CAL0,*OPC? CALにCFG,RCNT・ダミーADCは反映されない
        '全パラメータ初期化ついでにADCカウントを初期化するための処置
        strCmd = "CAL0,*OPC?"
        ' A single line carrying both commands returns one reply, read right after.
        If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
            MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        '部隊変更失敗
        If (MyUsb.USBread(resID, strResponse) <> 0) Then
            MsgBox(My.Resources.MSG_RCV_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        Application.DoEvents()

        '念のため　エラーレジスタ初期化
        '残るべきかどうかわからないが、エラー起こさない物が良いから実行
        strCmd = "!EHR,*OPC?"
        ' The error register is cleared last so the update itself leaves no errors behind.
        If (MyUsb.USBwrite(False, resID, strCmd & ControlChars.Lf) <> 0) Then
            MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If

        '部隊変更失敗
        If (MyUsb.USBread(resID, strResponse) <> 0) Then
            MsgBox(My.Resources.MSG_RCV_ERR, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo ALLINIT99
        End If


        'DMM側のCAL1,*OPC ダミーADC
        'ノーマルモードのDB,FUP   XWR xbc
        'をセットで行いキャリブレーションデータ保持
        'リレー回数反映
        '失敗ならエラー戻るが、RAMに反映されればOK

        '書き込みは失敗->ファームウェア対策必要

        MyLeftMsg(My.Resources.MSG_RELAY_DONE)

ALLINIT99:
        MyUsb.USBclose(False, resID)

ALLINIT100:
        Return (resStatus)
    End Function

    'ベースとなるデータはDボードに書いてある CLB2.0
    'Restore Calibration Defaults?
    'Select OK to restore Calibration Defaults.

    Private Function WriteCorrectCoeff(ByRef infDL As DLINFO) As Integer

        ' For products containing "7481", sends the StrRevD02correct list in debug mode, reading a
        ' reply after each command containing "?". On the first failure the loop exits and the
        ' handle is closed; btnStart_Click ignores the result.
        Dim resStatus As Integer = 0
        Dim resID As Integer
        Dim strResponse As String = ""
        Dim IntRlyIdx As Long

        ' Other products skip straight past the close, since no handle was opened.
        If (infDL.strProduct.Contains("7481") = False) Then GoTo S1skip       '7481のみ

        MyLeftMsg("")
        MyRightMsg("")
        Application.DoEvents()

        'DMM専用　パラメータ抽出コマンドフェーズに移行
        resStatus = SetDebugdMode(infDL)
        If (resStatus <> 0) Then GoTo S1end

        '接続
        If (infDL.blnOnline = False) Then
            resStatus = MyUsb.USBstart(False, 3)
            If (resStatus <> 0) Then
                MsgBox(My.Resources.MSG_NO_USB, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo S1end
            End If
            System.Threading.Thread.Sleep(WAIT_USB_START)
            infDL.blnOnline = True
        End If

        '基板切り離し
        resStatus = MyUsb.USBopen(False, infDL.intTargID, resID)
        If (resStatus <> 0) Then
            MsgBox(My.Resources.MSG_FAIL_OPEN & vbCrLf & "USB ID: " & infDL.intTargID, MsgBoxStyle.Exclamation)
            resStatus = 1
            GoTo S1end
        End If

        '接続完了
        System.Threading.Thread.Sleep(5)


        ' The list opens with CAL1 and ends with XWR and CAL0, so the coefficients are set between
        ' them and then stored.
        For IntRlyIdx = 0 To UBound(StrRevD02correct)
            '該当するコマンドが送れるかどうか
            If (MyUsb.USBwrite(False, resID, StrRevD02correct(IntRlyIdx) & ControlChars.Lf) <> 0) Then
                MsgBox(My.Resources.MSG_SEND_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                Exit For
            End If

            '部隊変更失敗
            If (resStatus = 0 And StrRevD02correct(IntRlyIdx).Contains("?")) Then
                If (MyUsb.USBread(resID, strResponse) <> 0) Then
                    MsgBox(My.Resources.MSG_IDN_RCV_ERR, MsgBoxStyle.Exclamation)
                    resStatus = 1
                    Exit For
                End If
            End If
            Application.DoEvents()
        Next

S1end:

        MyUsb.USBclose(False, resID)
S1skip:
        Return (resStatus)
    End Function

    ''' <summary>
    ''' Runs the whole update. In the normal path a guide dialog, a single-target check, the
    ''' command-language check and the identity query decide whether to proceed. In the recovery
    ''' path the user's revision letter picks a recovery script. Then come the flash copy and relay
    ''' read, the main download, and the 7481 follow-up steps. Every exit goes through ERR_EXIT.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        Dim resStatus As Short

        Dim orgIDN As String = ""

        Dim gtID() As String
        Dim rslt As DialogResult
        Dim FileDataNow As String = ""

        Dim GuideIF As GuideIFchg_Form
        Dim GuideStart As GuideStart_Form   'チェンジ用

        Dim ObjRcvr As frmRecover

        'デフォルトスタートでは強制実行
        Dim boolForceDL As Boolean = cbDLmodeStart.Checked
        ' Cleared here so a cancel from an earlier run does not stop this one.
        CanselSend = False

        'チェンジ実行画面
        If (cbDLmodeStart.Checked = False) Then
            GuideStart = New GuideStart_Form
            rslt = GuideStart.ShowDialog()
            GuideStart.Dispose()

            If rslt = DialogResult.Cancel Then Exit Sub
            DisableControl()
        Else
            ' Uses the form's default instance; RecoverVerion is preset from the last known
            ' revision letter and read back after the dialog closes.
            ObjRcvr = frmRecover       '実体はない
            ObjRcvr.RecoverVerion = Strings.Left(myDLinf.strOldRev, 1)
            rslt = ObjRcvr.ShowDialog()

            If (rslt = Windows.Forms.DialogResult.Cancel) Then
                ObjRcvr.Dispose()
                Exit Sub
            End If

            myDLinf.strProduct = "7481"

            '戻ったリビジョンでファイルとの対応付け
            Select Case ObjRcvr.RecoverVerion
                Case "A"
                    FileDataNow = LoadFilePath & "\" & FILE_RECOVER_A
                Case "B"
                    FileDataNow = LoadFilePath & "\" & FILE_RECOVER_B
                Case "C"
                    FileDataNow = LoadFilePath & "\" & FILE_RECOVER_C
                Case Else
                    ' それ以外は７４８２として扱う
                    FileDataNow = ""
                    ' Any answer other than A, B or C is handled as "7482" with no recovery
                    ' script, so only the main download below runs.
                    myDLinf.strProduct = "7482"
            End Select

            myDLinf.strOldRev = ObjRcvr.RecoverVerion
            ObjRcvr.Dispose()
            DisableControl()

            ' After a recovery download the target has its old firmware again, so boolForceDL is
            ' cleared and the copy, relay and mode-change steps run as in a normal update.
            If (FileDataNow <> "") Then                                             'カスタムのDBロードファイルは指定されている。
                resStatus = ExecDownload(True, myDLinf, FileDataNow)
                If (resStatus <> 0) Then GoTo ERR_EXIT
                boolForceDL = False
            End If
        End If

        'ID,IDN,ERR応答なし→ファームウェア書換モード移行済みに移る
        '書き換え時　ファイル=ファームウェアに変わって複数回繰り返されることもある

        '**************************************************************************************
        'チェックは１回のみで
        '接続ターゲットが２以上なら処理中止

        resStatus = CheckConected(myDLinf.intTargID)      'ターゲットを一台のみ接続に限定
        ' Fails when there is no target or more than one; on success intTargID is set for every
        ' later open.
        If (resStatus <> 0) Then GoTo ERR_EXIT

        MyLeftMsg("")               'ラベル消去
        MyRightMsg("")

        '普通にやってrevが違うならば
        If (cbDLmodeStart.Checked = False) Then
            'チェック 1)English Lang 判定  ADC版かスクリプト版か
            Dim blnLngADC As Boolean = False
            resStatus = CheckLanguageIsADC(myDLinf, blnLngADC)
            If (resStatus <> 0) Then
                GoTo ERR_EXIT
            End If

            ' Targets whose ERR? reply does not match are refused before anything is changed.
            If (blnLngADC = False) Then
                'ADC版で使ってはいけない
                MsgBox(My.Resources.MSG_LANG_ERR, MsgBoxStyle.Exclamation)
                resStatus = 1
                GoTo ERR_EXIT
            End If

            'IDN?コマンドで7481リビジョンB以降 	#1
            resStatus = QueryIDN(myDLinf, orgIDN)
            If (resStatus <> 0) Then GoTo ERR_EXIT


            ' Splits the IDN reply at commas. Field 1 becomes the product and field 3 the
            ' revision; fewer than four fields throws.
            gtID = orgIDN.Split(","c)
            ' The raw reply is kept so SetDownloadMode and later steps see the same identity text.
            myDLinf.strOldIDNres = orgIDN
            myDLinf.strProduct = gtID(1)
            myDLinf.strOldRev = gtID(3)

            '削除ヌル文字
            myDLinf.strOldRev = myDLinf.strOldRev.Replace(ControlChars.Cr, "")
            ' CR and LF are stripped so the revision's letter tests and the VER_LATEST check see
            ' only the field text.
            myDLinf.strOldRev = myDLinf.strOldRev.Replace(ControlChars.Lf, "")

            '最新リビジョンにマッチングするなら終了する。それはすでにインストール済み
            If myDLinf.strOldRev.Contains(VER_LATEST) Then
                ' Ends the run through ERR_EXIT with resStatus 1, so the status bar shows the
                ' failure text even though nothing is wrong.
                MsgBox(My.Resources.MSG_LATEST_VER & vbCrLf, MsgBoxStyle.Information, My.Resources.MYNAME)
                resStatus = 1
                GoTo ERR_EXIT
            End If

            '!!!!旧Dボードリビジョンかどうか
            If (myDLinf.strProduct.Contains("7481") = True) Then
                Dim dgDLC As New dlgNowRev
                'ダイアログー＞アップデート実行可能(ボタン)

                '不実行キャンセル
                dgDLC.Revision = myDLinf.strOldRev
                dgDLC.ShowDialog()
                If (dgDLC.DialogResult <> DialogResult.OK) Then
                    resStatus = 1
                    GoTo ERR_EXIT
                End If
            End If
        End If

        '7482のチェンジ後に実行されるもの
        If (myDLinf.strProduct.Equals("7481") And ((myDLinf.strOldRev.Substring(0, 1) = "A"))) Then
            'A基板チェンジ
            FileDataNow = LoadFilePath & "\" & FILE_RECOVER_A
            ' A 7481 revision A board first gets the A recovery script with a full mode change;
            ' clearing boolForceDL afterwards keeps the copy and relay steps in the run.
            resStatus = ExecDownload(False, myDLinf, FileDataNow)
            If (resStatus <> 0) Then GoTo ERR_EXIT
            ' When boolForceDL is still True (download mode chosen with no recovery script), the
            ' flash copy and relay read are skipped and the final download skips the mode change.
            boolForceDL = False
        End If


        'チャンジの前コマンドの後か。==チェンジフラグで判定して
        If (boolForceDL = True) Then GoTo SKP_BRK01

        '!!!!旧Dボードリビジョンなら
        'ファームウェア書換モード移行コマンド発行
        '基板チェンジ

        '	ファームウェア書換モード移行後
        '	キャリブレーションデータ（書き換え対象データ）一括読込
        '		バイナリデータ転送モード移行
        '		!MR?450 一括読込　!MW 450読み込み後記憶した値を書き込み

        '旧リビジョン　チェンジモード遷移コマンド発行
        resStatus = ReadAndUpdateFlashData(myDLinf)
        ' Runs before the main download, while the old firmware's calibration data is still in
        ' target RAM.
        If (resStatus <> 0) Then GoTo ERR_EXIT

        '		リレーカウントの確保
        'デフォルトではリレーカウント移行しないが、教育用に残しておく
        '		古いリレーカウントの移行
        'XWRコマンド発行
        resStatus = ReadRelayCount(myDLinf)
        ' Only 7481 targets are read; for others it returns 0 and leaves nothing saved.
        If (resStatus <> 0) Then GoTo ERR_EXIT
SKP_BRK01:
        'USB未切断状態なら切る
        If (myDLinf.blnOnline = True) Then
            ' SendFile expects to start its own download-mode session, so any normal session is
            ' ended first.
            MyUsb.USBend(False)
        End If

        'D04　ダウンロード
        FileDataNow = LoadFilePath & "\" & FILE_UPDATE
        ' boolForceDL becomes blnSkipModeChg, so a forced run sends the script without the
        ' identity read and mode command.
        resStatus = ExecDownload(boolForceDL, myDLinf, FileDataNow)
        If (resStatus <> 0) Then
            GoTo ERR_EXIT
        Else
            '領域切り替え・押下れる
            If (myDLinf.strProduct.Equals("7481") And (myDLinf.strOldRev.StartsWith("A") Or myDLinf.strOldRev.StartsWith("B"))) Then
                'USB接続確認チェックのため
                GuideIF = New GuideIFchg_Form                           '読み込み済みなら違うバージョンでしか来ない
                ' After a 7481 A or B board is updated the user may need to re-attach it, so the
                ' dialog repeats until the board opens over USB.
                GuideIF.StartPosition = FormStartPosition.CenterScreen  '表示位置はスクリーンの中央
                ' For 7481 revision A or B the guide dialog repeats until the target opens over
                ' USB, or ends the run as failed when it is closed without OK.
                Do
                    If (GuideIF.ShowDialog() = DialogResult.Cancel) Then
                        resStatus = 1
                        GoTo ERR_EXIT
                    End If
                    ' Uses the default ID 1, not the scanned intTargID.
                    If (CheckInterfaceIsUSB() = 0) Then
                        Exit Do
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Loop

            End If
            '以下共通コマンド
            If (myDLinf.strProduct = "7481") Then
                'リレーカウント移送・リンギングカウント初期化
                'XWRコマンド発行
                resStatus = WriteRelayCount(myDLinf)
                ' Writes back the counters read before the download; with none saved this returns
                ' 0 at once.
                If (resStatus <> 0) Then GoTo ERR_EXIT

                'All Parameter　Clear
                resStatus = InitParms(myDLinf)
                ' The parameter reset follows the relay restore, and the coefficient commands come
                ' after it.
                If (resStatus <> 0) Then GoTo ERR_EXIT
            End If

            '7481キャリブレーション補正コマンド発行
            WriteCorrectCoeff(myDLinf)
            '結果　リビジョンA基板だけ未対応　A基板の書き換えを禁止化すべき
            '7482とRev　B以降の基板は補正済みコマンドが通る
            '******************************************************************************************
        End If

        '******************************************************************************************
ERR_EXIT:

        ' Runs after every outcome and shows no errors, then ends the session and clears blnOnline
        ' so the next run starts fresh.
        SetNormalMode(myDLinf)
        MyUsb.USBend(False)
        myDLinf.blnOnline = False

        MyRightMsg("")
        ' The status text reflects the last step's result, including the early exits that set
        ' resStatus to 1.
        If (resStatus = 0) Then
            MyLeftMsg(My.Resources.MSG_TERMINATED)
        Else
            MyLeftMsg(My.Resources.MSG_FAILED)
        End If
        EnableControl()
        'リセットガイダンスが最後に必要
        frmResult.Dispose()
        '******************************************************************************************
    End Sub

    Private Sub ChangeControlState(ByVal st As Boolean)
        ' Disabling the whole form keeps Start from being clicked again while the long loops pump
        ' messages with DoEvents.
        Me.Enabled = st
    End Sub

    Private Sub DisableControl()
        ChangeControlState(False)
    End Sub

    Private Sub EnableControl()
        ChangeControlState(True)
    End Sub

    Private Sub frmDownload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only set when empty, so a path assigned before the form loads is kept.
        If LoadFilePath = "" Then
            LoadFilePath = My.Application.Info.DirectoryPath & "\Resources"
        End If

        ' The download-mode ID is fixed at 1, while intTargID is left for the scan in
        ' btnStart_Click to fill.
        myDLinf.intDLtargID = 1
        myDLinf.intResult = 0
        myDLinf.strIDNres = ""
        myDLinf.strOldIDNres = ""
        myDLinf.strOldRev = ""
        myDLinf.strProduct = ""
        myDLinf.blnOnline = False               '接続識別
    End Sub

    '左側にメッセージ移す
    Private Sub MyLeftMsg(ByVal s As String)
        ' Left status label, used for progress and result text and for each script line as it is
        ' sent.
        ToolStripStatusLabel3.Text = s

    End Sub

    '右側にメッセージ移す
    Private Sub MyRightMsg(ByVal s As String)
        ' Right status label, used for the name of the script being sent and cleared between
        ' steps.
        ToolStripStatusLabel4.Text = s
    End Sub

    ''' <summary>
    ''' Counts lines of the embedded script for the progress bar maximum. The count also includes
    ''' the final read that returns Nothing, and an empty line stops counting, so a 3-line script
    ''' gives 4.
    ''' </summary>
    Private Function countFileLine(ByRef fname As String) As Integer
        Dim FileName As String
        Dim FileInMemory As StreamReader
        Dim counter As Long
        Dim Str As String

        Dim NowAssembly As Assembly = Assembly.GetExecutingAssembly
        FileName = Path.GetFileName(fname)
        FileInMemory = New StreamReader(NowAssembly.GetManifestResourceStream("DMM8update." & FileName))

        counter = 0
        Do
            Str = FileInMemory.ReadLine()
            Application.DoEvents()
            counter += 1
        Loop Until Str = Nothing

        FileInMemory.Dispose()
        Return CInt(counter)
    End Function

    Private Sub btnRecover_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRecover.Click

    End Sub
End Class
