' A simulated PLC that answers protocol requests over a TCP listener, an outbound TCP client or a
' serial port, with the register values held in on-screen text boxes and global variables. It
' starts only with command-line arguments; after that the first activation arms a one-shot timer
' that either starts the clock or runs the command-line request. Timers never do I/O work
' directly: each one sets a hidden event text box to C_EVENT1, and that box's TextChanged handler
' does the work and clears the box, so one batch runs at a time on the UI thread. Pending screen
' edits are pushed into the globals just before each network request is answered.
Option Strict Off
Option Explicit On

Imports System.Text


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "画面"

    '***********************************
    'メニュー　ファイル　項目　開く
    '***********************************
    Private Sub 基本設定ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 基本設定ToolStripMenuItem.Click
        ' The license check for GC_LICENSE_BUNRUI1 must return 0; any other value leaves without
        ' opening the settings form.
        Dim nRet As Integer

        nRet = DoLicenseCANDOFUNC(GC_LICENSE_BUNRUI1)
        If (nRet <> 0) Then
            Exit Sub
        End If

        ' The settings form is shown modally, so the title is refreshed only after it closes and
        ' any changed settings are in place.
        KSPFormModal(FrmSetBaseInf)
        DoDispTitle()
    End Sub

    '***********************************
    '自動データの取込
    '***********************************
    Private Sub 自動データの取込ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自動データの取込ToolStripMenuItem.Click
        Dim nRet As Integer
        Dim sPath As String
        Dim ofd As OpenFileDialog

        ' The working directory is saved before the dialog is built and put back before it opens,
        ' so browsing cannot leave the process in another directory.
        sPath = KSPGetCurrentDir()

        ofd = New OpenFileDialog()
        ofd.FileName = "AUTODATA.DAT"
        ofd.InitialDirectory = KSPMyAppDir()

        ofd.Filter = "DATファイル(*.DAT)|*.DAT"
        ofd.FilterIndex = 2
        ofd.Title = "開くファイルを選択してください"
        ofd.RestoreDirectory = True

        ofd.CheckFileExists = True

        ofd.CheckPathExists = True

        KSpSetCurrentDir(sPath)

        If ofd.ShowDialog() = DialogResult.OK Then
            ' A nonzero return means the file could not be read; the register screen is then left
            ' as it was.
            nRet = DoReadAutoUpdateData(ofd.FileName)
            If (nRet <> 0) Then
                Dim sMsg As String
                sMsg = "ファイルが存在しない、または読込エラーが発生しました。(" & ofd.FileName & ")"
                MsgBox(sMsg, MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If

            ' Once the file has loaded, the read registers on screen are filled from the loaded
            ' auto data.
            DoSetScreenReadRegister_ByAutoData()

            Dim sMsg2 As String
            sMsg2 = ofd.FileName & vbCrLf & "の読込が完了しました。"
            MsgBox(sMsg2, MsgBoxStyle.Information, Me.Text)
        End If
    End Sub

    '***********************************
    '自動データの取込
    '***********************************
    Private Sub データ自動モードToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データ自動モードToolStripMenuItem.Click
        ' G_DataAutoUpdateFlg is both the on/off switch and, while on, the 1-based index of the
        ' next auto-data entry, so turning it on with 1 starts at the first entry.
        If G_DataAutoUpdateFlg = 0 Then
            ' Auto mode is refused until at least one auto-data entry has been loaded; the index
            ' would otherwise have nothing to point at.
            If G_AutoDataCnt < 1 Then
                MsgBox("自動ファイルを読み込んでおいてください。", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            G_DataAutoUpdateFlg = 1
            データ自動モードToolStripMenuItem.Checked = True
        Else
            G_DataAutoUpdateFlg = 0
            データ自動モードToolStripMenuItem.Checked = False
        End If
    End Sub

    '***********************************
    '終了
    '***********************************
    Private Sub 終了XToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了XToolStripMenuItem.Click
        Me.Close()
    End Sub

    '***********************************
    '表示レジスタ設定
    '***********************************
    Private Sub 表示レジスタ設定ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 表示レジスタ設定ToolStripMenuItem.Click
        ' Checked unlocks the register fields; unchecking locks them and saves what was typed.
        表示レジスタ設定ToolStripMenuItem.Checked = Not 表示レジスタ設定ToolStripMenuItem.Checked
        ' Unlock and return; nothing is saved until the item is unchecked again.
        If 表示レジスタ設定ToolStripMenuItem.Checked Then
            DoControlEnableDisable2(True)
            Exit Sub
        End If

        ' Order matters: screen values go to the globals first, then the device settings are
        ' written and redisplayed from those globals, and the send-command list is rebuilt last.
        DoControlEnableDisable2(False)
        DoSetFromFormToGlobalVar()
        DoWriteDispDeviceInf()
        DoDispReadWriteRegisterInf_ByEachProtocol()
        DoSetSendStringCombo()
    End Sub

    '***********************************
    'キーエンスコマンド送信
    '***********************************
    Private Sub キーエンスコマンド送信ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles キーエンスコマンド送信ToolStripMenuItem.Click
        FrmKeyenceSndCmd.Show()
    End Sub

    Private Sub FrmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Loc_FirstTime is set to 1 only in FrmMain_Load, so this body runs on the first
        ' activation alone.
        If (Loc_FirstTime = 0) Then Exit Sub

        Loc_FirstTime = 0

        ' In command mode the window is always minimized, whatever size was configured.
        If (Loc_CommandMode <> 0) Then
            G_WinMaximizeFlag = 0
        End If

        ' 0 minimizes, 1 keeps the normal size at the top-left of the screen, and any other value
        ' maximizes.
        Select Case G_WinMaximizeFlag
            Case Is = 0
                Me.WindowState = FormWindowState.Minimized
            Case Is = 1
                Me.Top = 0
                Me.Left = 0
            Case Else
                Me.WindowState = FormWindowState.Maximized
        End Select

        ' Command-line runs use the AUTO delay and interactive runs the NORM delay before
        ' tmrOneTime_Tick fires.
        If KSD_CmdCnt > 0 Then
            tmrOneTime.Interval = Loc_OneTimeTimer_AUTO
        Else
            tmrOneTime.Interval = Loc_OneTimeTimer_NORM
        End If
        tmrOneTime.Enabled = True

        ' The client port setting becomes the listen port that TCPListen_Open1 binds when
        ' listening starts.
        G_ListenPortNo1 = G_CLient1PortNo

    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        G_MyIcon = My.Resources.PLC
        Me.Icon = G_MyIcon
        Loc_RemoteMode = 0
        Loc_CommandMode = 0

        ' Without command-line arguments the program ends here and no later setup runs; with them
        ' it runs in command mode.
        KSPGetCommandLine()
        If KSD_CmdCnt > 0 Then
            Loc_CommandMode = 1
            G_WinMaximizeFlag = 0
        Else
            End
            Exit Sub
        End If

        Me.Top = 0
        Me.Left = 0

        'Initialize Environment Variable.
        Me.Text = Loc_MyFormTitle

        ' Listen mode 1 lets the serial handler send replies; btnOneShot_Click sets it to 0 and
        ' btnStart_Click sets it back.
        Loc_ListenMode = 1

        Loc_FirstTime = 1

        Loc_AutoMode = 0

        ' The change flag and both tick counters start from zero, so the first PLC request does
        ' not copy the screen and auto-data timing starts from nothing.
        Loc_PLCDATATextChangeFlag = 0
        Loc_TMRLISTEN_100mSecCnt = 0
        Loc_TMRLISTEN_SecCnt = 0

        G_DataAutoUpdateFlg = 0   '自動取り込みモード　0:OFF 1:ON 

        ' Logging setup comes first, then general and PLC-simulation initialization; text-box
        ' assignment follows and must come before the screen is initialized and the TCP/serial
        ' mode is chosen.
        KSPDoMakeLoggingIni()
        Init()
        DoInitPLCSimulation()

        G_HaveLicense = 1

        DoAssignTextBox()

        DoInitScreen()

        DoSwitchTCPRS232CMode()

        KSPWrite_Logging(G_MyLOGLevelNow, 1, "Main Start")
    End Sub

    Private Sub FrmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        KSPWrite_Logging(G_MyLOGLevelNow, 1, "Main End.")

        ' UDP is closed and the PLC address typed on screen is saved before the TCP listener is
        ' stopped.
        KSPUDP_Close()
        G_PLC_IPADR = txtIPAddress.Text.Trim()
        DoSetInitValue2()

        TCPListen_Close1()
    End Sub

    Private Sub btnOneShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOneShot.Click

        Dim nPos As Integer
        Dim sMsg As String
        Dim nRet As Integer

        ' Text shorter than 4 characters is not sent, and nothing is disabled for it.
        If (cmbSendData.Text.Trim().Length < 4) Then Exit Sub

        ' Controls and the listener timer are disabled while a single command is being sent.
        DoControlEnableDisable1(False)
        tmrTCPListen.Enabled = False

        G_PLC_IPADR = txtIPAddress.Text.Trim()

        ' Listen mode 0 stops the serial handler from sending replies while this command goes out.
        Loc_ListenMode = 0

        nRet = 0
        sMsg = cmbSendData.Text.Trim()

        ' Only the text before the first "(" is sent, for example "ABCD (3)" sends "ABCD"; text
        ' that starts with "(" sends nothing.
        nPos = sMsg.IndexOf("(")
        If (nPos = 0) Then
            '(nCnt)を持つデータは送らない
        Else
            If (nPos > 0) Then
                nRet = DoSendCommandCommon(sMsg.Substring(0, nPos).Trim())
            Else
                nRet = DoSendCommandCommon(sMsg.Trim())
            End If
        End If

        DoControlEnableDisable3(True)

        ' Controls come back only outside auto mode, so timed auto-sends keep them disabled.
        If (Loc_AutoMode = 0) Then
            DoControlEnableDisable1(True)
        End If

        ' A command-line run without remote mode closes the form once its single command has been
        ' sent.
        If (Loc_CommandMode <> 0) AndAlso (Loc_RemoteMode = 0) Then
            Me.Close()
        End If

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        DoControlEnableDisable1(False)

        ' Serial replies are allowed again, and the screen values are copied to the globals before
        ' a port is opened, so G_TCP and the connection settings are current.
        Loc_ListenMode = 1

        DoSetFromFormToGlobalVar()

        ' G_TCP 0 opens the TCP listener; any other value opens the serial port.
        If G_TCP = 0 Then
            TCPListen_Open1()
        Else
            DoRSOpen()
        End If

    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Edits to any txtData box only raise this flag; the values reach the globals lazily, just
    ''' before the next TCP request is answered in txtEventTCPListen_TextChanged.
    ''' </summary>
    Private Sub DoSetChangeFlag()
        Loc_PLCDATATextChangeFlag = 1

        DoDispLastUpdateTime()
    End Sub
    Private Sub txtData001_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData001.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData002_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData002.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData003_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData003.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData004_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData004.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData005_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData005.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData006_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData006.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData007_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData007.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData008_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData008.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData009_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData009.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData010_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData010.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData011_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData011.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData012_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData012.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData013_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData013.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData014_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData014.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData015_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData015.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData016_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData016.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData017_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData017.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData018_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData018.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData019_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData019.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData020_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData020.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData021_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData021.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData022_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData022.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData023_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData023.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData024_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData024.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData025_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData025.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData026_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData026.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData027_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData027.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData028_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData028.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData029_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData029.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData030_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData030.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData031_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData031.TextChanged
        DoSetChangeFlag()
    End Sub
    Private Sub txtData032_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData032.TextChanged
        DoSetChangeFlag()
    End Sub

#End Region

#Region "TIMER"

#Region "ONE TIME"

    Private Sub tmrOneTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrOneTime.Tick
        Dim nRet As Integer

        ' Disabling first makes this timer fire only once per activation.
        tmrOneTime.Enabled = False

        DoSetSendStringCombo()

        ' Interactive runs only start the one-second clock; the command-line steps below are
        ' skipped.
        If (Loc_CommandMode = 0) Then
            tmrNow.Interval = 1000
            tmrNow.Enabled = True
            Exit Sub
        End If

        ' A positive return from the parameter analysis sends one command through the one-shot
        ' button, and only while that button is enabled.
        nRet = DoAnalyzeParameter()
        If nRet > 0 Then
            If (btnOneShot.Enabled) Then
                btnOneShot.PerformClick()
            End If
        End If

        ' Without remote mode nothing more is started; note that the clock timer is then not
        ' enabled either.
        If (Loc_RemoteMode = 0) Then
            Exit Sub
        End If

        ' In remote mode a UDP receive is started and the 700 ms remote timer keeps analyzing
        ' incoming parameters.
        KSPUDP_RecvAsync()

        tmrREMOTE.Interval = 700
        tmrREMOTE.Enabled = True

        tmrNow.Interval = 1000
        tmrNow.Enabled = True
    End Sub


#End Region

#Region "RS CaptureDISP"

    Private Sub tmrRSDISP_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRSDISP.Tick

        ' The flag is not set again while the previous batch is still in progress.
        If (txtEventRS.Text = C_EVENT1) Then Exit Sub

        txtEventRS.Text = C_EVENT1

    End Sub

    Private Sub txtEventRS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventRS.TextChanged
        Dim sMsg As String

        ' Clearing the box at the end raises TextChanged again; the empty-text check makes that
        ' second call do nothing, and any other text only resets the box.
        If (txtEventRS.Text = "") Then Exit Sub

        If (txtEventRS.Text <> C_EVENT1) Then
            txtEventRS.Text = ""
            Exit Sub
        End If

        ' The raw-byte queue filled by SerialPort1_DataReceived is drained one entry per tick and
        ' shown as hex.
        If (DoRetQueueCntRSRCV() > 0) Then
            sMsg = DoGetQueueRSRCV()
            DoDispRcvNAMADataHex(sMsg)
        End If

        If (DoRetQueueCnt1() > 0) Then
            sMsg = DoGetQueue1()
            DoDispText(sMsg)
            ' A KEYENCE write received on the serial port shows in the write registers.
            DoSetFromGlobalVarToForm_WRITREG()
        End If

        txtEventRS.Text = ""

    End Sub

#End Region

#Region "NOW"
    Private Sub tmrNow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrNow.Tick
        DoDispNowTime()
    End Sub
#End Region


#Region "PRESS TO AUTOMODE"

    Private Sub tmrAuto_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAuto.Tick

        ' The event fires once every Loc_AutoInterval ticks; with an interval of 5, ticks 1 to 4
        ' only count and tick 5 resets the counter and fires.
        Loc_AutoCnt = Loc_AutoCnt + 1
        If Loc_AutoCnt < Loc_AutoInterval Then Exit Sub
        Loc_AutoCnt = 0

        If (txtEventAuto.Text = C_EVENT1) Then Exit Sub

        txtEventAuto.Text = C_EVENT1

    End Sub

    Private Sub txtEventAuto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventAuto.TextChanged

        If (txtEventAuto.Text = "") Then Exit Sub

        If (txtEventAuto.Text <> C_EVENT1) Then
            txtEventAuto.Text = ""
            Exit Sub
        End If

        ' An auto tick sends the current command through the one-shot button, and nothing is sent
        ' while the button is disabled.
        If (btnOneShot.Enabled) Then
            btnOneShot.PerformClick()
        End If

        txtEventAuto.Text = ""

    End Sub
#End Region

#Region "TCPClient"

    Private Sub tmrTCPClient_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTCPClient.Tick
        If (txtEventTCPClient.Text = C_EVENT1) Then Exit Sub

        txtEventTCPClient.Text = C_EVENT1
    End Sub

    Private Sub txtEventTCPClient_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventTCPClient.TextChanged
        If (txtEventTCPClient.Text = "") Then Exit Sub

        If (txtEventTCPClient.Text <> C_EVENT1) Then
            txtEventTCPClient.Text = ""
            Exit Sub
        End If

        ' One event drains whatever the outbound client connection has received and answers it.
        DoTCP_DataReceive2()

        txtEventTCPClient.Text = ""
    End Sub

#End Region

#Region "REMOTE"

    Private Sub tmrREMOTE_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrREMOTE.Tick
        ' Each remote tick re-runs the extended parameter analysis.
        DoAnalyzeParameterEXT()
    End Sub

#End Region

#Region "TCP LISTEN"
    Private Sub tmrTCPListen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTCPListen.Tick
        ' Ticks are counted until C_MINRCVLEN of them have passed, and each such group counts as
        ' one unit of Loc_TMRLISTEN_SecCnt.
        Loc_TMRLISTEN_100mSecCnt = Loc_TMRLISTEN_100mSecCnt + 1
        If (Loc_TMRLISTEN_100mSecCnt >= C_MINRCVLEN) Then
            Loc_TMRLISTEN_100mSecCnt = 0
            Loc_TMRLISTEN_SecCnt = Loc_TMRLISTEN_SecCnt + 1
            If (G_DataAutoUpdateFlg <> 0) Then
                ' When G_AutoData_Interval units have passed, the next auto-data entry goes onto
                ' the screen and the index moves on, wrapping back to 1: with 3 entries it goes 1,
                ' 2, 3, then back to 1.
                If (Loc_TMRLISTEN_SecCnt >= G_AutoData_Interval) Then
                    Loc_TMRLISTEN_SecCnt = 0
                    DoSetScreenReadRegister_ByAutoData()
                    G_DataAutoUpdateFlg = G_DataAutoUpdateFlg + 1
                    If (G_DataAutoUpdateFlg > G_AutoDataCnt) Then
                        G_DataAutoUpdateFlg = 1
                    End If
                End If
            Else

                ' Outside auto mode the counter is only kept bounded by wrapping it past 30000.
                If (Loc_TMRLISTEN_SecCnt > 30000) Then
                    Loc_TMRLISTEN_SecCnt = 0
                End If
            End If
        End If

        Try
            If (Loc_TcpListenerOpenFlag1 = 0) Then Exit Sub

            ' Pending() is checked first, so AcceptTcpClient never blocks the UI thread; with
            ' nothing pending and no client connected, the tick ends here.
            If (Loc_objTcpListener1.Pending() = False) Then
                If (Loc_TcpListenConnnectFlag1 = 0) Then Exit Sub
            Else
                ' Only one client is served: a new pending connection closes the current one
                ' before it is accepted.
                If (Loc_TcpListenConnnectFlag1 = 1) Then
                    TCPListenClient_Close1()
                End If

                Loc_objTcpListenClient1 = Loc_objTcpListener1.AcceptTcpClient()

                Loc_TcpListenConnnectFlag1 = 1
            End If

            If (Loc_TcpListenConnnectFlag1 <> 1) Then Exit Sub
            ' A batch that is still running keeps the event box non-empty, so no second batch
            ' starts on top of it.
            If (txtEventTCPListen.Text <> "") Then Exit Sub
            txtEventTCPListen.Text = C_EVENT1

        Catch ex As Exception

            KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:tmrTCP_Tick:例外エラー:" & Err.Description)
            DoDispSub("ERR[" & Err.Description & "]")
        End Try
    End Sub

    Private Sub txtEventTCPListen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEventTCPListen.TextChanged
        ' The declaration gives 2049 bytes, and one Read takes at most that many; larger requests
        ' arrive over several reads.
        Dim bytResBuffer(2048) As Byte
        Dim objNetworkStream As System.Net.Sockets.NetworkStream
        Dim nReadCnt As Integer
        Dim sResPLCData As String

        If (txtEventTCPListen.Text = "") Then Exit Sub

        If (txtEventTCPListen.Text <> C_EVENT1) Then
            txtEventTCPListen.Text = ""
            Exit Sub
        End If

        ' A client that has dropped is closed, and the event ends without reading.
        If (Loc_objTcpListenClient1.Connected = False) Then
            TCPListenClient_Close1()
            txtEventTCPListen.Text = ""
            Exit Sub
        End If

        Try

            ' The stream is fetched once per client and cached; the close routines set it back to
            ' Nothing, so a new client gets a fresh stream.
            If (Loc_objNetworkStream1 Is Nothing) Then
                Loc_objNetworkStream1 = Loc_objTcpListenClient1.GetStream()
            End If

            objNetworkStream = Loc_objNetworkStream1

            ' The loop reads while data is waiting; each Read is handed to DoProcPLCMsg1 as one
            ' message, and any non-empty reply is sent back at once.
            While (True)

                If (objNetworkStream.DataAvailable = True) Then

                    nReadCnt = objNetworkStream.Read(bytResBuffer, 0, bytResBuffer.Length)

                    If (nReadCnt > 0) Then
                        ' Screen edits flagged by DoSetChangeFlag are copied to the globals first,
                        ' so the reply uses the values currently typed on screen.
                        If (Loc_PLCDATATextChangeFlag <> 0) Then
                            Loc_PLCDATATextChangeFlag = 0
                            DoSetFromFormToGlobalVar()
                        End If
                        sResPLCData = DoProcPLCMsg1(bytResBuffer, nReadCnt)

                        ' KEYENCE replies are text; the MELSEC replies are hex of binary frames.
                        If (sResPLCData.Length > 0) Then
                            If (G_PROTOCOLSelect = GC_KYPROTOCOL_KEYENCE) Then
                                TCPListen_Send1(sResPLCData)
                            Else
                                TCPListen_Send1_ByteByHex(sResPLCData)
                            End If
                        End If

                    End If

                Else
                    ' With a nonzero ReadTimeout (the stream default is -1, infinite) this leaves
                    ' the loop as soon as no data is waiting; a timeout of 0 would keep it
                    ' looping.
                    If System.Convert.ToBoolean(objNetworkStream.ReadTimeout) Then
                        Exit While
                    End If
                End If

            End While

        Catch ex As Exception
            KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:txtEvent1_TextChanged:例外エラー:" & ex.Message)
            DoDispSub("ERR[" & ex.Message & "]")
        End Try

        ' Clearing the box lets tmrTCPListen_Tick raise the next batch.
        txtEventTCPListen.Text = ""

    End Sub

    Private Sub TCPListen_Send1(ByVal sMsg As String)
        Dim bytResBuffer() As Byte
        Dim nReadCnt As Integer

        Dim objNetworkStream As System.Net.Sockets.NetworkStream

        Try

            ' The reply is encoded with encSjis and written to the cached stream of the connected
            ' client, which must be open already.
            bytResBuffer = encSjis.GetBytes(sMsg)

            nReadCnt = bytResBuffer.Length
            objNetworkStream = Loc_objNetworkStream1
            objNetworkStream.Write(bytResBuffer, 0, nReadCnt)

            DoDispSub("Send:[" & nReadCnt.ToString() & "][" & sMsg & "]")

        Catch ex As Exception
            KSPWrite_Logging(G_MyLOGLevelAlways, 2, "TCPListen_Send1:例外エラー:" & Err.Description)
            DoDispSub("ERR[" & Err.Description & "]")
        End Try

    End Sub
    Private Sub TCPListen_Send1_ByteByHex(ByVal sHexMsg As String)
        Dim bytSendBuffer(256) As Byte
        Dim objNetworkStream As System.Net.Sockets.NetworkStream

        Dim nCnt As Integer
        Dim nHexMsgLen As Integer

        Try

            nHexMsgLen = 0

            ' Each pair of hex digits becomes one byte, for example "0A1B" gives 0x0A and 0x1B;
            ' the buffer holds 257 bytes, so a longer reply raises an exception, which is logged,
            ' and nothing is sent.
            For nCnt = 1 To CInt(sHexMsg.Length / 2)

                bytSendBuffer(nCnt - 1) = Val("&H" & Mid(sHexMsg, (nCnt - 1) * 2 + 1, 2))
                nHexMsgLen = nHexMsgLen + 1

            Next

            objNetworkStream = Loc_objNetworkStream1
            objNetworkStream.Write(bytSendBuffer, 0, nHexMsgLen)

            DoDispSub("Send:[" & nHexMsgLen.ToString() & "][" & sHexMsg & "]")

        Catch ex As Exception
            KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:TCPListen_Send1_ByteByHex):例外エラー:" & Err.Description)
            DoDispSub("ERR[" & Err.Description & "]")
        End Try

    End Sub

    Private Sub TCPListen_Open1()
        Try

            ' The listener binds every local address on G_ListenPortNo1; if that fails, for
            ' example because the port is already in use, the open flag stays 0 and the error is
            ' logged.
            Loc_objTcpListener1 = New Net.Sockets.TcpListener(Net.IPAddress.Any, G_ListenPortNo1)
            Loc_objTcpListener1.Start()

            Loc_objTcpListenClient1 = Nothing
            Loc_TcpListenerOpenFlag1 = 1

            ' Accepts are polled by tmrTCPListen_Tick rather than waited for.
            tmrTCPListen.Interval = C_MAX_ADDLINE
            tmrTCPListen.Start()

        Catch ex As Exception
            Loc_TcpListenerOpenFlag1 = 0

            KSPWrite_Logging(G_MyLOGLevelAlways, 2, "frmMain:TCPListen_Open1:例外エラー:" & Err.Description)
            DoDispSub("ERR[" & Err.Description & "]")

        End Try
    End Sub

    Private Sub TCPListen_Close1()


        ' The client is closed before the listener; errors from either close are swallowed, so the
        ' flags and the timer are always reset.
        If (Loc_TcpListenConnnectFlag1 = 1) Then
            Try
                Loc_objTcpListenClient1.Close()

                Loc_objTcpListenClient1 = Nothing
                Loc_objNetworkStream1 = Nothing
            Catch ex As Exception
            End Try

            Loc_TcpListenConnnectFlag1 = 0
        End If


        If (Loc_TcpListenerOpenFlag1 <> 0) Then
            Try
                Loc_objTcpListener1.Stop()

                Loc_objTcpListener1 = Nothing
            Catch ex As Exception
            End Try
            tmrTCPListen.Stop()
            Loc_TcpListenerOpenFlag1 = 0
        End If

    End Sub

    Private Sub TCPListenClient_Close1()

        Try
            ' The stream is dropped together with the client, so the next client's event fetches
            ' its own stream.
            Loc_objTcpListenClient1.Close()

            Loc_objTcpListenClient1 = Nothing
            Loc_objNetworkStream1 = Nothing
        Catch ex As Exception
        End Try

        ' The connect flag is cleared even if Close raised an error.
        Loc_TcpListenConnnectFlag1 = 0
    End Sub

#End Region

#Region "CLIENT"

    Private Sub DoTCPOpen2()

        ' The IP address and port are read from the screen; a port field that is not numeric gives
        ' Val 0.
        Loc_TCPIPAdr2 = txtIPAddress.Text
        Loc_TCPPort2 = Val(txtPortNo2.Text)

        ' An open connection is closed first, so only one client socket exists.
        If (Loc_TCPOpenFlag2 = 1) Then
            DoTCPClose2()
        End If

        DoDispText("<DoTCPOpen2>")
        Try
            Loc_objTcpClient2 = New System.Net.Sockets.TcpClient

            ' Connect blocks until it succeeds or fails; the flag is set to 1 only on success, and
            ' the stream is left for the senders to fetch.
            Loc_objTcpClient2.Connect(Loc_TCPIPAdr2, Loc_TCPPort2)
            Loc_objNetStream2 = Nothing

            Loc_TCPOpenFlag2 = 1

            tmrTCPClient.Interval = C_MAX_ADDLINE
            tmrTCPClient.Enabled = True


        Catch ex As Exception
            '接続できなかったソケットは閉じる
            If Loc_objTcpClient2 IsNot Nothing Then Loc_objTcpClient2.Close()
        End Try
    End Sub

    Private Sub DoTCPClose2()

        ' The receive timer is stopped first, so no receive event runs on a socket being closed.
        tmrTCPClient.Enabled = False

        If (Loc_TCPOpenFlag2 = 0) Then
            DoDispText("<DoTCPClose2>----HasBeenClosed")
            Exit Sub
        End If

        DoDispText("<DoTCPClose2>")
        Try
            Loc_objTcpClient2.Close()

            Loc_objTcpClient2 = Nothing
            Loc_objNetStream2 = Nothing

        Catch ex As Exception

        End Try

        Loc_TCPOpenFlag2 = 0
    End Sub

    Private Sub DoTCP_DataReceive2()
        Dim nReadCnt As Integer
        Dim sPLCData As String

        ' With no open connection there is nothing to read.
        If (Loc_TCPOpenFlag2 = 0) Then Exit Sub

        Try
            While True


                If (Loc_objNetStream2.DataAvailable = True) Then

                    ' Each Read is treated as one PLC message, and its reply is sent back as
                    ' binary bytes made from the hex string.
                    nReadCnt = Loc_objNetStream2.Read(Loc_bytReceiveBuffer2, 0, Loc_bytReceiveBuffer2.Length)

                    If (nReadCnt > 0) Then

                        sPLCData = DoProcPLCMsg1(Loc_bytReceiveBuffer2, nReadCnt)
                        If (sPLCData.Length > 0) Then
                            DoSendTCP2_Bin(sPLCData)
                        End If
                    End If

                Else

                    ' A nonzero ReadTimeout leaves the whole routine once no data is waiting;
                    ' otherwise the loop ends after a read has returned data.
                    If System.Convert.ToBoolean(Loc_objNetStream2.ReadTimeout) Then
                        Exit Sub
                    Else
                        If (nReadCnt >= 1) Then Exit While
                    End If

                End If
                ' DoEvents lets the UI keep working while the loop waits.
                My.Application.DoEvents()
            End While

        Catch ex As Exception
            ' Any read or send error closes the connection; the next send reconnects.
            DoTCPClose2()

        End Try
    End Sub


    Public Function DoSendTCP2_Bin(ByVal buff As String) As Integer
        Dim nRet As Integer

        ' A failed send is retried once, and the second attempt reconnects because a failure
        ' closes the connection.
        nRet = DoSendTCP2_Bin_Sub(buff)
        If (nRet <> 0) Then
            nRet = DoSendTCP2_Bin_Sub(buff)
        End If
        DoSendTCP2_Bin = nRet

    End Function
    Private Function DoSendTCP2_Bin_Sub(ByVal buff As String) As Integer
        Dim bytResBuffer() As Byte


        Dim nRet As Integer
        ' 0 means success; only the Catch block sets -1.
        nRet = 0

        ' A client that is flagged open but no longer connected is closed, so the block below
        ' reconnects.
        If (Loc_TCPOpenFlag2 <> 0) Then
            If (Loc_objTcpClient2.Connected = False) Then DoTCPClose2()
        End If

        If (Loc_TCPOpenFlag2 = 0) Then
            Dim nToryCnt As Integer

            ' DoTCPOpen2 connects synchronously; the DoEvents loop ends at once when the
            ' connection succeeded, and otherwise spins 10000 times before trying to send anyway.
            DoTCPOpen2()
            For nToryCnt = 1 To 10000
                My.Application.DoEvents()
                If (Loc_TCPOpenFlag2 = 1) Then Exit For
            Next
            My.Application.DoEvents()
        End If


        Try
            If (Loc_objNetStream2 Is Nothing) Then
                Loc_objNetStream2 = Loc_objTcpClient2.GetStream()
            End If

            bytResBuffer = System.Text.Encoding.Default.GetBytes(buff)

            Dim nCnt As Integer
            Dim nLen As Integer

            Dim bytSendBuffer() As Byte

            ' Two hex digits make one byte, for example "0A1B" gives nLen 2; ReDim makes nLen+1
            ' elements, and only the first nLen are written.
            nLen = buff.Length \ 2
            ReDim bytSendBuffer(nLen)

            For nCnt = 1 To nLen
                bytSendBuffer(nCnt - 1) = CByte(DoRetValHex(buff.Substring((nCnt - 1) * 2, 2)))
            Next

            DoDispText("Send:[" & nLen.ToString() & "][" & buff & "]__________")
            Loc_objNetStream2.Write(bytSendBuffer, 0, nLen)

            ' Flush runs after the write, and any error here closes the connection and returns -1.
            Loc_objNetStream2.Flush()
        Catch ex As Exception
            DoDispText("<DoSendTCP1_Bin_Sub Err>")
            DoTCPClose2()
            nRet = -1
        End Try


        DoSendTCP2_Bin_Sub = nRet

    End Function

    Private Function DoSendTCP2(ByVal buff As String) As Integer
        Dim nRet As Integer

        ' A failed text send is retried once, like DoSendTCP2_Bin.
        nRet = DoSendTCP2_Sub(buff)
        If (nRet <> 0) Then
            nRet = DoSendTCP2_Sub(buff)
        End If
        DoSendTCP2 = nRet

    End Function

    Private Function DoSendTCP2_Sub(ByVal buff As String) As Integer
        Dim bytResBuffer() As Byte
        Dim nRet As Integer
        nRet = 0

        If (Loc_TCPOpenFlag2 <> 0) Then
            If (Loc_objTcpClient2.Connected = False) Then DoTCPClose2()
        End If

        If (Loc_TCPOpenFlag2 = 0) Then
            Dim nToryCnt As Integer

            DoTCPOpen2()
            For nToryCnt = 1 To 10000
                My.Application.DoEvents()
                If (Loc_TCPOpenFlag2 = 1) Then Exit For
            Next
            My.Application.DoEvents()
        End If


        Try
            ' Unlike the binary sender, this one fetches the stream again on every call and sends
            ' the string as Encoding.Default bytes without any hex conversion.
            Loc_objNetStream2 = Loc_objTcpClient2.GetStream()
            bytResBuffer = System.Text.Encoding.Default.GetBytes(buff)

            DoDispText("Send:[" & buff & "]")
            Loc_objNetStream2.Write(bytResBuffer, 0, bytResBuffer.Length)
        Catch ex As Exception
            DoDispText("<DoSendTCP2_Sub Err>")
            DoTCPClose2()
            nRet = -1
        End Try


        DoSendTCP2_Sub = nRet

    End Function


#End Region

#End Region

#Region "RS232C"

    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim sPLCData As String

        Dim nRecvLen As Integer
        ' Exactly the bytes waiting at this moment are read; SerialPort raises DataReceived on a
        ' secondary thread, so only queues are touched here, and tmrRSDISP_Tick shows them on the
        ' UI thread.
        nRecvLen = SerialPort1.BytesToRead

        Dim bytReceiveBuffer(nRecvLen - 1) As Byte
        SerialPort1.Read(bytReceiveBuffer, 0, nRecvLen)

        ' Each batch is queued as a "[count]" marker followed by one Hex() entry per byte; VB Hex
        ' gives no leading zero, so 0x05 is queued as "5".
        DoSetQueueRSRCV_CheckMax("[" & nRecvLen.ToString() & "]")
        For nCnt As Integer = 0 To bytReceiveBuffer.Length - 1
            DoSetQueueRSRCV_CheckMax(Hex(bytReceiveBuffer(nCnt)))
            ' Bytes are fed one at a time into DoKeyencePhase1Byt; a non-empty result is a
            ' complete reply, sent with CRLF only while listen mode is 1.
            sPLCData = DoKeyencePhase1Byt(bytReceiveBuffer(nCnt))
            If (sPLCData <> "") Then
                If (Loc_ListenMode = 1) Then
                    Dim sSendStr As String
                    sSendStr = sPLCData + vbCrLf
                    DoSendRS232C(sSendStr)
                End If
            End If
        Next


    End Sub
#End Region

End Class
