<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetBaseInf
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetBaseInf))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmbTCPCOMSelect = New System.Windows.Forms.ComboBox
        Me.cmbProtocolSelect = New System.Windows.Forms.ComboBox
        Me.lblTitle02 = New System.Windows.Forms.Label
        Me.lblTitle01 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ListBoxSort = New System.Windows.Forms.ListBox
        Me.cmbStopBit = New System.Windows.Forms.ComboBox
        Me.cmbParity = New System.Windows.Forms.ComboBox
        Me.cmbDataLen = New System.Windows.Forms.ComboBox
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox
        Me.cmbCOMPort = New System.Windows.Forms.ComboBox
        Me.lblTitle08 = New System.Windows.Forms.Label
        Me.lblTItle07 = New System.Windows.Forms.Label
        Me.lblTitle06 = New System.Windows.Forms.Label
        Me.lblTitle05 = New System.Windows.Forms.Label
        Me.lblTitle04 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPortNo = New System.Windows.Forms.TextBox
        Me.lblTitle03 = New System.Windows.Forms.Label
        Me.btnSet = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.Controls.Add(Me.cmbTCPCOMSelect)
        Me.Panel1.Controls.Add(Me.cmbProtocolSelect)
        Me.Panel1.Controls.Add(Me.lblTitle02)
        Me.Panel1.Controls.Add(Me.lblTitle01)
        Me.Panel1.Location = New System.Drawing.Point(3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(420, 81)
        Me.Panel1.TabIndex = 0
        '
        'cmbTCPCOMSelect
        '
        Me.cmbTCPCOMSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTCPCOMSelect.FormattingEnabled = True
        Me.cmbTCPCOMSelect.Location = New System.Drawing.Point(171, 46)
        Me.cmbTCPCOMSelect.Name = "cmbTCPCOMSelect"
        Me.cmbTCPCOMSelect.Size = New System.Drawing.Size(138, 20)
        Me.cmbTCPCOMSelect.TabIndex = 10
        '
        'cmbProtocolSelect
        '
        Me.cmbProtocolSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProtocolSelect.FormattingEnabled = True
        Me.cmbProtocolSelect.Location = New System.Drawing.Point(172, 16)
        Me.cmbProtocolSelect.Name = "cmbProtocolSelect"
        Me.cmbProtocolSelect.Size = New System.Drawing.Size(207, 20)
        Me.cmbProtocolSelect.TabIndex = 9
        '
        'lblTitle02
        '
        Me.lblTitle02.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle02.Location = New System.Drawing.Point(9, 51)
        Me.lblTitle02.Name = "lblTitle02"
        Me.lblTitle02.Size = New System.Drawing.Size(121, 21)
        Me.lblTitle02.TabIndex = 1
        Me.lblTitle02.Text = "ＴＣＰ／ＣＯＭ"
        '
        'lblTitle01
        '
        Me.lblTitle01.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle01.Location = New System.Drawing.Point(9, 21)
        Me.lblTitle01.Name = "lblTitle01"
        Me.lblTitle01.Size = New System.Drawing.Size(110, 21)
        Me.lblTitle01.TabIndex = 0
        Me.lblTitle01.Text = "プロトコル"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Location = New System.Drawing.Point(3, 136)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(420, 166)
        Me.Panel3.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListBoxSort)
        Me.GroupBox2.Controls.Add(Me.cmbStopBit)
        Me.GroupBox2.Controls.Add(Me.cmbParity)
        Me.GroupBox2.Controls.Add(Me.cmbDataLen)
        Me.GroupBox2.Controls.Add(Me.cmbBaudRate)
        Me.GroupBox2.Controls.Add(Me.cmbCOMPort)
        Me.GroupBox2.Controls.Add(Me.lblTitle08)
        Me.GroupBox2.Controls.Add(Me.lblTItle07)
        Me.GroupBox2.Controls.Add(Me.lblTitle06)
        Me.GroupBox2.Controls.Add(Me.lblTitle05)
        Me.GroupBox2.Controls.Add(Me.lblTitle04)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(410, 160)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ＲＳ２３２Ｃ"
        '
        'ListBoxSort
        '
        Me.ListBoxSort.FormattingEnabled = True
        Me.ListBoxSort.ItemHeight = 12
        Me.ListBoxSort.Location = New System.Drawing.Point(322, 48)
        Me.ListBoxSort.Name = "ListBoxSort"
        Me.ListBoxSort.Size = New System.Drawing.Size(76, 40)
        Me.ListBoxSort.Sorted = True
        Me.ListBoxSort.TabIndex = 13
        Me.ListBoxSort.Visible = False
        '
        'cmbStopBit
        '
        Me.cmbStopBit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBit.FormattingEnabled = True
        Me.cmbStopBit.Location = New System.Drawing.Point(167, 126)
        Me.cmbStopBit.Name = "cmbStopBit"
        Me.cmbStopBit.Size = New System.Drawing.Size(138, 20)
        Me.cmbStopBit.TabIndex = 12
        '
        'cmbParity
        '
        Me.cmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParity.FormattingEnabled = True
        Me.cmbParity.Location = New System.Drawing.Point(167, 99)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(138, 20)
        Me.cmbParity.TabIndex = 11
        '
        'cmbDataLen
        '
        Me.cmbDataLen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataLen.FormattingEnabled = True
        Me.cmbDataLen.Location = New System.Drawing.Point(167, 70)
        Me.cmbDataLen.Name = "cmbDataLen"
        Me.cmbDataLen.Size = New System.Drawing.Size(138, 20)
        Me.cmbDataLen.TabIndex = 10
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.FormattingEnabled = True
        Me.cmbBaudRate.Location = New System.Drawing.Point(167, 42)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(138, 20)
        Me.cmbBaudRate.TabIndex = 9
        '
        'cmbCOMPort
        '
        Me.cmbCOMPort.FormattingEnabled = True
        Me.cmbCOMPort.Location = New System.Drawing.Point(167, 11)
        Me.cmbCOMPort.Name = "cmbCOMPort"
        Me.cmbCOMPort.Size = New System.Drawing.Size(138, 20)
        Me.cmbCOMPort.TabIndex = 8
        '
        'lblTitle08
        '
        Me.lblTitle08.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle08.Location = New System.Drawing.Point(50, 126)
        Me.lblTitle08.Name = "lblTitle08"
        Me.lblTitle08.Size = New System.Drawing.Size(118, 17)
        Me.lblTitle08.TabIndex = 7
        Me.lblTitle08.Text = "ストップビット"
        '
        'lblTItle07
        '
        Me.lblTItle07.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTItle07.Location = New System.Drawing.Point(51, 99)
        Me.lblTItle07.Name = "lblTItle07"
        Me.lblTItle07.Size = New System.Drawing.Size(107, 17)
        Me.lblTItle07.TabIndex = 6
        Me.lblTItle07.Text = "パリティ"
        '
        'lblTitle06
        '
        Me.lblTitle06.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle06.Location = New System.Drawing.Point(51, 70)
        Me.lblTitle06.Name = "lblTitle06"
        Me.lblTitle06.Size = New System.Drawing.Size(107, 17)
        Me.lblTitle06.TabIndex = 5
        Me.lblTitle06.Text = "データ長"
        '
        'lblTitle05
        '
        Me.lblTitle05.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle05.Location = New System.Drawing.Point(51, 42)
        Me.lblTitle05.Name = "lblTitle05"
        Me.lblTitle05.Size = New System.Drawing.Size(107, 17)
        Me.lblTitle05.TabIndex = 4
        Me.lblTitle05.Text = "ボーレート"
        '
        'lblTitle04
        '
        Me.lblTitle04.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle04.Location = New System.Drawing.Point(51, 15)
        Me.lblTitle04.Name = "lblTitle04"
        Me.lblTitle04.Size = New System.Drawing.Size(107, 17)
        Me.lblTitle04.TabIndex = 3
        Me.lblTitle04.Text = "ＣＯＭポート"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Location = New System.Drawing.Point(3, 86)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(420, 49)
        Me.Panel2.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.txtPortNo)
        Me.GroupBox1.Controls.Add(Me.lblTitle03)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(409, 40)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ＴＣＰ／ＩＰ"
        '
        'txtPortNo
        '
        Me.txtPortNo.Location = New System.Drawing.Point(168, 11)
        Me.txtPortNo.Name = "txtPortNo"
        Me.txtPortNo.Size = New System.Drawing.Size(137, 19)
        Me.txtPortNo.TabIndex = 4
        '
        'lblTitle03
        '
        Me.lblTitle03.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle03.Location = New System.Drawing.Point(51, 15)
        Me.lblTitle03.Name = "lblTitle03"
        Me.lblTitle03.Size = New System.Drawing.Size(82, 17)
        Me.lblTitle03.TabIndex = 3
        Me.lblTitle03.Text = "ポート＃"
        '
        'btnSet
        '
        Me.btnSet.BackColor = System.Drawing.Color.Red
        Me.btnSet.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSet.ForeColor = System.Drawing.Color.White
        Me.btnSet.Location = New System.Drawing.Point(329, 303)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(95, 34)
        Me.btnSet.TabIndex = 7
        Me.btnSet.Text = "登録"
        Me.btnSet.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Blue
        Me.btnCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(3, 303)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 34)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "戻る"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'FrmSetBaseInf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Navy
        Me.ClientSize = New System.Drawing.Size(427, 339)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetBaseInf"
        Me.Text = "基本設定"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle02 As System.Windows.Forms.Label
    Friend WithEvents lblTitle01 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle08 As System.Windows.Forms.Label
    Friend WithEvents lblTItle07 As System.Windows.Forms.Label
    Friend WithEvents lblTitle06 As System.Windows.Forms.Label
    Friend WithEvents lblTitle05 As System.Windows.Forms.Label
    Friend WithEvents lblTitle04 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle03 As System.Windows.Forms.Label
    Friend WithEvents cmbTCPCOMSelect As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProtocolSelect As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStopBit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataLen As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCOMPort As System.Windows.Forms.ComboBox
    Friend WithEvents txtPortNo As System.Windows.Forms.TextBox
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxSort As System.Windows.Forms.ListBox
End Class
