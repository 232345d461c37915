''' <summary>
''' 登録 → ライセンス: the serial key. Only the key that Serial_Formation makes from the stored user
''' information is taken; it is stored in three parts and the program leaves trial mode.
''' </summary>
Friend Class RegLicense
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label_SerialKey As System.Windows.Forms.Label
    Friend WithEvents SerialKey As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label_SerialKey = New System.Windows.Forms.Label
        Me.SerialKey = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label_SerialKey
        '
        Me.Label_SerialKey.Location = New System.Drawing.Point(16, 19)
        Me.Label_SerialKey.Size = New System.Drawing.Size(130, 20)
        Me.Label_SerialKey.Text = "シリアルキー（18文字）"
        '
        'SerialKey
        '
        Me.SerialKey.Location = New System.Drawing.Point(150, 16)
        Me.SerialKey.MaxLength = 18
        Me.SerialKey.Size = New System.Drawing.Size(250, 23)
        Me.SerialKey.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(234, 56)
        Me.OK_Button.Size = New System.Drawing.Size(80, 26)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(320, 56)
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 26)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "キャンセル"
        '
        'RegLicense
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(416, 98)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label_SerialKey, Me.SerialKey, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegLicense"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = _AssemblyName
        Me.ResumeLayout(False)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Trim drops spaces around a pasted key, and MaxLength already limits typing to 18
        ' characters.
        Dim strKey As String = SerialKey.Text.Trim

        If DishonestCheck(strKey) = 1 Then
            MessageBox.Show("このシリアルキーは使用できません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If
        ' The key is made from the group name when one is set, as FMailDel_Load checks it.
        If String.IsNullOrEmpty(RegGroupName) Then
            ' A non-empty group name replaces the user name as Parts1, and the code number is
            ' always Parts2.
            SerialCode = Serial_Formation(RegUserName, RegCodeNumber, 1)
        Else
            SerialCode = Serial_Formation(RegGroupName, RegCodeNumber, 1)
        End If
        ' The comparison is case-sensitive, and Serial_Formation returns uppercase hex, so a
        ' lowercase key is rejected.
        If strKey <> SerialCode Then
            MessageBox.Show("シリアルキーが正しくありません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        ' After the match strKey equals SerialCode, which always has 18 characters, so these 5/5/8
        ' substrings cannot run past the end.
        RegSerialKey1 = strKey.Substring(0, 5)
        RegSerialKey2 = strKey.Substring(5, 5)
        RegSerialKey3 = strKey.Substring(10, 8)
        ClassRegistry.setSerialValue()
        ModeFlag = 1
        FMailDel.mnuRegKey.Enabled = False
        MessageBox.Show("ライセンスを登録しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub
End Class
