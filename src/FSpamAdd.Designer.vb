<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSpamAdd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FSpamAdd))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFrom = New System.Windows.Forms.RichTextBox
        Me.txtSubject = New System.Windows.Forms.RichTextBox
        Me.AddBlackList = New System.Windows.Forms.RadioButton
        Me.AddWhiteList = New System.Windows.Forms.RadioButton
        Me.AddSpamKeyword = New System.Windows.Forms.RadioButton
        Me.Action_Button = New System.Windows.Forms.Button
        Me.Close_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "From"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Subject"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(85, 38)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(407, 27)
        Me.txtFrom.TabIndex = 4
        Me.txtFrom.Text = ""
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(85, 71)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(406, 29)
        Me.txtSubject.TabIndex = 5
        Me.txtSubject.Text = ""
        '
        'AddBlackList
        '
        Me.AddBlackList.AutoSize = True
        Me.AddBlackList.Location = New System.Drawing.Point(85, 118)
        Me.AddBlackList.Name = "AddBlackList"
        Me.AddBlackList.Size = New System.Drawing.Size(322, 19)
        Me.AddBlackList.TabIndex = 6
        Me.AddBlackList.TabStop = True
        Me.AddBlackList.Text = "Fromのメールアドレス（またはその一部）をブラックリストに追加"
        Me.AddBlackList.UseVisualStyleBackColor = True
        '
        'AddWhiteList
        '
        Me.AddWhiteList.AutoSize = True
        Me.AddWhiteList.Location = New System.Drawing.Point(85, 143)
        Me.AddWhiteList.Name = "AddWhiteList"
        Me.AddWhiteList.Size = New System.Drawing.Size(326, 19)
        Me.AddWhiteList.TabIndex = 7
        Me.AddWhiteList.TabStop = True
        Me.AddWhiteList.Text = "Fromのメールアドレス（またはその一部）をホワイトリストに追加"
        Me.AddWhiteList.UseVisualStyleBackColor = True
        '
        'AddSpamKeyword
        '
        Me.AddSpamKeyword.AutoSize = True
        Me.AddSpamKeyword.Location = New System.Drawing.Point(85, 168)
        Me.AddSpamKeyword.Name = "AddSpamKeyword"
        Me.AddSpamKeyword.Size = New System.Drawing.Size(341, 19)
        Me.AddSpamKeyword.TabIndex = 8
        Me.AddSpamKeyword.TabStop = True
        Me.AddSpamKeyword.Text = "Subjectの文字列（またはその一部）をスパム判定文字列に追加"
        Me.AddSpamKeyword.UseVisualStyleBackColor = True
        '
        'Action_Button
        '
        Me.Action_Button.Location = New System.Drawing.Point(283, 216)
        Me.Action_Button.Name = "Action_Button"
        Me.Action_Button.Size = New System.Drawing.Size(93, 32)
        Me.Action_Button.TabIndex = 9
        Me.Action_Button.Text = "実行"
        Me.Action_Button.UseVisualStyleBackColor = True
        '
        'Close_Button
        '
        Me.Close_Button.Location = New System.Drawing.Point(396, 216)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(95, 34)
        Me.Close_Button.TabIndex = 10
        Me.Close_Button.Text = "閉じる"
        Me.Close_Button.UseVisualStyleBackColor = True
        '
        'FSpamAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 262)
        Me.Controls.Add(Me.Close_Button)
        Me.Controls.Add(Me.Action_Button)
        Me.Controls.Add(Me.AddSpamKeyword)
        Me.Controls.Add(Me.AddWhiteList)
        Me.Controls.Add(Me.AddBlackList)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSpamAdd"
        Me.Text = "スパム判定条件追加"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.RichTextBox
    Friend WithEvents txtSubject As System.Windows.Forms.RichTextBox
    Friend WithEvents AddBlackList As System.Windows.Forms.RadioButton
    Friend WithEvents AddWhiteList As System.Windows.Forms.RadioButton
    Friend WithEvents AddSpamKeyword As System.Windows.Forms.RadioButton
    Friend WithEvents Action_Button As System.Windows.Forms.Button
    Friend WithEvents Close_Button As System.Windows.Forms.Button
End Class
