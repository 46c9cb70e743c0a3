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


End Class
