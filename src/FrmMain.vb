' Form for a PLC simulator that moves register values between the on-screen text boxes and the
' global tables of the selected protocol. It also holds the state for a TCP listener, a TCP client
' and a serial port. DoAssignTextBox must run before DoInitScreen or DoSetFromFormToGlobalVar,
' because both index the txtReadReg and txtWritReg arrays it builds. Start-up options come from
' DoAnalyzeParameter. Commands received over UDP are drained and passed to DoSendCMD one at a
' time, in the order they are returned.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents データ自動モードToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTimeNow As System.Windows.Forms.Label
    Friend WithEvents tmrNow As System.Windows.Forms.Timer
    Friend WithEvents ふじみ野画面表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents 設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 基本設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtRcv As System.Windows.Forms.TextBox
    Friend WithEvents 表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents キーエンスコマンド送信ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents lbltitle7 As System.Windows.Forms.Label
    Friend WithEvents txtPortNo2 As System.Windows.Forms.TextBox
    Friend WithEvents lbltitle6 As System.Windows.Forms.Label
    Friend WithEvents btnOneShot As System.Windows.Forms.Button
    Friend WithEvents 表示レジスタ設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRSDISP As System.Windows.Forms.Timer
    Friend WithEvents txtReadRegister As System.Windows.Forms.TextBox
    Friend WithEvents txtWriteRegister As System.Windows.Forms.TextBox
    Friend WithEvents txtEventRS As System.Windows.Forms.TextBox
    Friend WithEvents cmbSendData As System.Windows.Forms.ComboBox
    Friend WithEvents tmrOneTime As System.Windows.Forms.Timer
    Friend WithEvents tmrREMOTE As System.Windows.Forms.Timer
    Dim Loc_OneTimeTimer_NORM As Integer = 1000
    Dim Loc_OneTimeTimer_AUTO As Integer = 50
    Dim Loc_OneTimeTimer_AUT2 As Integer = 50 'RCV

    Dim Loc_RemoteMode As Integer = 0
    Const C_Me = "PLCシミュレーション"
#Region "PLCコマンド用変数"
    ''' <summary>
    ''' GetEncoding throws while the form is being constructed if either encoding name is not
    ''' available on the platform.
    ''' </summary>
    Dim encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    Dim encSjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")

#End Region

    Const C_MINRCVLEN As Integer = 10 '最低限　受信するバイト数　ラインのMin

    Const C_BUTTONCONTTITLE_CONT As String = "連続"
    Const C_BUTTONCONTTITLE_STOP As String = "停止"

    Public G_ListenPortNo1 As Integer
    ''' <summary>
    ''' Stay Nothing until DoAssignTextBox fills them; register n is at index n - 1.
    ''' </summary>
    Dim txtReadReg() As TextBox
    Dim txtWritReg() As TextBox
    Dim Loc_MyFormTitle As String = "PLCシミュレータ"
    Dim Loc_FirstTime As Long

    Dim Loc_AutoCnt As Integer 'Integer
    Dim Loc_AutoInterval As Integer 'Integer
    Dim Loc_AutoMode As Integer = 0  'Integer
    Dim Loc_PLCDATATextChangeFlag As Integer = 0
    Dim Loc_TMRLISTEN_100mSecCnt As Integer = 0
    Dim Loc_TMRLISTEN_SecCnt As Integer = 0
    Dim Loc_Timer_Cnt As Long
    Dim Loc_Rcv As String
    Dim Loc_lByte As New List(Of System.Byte)
    Public Loc_ListenMode As Integer = 0
    Dim Loc_FrmBackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn1BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn2BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn3BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_ls1BackColor As Color = Color.FromArgb(0, 0, 40)
    Dim Loc_ls2BackColor As Color = Color.FromArgb(0, 0, 0)

    Const C_SCREEN_WIDTH_FULL As Integer = 531
    Const C_SCREEN_HEIGH_FULL As Integer = 634
    Const C_SCREEN_WIDTH_2 As Integer = 531
    Const C_SCREEN_HEIGH_2 As Integer = 457
    Dim Loc_DeviceWordREAD As String = ""
    Dim Loc_DeviceWordWRIT As String = ""
    Dim Loc_intStartAdrREAD As Integer = 0
    Dim Loc_intStartAdrWRIT As Integer = 0
    Dim Loc_intPLCBitOnOff As Integer = 0
    Dim Loc_strPLCCMD As String = ""
    Dim Loc_COMDesc As String = ""
    Dim Loc_CommandMode As Integer = 0
    Dim Loc_PatONOff As Integer = 0

    Const C_MC1E As String = "1E"
    Const C_MC3E As String = "3E" 'Qシリーズ
    Const C_MC4E As String = "4E"
    Const C_MCKY As String = "KY" 'キーエンス

    Dim Loc_MCProtocol As String = ""
    Dim Loc_AddLineCount As Integer = 0

    Dim Loc_TcpListenerOpenFlag1 As Integer = 0
    Dim Loc_TcpListenConnnectFlag1 As Integer = 0
    Dim Loc_objTcpListener1 As System.Net.Sockets.TcpListener = Nothing
    Dim Loc_objTcpListenClient1 As System.Net.Sockets.TcpClient = Nothing
    Dim Loc_objNetworkStream1 As System.Net.Sockets.NetworkStream = Nothing

    Const C_EVENT1 As String = "#EVENT1#" 'TCPListen待ちイベント

    Dim Loc_TCPOpenFlag2 As Integer = 0 'TCPClientの接続
    Dim Loc_TCPIPAdr2 As String
    Dim Loc_TCPPort2 As Integer
    Dim Loc_objTcpClient2 As System.Net.Sockets.TcpClient = Nothing
    Dim Loc_objNetStream2 As System.Net.Sockets.NetworkStream = Nothing
    ''' <summary>
    ''' VB array bounds are inclusive, so this buffer holds 2049 bytes (indexes 0 to 2048).
    ''' </summary>
    Dim Loc_bytReceiveBuffer2(2048) As Byte

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs three steps in a fixed order: the application path is stored first, then logging is set
    ''' up, then the license.
    ''' </summary>
    Private Sub Init()
        G_MyPath = KSPMyAppDir()
        KSPLoggingInit()
        DoInitLicenseProc()
    End Sub

    ''' <summary>
    ''' The order of each list sets the index, so txtData001 to txtData032 map to read registers 1
    ''' to 32 and txtData101 to txtData116 map to write registers 1 to 16.
    ''' </summary>
    Private Sub DoAssignTextBox()
        txtReadReg = New TextBox() {txtData001, txtData002, txtData003, txtData004, txtData005, txtData006, txtData007, txtData008, _
                                    txtData009, txtData010, txtData011, txtData012, txtData013, txtData014, txtData015, txtData016, _
                                    txtData017, txtData018, txtData019, txtData020, txtData021, txtData022, txtData023, txtData024, _
                                    txtData025, txtData026, txtData027, txtData028, txtData029, txtData030, txtData031, txtData032}
        txtWritReg = New TextBox() {txtData101, txtData102, txtData103, txtData104, txtData105, txtData106, txtData107, txtData108, _
                                    txtData109, txtData110, txtData111, txtData112, txtData113, txtData114, txtData115, txtData116}
    End Sub

    Private Sub DoInitScreen()
        Me.BackColor = Loc_FrmBackColor
        Panel1.BackColor = Loc_Pn1BackColor
        Panel2.BackColor = Loc_Pn2BackColor
        Panel3.BackColor = Loc_Pn3BackColor
        ListBox1.BackColor = Loc_ls1BackColor
        ListBox2.BackColor = Loc_ls2BackColor

        txtIPAddress.Text = G_PLC_IPADR
        txtPortNo2.Text = G_CLient1PortNo.ToString()

        DoDispReadWriteRegisterInf_ByEachProtocol()

        ' The protocol selection is offset by one here, so selection 0 reads G_DispDeviceDef(1).
        With G_DispDeviceDef(G_PROTOCOLSelect + 1)
            ' txtReadReg has 32 entries, so GC_PLCMEMR_NUM must not be more than 32 or this
            ' indexes past the array.
            For intCnt As Integer = 1 To GC_PLCMEMR_NUM
                txtReadReg(intCnt - 1).Text = .intPLCMEMRD_Data(intCnt).ToString()
            Next
        End With
        ' Write values are shown only from the globals and are never read back from the form.
        DoSetFromGlobalVarToForm_WRITREG()

        ' The register fields stay locked until 表示レジスタ設定 is checked.
        DoControlEnableDisable2(False)

        DoDispTitle()
    End Sub

    Private Sub DoDispTitle()
        ' Only the first MAC address (index 0) is placed in the title, together with the IP, port,
        ' serial port and baud rate.
        Me.Text = DoMakeLicenseInfForTitleBar(Loc_MyFormTitle, GC_VerNo, KSP_MACADR.KSPDoRetSelectedMACADR(0), G_PLC_IPADR, G_CLient1PortNo, G_ConnectRS232C_Port, G_RS232CBaudRate)
    End Sub

    ''' <summary>
    ''' Copies the IP, both register settings and the 32 read values into the globals of the
    ''' current protocol and into the KEYENCE registers. The write values are not copied: they only
    ''' show what the PLC side wrote.
    ''' </summary>
    Private Sub DoSetFromFormToGlobalVar()
        G_PLC_IPADR = txtIPAddress.Text.Trim()

        With G_DispDeviceDef(G_PROTOCOLSelect + 1)
            .sDevRD = txtReadRegister.Text.Trim()
            ' Val reads only the leading number, so "12a" gives 12 and an empty box gives 0. CInt
            ' then rounds half to even, so "2.5" gives 2, and it throws OverflowException beyond
            ' the Integer range.
            .intStartDevNoRD = CInt(Val(txtStartAdr.Text))
            .sDevWR = txtWriteRegister.Text.Trim()
            .intStartDevNoWR = CInt(Val(txtStartAdr2.Text))

            ' The KEYENCE globals are overwritten whatever protocol is selected, so they always
            ' mirror the last values saved from the form.
            G_KeyenceRDRegisterSHU = .sDevRD
            G_KeyenceRDRegisterTopAdr = .intStartDevNoRD
            G_KeyenceWRRegisterSHU = .sDevWR
            G_KeyenceWRRegisterTopAdr = .intStartDevNoWR
            For intCnt As Integer = 1 To GC_PLCMEMR_NUM
                .intPLCMEMRD_Data(intCnt) = CInt(Val(txtReadReg(intCnt - 1).Text))
                ' Each read value goes to both tables, so the KEYENCE array and the selected
                ' protocol's table match for registers 1 to GC_PLCMEMR_NUM.
                G_KeyenceRDRegister(intCnt) = .intPLCMEMRD_Data(intCnt)
            Next
        End With
    End Sub

    Public Sub DoSetFromGlobalVarToForm_WRITREG()
        ' The protocol test is made for each register, but within one call every box uses the same
        ' source: the KEYENCE array when that protocol is selected, otherwise the table at
        ' G_PROTOCOLSelect + 1. GC_PLCMEMW_NUM must not exceed the 16 boxes.
        For intCnt As Integer = 1 To GC_PLCMEMW_NUM
            If G_PROTOCOLSelect = GC_KYPROTOCOL_KEYENCE Then
                txtWritReg(intCnt - 1).Text = G_KeyenceWRRegister(intCnt).ToString()
            Else
                txtWritReg(intCnt - 1).Text = G_DispDeviceDef(G_PROTOCOLSelect + 1).intPLCMEMWR_Data(intCnt).ToString()
            End If
        Next
    End Sub

    '自動データの行 G_DataAutoUpdateFlg（0のときは1行目）を読込レジスタに表示
    Private Sub DoSetScreenReadRegister_ByAutoData()
        ' The flag is used directly as the row number, so 3 shows row 3, while 0 and 1 both show
        ' row 1.
        Dim intRow As Integer = G_DataAutoUpdateFlg
        If intRow = 0 Then intRow = 1

        For intCnt As Integer = 1 To GC_PLCMEMR_NUM
            txtReadReg(intCnt - 1).Text = G_AutoData(intRow, intCnt).ToString()
        Next
    End Sub

    ''' <summary>
    ''' -S super user, -R remote mode, -D debug, -C followed by the command to send; other
    ''' arguments are ignored. Returns 1 when a command was given, else 0; only such a run is a
    ''' command-line run that ends after its send.
    ''' </summary>
    Private Function DoAnalyzeParameter() As Integer
        Dim nRet As Integer = 0
        ' Arguments are numbered from 1 to KSD_CmdCnt.
        Dim intCnt As Integer = 1

        While intCnt <= KSD_CmdCnt
            Select Case KSD_Cmd(intCnt)
                Case "-S"
                    G_SuperUser = GC_SUPER_USER
                Case "-R"
                    Loc_RemoteMode = 1
                Case "-D"
                    G_Debug = 1
                Case "-C"
                    ' "-C" consumes the next argument as the command. For "-R -C RD" the loop
                    ' reads -R at 1 and -C at 2, takes "RD" from 3, then moves to 4 and stops,
                    ' returning 1. A "-C" given as the last argument is skipped and leaves the
                    ' result 0. With several "-C" options, the last one sets the text.
                    If intCnt < KSD_CmdCnt Then
                        intCnt = intCnt + 1
                        cmbSendData.Text = KSD_Cmd(intCnt)
                        nRet = 1
                    End If
            End Select
            intCnt = intCnt + 1
        End While

        ' The result is stored as well as returned, so later code can check whether this is a
        ' command-line run.
        Loc_CommandMode = nRet
        Return nRet
    End Function

    'UDPで受けたコマンドを送信
    Private Sub DoAnalyzeParameterEXT()
        Dim sCMD As String

        ' Reads until the first empty result, so queued commands are sent one by one in the order
        ' KSPUDP_GetRecvData returns them, and the loop ends once nothing more is returned.
        sCMD = KSPUDP_GetRecvData()
        While sCMD <> ""
            DoSendCMD(sCMD)
            sCMD = KSPUDP_GetRecvData()
        End While
    End Sub

End Class
