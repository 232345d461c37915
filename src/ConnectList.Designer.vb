<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ConnectList
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CopyRuleButton As System.Windows.Forms.Button
	Public WithEvents ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Public WithEvents ListView1 As System.Windows.Forms.ListView
	Public WithEvents ChangeCondition As System.Windows.Forms.Button
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents DeleteRuleButton As System.Windows.Forms.Button
	Public WithEvents ChangeRuleButton As System.Windows.Forms.Button
	Public WithEvents NewRuleButton As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CopyRuleButton = New System.Windows.Forms.Button
        Me.ChangeCondition = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.DeleteRuleButton = New System.Windows.Forms.Button
        Me.ChangeRuleButton = New System.Windows.Forms.Button
        Me.NewRuleButton = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'CopyRuleButton
        '
        Me.CopyRuleButton.BackColor = System.Drawing.SystemColors.Control
        Me.CopyRuleButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CopyRuleButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CopyRuleButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CopyRuleButton.Location = New System.Drawing.Point(607, 49)
        Me.CopyRuleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CopyRuleButton.Name = "CopyRuleButton"
        Me.CopyRuleButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CopyRuleButton.Size = New System.Drawing.Size(113, 31)
        Me.CopyRuleButton.TabIndex = 6
        Me.CopyRuleButton.Text = "設定コピー"
        Me.ToolTip1.SetToolTip(Me.CopyRuleButton, "既にある設定を複写して別の設定を作成します。")
        Me.CopyRuleButton.UseVisualStyleBackColor = False
        '
        'ChangeCondition
        '
        Me.ChangeCondition.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeCondition.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeCondition.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChangeCondition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeCondition.Location = New System.Drawing.Point(607, 129)
        Me.ChangeCondition.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChangeCondition.Name = "ChangeCondition"
        Me.ChangeCondition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeCondition.Size = New System.Drawing.Size(113, 31)
        Me.ChangeCondition.TabIndex = 4
        Me.ChangeCondition.Text = "状態変更"
        Me.ToolTip1.SetToolTip(Me.ChangeCondition, "設定の有効・無効を切り替えます。")
        Me.ChangeCondition.UseVisualStyleBackColor = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(607, 381)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(113, 31)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me.CloseButton, "受信メール設定一覧を終了します。")
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'DeleteRuleButton
        '
        Me.DeleteRuleButton.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteRuleButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DeleteRuleButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteRuleButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DeleteRuleButton.Location = New System.Drawing.Point(607, 169)
        Me.DeleteRuleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DeleteRuleButton.Name = "DeleteRuleButton"
        Me.DeleteRuleButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeleteRuleButton.Size = New System.Drawing.Size(113, 31)
        Me.DeleteRuleButton.TabIndex = 2
        Me.DeleteRuleButton.Text = "削除"
        Me.ToolTip1.SetToolTip(Me.DeleteRuleButton, "設定を削除します。")
        Me.DeleteRuleButton.UseVisualStyleBackColor = False
        '
        'ChangeRuleButton
        '
        Me.ChangeRuleButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeRuleButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeRuleButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChangeRuleButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeRuleButton.Location = New System.Drawing.Point(607, 89)
        Me.ChangeRuleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChangeRuleButton.Name = "ChangeRuleButton"
        Me.ChangeRuleButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeRuleButton.Size = New System.Drawing.Size(113, 31)
        Me.ChangeRuleButton.TabIndex = 1
        Me.ChangeRuleButton.Text = "設定変更"
        Me.ToolTip1.SetToolTip(Me.ChangeRuleButton, "既にある設定の内容を変更します。")
        Me.ChangeRuleButton.UseVisualStyleBackColor = False
        '
        'NewRuleButton
        '
        Me.NewRuleButton.BackColor = System.Drawing.SystemColors.Control
        Me.NewRuleButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.NewRuleButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NewRuleButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NewRuleButton.Location = New System.Drawing.Point(607, 9)
        Me.NewRuleButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NewRuleButton.Name = "NewRuleButton"
        Me.NewRuleButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NewRuleButton.Size = New System.Drawing.Size(113, 31)
        Me.NewRuleButton.TabIndex = 0
        Me.NewRuleButton.Text = "新規設定"
        Me.ToolTip1.SetToolTip(Me.NewRuleButton, "新しい設定を行います。")
        Me.NewRuleButton.UseVisualStyleBackColor = False
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.Window
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_1, Me.ColumnHeader_2, Me.ColumnHeader_3, Me.ColumnHeader_4})
        Me.ListView1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListView1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListView1.FullRowSelect = True
        Me.ListView1.LabelEdit = True
        Me.ListView1.LabelWrap = False
        Me.ListView1.Location = New System.Drawing.Point(14, 10)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(573, 402)
        Me.ListView1.TabIndex = 5
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader_1
        '
        Me.ColumnHeader_1.Text = "設定名"
        Me.ColumnHeader_1.Width = 200
        '
        'ColumnHeader_2
        '
        Me.ColumnHeader_2.Text = "POP3サーバー名"
        Me.ColumnHeader_2.Width = 200
        '
        'ColumnHeader_3
        '
        Me.ColumnHeader_3.Text = "アカウント"
        Me.ColumnHeader_3.Width = 90
        '
        'ColumnHeader_4
        '
        Me.ColumnHeader_4.Text = "状態"
        '
        'ConnectList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(739, 428)
        Me.Controls.Add(Me.CopyRuleButton)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ChangeCondition)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DeleteRuleButton)
        Me.Controls.Add(Me.ChangeRuleButton)
        Me.Controls.Add(Me.NewRuleButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConnectList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "接続先一覧"
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader_4 As System.Windows.Forms.ColumnHeader
#End Region 
End Class
