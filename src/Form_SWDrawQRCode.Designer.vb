<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_SWDrawQRCode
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.PropName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PropValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Exec = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Btn_Settings = New System.Windows.Forms.Button()
        Me.Btn_QRDsp = New System.Windows.Forms.Button()
        Me.ListB_3DModel = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_Config = New System.Windows.Forms.RadioButton()
        Me.RB_CustumInfo = New System.Windows.Forms.RadioButton()
        Me.RB_3D = New System.Windows.Forms.RadioButton()
        Me.RB_Draw = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CmbB_Separater = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropName, Me.PropValue})
        Me.DataGridView1.Location = New System.Drawing.Point(16, 195)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(444, 256)
        Me.DataGridView1.TabIndex = 7
        '
        'PropName
        '
        Me.PropName.HeaderText = "プロパティ名"
        Me.PropName.Name = "PropName"
        Me.PropName.ReadOnly = True
        Me.PropName.Width = 150
        '
        'PropValue
        '
        Me.PropValue.HeaderText = "値"
        Me.PropValue.Name = "PropValue"
        Me.PropValue.ReadOnly = True
        Me.PropValue.Width = 270
        '
        'Btn_Exec
        '
        Me.Btn_Exec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Exec.Location = New System.Drawing.Point(496, 440)
        Me.Btn_Exec.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Exec.Name = "Btn_Exec"
        Me.Btn_Exec.Size = New System.Drawing.Size(164, 42)
        Me.Btn_Exec.TabIndex = 18
        Me.Btn_Exec.Text = "QRコード挿入"
        Me.Btn_Exec.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Close.Location = New System.Drawing.Point(661, 440)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(164, 42)
        Me.Btn_Close.TabIndex = 19
        Me.Btn_Close.Text = "キャンセル"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_Settings
        '
        Me.Btn_Settings.Location = New System.Drawing.Point(263, 22)
        Me.Btn_Settings.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Settings.Name = "Btn_Settings"
        Me.Btn_Settings.Size = New System.Drawing.Size(140, 44)
        Me.Btn_Settings.TabIndex = 3
        Me.Btn_Settings.Text = "ﾌﾟﾛﾊﾟﾃｨ名設定"
        Me.Btn_Settings.UseVisualStyleBackColor = True
        '
        'Btn_QRDsp
        '
        Me.Btn_QRDsp.Location = New System.Drawing.Point(661, 356)
        Me.Btn_QRDsp.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QRDsp.Name = "Btn_QRDsp"
        Me.Btn_QRDsp.Size = New System.Drawing.Size(164, 42)
        Me.Btn_QRDsp.TabIndex = 17
        Me.Btn_QRDsp.Text = "QRｺｰﾄﾞ表示"
        Me.Btn_QRDsp.UseVisualStyleBackColor = True
        '
        'ListB_3DModel
        '
        Me.ListB_3DModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListB_3DModel.FormattingEnabled = True
        Me.ListB_3DModel.ItemHeight = 15
        Me.ListB_3DModel.Location = New System.Drawing.Point(8, 18)
        Me.ListB_3DModel.Margin = New System.Windows.Forms.Padding(4)
        Me.ListB_3DModel.Name = "ListB_3DModel"
        Me.ListB_3DModel.Size = New System.Drawing.Size(328, 49)
        Me.ListB_3DModel.TabIndex = 9
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.RB_3D)
        Me.GroupBox2.Controls.Add(Me.RB_Draw)
        Me.GroupBox2.Controls.Add(Me.Btn_Settings)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 18)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(423, 169)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "プロパティ値参照先"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RB_Config)
        Me.GroupBox3.Controls.Add(Me.RB_CustumInfo)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 78)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(229, 76)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'RB_Config
        '
        Me.RB_Config.AutoSize = True
        Me.RB_Config.Location = New System.Drawing.Point(17, 44)
        Me.RB_Config.Margin = New System.Windows.Forms.Padding(4)
        Me.RB_Config.Name = "RB_Config"
        Me.RB_Config.Size = New System.Drawing.Size(143, 19)
        Me.RB_Config.TabIndex = 6
        Me.RB_Config.TabStop = True
        Me.RB_Config.Text = "コンフィギュレーション"
        Me.RB_Config.UseVisualStyleBackColor = True
        '
        'RB_CustumInfo
        '
        Me.RB_CustumInfo.AutoSize = True
        Me.RB_CustumInfo.Location = New System.Drawing.Point(17, 19)
        Me.RB_CustumInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.RB_CustumInfo.Name = "RB_CustumInfo"
        Me.RB_CustumInfo.Size = New System.Drawing.Size(106, 19)
        Me.RB_CustumInfo.TabIndex = 5
        Me.RB_CustumInfo.TabStop = True
        Me.RB_CustumInfo.Text = "ユーザー定義"
        Me.RB_CustumInfo.UseVisualStyleBackColor = True
        '
        'RB_3D
        '
        Me.RB_3D.AutoSize = True
        Me.RB_3D.Location = New System.Drawing.Point(15, 50)
        Me.RB_3D.Margin = New System.Windows.Forms.Padding(4)
        Me.RB_3D.Name = "RB_3D"
        Me.RB_3D.Size = New System.Drawing.Size(126, 19)
        Me.RB_3D.TabIndex = 2
        Me.RB_3D.TabStop = True
        Me.RB_3D.Text = "参照先3Dモデル"
        Me.RB_3D.UseVisualStyleBackColor = True
        '
        'RB_Draw
        '
        Me.RB_Draw.AutoSize = True
        Me.RB_Draw.Location = New System.Drawing.Point(15, 22)
        Me.RB_Draw.Margin = New System.Windows.Forms.Padding(4)
        Me.RB_Draw.Name = "RB_Draw"
        Me.RB_Draw.Size = New System.Drawing.Size(58, 19)
        Me.RB_Draw.TabIndex = 1
        Me.RB_Draw.TabStop = True
        Me.RB_Draw.Text = "図面"
        Me.RB_Draw.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.ListB_3DModel)
        Me.GroupBox4.Location = New System.Drawing.Point(481, 18)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(346, 82)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "参照先3Dモデル"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CmbB_Separater)
        Me.GroupBox5.Location = New System.Drawing.Point(661, 110)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(164, 54)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "区切り文字"
        '
        'CmbB_Separater
        '
        Me.CmbB_Separater.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbB_Separater.FormattingEnabled = True
        Me.CmbB_Separater.ItemHeight = 15
        Me.CmbB_Separater.Location = New System.Drawing.Point(8, 22)
        Me.CmbB_Separater.Margin = New System.Windows.Forms.Padding(4)
        Me.CmbB_Separater.Name = "CmbB_Separater"
        Me.CmbB_Separater.Size = New System.Drawing.Size(148, 23)
        Me.CmbB_Separater.TabIndex = 15
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox6.Location = New System.Drawing.Point(481, 108)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(172, 54)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "QRコードサイズ(mm)"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(32, 23)
        Me.NumericUpDown1.Margin = New System.Windows.Forms.Padding(4)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(118, 22)
        Me.NumericUpDown1.TabIndex = 11
        Me.NumericUpDown1.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(661, 193)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(164, 164)
        Me.Panel2.TabIndex = 21
        '
        'Form_SWDrawQRCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(843, 488)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Btn_QRDsp)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Exec)
        Me.Controls.Add(Me.DataGridView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form_SWDrawQRCode"
        Me.Text = "図面QRコード作成"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Btn_Exec As System.Windows.Forms.Button
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents Btn_Settings As System.Windows.Forms.Button
    Friend WithEvents PropName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PropValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_QRDsp As System.Windows.Forms.Button
    Friend WithEvents ListB_3DModel As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Config As System.Windows.Forms.RadioButton
    Friend WithEvents RB_CustumInfo As System.Windows.Forms.RadioButton
    Friend WithEvents RB_3D As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Draw As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CmbB_Separater As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class
