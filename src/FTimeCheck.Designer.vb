<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTimeCheck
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.LzanDate = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Ck_KeIZoku = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(374, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "現在ご使用中の　SolidWorks　Collection　KIT　のライセンス有効期間は"
        '
        'LzanDate
        '
        Me.LzanDate.Location = New System.Drawing.Point(30, 36)
        Me.LzanDate.Name = "LzanDate"
        Me.LzanDate.Size = New System.Drawing.Size(351, 49)
        Me.LzanDate.TabIndex = 1
        Me.LzanDate.Text = "残り14日間です"
        Me.LzanDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(167, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(74, 38)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "ＯＫ"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Ck_KeIZoku
        '
        Me.Ck_KeIZoku.AutoSize = True
        Me.Ck_KeIZoku.Location = New System.Drawing.Point(249, 137)
        Me.Ck_KeIZoku.Name = "Ck_KeIZoku"
        Me.Ck_KeIZoku.Size = New System.Drawing.Size(173, 16)
        Me.Ck_KeIZoku.TabIndex = 3
        Me.Ck_KeIZoku.Text = "以降このメッセージを表示しない"
        Me.Ck_KeIZoku.UseVisualStyleBackColor = True
        '
        'FTimeCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.Ck_KeIZoku)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LzanDate)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FTimeCheck"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ライセンス有効期間確認 "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LzanDate As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Ck_KeIZoku As System.Windows.Forms.CheckBox
End Class
