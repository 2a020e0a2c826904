Partial Class frmMainForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    Private WithEvents mnmMain As System.Windows.Forms.MainMenu
    Private WithEvents lbl_status As System.Windows.Forms.Label
    Friend WithEvents txtStatus As System.Windows.Forms.Label
    Friend WithEvents btn_open As System.Windows.Forms.Button
    Friend WithEvents btn_label As System.Windows.Forms.Button
    Friend WithEvents btn_close As System.Windows.Forms.Button
    Private WithEvents lblLanPortExp As System.Windows.Forms.Label
    Private WithEvents txtLanIpD As System.Windows.Forms.TextBox
    Private WithEvents txtLanIpC As System.Windows.Forms.TextBox
    Private WithEvents txtLanIpB As System.Windows.Forms.TextBox
    Private WithEvents txtLanIpA As System.Windows.Forms.TextBox
    Private WithEvents txtLanPort As System.Windows.Forms.TextBox
    Private WithEvents lblLanPort As System.Windows.Forms.Label
    Private WithEvents lblLanIp As System.Windows.Forms.Label
    Friend WithEvents btn_stop As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_End As System.Windows.Forms.Button
    Friend WithEvents rdbPrnType2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPrnType1 As System.Windows.Forms.RadioButton
    Private WithEvents Label1 As Label
    Private WithEvents tmrOutputResult As Timer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mnmMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.lbl_status = New System.Windows.Forms.Label()
        Me.tmrOutputResult = New System.Windows.Forms.Timer(Me.components)
        Me.txtStatus = New System.Windows.Forms.Label()
        Me.btn_open = New System.Windows.Forms.Button()
        Me.btn_label = New System.Windows.Forms.Button()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.lblLanPortExp = New System.Windows.Forms.Label()
        Me.txtLanIpD = New System.Windows.Forms.TextBox()
        Me.txtLanIpC = New System.Windows.Forms.TextBox()
        Me.txtLanIpB = New System.Windows.Forms.TextBox()
        Me.txtLanIpA = New System.Windows.Forms.TextBox()
        Me.txtLanPort = New System.Windows.Forms.TextBox()
        Me.lblLanPort = New System.Windows.Forms.Label()
        Me.lblLanIp = New System.Windows.Forms.Label()
        Me.btn_stop = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_End = New System.Windows.Forms.Button()
        Me.rdbPrnType2 = New System.Windows.Forms.RadioButton()
        Me.rdbPrnType1 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbl_status
        '
        Me.lbl_status.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_status.Location = New System.Drawing.Point(22, 157)
        Me.lbl_status.Name = "lbl_status"
        Me.lbl_status.Size = New System.Drawing.Size(71, 28)
        Me.lbl_status.TabIndex = 5
        Me.lbl_status.Text = "状況"
        Me.lbl_status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStatus
        '
        Me.txtStatus.BackColor = System.Drawing.Color.White
        Me.txtStatus.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStatus.ForeColor = System.Drawing.Color.Black
        Me.txtStatus.Location = New System.Drawing.Point(97, 157)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(278, 28)
        Me.txtStatus.TabIndex = 0
        Me.txtStatus.Text = "未接続"
        Me.txtStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_open
        '
        Me.btn_open.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_open.ForeColor = System.Drawing.Color.Blue
        Me.btn_open.Location = New System.Drawing.Point(11, 206)
        Me.btn_open.Name = "btn_open"
        Me.btn_open.Size = New System.Drawing.Size(117, 43)
        Me.btn_open.TabIndex = 8
        Me.btn_open.Text = "接続"
        Me.btn_open.UseVisualStyleBackColor = True
        '
        'btn_label
        '
        Me.btn_label.Enabled = False
        Me.btn_label.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_label.ForeColor = System.Drawing.Color.Blue
        Me.btn_label.Location = New System.Drawing.Point(12, 257)
        Me.btn_label.Name = "btn_label"
        Me.btn_label.Size = New System.Drawing.Size(117, 43)
        Me.btn_label.TabIndex = 9
        Me.btn_label.Text = "発行"
        Me.btn_label.UseVisualStyleBackColor = True
        '
        'btn_close
        '
        Me.btn_close.Enabled = False
        Me.btn_close.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_close.ForeColor = System.Drawing.Color.Blue
        Me.btn_close.Location = New System.Drawing.Point(135, 206)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(117, 43)
        Me.btn_close.TabIndex = 12
        Me.btn_close.Text = "切断"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'lblLanPortExp
        '
        Me.lblLanPortExp.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLanPortExp.Location = New System.Drawing.Point(215, 44)
        Me.lblLanPortExp.Name = "lblLanPortExp"
        Me.lblLanPortExp.Size = New System.Drawing.Size(135, 29)
        Me.lblLanPortExp.TabIndex = 17
        Me.lblLanPortExp.Text = "(1～9999)"
        Me.lblLanPortExp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLanIpD
        '
        Me.txtLanIpD.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLanIpD.Location = New System.Drawing.Point(319, 11)
        Me.txtLanIpD.Name = "txtLanIpD"
        Me.txtLanIpD.Size = New System.Drawing.Size(49, 28)
        Me.txtLanIpD.TabIndex = 4
        Me.txtLanIpD.Text = "0"
        '
        'txtLanIpC
        '
        Me.txtLanIpC.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLanIpC.Location = New System.Drawing.Point(260, 11)
        Me.txtLanIpC.Name = "txtLanIpC"
        Me.txtLanIpC.Size = New System.Drawing.Size(49, 28)
        Me.txtLanIpC.TabIndex = 3
        Me.txtLanIpC.Text = "0"
        '
        'txtLanIpB
        '
        Me.txtLanIpB.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLanIpB.Location = New System.Drawing.Point(205, 11)
        Me.txtLanIpB.Name = "txtLanIpB"
        Me.txtLanIpB.Size = New System.Drawing.Size(49, 28)
        Me.txtLanIpB.TabIndex = 2
        Me.txtLanIpB.Text = "0"
        '
        'txtLanIpA
        '
        Me.txtLanIpA.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLanIpA.Location = New System.Drawing.Point(150, 11)
        Me.txtLanIpA.Name = "txtLanIpA"
        Me.txtLanIpA.Size = New System.Drawing.Size(49, 28)
        Me.txtLanIpA.TabIndex = 1
        Me.txtLanIpA.Text = "0"
        '
        'txtLanPort
        '
        Me.txtLanPort.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLanPort.Location = New System.Drawing.Point(150, 45)
        Me.txtLanPort.Name = "txtLanPort"
        Me.txtLanPort.Size = New System.Drawing.Size(58, 28)
        Me.txtLanPort.TabIndex = 5
        Me.txtLanPort.Text = "1024"
        '
        'lblLanPort
        '
        Me.lblLanPort.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLanPort.Location = New System.Drawing.Point(22, 44)
        Me.lblLanPort.Name = "lblLanPort"
        Me.lblLanPort.Size = New System.Drawing.Size(114, 29)
        Me.lblLanPort.TabIndex = 19
        Me.lblLanPort.Text = "ポート"
        Me.lblLanPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLanIp
        '
        Me.lblLanIp.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLanIp.Location = New System.Drawing.Point(22, 10)
        Me.lblLanIp.Name = "lblLanIp"
        Me.lblLanIp.Size = New System.Drawing.Size(122, 29)
        Me.lblLanIp.TabIndex = 20
        Me.lblLanIp.Text = "IPアドレス"
        Me.lblLanIp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_stop
        '
        Me.btn_stop.Enabled = False
        Me.btn_stop.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_stop.ForeColor = System.Drawing.Color.Blue
        Me.btn_stop.Location = New System.Drawing.Point(135, 257)
        Me.btn_stop.Name = "btn_stop"
        Me.btn_stop.Size = New System.Drawing.Size(117, 43)
        Me.btn_stop.TabIndex = 10
        Me.btn_stop.Text = "中断"
        Me.btn_stop.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Enabled = False
        Me.btn_Cancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_Cancel.ForeColor = System.Drawing.Color.Blue
        Me.btn_Cancel.Location = New System.Drawing.Point(258, 257)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(117, 43)
        Me.btn_Cancel.TabIndex = 11
        Me.btn_Cancel.Text = "キャンセル送信"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_End
        '
        Me.btn_End.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_End.ForeColor = System.Drawing.Color.Blue
        Me.btn_End.Location = New System.Drawing.Point(258, 206)
        Me.btn_End.Name = "btn_End"
        Me.btn_End.Size = New System.Drawing.Size(117, 43)
        Me.btn_End.TabIndex = 13
        Me.btn_End.Text = "終了"
        Me.btn_End.UseVisualStyleBackColor = True
        '
        'rdbPrnType2
        '
        Me.rdbPrnType2.AutoSize = True
        Me.rdbPrnType2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbPrnType2.Location = New System.Drawing.Point(150, 119)
        Me.rdbPrnType2.Name = "rdbPrnType2"
        Me.rdbPrnType2.Size = New System.Drawing.Size(160, 25)
        Me.rdbPrnType2.TabIndex = 7
        Me.rdbPrnType2.Text = "ファイル読込"
        Me.rdbPrnType2.UseVisualStyleBackColor = True
        '
        'rdbPrnType1
        '
        Me.rdbPrnType1.AutoSize = True
        Me.rdbPrnType1.Checked = True
        Me.rdbPrnType1.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbPrnType1.Location = New System.Drawing.Point(150, 85)
        Me.rdbPrnType1.Name = "rdbPrnType1"
        Me.rdbPrnType1.Size = New System.Drawing.Size(138, 25)
        Me.rdbPrnType1.TabIndex = 6
        Me.rdbPrnType1.TabStop = True
        Me.rdbPrnType1.Text = "固定データ"
        Me.rdbPrnType1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(22, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 29)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "発行データ"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(387, 313)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rdbPrnType1)
        Me.Controls.Add(Me.rdbPrnType2)
        Me.Controls.Add(Me.btn_End)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_stop)
        Me.Controls.Add(Me.lblLanPortExp)
        Me.Controls.Add(Me.txtLanIpD)
        Me.Controls.Add(Me.txtLanIpC)
        Me.Controls.Add(Me.txtLanIpB)
        Me.Controls.Add(Me.txtLanIpA)
        Me.Controls.Add(Me.txtLanPort)
        Me.Controls.Add(Me.lblLanPort)
        Me.Controls.Add(Me.lblLanIp)
        Me.Controls.Add(Me.btn_close)
        Me.Controls.Add(Me.btn_label)
        Me.Controls.Add(Me.btn_open)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.lbl_status)
        Me.KeyPreview = True
        Me.Menu = Me.mnmMain
        Me.Name = "frmMainForm"
        Me.Text = "LAN_STATUS3"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
