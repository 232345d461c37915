''' <summary>
''' The account rules (接続先設定) and their lists, kept in the registry.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' With no rules, open mode 0 gives setting ID 1. After OK, every field must be read back from
    ''' the registry. Checked boxes come back as "1" and unchecked ones as "0", the untouched port
    ''' as 995 with SSL on, and the white list empty; rule ID and RidCount are 1, and slot 1 stays
    ''' empty.
    ''' </summary>
    <Fact>
    Public Sub RuleAddedInDialogIsReadBack()
        UI.Run(Sub()
                   ResetState()
                   RuleCount = 0
                   intFRegistOpenMode = 0
                   Dim dialog As FRegist = Global.BitDelete4.My.MyProject.Forms.FRegist
                   dialog.Show()
                   Assert.Equal("1", dialog.SettingID.Text)
                   dialog.Setting_Name.Text = "会社"
                   dialog.POP3Server.Text = "localhost"
                   dialog.POP3Account.Text = "bitdelete"
                   dialog.POP3PassWord.Text = "secret"
                   dialog.SSLCheck.Checked = True
                   dialog.ValidityCheck.Checked = True
                   dialog.MailDeleteCheck.Checked = True
                   dialog.BlackAddress.Text = "a@spam.example" & vbLf & "b@spam.example"
                   dialog.SpamKeyword.Text = "未承諾広告"
                   dialog.Ok_Button.PerformClick()

                   ' Clearing the names before the read proves the values come from storage, not
                   ' from memory.
                   Array.Clear(SettingName, 0, SettingName.Length)
                   ClassRegistry.getRegistryValue()
                   Assert.Equal({"会社", "localhost", "bitdelete", "secret", "995"}, {SettingName(0), Server(0), Account(0), Passwd(0), Port(0)})
                   Assert.Equal({"1", "1", "0", "1", "0"}, {Validity(0), SslCon(0), ApopCon(0), MailDelete(0), NewMsgOnly(0)})
                   Assert.Equal({"a@spam.example" & vbLf & "b@spam.example", "", "未承諾広告"}, {BlackList(0), WhiteList(0), SpamWord(0)})
                   Assert.Equal(1, RuleID(0))
                   Assert.Equal(1, ClassRegistry.getRidCount())
                   Assert.Equal("", SettingName(1))
               End Sub)
    End Sub

    ''' <summary>
    ''' The first delete click targets an item renamed to a name no rule has. It shows the
    ''' confirmation and then the pick-a-rule message, leaving all three rules stored. Deleting
    ''' "first" moves "second" and "third" up to slots 0 and 1 with their IDs 2 and 3, and leaves
    ''' slot 2 empty with ID 0.
    ''' </summary>
    <Fact>
    Public Sub DeletedRuleShiftsTheOthersUp()
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "first")
                   SaveRule(1, "second")
                   SaveRule(2, "third")
                   Dim list As ConnectList = Global.BitDelete4.My.MyProject.Forms.ConnectList
                   Using answerer As New DialogAnswerer
                       list.Show()
                       Dim renamed As ListViewItem = list.ListView1.Items.Cast(Of ListViewItem).Single(Function(item) item.Text = "second")
                       renamed.Text = "renamed"
                       renamed.Selected = True
                       list.DeleteRuleButton.PerformClick()
                       Assert.Equal({"first", "second", "third"}, SettingName.Take(3))
                       renamed.Selected = False
                       list.ListView1.Items.Cast(Of ListViewItem).Single(Function(item) item.Text = "first").Selected = True
                       list.DeleteRuleButton.PerformClick()
                       Assert.Equal({"選択した接続先設定を削除しますか?", "削除する接続先設定をリストから選択してください。", "選択した接続先設定を削除しますか?"}, answerer.Seen)
                       list.Close()
                   End Using
                   Array.Clear(SettingName, 0, SettingName.Length)
                   ClassRegistry.getRegistryValue()
                   Assert.Equal({"second", "third", ""}, SettingName.Take(3))
                   Assert.Equal({2, 3, 0}, RuleID.Take(3).Select(Function(id) CInt(id)))
               End Sub)
    End Sub

    ''' <summary>
    ''' The SSL rule on port 1995 is opened in mode 2 and then in mode 1, and both must show its own
    ''' port rather than a default. In mode 1, the other rule's name must be refused as a duplicate.
    ''' A new name must then be saved to slot 0, with port and SSL unchanged.
    ''' </summary>
    <Fact>
    Public Sub RuleChangedInDialogKeepsItsPortAndTakesNoOtherName()
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "ssl", "1995")
                   SslCon(0) = "1"
                   SaveRule(1, "other")
                   RuleCount = 2
                   TargetSetting = "ssl"
                   Using answerer As New DialogAnswerer
                       ' Mode 2 is closed without OK, so only the mode 1 pass writes anything, and
                       ' only one message box is expected.
                       For Each mode As Short In {2, 1}
                           intFRegistOpenMode = mode
                           Dim dialog As FRegist = Global.BitDelete4.My.MyProject.Forms.FRegist
                           dialog.Show()
                           Assert.Equal("1995", dialog.POP3Port.Text)
                           If mode = 1 Then
                               dialog.Setting_Name.Text = "other"
                               dialog.Ok_Button.PerformClick()
                               Assert.Equal({"同じ接続設定名が既にあります。別の設定名に変更してください。"}, answerer.Seen)
                               dialog.Setting_Name.Text = "renamed"
                               dialog.Ok_Button.PerformClick()
                           End If
                           dialog.Close()
                       Next
                   End Using
                   Array.Clear(SettingName, 0, SettingName.Length)
                   ClassRegistry.getRegistryValue()
                   Assert.Equal({"renamed", "other", ""}, SettingName.Take(3))
                   Assert.Equal({"1995", "1"}, {Port(0), SslCon(0)})
               End Sub)
    End Sub

    ''' <summary>
    ''' The add-sender dialog works on the rule named in the main form's combo box, so that rule is
    ''' put there first. Adding the same address twice must show the added message and then the
    ''' duplicate message, and the stored black list must hold the address once.
    ''' </summary>
    <Fact>
    Public Sub SenderAddedToBlackListOnce()
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "rule")
                   MainForm.SelectRule.Items.Add("rule")
                   MainForm.SelectRule.Text = "rule"
                   Using answerer As New DialogAnswerer
                       For Each attempt As Integer In {1, 2}
                           Dim spam As FSpamAdd = Global.BitDelete4.My.MyProject.Forms.FSpamAdd
                           spam.Show()
                           spam.txtFrom.Text = "spam@example.com"
                           spam.Action_Button.PerformClick()
                           spam.Close()
                       Next
                       Assert.Equal({"ブラックアドレスに追加しました。", "同じメールアドレスが登録されています。"}, answerer.Seen)
                   End Using
                   ' The list is cleared in memory first, so the assertion depends on what the
                   ' registry holds.
                   BlackList(0) = ""
                   ClassRegistry.getRegistryValue()
                   Assert.Equal("spam@example.com", BlackList(0))
               End Sub)
    End Sub

End Class
