''' <summary>
''' Lets the user pick a protocol, TCP/IP or a COM port, and the matching port or serial settings,
''' all held in shared global variables. On load, DoInitScreen fills the lists from those globals
''' and first resets any out-of-range index to 0. The set button runs DoGetScreen to check the
''' required fields and copy the choices back. Only when it returns 0 does
''' ModPLCSimulation.DoSetIniValue write them out and the form close.
''' </summary>
Public Class FrmSetBaseInf
    Private Sub DoInitScreen()

        Dim i As Integer

        '-------------------------------------------------------------------------------
        '　機能：画面初期処理
        '　引数：なし
        '　戻値：なし
        '-------------------------------------------------------------------------------

        'プロトコル取得
        cmbProtocolSelect.Items.Clear()
        ' G_Protocol is read from index 1, so combo position 0 holds G_Protocol(1). The saved
        ' selection is a combo position, not an array index.
        For i = 1 To G_ProtocolCnt
            cmbProtocolSelect.Items.Add(G_Protocol(i))
        Next
        If G_PROTOCOLSelect < 0 Or G_PROTOCOLSelect >= G_ProtocolCnt Then G_PROTOCOLSelect = 0
        cmbProtocolSelect.SelectedIndex = G_PROTOCOLSelect

        'TCP/COM取得
        cmbTCPCOMSelect.Items.Clear()
        cmbTCPCOMSelect.Items.Add("TCP/IP")
        cmbTCPCOMSelect.Items.Add("COM")
        If G_TCP < 0 Or G_TCP > 1 Then G_TCP = 0
        cmbTCPCOMSelect.SelectedIndex = G_TCP

        'ポートNo取得
        txtPortNo.Text = G_CLient1PortNo.ToString

        'RS232c情報取得
        '並べ替え
        ListBoxSort.Items.Clear()
        ' The port names pass through ListBoxSort and are read back by position, so cmbCOMPort
        ' gets them in whatever order that list box keeps.
        For i = 1 To JALDETROComPortNameCnt
            ListBoxSort.Items.Add(JALDETROComPortName(i))
        Next

        cmbCOMPort.Items.Clear()
        For i = 1 To JALDETROComPortNameCnt
            cmbCOMPort.Items.Add(ListBoxSort.Items(i - 1).ToString)
        Next
        cmbCOMPort.Text = G_ConnectRS232C_Port
        cmbBaudRate.Items.Clear()
        cmbBaudRate.Items.Add("115200")
        cmbBaudRate.Items.Add("38400")
        cmbBaudRate.Items.Add("19200")
        cmbBaudRate.Items.Add("9600")
        cmbBaudRate.Text = G_RS232CBaudRate.ToString

        'データ長
        cmbDataLen.Items.Clear()
        cmbDataLen.Items.Add("7ビット")
        cmbDataLen.Items.Add("8ビット")
        ' Any value other than 8, including 0, shows 7 bits. On save, Val reads the leading digit
        ' of the chosen text, so 7 is then stored.
        Select Case G_RS232CDataBits
            Case 8
                cmbDataLen.SelectedIndex = 1
            Case Else
                cmbDataLen.SelectedIndex = 0
        End Select

        'パリティ
        'None, Odd, Even
        cmbParity.Items.Clear()
        cmbParity.Items.Add("None")
        cmbParity.Items.Add("Odd")
        cmbParity.Items.Add("Even")
        ' The stored value is the list position, so 0, 1 and 2 stand for None, Odd and Even in the
        ' order added here. The stop bit list below works the same way.
        If G_RS232CParity < 0 Or G_RS232CParity > 2 Then G_RS232CParity = 0
        cmbParity.SelectedIndex = G_RS232CParity


        'ストップビット
        'None, One, Two, OnePointFive
        cmbStopBit.Items.Clear()
        cmbStopBit.Items.Add("None")
        cmbStopBit.Items.Add("One")
        cmbStopBit.Items.Add("Two")
        cmbStopBit.Items.Add("OnePointFive")
        If G_RS232CStopBits < 0 Or G_RS232CStopBits > 3 Then G_RS232CStopBits = 0
        cmbStopBit.SelectedIndex = G_RS232CStopBits


    End Sub
    Private Function DoGetScreen() As Integer

        '-------------------------------------------------------------------------------
        '　機能：登録パラメータセット　キャンセル
        '　引数：なし
        '　戻値：0：登録
        '－１：キャンセル
        '       
        '-------------------------------------------------------------------------------
        Dim intProtocol As Integer
        Dim iTCPCOMselect As Integer

        ' Starts at the failure value, so each Exit Function below returns -1 with focus on the
        ' first field that failed.
        DoGetScreen = -1

        '入力チェック（必須）
        'プロトコル取得
        intProtocol = cmbProtocolSelect.SelectedIndex

        'TCP/COM取得
        iTCPCOMselect = cmbTCPCOMSelect.SelectedIndex

        ' Position 0 is TCP/IP. Only the chosen connection's settings are checked and saved; the
        ' other kind keeps its old global values.
        If iTCPCOMselect = 0 Then
            'ポートNo取得
            ' Val takes the leading number only, e.g. "502x" gives 502; empty text, "abc" (0) and
            ' numbers past 65535 are refused like a missing port.
            If Val(txtPortNo.Text.Trim) < 1 Or Val(txtPortNo.Text.Trim) > 65535 Then
                txtPortNo.Focus()
                Exit Function
            End If
            G_CLient1PortNo = CInt(Val(txtPortNo.Text.Trim))
        Else
            'RS232c情報取得
            If cmbCOMPort.Text.Trim = "" Then
                cmbCOMPort.Focus()
                Exit Function
            End If
            If cmbBaudRate.Text.Trim = "" Then
                cmbBaudRate.Focus()
                Exit Function
            End If
            G_ConnectRS232C_Port = cmbCOMPort.Text.Trim
            G_RS232CBaudRate = CInt(Val(cmbBaudRate.Text.Trim))
            G_RS232CDataBits = CInt(Val(cmbDataLen.Text.Trim))
            G_RS232CParity = cmbParity.SelectedIndex
            G_RS232CStopBits = cmbStopBit.SelectedIndex
        End If

        ' The protocol and connection choice are stored only after every check has passed.
        G_PROTOCOLSelect = intProtocol
        G_TCP = iTCPCOMselect
        DoGetScreen = 0

    End Function

    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click

        '-------------------------------------------------------------------------------
        '　機能：登録押下
        '　引数：なし
        '　戻値：なし
        '-------------------------------------------------------------------------------
        If DoGetScreen() < 0 Then
            MsgBox("未入力項目があります。", , Me.Text)
        Else
            '入力パラメータセット　ファイル書込み
            ModPLCSimulation.DoSetIniValue()
            Me.Close()
        End If
        Exit Sub

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        '-------------------------------------------------------------------------------
        '　機能：キャンセル押下
        '　引数：なし
        '　戻値：なし
        '-------------------------------------------------------------------------------
        Me.Close()

    End Sub

    Private Sub FrmSetBaseInf_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub FrmSetBaseInf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = G_MyIcon
        KSPCenterForm(Me)
        ' Runs after centering, so the lists are refilled from the globals each time the form
        ' loads.
        DoInitScreen()
    End Sub
End Class
