<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateQRCodeForm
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
        Me.Label4 = New AlviRo.LabelEx()
        Me.Btn_Exec = New AlviRo.ButtonEx()
        Me.Btn_Close = New AlviRo.ButtonEx()
        Me.CmbB_Separater = New System.Windows.Forms.ComboBox()
        Me.Label3 = New AlviRo.LabelEx()
        Me.Label2 = New AlviRo.LabelEx()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New AlviRo.LabelEx()
        Me.値 = New System.Windows.Forms.ColumnHeader()
        Me.プロパティ項目 = New System.Windows.Forms.ColumnHeader()
        Me.Btn_Settings = New AlviRo.ButtonEx()
        Me.RB_3D = New AlviRo.RadioButtonEx()
        Me.RB_Draw = New AlviRo.RadioButtonEx()
        Me.RB_Config = New AlviRo.RadioButtonEx()
        Me.RB_CustumInfo = New AlviRo.RadioButtonEx()
        Me.ListB_3DModel = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(52, 269)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 17)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "プレビュー"
        '
        'Btn_Exec
        '
        Me.Btn_Exec.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Exec.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Exec.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Exec.Location = New System.Drawing.Point(422, 349)
        Me.Btn_Exec.Name = "Btn_Exec"
        Me.Btn_Exec.Size = New System.Drawing.Size(100, 30)
        Me.Btn_Exec.TabIndex = 39
        Me.Btn_Exec.Text = "QRコード挿入"
        Me.Btn_Exec.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Close.Location = New System.Drawing.Point(534, 349)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(100, 30)
        Me.Btn_Close.TabIndex = 40
        Me.Btn_Close.Text = "閉じる"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'CmbB_Separater
        '
        Me.CmbB_Separater.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbB_Separater.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbB_Separater.FormattingEnabled = True
        Me.CmbB_Separater.Location = New System.Drawing.Point(443, 313)
        Me.CmbB_Separater.Name = "CmbB_Separater"
        Me.CmbB_Separater.Size = New System.Drawing.Size(186, 25)
        Me.CmbB_Separater.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(333, 316)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 17)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "項目区切り文字"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(573, 279)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 17)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "(mm)"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NumericUpDown1.Location = New System.Drawing.Point(501, 277)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(66, 25)
        Me.NumericUpDown1.TabIndex = 37
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(333, 279)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 17)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "QRコードサイズ ( 10 ~ 50 )"
        '
        '値
        '
        Me.値.Text = "値"
        Me.値.Width = 151
        '
        'プロパティ項目
        '
        Me.プロパティ項目.Text = "プロパティ項目"
        Me.プロパティ項目.Width = 113
        '
        'Btn_Settings
        '
        Me.Btn_Settings.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Settings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Settings.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Settings.Location = New System.Drawing.Point(336, 22)
        Me.Btn_Settings.Name = "Btn_Settings"
        Me.Btn_Settings.Size = New System.Drawing.Size(120, 30)
        Me.Btn_Settings.TabIndex = 35
        Me.Btn_Settings.Text = "プロパティ項目選択"
        Me.Btn_Settings.UseVisualStyleBackColor = True
        '
        'RB_3D
        '
        Me.RB_3D.AutoSize = True
        Me.RB_3D.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RB_3D.Location = New System.Drawing.Point(17, 55)
        Me.RB_3D.Name = "RB_3D"
        Me.RB_3D.Size = New System.Drawing.Size(112, 21)
        Me.RB_3D.TabIndex = 1
        Me.RB_3D.Text = "参照先3Dモデル"
        Me.RB_3D.UseVisualStyleBackColor = True
        '
        'RB_Draw
        '
        Me.RB_Draw.AutoSize = True
        Me.RB_Draw.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RB_Draw.Location = New System.Drawing.Point(17, 28)
        Me.RB_Draw.Name = "RB_Draw"
        Me.RB_Draw.Size = New System.Drawing.Size(52, 21)
        Me.RB_Draw.TabIndex = 0
        Me.RB_Draw.Text = "図面"
        Me.RB_Draw.UseVisualStyleBackColor = True
        '
        'RB_Config
        '
        Me.RB_Config.AutoSize = True
        Me.RB_Config.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RB_Config.Location = New System.Drawing.Point(17, 48)
        Me.RB_Config.Name = "RB_Config"
        Me.RB_Config.Size = New System.Drawing.Size(174, 21)
        Me.RB_Config.TabIndex = 1
        Me.RB_Config.Text = "コンフィギュレーションプロパティ"
        Me.RB_Config.UseVisualStyleBackColor = True
        '
        'RB_CustumInfo
        '
        Me.RB_CustumInfo.AutoSize = True
        Me.RB_CustumInfo.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RB_CustumInfo.Location = New System.Drawing.Point(17, 21)
        Me.RB_CustumInfo.Name = "RB_CustumInfo"
        Me.RB_CustumInfo.Size = New System.Drawing.Size(138, 21)
        Me.RB_CustumInfo.TabIndex = 0
        Me.RB_CustumInfo.Text = "ユーザー定義プロパティ"
        Me.RB_CustumInfo.UseVisualStyleBackColor = True
        '
        'ListB_3DModel
        '
        Me.ListB_3DModel.FormattingEnabled = True
        Me.ListB_3DModel.ItemHeight = 17
        Me.ListB_3DModel.Location = New System.Drawing.Point(26, 163)
        Me.ListB_3DModel.Name = "ListB_3DModel"
        Me.ListB_3DModel.Size = New System.Drawing.Size(275, 72)
        Me.ListB_3DModel.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB_Config)
        Me.GroupBox2.Controls.Add(Me.RB_CustumInfo)
        Me.GroupBox2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(26, 76)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(275, 81)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.プロパティ項目, Me.値})
        Me.ListView1.Enabled = False
        Me.ListView1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.LabelEdit = True
        Me.ListView1.Location = New System.Drawing.Point(336, 58)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(298, 205)
        Me.ListView1.TabIndex = 36
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListB_3DModel)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.RB_3D)
        Me.GroupBox1.Controls.Add(Me.RB_Draw)
        Me.GroupBox1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 251)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プロパティ参照先"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(125, 269)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox2.TabIndex = 47
        Me.PictureBox2.TabStop = False
        '
        'CreateQRCodeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 388)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Btn_Exec)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.CmbB_Separater)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Btn_Settings)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateQRCodeForm"
        Me.ShowIcon = False
        Me.Text = "図面QRコード作成ツール"
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmbB_Separater As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents 値 As System.Windows.Forms.ColumnHeader
    Friend WithEvents プロパティ項目 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListB_3DModel As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As AlviRo.LabelEx
    Friend WithEvents Btn_Exec As AlviRo.ButtonEx
    Friend WithEvents Btn_Close As AlviRo.ButtonEx
    Friend WithEvents Label3 As AlviRo.LabelEx
    Friend WithEvents Label2 As AlviRo.LabelEx
    Friend WithEvents Label1 As AlviRo.LabelEx
    Friend WithEvents Btn_Settings As AlviRo.ButtonEx
    Friend WithEvents RB_3D As AlviRo.RadioButtonEx
    Friend WithEvents RB_Draw As AlviRo.RadioButtonEx
    Friend WithEvents RB_Config As AlviRo.RadioButtonEx
    Friend WithEvents RB_CustumInfo As AlviRo.RadioButtonEx
End Class
