<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents データ自動モードToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTimeNow As System.Windows.Forms.Label
    Friend WithEvents tmrNow As System.Windows.Forms.Timer
    Friend WithEvents ふじみ野画面表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread, not the UI thread, so handlers must
    ''' marshal through Invoke or BeginInvoke before touching any control on this form.
    ''' </summary>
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
    ''' Both encodings are resolved once when the form is built; an encoding name the platform does
    ''' not know throws ArgumentException and the form never constructs.
    ''' </summary>
    Dim encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    Dim encSjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")

#End Region

    Const C_MINRCVLEN As Integer = 10 '最低限　受信するバイト数　ラインのMin

    Const C_BUTTONCONTTITLE_CONT As String = "連続"
    Const C_BUTTONCONTTITLE_STOP As String = "停止"

    ''' <summary>
    ''' Dim in a class body is Private; this field and Loc_ListenMode are Public, so code outside
    ''' the form can read or set them.
    ''' </summary>
    Public G_ListenPortNo1 As Integer
    ''' <summary>
    ''' These arrays stay Nothing until assigned, and indexing them before that throws
    ''' NullReferenceException.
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
    ''' <summary>
    ''' FromArgb with three arguments sets alpha to 255; each channel must lie in 0 to 255 or it
    ''' throws ArgumentException.
    ''' </summary>
    Dim Loc_FrmBackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn1BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn2BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_Pn3BackColor As Color = Color.FromArgb(40, 40, 40)
    Dim Loc_ls1BackColor As Color = Color.FromArgb(0, 0, 40)
    Dim Loc_ls2BackColor As Color = Color.FromArgb(0, 0, 0)

    ''' <summary>
    ''' The two sizes share the width of 531 and differ only in height, 634 versus 457, which is 177
    ''' pixels.
    ''' </summary>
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

    ''' <summary>
    ''' Starts empty, which equals none of the protocol codes above.
    ''' </summary>
    Dim Loc_MCProtocol As String = ""
    Dim Loc_AddLineCount As Integer = 0

    Dim Loc_TcpListenerOpenFlag1 As Integer = 0
    Dim Loc_TcpListenConnnectFlag1 As Integer = 0
    ''' <summary>
    ''' The listener, its accepted client and that client's stream all start as Nothing, alongside
    ''' the two flags at 0.
    ''' </summary>
    Dim Loc_objTcpListener1 As System.Net.Sockets.TcpListener = Nothing
    Dim Loc_objTcpListenClient1 As System.Net.Sockets.TcpClient = Nothing
    Dim Loc_objNetworkStream1 As System.Net.Sockets.NetworkStream = Nothing

    Const C_EVENT1 As String = "#EVENT1#" 'TCPListen待ちイベント

    Dim G_TCPOpenFlag2 As Integer = 0 'TCPClientの接続
    ''' <summary>
    ''' The address starts as Nothing and the port as 0 until they are set.
    ''' </summary>
    Dim G_TCPIPAdr2 As String
    Dim G_TCPPort2 As Integer
    Dim Loc_objTcpClient2 As System.Net.Sockets.TcpClient = Nothing
    Dim Loc_objNetStream2 As System.Net.Sockets.NetworkStream = Nothing
    ''' <summary>
    ''' VB array bounds are inclusive, so (2048) gives indexes 0 to 2048, which is 2049 bytes.
    ''' </summary>
    Dim Loc_bytReceiveBuffer2(2048) As Byte

    ''' <summary>
    ''' Blocks whichever thread calls it; on the UI thread this freezes painting and every Windows
    ''' Forms timer on the form until it returns.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Field initializers in this class run before this body, so none of them may touch a control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally lets the base form release its handle even when disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
