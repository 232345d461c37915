' Provides the dialog for adding, changing or copying one mail-check rule, whose fields live in
' shared arrays such as SettingName, Server, Port and Validity, indexed by rule up to RuleCount.
' Load reads intFRegistOpenMode to decide whether to start blank or fill the form from the rule
' named by TargetSetting. OK checks for a duplicate name, then for required fields, and only then
' calls Arrange_Addition or Arrange_Change. Every close calls ClassRegistry.setRegistryValue and
' rebuilds the ConnectList list view from the arrays. The SSL and APOP boxes exclude each other
' and reset the port, which is why Load sets them before the stored port.
#Region "Imports"
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.StringWriter
Imports ADODB
#End Region
Friend Class FRegist
    Inherits System.Windows.Forms.Form

#Region "単体機能"
    Dim DataEnvironment1 As New ADODB.Connection
    Dim regist As ADODB.Recordset
    ''' <summary>
    ''' Counts the blank required fields found by the latest TextCheck run. It is reset to 0 at the
    ''' start of each run, and at most five fields add to it.
    ''' </summary>
    Dim NotDataCnt As Byte
    Dim rst As ADODB.Recordset

    ''' <summary>
    ''' Acts only while the box is unchecked: OK checks it and Cancel leaves it unchecked. A box
    ''' that is already checked is left alone here.
    ''' </summary>
    Private Sub NewMsgOnly_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If MessageBox.Show("未読メールのみ処理しますがよろしいですか？", _AssemblyName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.OK Then
                NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Scans the first RuleCount names for an exact, case-sensitive match with the entered name,
    ''' with no trimming. Returns 1 after warning and focusing the name field, 0 when no rule
    ''' matches, and -1 on any exception, which Ok_Button reports with its own message.
    ''' </summary>
    Private Function ChkSetting() As Int16
        Try
            Dim i As Int16
            For i = 0 To RuleCount - 1
                If SettingName(i) = Setting_Name.Text Then
                    MessageBox.Show("同じ接続設定名が既にあります。別の設定名に変更してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Setting_Name.Focus()
                    Return 1
                End If
            Next
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Tests five fields in the order name, port, password, account, server. Each blank field
    ''' overwrites target, so the last blank one in that order is the one reported. For example, a
    ''' blank name and a blank server give the server message and focus. Returns 1 on any blank
    ''' field or exception, otherwise 0.
    ''' </summary>
    Private Function TextCheck() As Int16
        Dim target As Object = Nothing
        Dim strTarget As String = ""
        Dim intServerError As Byte = 0
        Dim strTargetName As String = ""

        NotDataCnt = 0
        Try
            If Setting_Name.Text.Trim = "" Then
                target = Setting_Name
                strTargetName = "設定名"
                NotDataCnt = NotDataCnt + 1
            End If
            If POP3Port.Text.Trim = "" Then
                target = POP3Port
                strTargetName = "POP3ポート番号"
                NotDataCnt = NotDataCnt + 1
            Else
                intServerError = intServerError + 1
            End If
            If POP3PassWord.Text.Trim = "" Then
                target = POP3PassWord
                strTargetName = "パスワード"
                NotDataCnt = NotDataCnt + 1
            End If
            If POP3Account.Text.Trim = "" Then
                target = POP3Account
                strTargetName = "アカウント"
                NotDataCnt = NotDataCnt + 1
            End If
            If POP3Server.Text.Trim = "" Then
                target = POP3Server
                strTargetName = "POP3サーバー名"
                NotDataCnt = NotDataCnt + 1
            End If
            If NotDataCnt > 0 Then
                ' Reads the control's Name late-bound, which Option Strict Off allows, to choose
                ' the wording. Names in the first list ask the user to enter, the second list to
                ' select, and any other name gets the combined wording.
                Select Case target.name
                    Case "SettingName", "subject", "defFileName", "defServerName", "defDatabaseName", "defServerName", "POP3Port", "strPop3Password", "Email", "server"
                        MessageBox.Show("「" & strTargetName & "」を入力してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case "MarkList", "subCsvEdit", "MessageFld", "CollateTypeList", "CollateFld", "MarkFld", "dbFileType", "defTableName", "Option3", "mainLinkName", "subLinkName", "subTableName", "subExcelFileName", "subTable1LinkName", "subTable2LinkName", "subTableName2", "subExcelFileName2"
                        MessageBox.Show("「" & strTargetName & "」を選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case Else
                        MessageBox.Show("「" & strTargetName & "」を入力(選択)してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
                ' Moves focus to the same field the message named.
                target.Focus()
                Return 1
            End If
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Integer division turns the flag values into small codes. A left button (&amp;H100000) gives
    ''' Shift 1 and a right button (&amp;H200000) gives 2; Control alone (&amp;H20000) gives Ctrl 2.
    ''' The position is converted from pixels to twips, and none of these locals is used further
    ''' here.
    ''' </summary>
    Private Sub ValidityCheck_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ValidityCheck.MouseDown
        Dim Shift As Int16 = eventArgs.Button \ &H100000
        Dim Ctrl As Int16 = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
    End Sub

    ''' <summary>
    ''' Returns the tab control to its first page, and swallows any exception.
    ''' </summary>
    Private Sub FRegist_Activation()
        Try
            SSTab1.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, including Cancel, so the registry write and the list rebuild happen
    ''' even when nothing was saved.
    ''' </summary>
    Private Sub FRegist_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call ClassRegistry.setRegistryValue()
        ConnectList.ListView1.Items.Clear()
        Dim ItemH, i As Short
        Dim str() As String
        Dim StrValidity As String
        For i = 0 To RuleCount - 1
            ' Listing stops at the first empty name, so no rule after a gap is shown.
            If String.IsNullOrEmpty(SettingName(i)) Then Exit For
            StrValidity = "有効"
            ' Only a value of exactly 1 is labelled enabled; any other value is labelled disabled.
            If Validity(i) = 1 Then
                StrValidity = "有効"
            Else
                StrValidity = "無効"
            End If
            str = {SettingName(i), Server(i), Account(i), StrValidity}
            ConnectList.ListView1.Items.Add(New ListViewItem(str))
        Next i
        ItemH = ConnectList.ListView1.Items.Count
        ' A second pass colours gold each row whose fourth column reads the enabled label.
        For i = 0 To ItemH - 1
            If ConnectList.ListView1.Items.Item(i).SubItems(3).Text = "有効" Then
                ConnectList.ListView1.Items(i).BackColor = Color.Gold
            End If
        Next
    End Sub

    ''' <summary>
    ''' In new mode the ID is getRidCount() + 1 (a count of 3 gives ID 4) and the port is 110.
    ''' Change mode loads the matching rule and keeps its RuleID. Copy mode loads the rule like
    ''' change mode but takes a fresh ID and a suffixed name. Any exception is swallowed, and the
    ''' code after the Try block still runs.
    ''' </summary>
    Private Sub FRegist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Dim j As Short
            Dim i As Short
            Dim k As Integer
            ' Clearing first leaves SSL and APOP unchecked, which the port ordering below depends
            ' on.
            Call FormDataClear()
            Select Case intFRegistOpenMode
                Case 0 '新規追加時
                    k = getRidCount() + 1
                    Me.SettingID.Text = CStr(k)
                    Me.POP3Port.Text = "110"
                Case 1 '変更時
                    TargetSetting = Replace(TargetSetting, "'", "'")
                    ' The loop exits at the first matching name, and i then indexes every array
                    ' read below.
                    For i = 0 To RuleCount - 1
                        If TargetSetting = SettingName(i) Then Exit For
                    Next i
                    Me.SettingID.Text = RuleID(i)
                    ' Any nonzero value checks the box.
                    If Validity(i) Then
                        Me.ValidityCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ValidityCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    Me.Setting_Name.Text = SettingName(i)
                    Me.POP3Server.Text = Server(i)
                    Me.POP3Account.Text = Account(i)
                    Me.POP3PassWord.Text = Passwd(i)
                    ' Setting Checked here raises SSLCheck_CheckedChanged, which sets 995, and
                    ' ApopCheck likewise sets 110, so the stored port is loaded after both boxes.
                    ' Unchecked raises nothing, because FormDataClear already left both unchecked.
                    If SslCon(i) Then
                        Me.SSLCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.SSLCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    If ApopCon(i) Then
                        Me.ApopCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ApopCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    Me.POP3Port.Text = Port(i)
                    If MailDelete(i) Then
                        Me.MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    If NewMsgOnly(i) Then
                        Me.NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    Me.SoundFilePath.Text = SoundFile(i)
                    Me.SpamKeyword.Text = SpamWord(i)
                    Me.BlackAddress.Text = BlackList(i)
                    Me.WhiteAddress.Text = WhiteList(i)

                Case 2 'コピー時
                    TargetSetting = Replace(TargetSetting, "'", "'")
                    ' Finds the source rule by name in the same way as the change branch, using j
                    ' as the index.
                    For j = 0 To RuleCount
                        If (TargetSetting = SettingName(j)) Then Exit For
                    Next j
                    k = getRidCount() + 1
                    Me.SettingID.Text = CStr(k)
                    If Validity(j) Then
                        Me.ValidityCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ValidityCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    ' The suffix makes the default name differ from the source, so ChkSetting
                    ' passes unless a rule with that copy name already exists.
                    Me.Setting_Name.Text = SettingName(j) & "のコピー"
                    Me.POP3Server.Text = Server(j)
                    Me.POP3Account.Text = Account(j)
                    Me.POP3PassWord.Text = Passwd(j)
                    If SslCon(j) Then
                        Me.SSLCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.SSLCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    If ApopCon(j) Then
                        Me.ApopCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ApopCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    ' As in the change branch, the port is loaded after both boxes so their
                    ' handlers cannot overwrite it.
                    Me.POP3Port.Text = Port(j)
                    If MailDelete(j) Then
                        Me.MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    If NewMsgOnly(j) Then
                        Me.NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                    Me.SoundFilePath.Text = SoundFile(j)
                    Me.SpamKeyword.Text = SpamWord(j)
                    Me.BlackAddress.Text = BlackList(j)
                    Me.WhiteAddress.Text = WhiteList(j)
            End Select
        Catch ex As Exception
        Finally

        End Try
        ' Cleared on every load, whatever the mode and even after an exception.
        strReadMail = ""
        Call FRegist_Activation() 'SSTabの表示を元に戻す
    End Sub

    ''' <summary>
    ''' Puts the form into the blank new-rule state. If SSL was checked, unchecking it raises its
    ''' handler, which also writes port 110.
    ''' </summary>
    Private Sub FormDataClear()
        Try
            Me.ValidityCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.Setting_Name.Text = ""
            Me.POP3Server.Text = ""
            Me.POP3Account.Text = ""
            Me.POP3PassWord.Text = ""
            Me.POP3Port.Text = "110"
            Me.SSLCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.ApopCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.NewMsgOnlyCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same confirm pattern as the new-mail option: the user must confirm that a test read worked
    ''' before deletion after receipt is turned on.
    ''' </summary>
    Private Sub mailDelete_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If MessageBox.Show("削除設定にチェックすると受信後、電子メールが削除されます。" & vbCr & "削除設定を行いますが、テストで正常に読み込めることを確認しましたか？", _AssemblyName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.OK Then
                MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                MailDeleteCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If
    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close() 'このフォームを終了，メモリから消去
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: name check, required-field check, save by mode, close. Any
    ''' failed check exits before anything is saved.
    ''' </summary>
    Private Sub Ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        Dim rintRet As Short
        ' In change mode a rule that keeps its own name skips the duplicate check, which would
        ' match itself; a new name is checked against the others.
        If intFRegistOpenMode <> 1 Or Setting_Name.Text <> TargetSetting Then
            rintRet = ChkSetting()
            If rintRet = 1 Then
                Exit Sub
            End If
            ' A -1 here comes from an exception inside ChkSetting, not from a match.
            If rintRet = -1 Then
                MessageBox.Show("同じ設定名がすでに使用されていますので変更してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Setting_Name.Focus()
                Exit Sub
            End If
        End If

        rintRet = 0
        rintRet = TextCheck()
        If rintRet = 1 Then
            Exit Sub
        End If
        rintRet = 0
        Select Case intFRegistOpenMode
            ' New and copy modes both add a rule; only change mode goes through Arrange_Change.
            Case 0, 2
                Call Arrange_Addition()
            Case 1
                Call Arrange_Change()
        End Select
        Me.Close()
        ' Clears the rule choices held by FMailDel's SelectRule list.
        FMailDel.SelectRule.Items.Clear()
    End Sub

    ''' <summary>
    ''' The integer port is converted to text implicitly. Checking SSL sets 995 and clears APOP,
    ''' whose handler then does nothing because it acts only when checked. Unchecking SSL sets 110.
    ''' </summary>
    Private Sub SSLCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SSLCheck.CheckedChanged
        If SSLCheck.Checked Then
            POP3Port.Text = 995      'ポート番号のデフォルト・セット
            ApopCheck.Checked = False
        Else
            POP3Port.Text = 110      'ポート番号のデフォルト・セット
        End If
    End Sub

    ''' <summary>
    ''' Checking APOP clears SSL, whose handler writes 110 first. For example, SSL on port 995
    ''' becomes 110. This handler then writes 110 again. Unchecking APOP leaves the port unchanged.
    ''' </summary>
    Private Sub ApopCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApopCheck.CheckedChanged
        If ApopCheck.Checked Then
            SSLCheck.Checked = False
            POP3Port.Text = 110      'ポート番号のデフォルト・セット
        End If
    End Sub

    ''' <summary>
    ''' Deletion after receipt and new-mail-only exclude each other. The handler this unchecking
    ''' raises does nothing, because it acts only on Checked.
    ''' </summary>
    Private Sub MailDelete_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If MailDeleteCheck.CheckState = CheckState.Checked Then
            NewMsgOnlyCheck.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the rule above: checking new-mail-only clears deletion after receipt.
    ''' </summary>
    Private Sub NewMsgOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If NewMsgOnlyCheck.CheckState = CheckState.Checked Then
            MailDeleteCheck.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Enables the POP3 server, account, password and port fields along with their labels and the
    ''' SSL and APOP boxes. It disables the file-folder label and Refer_Button, and resets the
    ''' delete box caption. Exceptions are swallowed.
    ''' </summary>
    Private Sub RcvMethod_TextChanged(sender As Object, e As EventArgs)
        Try
            'タブ0を有効
            Label_POP3Server.Enabled = True
            POP3Server.Enabled = True
            ' &H80000005 is the OLE system colour for window background, so the field follows the
            ' system theme rather than using a fixed colour.
            POP3Server.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            Label_POP3Account.Enabled = True
            POP3Account.Enabled = True
            POP3Account.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            Label_POP3PassWord.Enabled = True
            POP3PassWord.Enabled = True
            POP3PassWord.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            Label_POP3Port.Enabled = True
            POP3Port.Enabled = True
            POP3Port.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            Label_Port.Enabled = True
            SSLCheck.Enabled = True
            ApopCheck.Enabled = True

            '受信方法別設定の無効化
            Label_FileFolder.Enabled = False
            Refer_Button.Enabled = False

            MailDeleteCheck.Text = "受信後にメールをサーバーから削除する"

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' FilterIndex is 1-based, so 2 preselects the Wave filter. CheckFileExists and CheckPathExists
    ''' are off, so a name that does not exist is accepted.
    ''' </summary>
    Private Sub Refer_Button_Click(sender As Object, e As EventArgs) Handles Refer_Button.Click
        ' OpenFileDialogのインスタンスを生成する
        Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog() With {
            .Title = "サウンドファイル選択",
            .FileName = "",
            .Filter = "すべてのファイル (*.*)|*.*|Wave サウンド(*.wav)|*.wav",
            .FilterIndex = 2,
            .RestoreDirectory = True,
            .CheckFileExists = False,
            .CheckPathExists = False
        }

        Dim returnCode As DialogResult = openFileDialog1.ShowDialog()
        If returnCode = DialogResult.OK Then
            ' An empty name on OK leaves the current sound path unchanged.
            If openFileDialog1.FileName = "" Then
            Else
                SoundFilePath.Text = openFileDialog1.FileName
            End If
            openFileDialog1.FileName = SoundFilePath.Text
        End If
        ' The dialog is disposed on both OK and Cancel.
        openFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the wait cursor only while POP3ConnectTest runs. A success message appears only for a
    ''' return of 0; any other return shows nothing here.
    ''' </summary>
    Private Sub TestButton_Click(sender As Object, e As EventArgs) Handles TestButton.Click
        Cursor.Current = Cursors.WaitCursor
        Dim ret As Short = POP3ConnectTest()
        Cursor.Current = Cursors.Default
        If ret = 0 Then
            MessageBox.Show("接続成功", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#End Region


End Class
