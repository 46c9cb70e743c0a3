Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents tmrTCPListen As System.Windows.Forms.Timer
    Friend WithEvents txtEventTCPListen As System.Windows.Forms.TextBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtData032 As System.Windows.Forms.TextBox
    Friend WithEvents txtData031 As System.Windows.Forms.TextBox
    Friend WithEvents txtData030 As System.Windows.Forms.TextBox
    Friend WithEvents txtData029 As System.Windows.Forms.TextBox
    Friend WithEvents txtData028 As System.Windows.Forms.TextBox
    Friend WithEvents txtData027 As System.Windows.Forms.TextBox
    Friend WithEvents txtData026 As System.Windows.Forms.TextBox
    Friend WithEvents txtData025 As System.Windows.Forms.TextBox
    Friend WithEvents txtData024 As System.Windows.Forms.TextBox
    Friend WithEvents txtData023 As System.Windows.Forms.TextBox
    Friend WithEvents txtData022 As System.Windows.Forms.TextBox
    Friend WithEvents txtData021 As System.Windows.Forms.TextBox
    Friend WithEvents txtData020 As System.Windows.Forms.TextBox
    Friend WithEvents txtData019 As System.Windows.Forms.TextBox
    Friend WithEvents txtData018 As System.Windows.Forms.TextBox
    Friend WithEvents txtData017 As System.Windows.Forms.TextBox
    Friend WithEvents txtData016 As System.Windows.Forms.TextBox
    Friend WithEvents txtData015 As System.Windows.Forms.TextBox
    Friend WithEvents txtData014 As System.Windows.Forms.TextBox
    Friend WithEvents txtData013 As System.Windows.Forms.TextBox
    Friend WithEvents txtData012 As System.Windows.Forms.TextBox
    Friend WithEvents txtData011 As System.Windows.Forms.TextBox
    Friend WithEvents txtData010 As System.Windows.Forms.TextBox
    Friend WithEvents txtData009 As System.Windows.Forms.TextBox
    Friend WithEvents txtData008 As System.Windows.Forms.TextBox
    Friend WithEvents txtData007 As System.Windows.Forms.TextBox
    Friend WithEvents txtData006 As System.Windows.Forms.TextBox
    Friend WithEvents txtData005 As System.Windows.Forms.TextBox
    Friend WithEvents txtData004 As System.Windows.Forms.TextBox
    Friend WithEvents txtData003 As System.Windows.Forms.TextBox
    Friend WithEvents txtData002 As System.Windows.Forms.TextBox
    Friend WithEvents txtData001 As System.Windows.Forms.TextBox
    Friend WithEvents txtStartAdr As System.Windows.Forms.TextBox
    Friend WithEvents lbltitle3 _
        As System.Windows.Forms.Label
    Friend WithEvents lblTitle2 _
        As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtData116 As System.Windows.Forms.TextBox
    Friend WithEvents txtData115 As System.Windows.Forms.TextBox
    Friend WithEvents txtData114 As System.Windows.Forms.TextBox
    Friend WithEvents txtData113 As System.Windows.Forms.TextBox
    Friend WithEvents txtData112 As System.Windows.Forms.TextBox
    Friend WithEvents txtData111 As System.Windows.Forms.TextBox
    Friend WithEvents txtData110 As System.Windows.Forms.TextBox
    Friend WithEvents txtData109 As System.Windows.Forms.TextBox
    Friend WithEvents txtData108 As System.Windows.Forms.TextBox
    Friend WithEvents txtData107 As System.Windows.Forms.TextBox
    Friend WithEvents txtData106 As System.Windows.Forms.TextBox
    Friend WithEvents txtData105 As System.Windows.Forms.TextBox
    Friend WithEvents txtData104 As System.Windows.Forms.TextBox
    Friend WithEvents txtData103 As System.Windows.Forms.TextBox
    Friend WithEvents txtData102 As System.Windows.Forms.TextBox
    Friend WithEvents txtData101 As System.Windows.Forms.TextBox
    Friend WithEvents txtStartAdr2 As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle5 As System.Windows.Forms.Label
    Friend WithEvents lbltitle4 As System.Windows.Forms.Label
    Friend WithEvents txtEventTCPClient As System.Windows.Forms.TextBox
    Friend WithEvents tmrTCPClient As System.Windows.Forms.Timer
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
    Friend WithEvents txtEventAuto As System.Windows.Forms.TextBox
    Friend WithEvents lblLastUpdate As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ﾌｧｲﾙToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 自動データの取込ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了XToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 自動ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ﾌｧｲﾙToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.自動データの取込ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了XToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.自動ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.データ自動モードToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.基本設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示レジスタ設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.キーエンスコマンド送信ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ふじみ野画面表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblTitle2 = New System.Windows.Forms.Label()
        Me.lbltitle3 = New System.Windows.Forms.Label()
        Me.lbltitle4 = New System.Windows.Forms.Label()
        Me.lblTitle5 = New System.Windows.Forms.Label()
        Me.lbltitle7 = New System.Windows.Forms.Label()
        Me.lbltitle6 = New System.Windows.Forms.Label()
        Me.lblTimeNow = New System.Windows.Forms.Label()
        Me.lblLastUpdate = New System.Windows.Forms.Label()
        Me.txtReadRegister = New System.Windows.Forms.TextBox()
        Me.txtStartAdr = New System.Windows.Forms.TextBox()
        Me.txtWriteRegister = New System.Windows.Forms.TextBox()
        Me.txtStartAdr2 = New System.Windows.Forms.TextBox()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.txtPortNo2 = New System.Windows.Forms.TextBox()
        Me.txtRcv = New System.Windows.Forms.TextBox()
        Me.txtEventTCPListen = New System.Windows.Forms.TextBox()
        Me.txtEventTCPClient = New System.Windows.Forms.TextBox()
        Me.txtEventAuto = New System.Windows.Forms.TextBox()
        Me.txtEventRS = New System.Windows.Forms.TextBox()
        Me.txtData001 = New System.Windows.Forms.TextBox()
        Me.txtData002 = New System.Windows.Forms.TextBox()
        Me.txtData003 = New System.Windows.Forms.TextBox()
        Me.txtData004 = New System.Windows.Forms.TextBox()
        Me.txtData005 = New System.Windows.Forms.TextBox()
        Me.txtData006 = New System.Windows.Forms.TextBox()
        Me.txtData007 = New System.Windows.Forms.TextBox()
        Me.txtData008 = New System.Windows.Forms.TextBox()
        Me.txtData009 = New System.Windows.Forms.TextBox()
        Me.txtData010 = New System.Windows.Forms.TextBox()
        Me.txtData011 = New System.Windows.Forms.TextBox()
        Me.txtData012 = New System.Windows.Forms.TextBox()
        Me.txtData013 = New System.Windows.Forms.TextBox()
        Me.txtData014 = New System.Windows.Forms.TextBox()
        Me.txtData015 = New System.Windows.Forms.TextBox()
        Me.txtData016 = New System.Windows.Forms.TextBox()
        Me.txtData017 = New System.Windows.Forms.TextBox()
        Me.txtData018 = New System.Windows.Forms.TextBox()
        Me.txtData019 = New System.Windows.Forms.TextBox()
        Me.txtData020 = New System.Windows.Forms.TextBox()
        Me.txtData021 = New System.Windows.Forms.TextBox()
        Me.txtData022 = New System.Windows.Forms.TextBox()
        Me.txtData023 = New System.Windows.Forms.TextBox()
        Me.txtData024 = New System.Windows.Forms.TextBox()
        Me.txtData025 = New System.Windows.Forms.TextBox()
        Me.txtData026 = New System.Windows.Forms.TextBox()
        Me.txtData027 = New System.Windows.Forms.TextBox()
        Me.txtData028 = New System.Windows.Forms.TextBox()
        Me.txtData029 = New System.Windows.Forms.TextBox()
        Me.txtData030 = New System.Windows.Forms.TextBox()
        Me.txtData031 = New System.Windows.Forms.TextBox()
        Me.txtData032 = New System.Windows.Forms.TextBox()
        Me.txtData101 = New System.Windows.Forms.TextBox()
        Me.txtData102 = New System.Windows.Forms.TextBox()
        Me.txtData103 = New System.Windows.Forms.TextBox()
        Me.txtData104 = New System.Windows.Forms.TextBox()
        Me.txtData105 = New System.Windows.Forms.TextBox()
        Me.txtData106 = New System.Windows.Forms.TextBox()
        Me.txtData107 = New System.Windows.Forms.TextBox()
        Me.txtData108 = New System.Windows.Forms.TextBox()
        Me.txtData109 = New System.Windows.Forms.TextBox()
        Me.txtData110 = New System.Windows.Forms.TextBox()
        Me.txtData111 = New System.Windows.Forms.TextBox()
        Me.txtData112 = New System.Windows.Forms.TextBox()
        Me.txtData113 = New System.Windows.Forms.TextBox()
        Me.txtData114 = New System.Windows.Forms.TextBox()
        Me.txtData115 = New System.Windows.Forms.TextBox()
        Me.txtData116 = New System.Windows.Forms.TextBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnOneShot = New System.Windows.Forms.Button()
        Me.cmbSendData = New System.Windows.Forms.ComboBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.tmrTCPListen = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTCPClient = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.tmrOneTime = New System.Windows.Forms.Timer(Me.components)
        Me.tmrREMOTE = New System.Windows.Forms.Timer(Me.components)
        Me.tmrNow = New System.Windows.Forms.Timer(Me.components)
        Me.tmrRSDISP = New System.Windows.Forms.Timer(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ﾌｧｲﾙToolStripMenuItem, Me.自動ToolStripMenuItem, Me.設定ToolStripMenuItem, Me.表示ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(515, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'ﾌｧｲﾙToolStripMenuItem
        '
        Me.ﾌｧｲﾙToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.自動データの取込ToolStripMenuItem, Me.終了XToolStripMenuItem})
        Me.ﾌｧｲﾙToolStripMenuItem.Name = "ﾌｧｲﾙToolStripMenuItem"
        Me.ﾌｧｲﾙToolStripMenuItem.Text = "ﾌｧｲﾙ(&F)"
        '
        '自動データの取込ToolStripMenuItem
        '
        Me.自動データの取込ToolStripMenuItem.Name = "自動データの取込ToolStripMenuItem"
        Me.自動データの取込ToolStripMenuItem.Text = "自動データの取込"
        '
        '終了XToolStripMenuItem
        '
        Me.終了XToolStripMenuItem.Name = "終了XToolStripMenuItem"
        Me.終了XToolStripMenuItem.Text = "終了(&X)"
        '
        '自動ToolStripMenuItem
        '
        Me.自動ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.データ自動モードToolStripMenuItem})
        Me.自動ToolStripMenuItem.Name = "自動ToolStripMenuItem"
        Me.自動ToolStripMenuItem.Text = "自動"
        '
        'データ自動モードToolStripMenuItem
        '
        Me.データ自動モードToolStripMenuItem.Name = "データ自動モードToolStripMenuItem"
        Me.データ自動モードToolStripMenuItem.Text = "データ自動モード"
        '
        '設定ToolStripMenuItem
        '
        Me.設定ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.基本設定ToolStripMenuItem, Me.表示レジスタ設定ToolStripMenuItem})
        Me.設定ToolStripMenuItem.Name = "設定ToolStripMenuItem"
        Me.設定ToolStripMenuItem.Text = "設定"
        '
        '基本設定ToolStripMenuItem
        '
        Me.基本設定ToolStripMenuItem.Name = "基本設定ToolStripMenuItem"
        Me.基本設定ToolStripMenuItem.Text = "基本設定"
        '
        '表示レジスタ設定ToolStripMenuItem
        '
        Me.表示レジスタ設定ToolStripMenuItem.Name = "表示レジスタ設定ToolStripMenuItem"
        Me.表示レジスタ設定ToolStripMenuItem.Text = "表示レジスタ設定"
        '
        '表示ToolStripMenuItem
        '
        Me.表示ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.キーエンスコマンド送信ToolStripMenuItem, Me.ふじみ野画面表示ToolStripMenuItem})
        Me.表示ToolStripMenuItem.Name = "表示ToolStripMenuItem"
        Me.表示ToolStripMenuItem.Text = "表示"
        '
        'キーエンスコマンド送信ToolStripMenuItem
        '
        Me.キーエンスコマンド送信ToolStripMenuItem.Name = "キーエンスコマンド送信ToolStripMenuItem"
        Me.キーエンスコマンド送信ToolStripMenuItem.Text = "キーエンスコマンド送信"
        '
        'ふじみ野画面表示ToolStripMenuItem
        '
        Me.ふじみ野画面表示ToolStripMenuItem.Name = "ふじみ野画面表示ToolStripMenuItem"
        Me.ふじみ野画面表示ToolStripMenuItem.Text = "ふじみ野画面表示"
        Me.ふじみ野画面表示ToolStripMenuItem.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtReadRegister)
        Me.Panel1.Controls.Add(Me.txtStartAdr)
        Me.Panel1.Controls.Add(Me.lblTitle2)
        Me.Panel1.Controls.Add(Me.lbltitle3)
        Me.Panel1.Controls.Add(Me.txtData001)
        Me.Panel1.Controls.Add(Me.txtData002)
        Me.Panel1.Controls.Add(Me.txtData003)
        Me.Panel1.Controls.Add(Me.txtData004)
        Me.Panel1.Controls.Add(Me.txtData005)
        Me.Panel1.Controls.Add(Me.txtData006)
        Me.Panel1.Controls.Add(Me.txtData007)
        Me.Panel1.Controls.Add(Me.txtData008)
        Me.Panel1.Controls.Add(Me.txtData009)
        Me.Panel1.Controls.Add(Me.txtData010)
        Me.Panel1.Controls.Add(Me.txtData011)
        Me.Panel1.Controls.Add(Me.txtData012)
        Me.Panel1.Controls.Add(Me.txtData013)
        Me.Panel1.Controls.Add(Me.txtData014)
        Me.Panel1.Controls.Add(Me.txtData015)
        Me.Panel1.Controls.Add(Me.txtData016)
        Me.Panel1.Controls.Add(Me.txtData017)
        Me.Panel1.Controls.Add(Me.txtData018)
        Me.Panel1.Controls.Add(Me.txtData019)
        Me.Panel1.Controls.Add(Me.txtData020)
        Me.Panel1.Controls.Add(Me.txtData021)
        Me.Panel1.Controls.Add(Me.txtData022)
        Me.Panel1.Controls.Add(Me.txtData023)
        Me.Panel1.Controls.Add(Me.txtData024)
        Me.Panel1.Controls.Add(Me.txtData025)
        Me.Panel1.Controls.Add(Me.txtData026)
        Me.Panel1.Controls.Add(Me.txtData027)
        Me.Panel1.Controls.Add(Me.txtData028)
        Me.Panel1.Controls.Add(Me.txtData029)
        Me.Panel1.Controls.Add(Me.txtData030)
        Me.Panel1.Controls.Add(Me.txtData031)
        Me.Panel1.Controls.Add(Me.txtData032)
        Me.Panel1.Location = New System.Drawing.Point(6, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(503, 160)
        Me.Panel1.TabIndex = 1
        '
        'lblTitle2
        '
        Me.lblTitle2.Location = New System.Drawing.Point(6, 9)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.Size = New System.Drawing.Size(80, 12)
        Me.lblTitle2.TabIndex = 1
        Me.lblTitle2.Text = "読込レジスタ"
        Me.lblTitle2.AutoSize = True
        Me.lblTitle2.ForeColor = System.Drawing.Color.White
        '
        'txtReadRegister
        '
        Me.txtReadRegister.Location = New System.Drawing.Point(90, 6)
        Me.txtReadRegister.Name = "txtReadRegister"
        Me.txtReadRegister.Size = New System.Drawing.Size(50, 19)
        Me.txtReadRegister.TabIndex = 2
        '
        'lbltitle3
        '
        Me.lbltitle3.Location = New System.Drawing.Point(150, 9)
        Me.lbltitle3.Name = "lbltitle3"
        Me.lbltitle3.Size = New System.Drawing.Size(40, 12)
        Me.lbltitle3.TabIndex = 3
        Me.lbltitle3.Text = "先頭"
        Me.lbltitle3.AutoSize = True
        Me.lbltitle3.ForeColor = System.Drawing.Color.White
        '
        'txtStartAdr
        '
        Me.txtStartAdr.Location = New System.Drawing.Point(190, 6)
        Me.txtStartAdr.Name = "txtStartAdr"
        Me.txtStartAdr.Size = New System.Drawing.Size(70, 19)
        Me.txtStartAdr.TabIndex = 4
        '
        'txtData001
        '
        Me.txtData001.Location = New System.Drawing.Point(6, 36)
        Me.txtData001.Name = "txtData001"
        Me.txtData001.Size = New System.Drawing.Size(56, 19)
        Me.txtData001.TabIndex = 5
        Me.txtData001.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData002
        '
        Me.txtData002.Location = New System.Drawing.Point(68, 36)
        Me.txtData002.Name = "txtData002"
        Me.txtData002.Size = New System.Drawing.Size(56, 19)
        Me.txtData002.TabIndex = 6
        Me.txtData002.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData003
        '
        Me.txtData003.Location = New System.Drawing.Point(130, 36)
        Me.txtData003.Name = "txtData003"
        Me.txtData003.Size = New System.Drawing.Size(56, 19)
        Me.txtData003.TabIndex = 7
        Me.txtData003.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData004
        '
        Me.txtData004.Location = New System.Drawing.Point(192, 36)
        Me.txtData004.Name = "txtData004"
        Me.txtData004.Size = New System.Drawing.Size(56, 19)
        Me.txtData004.TabIndex = 8
        Me.txtData004.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData005
        '
        Me.txtData005.Location = New System.Drawing.Point(254, 36)
        Me.txtData005.Name = "txtData005"
        Me.txtData005.Size = New System.Drawing.Size(56, 19)
        Me.txtData005.TabIndex = 9
        Me.txtData005.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData006
        '
        Me.txtData006.Location = New System.Drawing.Point(316, 36)
        Me.txtData006.Name = "txtData006"
        Me.txtData006.Size = New System.Drawing.Size(56, 19)
        Me.txtData006.TabIndex = 10
        Me.txtData006.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData007
        '
        Me.txtData007.Location = New System.Drawing.Point(378, 36)
        Me.txtData007.Name = "txtData007"
        Me.txtData007.Size = New System.Drawing.Size(56, 19)
        Me.txtData007.TabIndex = 11
        Me.txtData007.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData008
        '
        Me.txtData008.Location = New System.Drawing.Point(440, 36)
        Me.txtData008.Name = "txtData008"
        Me.txtData008.Size = New System.Drawing.Size(56, 19)
        Me.txtData008.TabIndex = 12
        Me.txtData008.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData009
        '
        Me.txtData009.Location = New System.Drawing.Point(6, 66)
        Me.txtData009.Name = "txtData009"
        Me.txtData009.Size = New System.Drawing.Size(56, 19)
        Me.txtData009.TabIndex = 13
        Me.txtData009.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData010
        '
        Me.txtData010.Location = New System.Drawing.Point(68, 66)
        Me.txtData010.Name = "txtData010"
        Me.txtData010.Size = New System.Drawing.Size(56, 19)
        Me.txtData010.TabIndex = 14
        Me.txtData010.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData011
        '
        Me.txtData011.Location = New System.Drawing.Point(130, 66)
        Me.txtData011.Name = "txtData011"
        Me.txtData011.Size = New System.Drawing.Size(56, 19)
        Me.txtData011.TabIndex = 15
        Me.txtData011.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData012
        '
        Me.txtData012.Location = New System.Drawing.Point(192, 66)
        Me.txtData012.Name = "txtData012"
        Me.txtData012.Size = New System.Drawing.Size(56, 19)
        Me.txtData012.TabIndex = 16
        Me.txtData012.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData013
        '
        Me.txtData013.Location = New System.Drawing.Point(254, 66)
        Me.txtData013.Name = "txtData013"
        Me.txtData013.Size = New System.Drawing.Size(56, 19)
        Me.txtData013.TabIndex = 17
        Me.txtData013.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData014
        '
        Me.txtData014.Location = New System.Drawing.Point(316, 66)
        Me.txtData014.Name = "txtData014"
        Me.txtData014.Size = New System.Drawing.Size(56, 19)
        Me.txtData014.TabIndex = 18
        Me.txtData014.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData015
        '
        Me.txtData015.Location = New System.Drawing.Point(378, 66)
        Me.txtData015.Name = "txtData015"
        Me.txtData015.Size = New System.Drawing.Size(56, 19)
        Me.txtData015.TabIndex = 19
        Me.txtData015.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData016
        '
        Me.txtData016.Location = New System.Drawing.Point(440, 66)
        Me.txtData016.Name = "txtData016"
        Me.txtData016.Size = New System.Drawing.Size(56, 19)
        Me.txtData016.TabIndex = 20
        Me.txtData016.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData017
        '
        Me.txtData017.Location = New System.Drawing.Point(6, 96)
        Me.txtData017.Name = "txtData017"
        Me.txtData017.Size = New System.Drawing.Size(56, 19)
        Me.txtData017.TabIndex = 21
        Me.txtData017.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData018
        '
        Me.txtData018.Location = New System.Drawing.Point(68, 96)
        Me.txtData018.Name = "txtData018"
        Me.txtData018.Size = New System.Drawing.Size(56, 19)
        Me.txtData018.TabIndex = 22
        Me.txtData018.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData019
        '
        Me.txtData019.Location = New System.Drawing.Point(130, 96)
        Me.txtData019.Name = "txtData019"
        Me.txtData019.Size = New System.Drawing.Size(56, 19)
        Me.txtData019.TabIndex = 23
        Me.txtData019.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData020
        '
        Me.txtData020.Location = New System.Drawing.Point(192, 96)
        Me.txtData020.Name = "txtData020"
        Me.txtData020.Size = New System.Drawing.Size(56, 19)
        Me.txtData020.TabIndex = 24
        Me.txtData020.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData021
        '
        Me.txtData021.Location = New System.Drawing.Point(254, 96)
        Me.txtData021.Name = "txtData021"
        Me.txtData021.Size = New System.Drawing.Size(56, 19)
        Me.txtData021.TabIndex = 25
        Me.txtData021.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData022
        '
        Me.txtData022.Location = New System.Drawing.Point(316, 96)
        Me.txtData022.Name = "txtData022"
        Me.txtData022.Size = New System.Drawing.Size(56, 19)
        Me.txtData022.TabIndex = 26
        Me.txtData022.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData023
        '
        Me.txtData023.Location = New System.Drawing.Point(378, 96)
        Me.txtData023.Name = "txtData023"
        Me.txtData023.Size = New System.Drawing.Size(56, 19)
        Me.txtData023.TabIndex = 27
        Me.txtData023.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData024
        '
        Me.txtData024.Location = New System.Drawing.Point(440, 96)
        Me.txtData024.Name = "txtData024"
        Me.txtData024.Size = New System.Drawing.Size(56, 19)
        Me.txtData024.TabIndex = 28
        Me.txtData024.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData025
        '
        Me.txtData025.Location = New System.Drawing.Point(6, 126)
        Me.txtData025.Name = "txtData025"
        Me.txtData025.Size = New System.Drawing.Size(56, 19)
        Me.txtData025.TabIndex = 29
        Me.txtData025.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData026
        '
        Me.txtData026.Location = New System.Drawing.Point(68, 126)
        Me.txtData026.Name = "txtData026"
        Me.txtData026.Size = New System.Drawing.Size(56, 19)
        Me.txtData026.TabIndex = 30
        Me.txtData026.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData027
        '
        Me.txtData027.Location = New System.Drawing.Point(130, 126)
        Me.txtData027.Name = "txtData027"
        Me.txtData027.Size = New System.Drawing.Size(56, 19)
        Me.txtData027.TabIndex = 31
        Me.txtData027.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData028
        '
        Me.txtData028.Location = New System.Drawing.Point(192, 126)
        Me.txtData028.Name = "txtData028"
        Me.txtData028.Size = New System.Drawing.Size(56, 19)
        Me.txtData028.TabIndex = 32
        Me.txtData028.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData029
        '
        Me.txtData029.Location = New System.Drawing.Point(254, 126)
        Me.txtData029.Name = "txtData029"
        Me.txtData029.Size = New System.Drawing.Size(56, 19)
        Me.txtData029.TabIndex = 33
        Me.txtData029.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData030
        '
        Me.txtData030.Location = New System.Drawing.Point(316, 126)
        Me.txtData030.Name = "txtData030"
        Me.txtData030.Size = New System.Drawing.Size(56, 19)
        Me.txtData030.TabIndex = 34
        Me.txtData030.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData031
        '
        Me.txtData031.Location = New System.Drawing.Point(378, 126)
        Me.txtData031.Name = "txtData031"
        Me.txtData031.Size = New System.Drawing.Size(56, 19)
        Me.txtData031.TabIndex = 35
        Me.txtData031.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData032
        '
        Me.txtData032.Location = New System.Drawing.Point(440, 126)
        Me.txtData032.Name = "txtData032"
        Me.txtData032.Size = New System.Drawing.Size(56, 19)
        Me.txtData032.TabIndex = 36
        Me.txtData032.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtWriteRegister)
        Me.Panel2.Controls.Add(Me.txtStartAdr2)
        Me.Panel2.Controls.Add(Me.lbltitle4)
        Me.Panel2.Controls.Add(Me.lblTitle5)
        Me.Panel2.Controls.Add(Me.txtData101)
        Me.Panel2.Controls.Add(Me.txtData102)
        Me.Panel2.Controls.Add(Me.txtData103)
        Me.Panel2.Controls.Add(Me.txtData104)
        Me.Panel2.Controls.Add(Me.txtData105)
        Me.Panel2.Controls.Add(Me.txtData106)
        Me.Panel2.Controls.Add(Me.txtData107)
        Me.Panel2.Controls.Add(Me.txtData108)
        Me.Panel2.Controls.Add(Me.txtData109)
        Me.Panel2.Controls.Add(Me.txtData110)
        Me.Panel2.Controls.Add(Me.txtData111)
        Me.Panel2.Controls.Add(Me.txtData112)
        Me.Panel2.Controls.Add(Me.txtData113)
        Me.Panel2.Controls.Add(Me.txtData114)
        Me.Panel2.Controls.Add(Me.txtData115)
        Me.Panel2.Controls.Add(Me.txtData116)
        Me.Panel2.Location = New System.Drawing.Point(6, 196)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(503, 96)
        Me.Panel2.TabIndex = 37
        '
        'lbltitle4
        '
        Me.lbltitle4.Location = New System.Drawing.Point(6, 9)
        Me.lbltitle4.Name = "lbltitle4"
        Me.lbltitle4.Size = New System.Drawing.Size(80, 12)
        Me.lbltitle4.TabIndex = 38
        Me.lbltitle4.Text = "書込レジスタ"
        Me.lbltitle4.AutoSize = True
        Me.lbltitle4.ForeColor = System.Drawing.Color.White
        '
        'txtWriteRegister
        '
        Me.txtWriteRegister.Location = New System.Drawing.Point(90, 6)
        Me.txtWriteRegister.Name = "txtWriteRegister"
        Me.txtWriteRegister.Size = New System.Drawing.Size(50, 19)
        Me.txtWriteRegister.TabIndex = 39
        '
        'lblTitle5
        '
        Me.lblTitle5.Location = New System.Drawing.Point(150, 9)
        Me.lblTitle5.Name = "lblTitle5"
        Me.lblTitle5.Size = New System.Drawing.Size(40, 12)
        Me.lblTitle5.TabIndex = 40
        Me.lblTitle5.Text = "先頭"
        Me.lblTitle5.AutoSize = True
        Me.lblTitle5.ForeColor = System.Drawing.Color.White
        '
        'txtStartAdr2
        '
        Me.txtStartAdr2.Location = New System.Drawing.Point(190, 6)
        Me.txtStartAdr2.Name = "txtStartAdr2"
        Me.txtStartAdr2.Size = New System.Drawing.Size(70, 19)
        Me.txtStartAdr2.TabIndex = 41
        '
        'txtData101
        '
        Me.txtData101.Location = New System.Drawing.Point(6, 36)
        Me.txtData101.Name = "txtData101"
        Me.txtData101.Size = New System.Drawing.Size(56, 19)
        Me.txtData101.TabIndex = 42
        Me.txtData101.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData102
        '
        Me.txtData102.Location = New System.Drawing.Point(68, 36)
        Me.txtData102.Name = "txtData102"
        Me.txtData102.Size = New System.Drawing.Size(56, 19)
        Me.txtData102.TabIndex = 43
        Me.txtData102.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData103
        '
        Me.txtData103.Location = New System.Drawing.Point(130, 36)
        Me.txtData103.Name = "txtData103"
        Me.txtData103.Size = New System.Drawing.Size(56, 19)
        Me.txtData103.TabIndex = 44
        Me.txtData103.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData104
        '
        Me.txtData104.Location = New System.Drawing.Point(192, 36)
        Me.txtData104.Name = "txtData104"
        Me.txtData104.Size = New System.Drawing.Size(56, 19)
        Me.txtData104.TabIndex = 45
        Me.txtData104.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData105
        '
        Me.txtData105.Location = New System.Drawing.Point(254, 36)
        Me.txtData105.Name = "txtData105"
        Me.txtData105.Size = New System.Drawing.Size(56, 19)
        Me.txtData105.TabIndex = 46
        Me.txtData105.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData106
        '
        Me.txtData106.Location = New System.Drawing.Point(316, 36)
        Me.txtData106.Name = "txtData106"
        Me.txtData106.Size = New System.Drawing.Size(56, 19)
        Me.txtData106.TabIndex = 47
        Me.txtData106.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData107
        '
        Me.txtData107.Location = New System.Drawing.Point(378, 36)
        Me.txtData107.Name = "txtData107"
        Me.txtData107.Size = New System.Drawing.Size(56, 19)
        Me.txtData107.TabIndex = 48
        Me.txtData107.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData108
        '
        Me.txtData108.Location = New System.Drawing.Point(440, 36)
        Me.txtData108.Name = "txtData108"
        Me.txtData108.Size = New System.Drawing.Size(56, 19)
        Me.txtData108.TabIndex = 49
        Me.txtData108.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData109
        '
        Me.txtData109.Location = New System.Drawing.Point(6, 66)
        Me.txtData109.Name = "txtData109"
        Me.txtData109.Size = New System.Drawing.Size(56, 19)
        Me.txtData109.TabIndex = 50
        Me.txtData109.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData110
        '
        Me.txtData110.Location = New System.Drawing.Point(68, 66)
        Me.txtData110.Name = "txtData110"
        Me.txtData110.Size = New System.Drawing.Size(56, 19)
        Me.txtData110.TabIndex = 51
        Me.txtData110.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData111
        '
        Me.txtData111.Location = New System.Drawing.Point(130, 66)
        Me.txtData111.Name = "txtData111"
        Me.txtData111.Size = New System.Drawing.Size(56, 19)
        Me.txtData111.TabIndex = 52
        Me.txtData111.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData112
        '
        Me.txtData112.Location = New System.Drawing.Point(192, 66)
        Me.txtData112.Name = "txtData112"
        Me.txtData112.Size = New System.Drawing.Size(56, 19)
        Me.txtData112.TabIndex = 53
        Me.txtData112.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData113
        '
        Me.txtData113.Location = New System.Drawing.Point(254, 66)
        Me.txtData113.Name = "txtData113"
        Me.txtData113.Size = New System.Drawing.Size(56, 19)
        Me.txtData113.TabIndex = 54
        Me.txtData113.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData114
        '
        Me.txtData114.Location = New System.Drawing.Point(316, 66)
        Me.txtData114.Name = "txtData114"
        Me.txtData114.Size = New System.Drawing.Size(56, 19)
        Me.txtData114.TabIndex = 55
        Me.txtData114.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData115
        '
        Me.txtData115.Location = New System.Drawing.Point(378, 66)
        Me.txtData115.Name = "txtData115"
        Me.txtData115.Size = New System.Drawing.Size(56, 19)
        Me.txtData115.TabIndex = 56
        Me.txtData115.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtData116
        '
        Me.txtData116.Location = New System.Drawing.Point(440, 66)
        Me.txtData116.Name = "txtData116"
        Me.txtData116.Size = New System.Drawing.Size(56, 19)
        Me.txtData116.TabIndex = 57
        Me.txtData116.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txtIPAddress)
        Me.Panel3.Controls.Add(Me.txtPortNo2)
        Me.Panel3.Controls.Add(Me.lbltitle7)
        Me.Panel3.Controls.Add(Me.lbltitle6)
        Me.Panel3.Location = New System.Drawing.Point(6, 298)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(503, 32)
        Me.Panel3.TabIndex = 58
        '
        'lbltitle7
        '
        Me.lbltitle7.Location = New System.Drawing.Point(6, 9)
        Me.lbltitle7.Name = "lbltitle7"
        Me.lbltitle7.Size = New System.Drawing.Size(70, 12)
        Me.lbltitle7.TabIndex = 59
        Me.lbltitle7.Text = "IPアドレス"
        Me.lbltitle7.AutoSize = True
        Me.lbltitle7.ForeColor = System.Drawing.Color.White
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(80, 6)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(140, 19)
        Me.txtIPAddress.TabIndex = 60
        '
        'lbltitle6
        '
        Me.lbltitle6.Location = New System.Drawing.Point(240, 9)
        Me.lbltitle6.Name = "lbltitle6"
        Me.lbltitle6.Size = New System.Drawing.Size(45, 12)
        Me.lbltitle6.TabIndex = 61
        Me.lbltitle6.Text = "ポート"
        Me.lbltitle6.AutoSize = True
        Me.lbltitle6.ForeColor = System.Drawing.Color.White
        '
        'txtPortNo2
        '
        Me.txtPortNo2.Location = New System.Drawing.Point(290, 6)
        Me.txtPortNo2.Name = "txtPortNo2"
        Me.txtPortNo2.Size = New System.Drawing.Size(70, 19)
        Me.txtPortNo2.TabIndex = 62
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(6, 336)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(80, 26)
        Me.btnStart.TabIndex = 63
        Me.btnStart.Text = "開始"
        Me.btnStart.BackColor = System.Drawing.SystemColors.Control
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(92, 336)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(80, 26)
        Me.btnEnd.TabIndex = 64
        Me.btnEnd.Text = "終了"
        Me.btnEnd.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'lblTimeNow
        '
        Me.lblTimeNow.Location = New System.Drawing.Point(360, 342)
        Me.lblTimeNow.Name = "lblTimeNow"
        Me.lblTimeNow.Size = New System.Drawing.Size(60, 12)
        Me.lblTimeNow.TabIndex = 65
        Me.lblTimeNow.Text = ""
        Me.lblTimeNow.AutoSize = True
        Me.lblTimeNow.ForeColor = System.Drawing.Color.White
        '
        'lblLastUpdate
        '
        Me.lblLastUpdate.Location = New System.Drawing.Point(430, 342)
        Me.lblLastUpdate.Name = "lblLastUpdate"
        Me.lblLastUpdate.Size = New System.Drawing.Size(60, 12)
        Me.lblLastUpdate.TabIndex = 66
        Me.lblLastUpdate.Text = ""
        Me.lblLastUpdate.AutoSize = True
        Me.lblLastUpdate.ForeColor = System.Drawing.Color.Yellow
        '
        'cmbSendData
        '
        Me.cmbSendData.Location = New System.Drawing.Point(6, 368)
        Me.cmbSendData.Name = "cmbSendData"
        Me.cmbSendData.Size = New System.Drawing.Size(420, 20)
        Me.cmbSendData.TabIndex = 67
        Me.cmbSendData.FormattingEnabled = True
        '
        'btnOneShot
        '
        Me.btnOneShot.Location = New System.Drawing.Point(432, 366)
        Me.btnOneShot.Name = "btnOneShot"
        Me.btnOneShot.Size = New System.Drawing.Size(77, 24)
        Me.btnOneShot.TabIndex = 68
        Me.btnOneShot.Text = "送信"
        Me.btnOneShot.BackColor = System.Drawing.SystemColors.Control
        Me.btnOneShot.UseVisualStyleBackColor = False
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(6, 396)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(503, 88)
        Me.ListBox1.TabIndex = 69
        Me.ListBox1.ForeColor = System.Drawing.Color.White
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 12
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(6, 488)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(503, 88)
        Me.ListBox2.TabIndex = 70
        Me.ListBox2.ForeColor = System.Drawing.Color.Lime
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.HorizontalScrollbar = True
        Me.ListBox2.ItemHeight = 12
        '
        'txtRcv
        '
        Me.txtRcv.Location = New System.Drawing.Point(6, 580)
        Me.txtRcv.Name = "txtRcv"
        Me.txtRcv.Size = New System.Drawing.Size(503, 19)
        Me.txtRcv.TabIndex = 71
        Me.txtRcv.ReadOnly = True
        '
        'txtEventTCPListen
        '
        Me.txtEventTCPListen.Location = New System.Drawing.Point(6, 606)
        Me.txtEventTCPListen.Name = "txtEventTCPListen"
        Me.txtEventTCPListen.Size = New System.Drawing.Size(50, 19)
        Me.txtEventTCPListen.TabIndex = 72
        Me.txtEventTCPListen.Visible = False
        '
        'txtEventTCPClient
        '
        Me.txtEventTCPClient.Location = New System.Drawing.Point(66, 606)
        Me.txtEventTCPClient.Name = "txtEventTCPClient"
        Me.txtEventTCPClient.Size = New System.Drawing.Size(50, 19)
        Me.txtEventTCPClient.TabIndex = 73
        Me.txtEventTCPClient.Visible = False
        '
        'txtEventAuto
        '
        Me.txtEventAuto.Location = New System.Drawing.Point(126, 606)
        Me.txtEventAuto.Name = "txtEventAuto"
        Me.txtEventAuto.Size = New System.Drawing.Size(50, 19)
        Me.txtEventAuto.TabIndex = 74
        Me.txtEventAuto.Visible = False
        '
        'txtEventRS
        '
        Me.txtEventRS.Location = New System.Drawing.Point(186, 606)
        Me.txtEventRS.Name = "txtEventRS"
        Me.txtEventRS.Size = New System.Drawing.Size(50, 19)
        Me.txtEventRS.TabIndex = 75
        Me.txtEventRS.Visible = False
        '
        'tmrRSDISP
        '
        Me.tmrRSDISP.Enabled = True
        Me.tmrRSDISP.Interval = 100
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 606)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.lblTimeNow)
        Me.Controls.Add(Me.lblLastUpdate)
        Me.Controls.Add(Me.cmbSendData)
        Me.Controls.Add(Me.btnOneShot)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.txtRcv)
        Me.Controls.Add(Me.txtEventTCPListen)
        Me.Controls.Add(Me.txtEventTCPClient)
        Me.Controls.Add(Me.txtEventAuto)
        Me.Controls.Add(Me.txtEventRS)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.Text = "PLCシミュレータ"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
