''' <summary>
''' A small notice: one message and an OK button, titled with the assembly name. The licensing,
''' trial, trial-end and version dialogs show their texts through it.
''' </summary>
Friend Class DialogNotice
    Inherits System.Windows.Forms.Form

    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Message = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Message
        '
        Me.Message.Location = New System.Drawing.Point(16, 16)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(420, 90)
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(356, 112)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 26)
        Me.OK_Button.Text = "OK"
        '
        'DialogNotice
        '
        Me.AcceptButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(452, 152)
        Me.Controls.Add(Me.Message)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = _AssemblyName
        Me.ResumeLayout(False)
    End Sub
End Class
