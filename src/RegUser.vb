''' <summary>
''' 登録 → ユーザー情報: the user name, group name (optional) and code number that the serial key
''' is made from. OK stores them and enables the licence menu.
''' </summary>
Friend Class RegUser
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label_UserName As System.Windows.Forms.Label
    Friend WithEvents Label_GroupName As System.Windows.Forms.Label
    Friend WithEvents Label_CodeNumber As System.Windows.Forms.Label
    Friend WithEvents UserName As System.Windows.Forms.TextBox
    Friend WithEvents GroupName As System.Windows.Forms.TextBox
    Friend WithEvents CodeNumber As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label_UserName = New System.Windows.Forms.Label
        Me.Label_GroupName = New System.Windows.Forms.Label
        Me.Label_CodeNumber = New System.Windows.Forms.Label
        Me.UserName = New System.Windows.Forms.TextBox
        Me.GroupName = New System.Windows.Forms.TextBox
        Me.CodeNumber = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label_UserName
        '
        Me.Label_UserName.Location = New System.Drawing.Point(16, 19)
        Me.Label_UserName.Size = New System.Drawing.Size(130, 20)
        Me.Label_UserName.Text = "ユーザー名"
        '
        'Label_GroupName
        '
        Me.Label_GroupName.Location = New System.Drawing.Point(16, 51)
        Me.Label_GroupName.Size = New System.Drawing.Size(130, 20)
        Me.Label_GroupName.Text = "グループ名（任意）"
        '
        'Label_CodeNumber
        '
        Me.Label_CodeNumber.Location = New System.Drawing.Point(16, 83)
        Me.Label_CodeNumber.Size = New System.Drawing.Size(130, 20)
        Me.Label_CodeNumber.Text = "コード番号"
        '
        'UserName
        '
        Me.UserName.Location = New System.Drawing.Point(150, 16)
        Me.UserName.Size = New System.Drawing.Size(250, 23)
        Me.UserName.TabIndex = 0
        '
        'GroupName
        '
        Me.GroupName.Location = New System.Drawing.Point(150, 48)
        Me.GroupName.Size = New System.Drawing.Size(250, 23)
        Me.GroupName.TabIndex = 1
        '
        'CodeNumber
        '
        Me.CodeNumber.Location = New System.Drawing.Point(150, 80)
        Me.CodeNumber.Size = New System.Drawing.Size(250, 23)
        Me.CodeNumber.TabIndex = 2
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(234, 120)
        Me.OK_Button.Size = New System.Drawing.Size(80, 26)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(320, 120)
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 26)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "キャンセル"
        '
        'RegUser
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(416, 162)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label_UserName, Me.Label_GroupName, Me.Label_CodeNumber, Me.UserName, Me.GroupName, Me.CodeNumber, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegUser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = _AssemblyName
        Me.ResumeLayout(False)
    End Sub

    Private Sub RegUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The fields show whatever the shared registration globals hold, such as the values
        ' getMasterValue read.
        UserName.Text = RegUserName
        GroupName.Text = RegGroupName
        CodeNumber.Text = RegCodeNumber
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The user name and the code number make the serial key, so neither may be empty.
        If UserName.Text.Trim = "" Then
            MessageBox.Show("「ユーザー名」を入力してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            UserName.Focus()
            Exit Sub
        End If
        If CodeNumber.Text.Trim = "" Then
            MessageBox.Show("「コード番号」を入力してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            CodeNumber.Focus()
            Exit Sub
        End If

        ' The trimmed text is stored so that the key computed later in RegLicense uses the same
        ' characters; the group name may stay empty.
        RegUserName = UserName.Text.Trim
        RegGroupName = GroupName.Text.Trim
        RegCodeNumber = CodeNumber.Text.Trim
        ' The globals are assigned first because setMasterValue writes them to the registry.
        ClassRegistry.setMasterValue()

        ' Saving user information unlocks the licence-key and clear menus on the main form.
        FMailDel.mnuRegKey.Enabled = True
        FMailDel.mnuRegClear.Enabled = True
        Me.Close()
    End Sub
End Class
