<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateQRCodePorpertyForm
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Btn_Close = New AlviRo.ButtonEx()
        Me.Btn_Apply = New AlviRo.ButtonEx()
        Me.Btn_Down = New AlviRo.ButtonEx()
        Me.Btn_Up = New AlviRo.ButtonEx()
        Me.Btn_Delete = New AlviRo.ButtonEx()
        Me.Btn_Inset = New AlviRo.ButtonEx()
        Me.ListB_InsertProps = New System.Windows.Forms.ListBox()
        Me.Label2 = New AlviRo.LabelEx()
        Me.ListA_InsertProps = New System.Windows.Forms.ListBox()
        Me.Label1 = New AlviRo.LabelEx()
        Me.SuspendLayout()
        '
        'Btn_Close
        '
        Me.Btn_Close.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Close.Location = New System.Drawing.Point(597, 258)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Close.TabIndex = 37
        Me.Btn_Close.Text = "キャンセル"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_Apply
        '
        Me.Btn_Apply.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Apply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Apply.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Apply.Location = New System.Drawing.Point(511, 258)
        Me.Btn_Apply.Name = "Btn_Apply"
        Me.Btn_Apply.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Apply.TabIndex = 36
        Me.Btn_Apply.Text = "OK"
        Me.Btn_Apply.UseVisualStyleBackColor = True
        '
        'Btn_Down
        '
        Me.Btn_Down.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Down.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Down.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Down.Location = New System.Drawing.Point(597, 143)
        Me.Btn_Down.Name = "Btn_Down"
        Me.Btn_Down.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Down.TabIndex = 35
        Me.Btn_Down.Text = "▼　下へ"
        Me.Btn_Down.UseVisualStyleBackColor = True
        '
        'Btn_Up
        '
        Me.Btn_Up.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Up.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Up.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Up.Location = New System.Drawing.Point(597, 107)
        Me.Btn_Up.Name = "Btn_Up"
        Me.Btn_Up.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Up.TabIndex = 34
        Me.Btn_Up.Text = "▲　上へ"
        Me.Btn_Up.UseVisualStyleBackColor = True
        '
        'Btn_Delete
        '
        Me.Btn_Delete.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Delete.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Delete.Location = New System.Drawing.Point(263, 143)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Delete.TabIndex = 32
        Me.Btn_Delete.Text = " ≪ 削除"
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Btn_Inset
        '
        Me.Btn_Inset.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Inset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Inset.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Inset.Location = New System.Drawing.Point(263, 107)
        Me.Btn_Inset.Name = "Btn_Inset"
        Me.Btn_Inset.Size = New System.Drawing.Size(80, 30)
        Me.Btn_Inset.TabIndex = 31
        Me.Btn_Inset.Text = "追加 ≫"
        Me.Btn_Inset.UseVisualStyleBackColor = True
        '
        'ListB_InsertProps
        '
        Me.ListB_InsertProps.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListB_InsertProps.FormattingEnabled = True
        Me.ListB_InsertProps.ItemHeight = 17
        Me.ListB_InsertProps.Location = New System.Drawing.Point(349, 29)
        Me.ListB_InsertProps.Name = "ListB_InsertProps"
        Me.ListB_InsertProps.Size = New System.Drawing.Size(242, 225)
        Me.ListB_InsertProps.TabIndex = 33
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(346, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 17)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "QRコード化プロパティ項目"
        '
        'ListA_InsertProps
        '
        Me.ListA_InsertProps.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListA_InsertProps.FormattingEnabled = True
        Me.ListA_InsertProps.ItemHeight = 17
        Me.ListA_InsertProps.Location = New System.Drawing.Point(15, 29)
        Me.ListA_InsertProps.Name = "ListA_InsertProps"
        Me.ListA_InsertProps.Size = New System.Drawing.Size(242, 225)
        Me.ListA_InsertProps.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 17)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "参照可能プロパティ項目"
        '
        'CreateQRCodePorpertyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 300)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Apply)
        Me.Controls.Add(Me.Btn_Down)
        Me.Controls.Add(Me.Btn_Up)
        Me.Controls.Add(Me.Btn_Delete)
        Me.Controls.Add(Me.Btn_Inset)
        Me.Controls.Add(Me.ListB_InsertProps)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListA_InsertProps)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateQRCodePorpertyForm"
        Me.ShowIcon = False
        Me.Text = "プロパティ項目選択"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListB_InsertProps As System.Windows.Forms.ListBox
    Friend WithEvents ListA_InsertProps As System.Windows.Forms.ListBox
    Friend WithEvents Btn_Close As AlviRo.ButtonEx
    Friend WithEvents Btn_Apply As AlviRo.ButtonEx
    Friend WithEvents Btn_Down As AlviRo.ButtonEx
    Friend WithEvents Btn_Up As AlviRo.ButtonEx
    Friend WithEvents Btn_Delete As AlviRo.ButtonEx
    Friend WithEvents Btn_Inset As AlviRo.ButtonEx
    Friend WithEvents Label2 As AlviRo.LabelEx
    Friend WithEvents Label1 As AlviRo.LabelEx
End Class
