Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FRegist
#Region "Windows フォーム デザイナによって生成されたコード "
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
    Public WithEvents Label_POP3Port As System.Windows.Forms.Label
    Public WithEvents Label_POP3Server As System.Windows.Forms.Label
    Public WithEvents Label_POP3Account As System.Windows.Forms.Label
    Public WithEvents Label_POP3PassWord As System.Windows.Forms.Label
    Public WithEvents ApopCheck As System.Windows.Forms.CheckBox
    Public WithEvents POP3Port As System.Windows.Forms.TextBox
    Public WithEvents POP3Server As System.Windows.Forms.TextBox
    Public WithEvents POP3Account As System.Windows.Forms.TextBox
    Public WithEvents POP3PassWord As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents ValidityCheck As System.Windows.Forms.CheckBox
    Public WithEvents Ok_Button As System.Windows.Forms.Button
    Public WithEvents SettingID As System.Windows.Forms.TextBox
    Public WithEvents _Label30_0 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRegist))
        Me.ApopCheck = New System.Windows.Forms.CheckBox()
        Me.POP3Port = New System.Windows.Forms.TextBox()
        Me.POP3Server = New System.Windows.Forms.TextBox()
        Me.POP3Account = New System.Windows.Forms.TextBox()
        Me.POP3PassWord = New System.Windows.Forms.TextBox()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Label_Port = New System.Windows.Forms.Label()
        Me.SSLCheck = New System.Windows.Forms.CheckBox()
        Me.Label_POP3Port = New System.Windows.Forms.Label()
        Me.Label_POP3Server = New System.Windows.Forms.Label()
        Me.Label_POP3Account = New System.Windows.Forms.Label()
        Me.Label_POP3PassWord = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.BlackAddress = New System.Windows.Forms.RichTextBox()
        Me.WhiteAddress = New System.Windows.Forms.RichTextBox()
        Me.SpamKeyword = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage6 = New System.Windows.Forms.TabPage()
        Me.NewMsgOnlyCheck = New System.Windows.Forms.CheckBox()
        Me.MailDeleteCheck = New System.Windows.Forms.CheckBox()
        Me.Label_FileFolder = New System.Windows.Forms.Label()
        Me.SoundFilePath = New System.Windows.Forms.TextBox()
        Me.Refer_Button = New System.Windows.Forms.Button()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.ValidityCheck = New System.Windows.Forms.CheckBox()
        Me.Ok_Button = New System.Windows.Forms.Button()
        Me.SettingID = New System.Windows.Forms.TextBox()
        Me._Label30_0 = New System.Windows.Forms.Label()
        Me.Setting_Name = New System.Windows.Forms.TextBox()
        Me.Label_SettingName = New System.Windows.Forms.Label()
        Me.ToolTip_FRegist = New System.Windows.Forms.ToolTip(Me.components)
        Me.TestButton = New System.Windows.Forms.Button()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me._SSTab1_TabPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ApopCheck
        '
        Me.ApopCheck.BackColor = System.Drawing.SystemColors.Control
        Me.ApopCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.ApopCheck.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ApopCheck, "ApopCheck")
        Me.ApopCheck.Name = "ApopCheck"
        Me.ToolTip_FRegist.SetToolTip(Me.ApopCheck, resources.GetString("ApopCheck.ToolTip"))
        Me.ApopCheck.UseVisualStyleBackColor = False
        '
        'POP3Port
        '
        Me.POP3Port.AcceptsReturn = True
        Me.POP3Port.BackColor = System.Drawing.SystemColors.Window
        Me.POP3Port.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.POP3Port, "POP3Port")
        Me.POP3Port.ForeColor = System.Drawing.SystemColors.WindowText
        Me.POP3Port.Name = "POP3Port"
        Me.ToolTip_FRegist.SetToolTip(Me.POP3Port, resources.GetString("POP3Port.ToolTip"))
        '
        'POP3Server
        '
        Me.POP3Server.AcceptsReturn = True
        Me.POP3Server.BackColor = System.Drawing.SystemColors.Window
        Me.POP3Server.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.POP3Server, "POP3Server")
        Me.POP3Server.ForeColor = System.Drawing.SystemColors.WindowText
        Me.POP3Server.Name = "POP3Server"
        Me.ToolTip_FRegist.SetToolTip(Me.POP3Server, resources.GetString("POP3Server.ToolTip"))
        '
        'POP3Account
        '
        Me.POP3Account.AcceptsReturn = True
        Me.POP3Account.BackColor = System.Drawing.SystemColors.Window
        Me.POP3Account.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.POP3Account, "POP3Account")
        Me.POP3Account.ForeColor = System.Drawing.SystemColors.WindowText
        Me.POP3Account.Name = "POP3Account"
        Me.ToolTip_FRegist.SetToolTip(Me.POP3Account, resources.GetString("POP3Account.ToolTip"))
        '
        'POP3PassWord
        '
        Me.POP3PassWord.AcceptsReturn = True
        Me.POP3PassWord.BackColor = System.Drawing.SystemColors.Window
        Me.POP3PassWord.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.POP3PassWord, "POP3PassWord")
        Me.POP3PassWord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.POP3PassWord.Name = "POP3PassWord"
        Me.ToolTip_FRegist.SetToolTip(Me.POP3PassWord, resources.GetString("POP3PassWord.ToolTip"))
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage6)
        resources.ApplyResources(Me.SSTab1, "SSTab1")
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 2
        Me.ToolTip_FRegist.SetToolTip(Me.SSTab1, resources.GetString("SSTab1.ToolTip"))
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.TestButton)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label_Port)
        Me._SSTab1_TabPage0.Controls.Add(Me.SSLCheck)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label_POP3Port)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label_POP3Server)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label_POP3Account)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label_POP3PassWord)
        Me._SSTab1_TabPage0.Controls.Add(Me.ApopCheck)
        Me._SSTab1_TabPage0.Controls.Add(Me.POP3Port)
        Me._SSTab1_TabPage0.Controls.Add(Me.POP3Server)
        Me._SSTab1_TabPage0.Controls.Add(Me.POP3Account)
        Me._SSTab1_TabPage0.Controls.Add(Me.POP3PassWord)
        resources.ApplyResources(Me._SSTab1_TabPage0, "_SSTab1_TabPage0")
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        '
        'Label_Port
        '
        resources.ApplyResources(Me.Label_Port, "Label_Port")
        Me.Label_Port.Name = "Label_Port"
        '
        'SSLCheck
        '
        resources.ApplyResources(Me.SSLCheck, "SSLCheck")
        Me.SSLCheck.Name = "SSLCheck"
        Me.ToolTip_FRegist.SetToolTip(Me.SSLCheck, resources.GetString("SSLCheck.ToolTip"))
        Me.SSLCheck.UseVisualStyleBackColor = True
        '
        'Label_POP3Port
        '
        Me.Label_POP3Port.BackColor = System.Drawing.SystemColors.Control
        Me.Label_POP3Port.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label_POP3Port, "Label_POP3Port")
        Me.Label_POP3Port.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_POP3Port.Name = "Label_POP3Port"
        '
        'Label_POP3Server
        '
        Me.Label_POP3Server.BackColor = System.Drawing.SystemColors.Control
        Me.Label_POP3Server.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label_POP3Server, "Label_POP3Server")
        Me.Label_POP3Server.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_POP3Server.Name = "Label_POP3Server"
        '
        'Label_POP3Account
        '
        Me.Label_POP3Account.BackColor = System.Drawing.SystemColors.Control
        Me.Label_POP3Account.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label_POP3Account, "Label_POP3Account")
        Me.Label_POP3Account.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_POP3Account.Name = "Label_POP3Account"
        '
        'Label_POP3PassWord
        '
        Me.Label_POP3PassWord.BackColor = System.Drawing.SystemColors.Control
        Me.Label_POP3PassWord.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Label_POP3PassWord, "Label_POP3PassWord")
        Me.Label_POP3PassWord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_POP3PassWord.Name = "Label_POP3PassWord"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.BlackAddress)
        Me._SSTab1_TabPage1.Controls.Add(Me.WhiteAddress)
        Me._SSTab1_TabPage1.Controls.Add(Me.SpamKeyword)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label3)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label1)
        Me._SSTab1_TabPage1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me._SSTab1_TabPage1, "_SSTab1_TabPage1")
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        '
        'BlackAddress
        '
        resources.ApplyResources(Me.BlackAddress, "BlackAddress")
        Me.BlackAddress.Name = "BlackAddress"
        Me.ToolTip_FRegist.SetToolTip(Me.BlackAddress, resources.GetString("BlackAddress.ToolTip"))
        '
        'WhiteAddress
        '
        resources.ApplyResources(Me.WhiteAddress, "WhiteAddress")
        Me.WhiteAddress.Name = "WhiteAddress"
        Me.ToolTip_FRegist.SetToolTip(Me.WhiteAddress, resources.GetString("WhiteAddress.ToolTip"))
        '
        'SpamKeyword
        '
        resources.ApplyResources(Me.SpamKeyword, "SpamKeyword")
        Me.SpamKeyword.Name = "SpamKeyword"
        Me.ToolTip_FRegist.SetToolTip(Me.SpamKeyword, resources.GetString("SpamKeyword.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip_FRegist.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip_FRegist.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip_FRegist.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        '_SSTab1_TabPage6
        '
        Me._SSTab1_TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage6.Controls.Add(Me.NewMsgOnlyCheck)
        Me._SSTab1_TabPage6.Controls.Add(Me.MailDeleteCheck)
        Me._SSTab1_TabPage6.Controls.Add(Me.Label_FileFolder)
        Me._SSTab1_TabPage6.Controls.Add(Me.SoundFilePath)
        Me._SSTab1_TabPage6.Controls.Add(Me.Refer_Button)
        resources.ApplyResources(Me._SSTab1_TabPage6, "_SSTab1_TabPage6")
        Me._SSTab1_TabPage6.Name = "_SSTab1_TabPage6"
        '
        'NewMsgOnlyCheck
        '
        Me.NewMsgOnlyCheck.BackColor = System.Drawing.SystemColors.Control
        Me.NewMsgOnlyCheck.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.NewMsgOnlyCheck, "NewMsgOnlyCheck")
        Me.NewMsgOnlyCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NewMsgOnlyCheck.Name = "NewMsgOnlyCheck"
        Me.ToolTip_FRegist.SetToolTip(Me.NewMsgOnlyCheck, resources.GetString("NewMsgOnlyCheck.ToolTip"))
        Me.NewMsgOnlyCheck.UseVisualStyleBackColor = False
        '
        'MailDeleteCheck
        '
        Me.MailDeleteCheck.BackColor = System.Drawing.SystemColors.Control
        Me.MailDeleteCheck.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.MailDeleteCheck, "MailDeleteCheck")
        Me.MailDeleteCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailDeleteCheck.Name = "MailDeleteCheck"
        Me.ToolTip_FRegist.SetToolTip(Me.MailDeleteCheck, resources.GetString("MailDeleteCheck.ToolTip"))
        Me.MailDeleteCheck.UseVisualStyleBackColor = False
        '
        'Label_FileFolder
        '
        resources.ApplyResources(Me.Label_FileFolder, "Label_FileFolder")
        Me.Label_FileFolder.Name = "Label_FileFolder"
        '
        'SoundFilePath
        '
        resources.ApplyResources(Me.SoundFilePath, "SoundFilePath")
        Me.SoundFilePath.Name = "SoundFilePath"
        '
        'Refer_Button
        '
        resources.ApplyResources(Me.Refer_Button, "Refer_Button")
        Me.Refer_Button.Name = "Refer_Button"
        Me.Refer_Button.UseVisualStyleBackColor = True
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.CancelButton_Renamed, "CancelButton_Renamed")
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'ValidityCheck
        '
        Me.ValidityCheck.BackColor = System.Drawing.SystemColors.Control
        Me.ValidityCheck.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.ValidityCheck, "ValidityCheck")
        Me.ValidityCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ValidityCheck.Name = "ValidityCheck"
        Me.ToolTip_FRegist.SetToolTip(Me.ValidityCheck, resources.GetString("ValidityCheck.ToolTip"))
        Me.ValidityCheck.UseVisualStyleBackColor = False
        '
        'Ok_Button
        '
        Me.Ok_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Ok_Button.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Ok_Button, "Ok_Button")
        Me.Ok_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Ok_Button.Name = "Ok_Button"
        Me.Ok_Button.UseVisualStyleBackColor = False
        '
        'SettingID
        '
        Me.SettingID.AcceptsReturn = True
        Me.SettingID.BackColor = System.Drawing.SystemColors.Window
        Me.SettingID.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.SettingID, "SettingID")
        Me.SettingID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SettingID.Name = "SettingID"
        Me.SettingID.TabStop = False
        '
        '_Label30_0
        '
        Me._Label30_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label30_0.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._Label30_0, "_Label30_0")
        Me._Label30_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label30_0.Name = "_Label30_0"
        '
        'Setting_Name
        '
        resources.ApplyResources(Me.Setting_Name, "Setting_Name")
        Me.Setting_Name.Name = "Setting_Name"
        Me.ToolTip_FRegist.SetToolTip(Me.Setting_Name, resources.GetString("Setting_Name.ToolTip"))
        '
        'Label_SettingName
        '
        resources.ApplyResources(Me.Label_SettingName, "Label_SettingName")
        Me.Label_SettingName.Name = "Label_SettingName"
        '
        'TestButton
        '
        resources.ApplyResources(Me.TestButton, "TestButton")
        Me.TestButton.Name = "TestButton"
        Me.TestButton.UseVisualStyleBackColor = True
        '
        'FRegist
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Label_SettingName)
        Me.Controls.Add(Me.Setting_Name)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.ValidityCheck)
        Me.Controls.Add(Me.Ok_Button)
        Me.Controls.Add(Me.SettingID)
        Me.Controls.Add(Me._Label30_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRegist"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        Me._SSTab1_TabPage6.ResumeLayout(False)
        Me._SSTab1_TabPage6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Setting_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label_SettingName As System.Windows.Forms.Label
    Friend WithEvents SSLCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label_Port As System.Windows.Forms.Label
    Friend WithEvents _SSTab1_TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents ToolTip_FRegist As System.Windows.Forms.ToolTip
    Friend WithEvents Label_FileFolder As System.Windows.Forms.Label
    Friend WithEvents SoundFilePath As TextBox
    Friend WithEvents Refer_Button As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents WhiteAddress As RichTextBox
    Friend WithEvents SpamKeyword As RichTextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents BlackAddress As RichTextBox
    Public WithEvents NewMsgOnlyCheck As CheckBox
    Public WithEvents MailDeleteCheck As CheckBox
    Friend WithEvents TestButton As Button
#End Region
End Class
