<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class パレット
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(パレット))
        Me.所法 = New System.Windows.Forms.Button()
        Me.相法 = New System.Windows.Forms.Button()
        Me.法法 = New System.Windows.Forms.Button()
        Me.消法 = New System.Windows.Forms.Button()
        Me.措法 = New System.Windows.Forms.Button()
        Me.所令 = New System.Windows.Forms.Button()
        Me.相令 = New System.Windows.Forms.Button()
        Me.法令 = New System.Windows.Forms.Button()
        Me.消令 = New System.Windows.Forms.Button()
        Me.措令 = New System.Windows.Forms.Button()
        Me.所規 = New System.Windows.Forms.Button()
        Me.相規 = New System.Windows.Forms.Button()
        Me.法規 = New System.Windows.Forms.Button()
        Me.消規 = New System.Windows.Forms.Button()
        Me.措規 = New System.Windows.Forms.Button()
        Me.徴規 = New System.Windows.Forms.Button()
        Me.通規 = New System.Windows.Forms.Button()
        Me.その他 = New System.Windows.Forms.Button()
        Me.徴令 = New System.Windows.Forms.Button()
        Me.通令 = New System.Windows.Forms.Button()
        Me.憲法 = New System.Windows.Forms.Button()
        Me.徴法 = New System.Windows.Forms.Button()
        Me.通法 = New System.Windows.Forms.Button()
        Me.条文モード = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.条文番号 = New System.Windows.Forms.TextBox()
        Me.前条 = New System.Windows.Forms.Button()
        Me.次条 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '所法
        '
        Me.所法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.所法.Location = New System.Drawing.Point(8, 11)
        Me.所法.Name = "所法"
        Me.所法.Size = New System.Drawing.Size(57, 37)
        Me.所法.TabIndex = 0
        Me.所法.Text = "所法"
        Me.所法.UseVisualStyleBackColor = False
        '
        '相法
        '
        Me.相法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.相法.Location = New System.Drawing.Point(8, 54)
        Me.相法.Name = "相法"
        Me.相法.Size = New System.Drawing.Size(57, 37)
        Me.相法.TabIndex = 1
        Me.相法.Text = "相法"
        Me.相法.UseVisualStyleBackColor = False
        '
        '法法
        '
        Me.法法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.法法.Location = New System.Drawing.Point(8, 97)
        Me.法法.Name = "法法"
        Me.法法.Size = New System.Drawing.Size(57, 37)
        Me.法法.TabIndex = 2
        Me.法法.Text = "法法"
        Me.法法.UseVisualStyleBackColor = False
        '
        '消法
        '
        Me.消法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.消法.Location = New System.Drawing.Point(8, 140)
        Me.消法.Name = "消法"
        Me.消法.Size = New System.Drawing.Size(57, 37)
        Me.消法.TabIndex = 3
        Me.消法.Text = "消法"
        Me.消法.UseVisualStyleBackColor = False
        '
        '措法
        '
        Me.措法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.措法.Location = New System.Drawing.Point(8, 183)
        Me.措法.Name = "措法"
        Me.措法.Size = New System.Drawing.Size(57, 37)
        Me.措法.TabIndex = 4
        Me.措法.Text = "措法"
        Me.措法.UseVisualStyleBackColor = False
        '
        '所令
        '
        Me.所令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.所令.Location = New System.Drawing.Point(71, 11)
        Me.所令.Name = "所令"
        Me.所令.Size = New System.Drawing.Size(44, 37)
        Me.所令.TabIndex = 5
        Me.所令.Text = "所令"
        Me.所令.UseVisualStyleBackColor = False
        '
        '相令
        '
        Me.相令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.相令.Location = New System.Drawing.Point(71, 54)
        Me.相令.Name = "相令"
        Me.相令.Size = New System.Drawing.Size(44, 37)
        Me.相令.TabIndex = 6
        Me.相令.Text = "相令"
        Me.相令.UseVisualStyleBackColor = False
        '
        '法令
        '
        Me.法令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.法令.Location = New System.Drawing.Point(71, 97)
        Me.法令.Name = "法令"
        Me.法令.Size = New System.Drawing.Size(44, 37)
        Me.法令.TabIndex = 7
        Me.法令.Text = "法令"
        Me.法令.UseVisualStyleBackColor = False
        '
        '消令
        '
        Me.消令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.消令.Location = New System.Drawing.Point(71, 140)
        Me.消令.Name = "消令"
        Me.消令.Size = New System.Drawing.Size(44, 37)
        Me.消令.TabIndex = 8
        Me.消令.Text = "消令"
        Me.消令.UseVisualStyleBackColor = False
        '
        '措令
        '
        Me.措令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.措令.Location = New System.Drawing.Point(71, 183)
        Me.措令.Name = "措令"
        Me.措令.Size = New System.Drawing.Size(44, 37)
        Me.措令.TabIndex = 9
        Me.措令.Text = "措令"
        Me.措令.UseVisualStyleBackColor = False
        '
        '所規
        '
        Me.所規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.所規.Location = New System.Drawing.Point(121, 11)
        Me.所規.Name = "所規"
        Me.所規.Size = New System.Drawing.Size(44, 37)
        Me.所規.TabIndex = 10
        Me.所規.Text = "所規"
        Me.所規.UseVisualStyleBackColor = False
        '
        '相規
        '
        Me.相規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.相規.Location = New System.Drawing.Point(121, 54)
        Me.相規.Name = "相規"
        Me.相規.Size = New System.Drawing.Size(44, 37)
        Me.相規.TabIndex = 11
        Me.相規.Text = "相規"
        Me.相規.UseVisualStyleBackColor = False
        '
        '法規
        '
        Me.法規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.法規.Location = New System.Drawing.Point(121, 97)
        Me.法規.Name = "法規"
        Me.法規.Size = New System.Drawing.Size(44, 37)
        Me.法規.TabIndex = 12
        Me.法規.Text = "法規"
        Me.法規.UseVisualStyleBackColor = False
        '
        '消規
        '
        Me.消規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.消規.Location = New System.Drawing.Point(121, 140)
        Me.消規.Name = "消規"
        Me.消規.Size = New System.Drawing.Size(44, 37)
        Me.消規.TabIndex = 13
        Me.消規.Text = "消規"
        Me.消規.UseVisualStyleBackColor = False
        '
        '措規
        '
        Me.措規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.措規.Location = New System.Drawing.Point(121, 183)
        Me.措規.Name = "措規"
        Me.措規.Size = New System.Drawing.Size(44, 37)
        Me.措規.TabIndex = 14
        Me.措規.Text = "措規"
        Me.措規.UseVisualStyleBackColor = False
        '
        '徴規
        '
        Me.徴規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.徴規.Location = New System.Drawing.Point(297, 54)
        Me.徴規.Name = "徴規"
        Me.徴規.Size = New System.Drawing.Size(44, 37)
        Me.徴規.TabIndex = 26
        Me.徴規.Text = "徴規"
        Me.徴規.UseVisualStyleBackColor = False
        '
        '通規
        '
        Me.通規.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.通規.Location = New System.Drawing.Point(297, 11)
        Me.通規.Name = "通規"
        Me.通規.Size = New System.Drawing.Size(44, 37)
        Me.通規.TabIndex = 25
        Me.通規.Text = "通規"
        Me.通規.UseVisualStyleBackColor = False
        '
        'その他
        '
        Me.その他.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.その他.Location = New System.Drawing.Point(247, 97)
        Me.その他.Name = "その他"
        Me.その他.Size = New System.Drawing.Size(94, 37)
        Me.その他.TabIndex = 22
        Me.その他.Text = "その他"
        Me.その他.UseVisualStyleBackColor = False
        '
        '徴令
        '
        Me.徴令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.徴令.Location = New System.Drawing.Point(247, 54)
        Me.徴令.Name = "徴令"
        Me.徴令.Size = New System.Drawing.Size(44, 37)
        Me.徴令.TabIndex = 21
        Me.徴令.Text = "徴令"
        Me.徴令.UseVisualStyleBackColor = False
        '
        '通令
        '
        Me.通令.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.通令.Location = New System.Drawing.Point(247, 11)
        Me.通令.Name = "通令"
        Me.通令.Size = New System.Drawing.Size(44, 37)
        Me.通令.TabIndex = 20
        Me.通令.Text = "通令"
        Me.通令.UseVisualStyleBackColor = False
        '
        '憲法
        '
        Me.憲法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.憲法.Location = New System.Drawing.Point(184, 97)
        Me.憲法.Name = "憲法"
        Me.憲法.Size = New System.Drawing.Size(57, 37)
        Me.憲法.TabIndex = 17
        Me.憲法.Text = "憲法"
        Me.憲法.UseVisualStyleBackColor = False
        '
        '徴法
        '
        Me.徴法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.徴法.Location = New System.Drawing.Point(184, 54)
        Me.徴法.Name = "徴法"
        Me.徴法.Size = New System.Drawing.Size(57, 37)
        Me.徴法.TabIndex = 16
        Me.徴法.Text = "徴法"
        Me.徴法.UseVisualStyleBackColor = False
        '
        '通法
        '
        Me.通法.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.通法.Location = New System.Drawing.Point(184, 11)
        Me.通法.Name = "通法"
        Me.通法.Size = New System.Drawing.Size(57, 37)
        Me.通法.TabIndex = 15
        Me.通法.Text = "通法"
        Me.通法.UseVisualStyleBackColor = False
        '
        '条文モード
        '
        Me.条文モード.AutoSize = True
        Me.条文モード.Checked = True
        Me.条文モード.CheckState = System.Windows.Forms.CheckState.Checked
        Me.条文モード.Location = New System.Drawing.Point(185, 146)
        Me.条文モード.Name = "条文モード"
        Me.条文モード.Size = New System.Drawing.Size(76, 16)
        Me.条文モード.TabIndex = 27
        Me.条文モード.Text = "条文モード"
        Me.条文モード.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(188, 173)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "条文番号"
        '
        '条文番号
        '
        Me.条文番号.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.条文番号.ForeColor = System.Drawing.SystemColors.WindowText
        Me.条文番号.Location = New System.Drawing.Point(187, 188)
        Me.条文番号.Name = "条文番号"
        Me.条文番号.Size = New System.Drawing.Size(153, 22)
        Me.条文番号.TabIndex = 29
        Me.条文番号.Text = "1"
        '
        '前条
        '
        Me.前条.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.前条.Enabled = False
        Me.前条.Location = New System.Drawing.Point(267, 157)
        Me.前条.Name = "前条"
        Me.前条.Size = New System.Drawing.Size(24, 25)
        Me.前条.TabIndex = 30
        Me.前条.Text = "＜"
        Me.前条.UseVisualStyleBackColor = False
        '
        '次条
        '
        Me.次条.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.次条.Enabled = False
        Me.次条.Location = New System.Drawing.Point(301, 157)
        Me.次条.Name = "次条"
        Me.次条.Size = New System.Drawing.Size(24, 25)
        Me.次条.TabIndex = 31
        Me.次条.Text = "＞"
        Me.次条.UseVisualStyleBackColor = False
        '
        'パレット
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Dialog
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 229)
        Me.Controls.Add(Me.次条)
        Me.Controls.Add(Me.前条)
        Me.Controls.Add(Me.条文番号)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.条文モード)
        Me.Controls.Add(Me.徴規)
        Me.Controls.Add(Me.通規)
        Me.Controls.Add(Me.その他)
        Me.Controls.Add(Me.徴令)
        Me.Controls.Add(Me.通令)
        Me.Controls.Add(Me.憲法)
        Me.Controls.Add(Me.徴法)
        Me.Controls.Add(Me.通法)
        Me.Controls.Add(Me.措規)
        Me.Controls.Add(Me.消規)
        Me.Controls.Add(Me.法規)
        Me.Controls.Add(Me.相規)
        Me.Controls.Add(Me.所規)
        Me.Controls.Add(Me.措令)
        Me.Controls.Add(Me.消令)
        Me.Controls.Add(Me.法令)
        Me.Controls.Add(Me.相令)
        Me.Controls.Add(Me.所令)
        Me.Controls.Add(Me.措法)
        Me.Controls.Add(Me.消法)
        Me.Controls.Add(Me.法法)
        Me.Controls.Add(Me.相法)
        Me.Controls.Add(Me.所法)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "パレット"
        Me.Text = "租税法令参照パレット３"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents 所法 As System.Windows.Forms.Button
    Friend WithEvents 相法 As System.Windows.Forms.Button
    Friend WithEvents 法法 As System.Windows.Forms.Button
    Friend WithEvents 消法 As System.Windows.Forms.Button
    Friend WithEvents 措法 As System.Windows.Forms.Button
    Friend WithEvents 所令 As System.Windows.Forms.Button
    Friend WithEvents 相令 As System.Windows.Forms.Button
    Friend WithEvents 法令 As System.Windows.Forms.Button
    Friend WithEvents 消令 As System.Windows.Forms.Button
    Friend WithEvents 措令 As System.Windows.Forms.Button
    Friend WithEvents 所規 As System.Windows.Forms.Button
    Friend WithEvents 相規 As System.Windows.Forms.Button
    Friend WithEvents 法規 As System.Windows.Forms.Button
    Friend WithEvents 消規 As System.Windows.Forms.Button
    Friend WithEvents 措規 As System.Windows.Forms.Button
    Friend WithEvents 徴規 As System.Windows.Forms.Button
    Friend WithEvents 通規 As System.Windows.Forms.Button
    Friend WithEvents その他 As System.Windows.Forms.Button
    Friend WithEvents 徴令 As System.Windows.Forms.Button
    Friend WithEvents 通令 As System.Windows.Forms.Button
    Friend WithEvents 憲法 As System.Windows.Forms.Button
    Friend WithEvents 徴法 As System.Windows.Forms.Button
    Friend WithEvents 通法 As System.Windows.Forms.Button
    Friend WithEvents 条文モード As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents 条文番号 As TextBox
    Friend WithEvents 前条 As Button
    Friend WithEvents 次条 As Button
End Class
