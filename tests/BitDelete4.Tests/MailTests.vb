''' <summary>
''' The mail jobs against the local POP3 server of tests/pop3 (user bitdelete, password secret),
''' with messages delivered into its Maildir.
''' </summary>
Public Class MailTests

    ''' <summary>
    ''' When POP3_DIR is set, it names the test server's directory; otherwise the fixed path under
    ''' /tmp is used. Messages are placed as files in the new and cur folders below it.
    ''' </summary>
    Private Shared ReadOnly Maildir As String = If(Environment.GetEnvironmentVariable("POP3_DIR"), "/tmp/bitdelete-pop3") & "/Maildir"

    ''' <summary>
    ''' Empties both folders, so each test starts with only the messages it delivers, and MailCount
    ''' then shows exactly what deletions left.
    ''' </summary>
    Private Shared Sub ClearMaildir()
        For Each file As String In IO.Directory.GetFiles(Maildir & "/new").Concat(IO.Directory.GetFiles(Maildir & "/cur"))
            IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' Counts files in both folders, so a message is counted whichever folder it lies in.
    ''' </summary>
    Private Shared Function MailCount() As Integer
        Return IO.Directory.GetFiles(Maildir & "/new").Length + IO.Directory.GetFiles(Maildir & "/cur").Length
    End Function

    ''' <summary>
    ''' Delivers a message whose Subject is a UTF-8 Base64 word and whose body is ISO-2022-JP;
    ''' returns its size.
    ''' </summary>
    Private Shared Function Deliver(ByVal from As String, ByVal subject As String, Optional ByVal body As String = "本文のテストです。") As Integer
        ' Because count is Static, it keeps rising across calls. Together with the ticks of Now,
        ' this gives each file its own name, such as "1.test.<ticks>".
        Static count As Integer
        count += 1
        Dim head As String = "From: " & from & vbCrLf & "To: bitdelete@localhost" & vbCrLf &
            "Subject: =?UTF-8?B?" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(subject)) & "?=" & vbCrLf &
            "Date: Tue, 15 Dec 2026 10:00:00 +0900" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
            "Content-Type: text/plain; charset=ISO-2022-JP" & vbCrLf & "Content-Transfer-Encoding: 7bit" & vbCrLf & vbCrLf
        ' The header is ASCII, and the body is encoded with code page 50220, the ISO-2022-JP named
        ' in its Content-Type. The returned length is the byte count of the whole file, which the
        ' size column is compared against.
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(head).Concat(Text.Encoding.GetEncoding(50220).GetBytes(body & vbCrLf)).ToArray
        IO.File.WriteAllBytes(Maildir & "/new/" & count & ".test." & Now.Ticks, bytes)
        Return bytes.Length
    End Function

    ''' <summary>
    ''' Picks the rule by name in the combo box and clicks the toolbar button that fetches headers,
    ''' the same path a user takes.
    ''' </summary>
    Private Shared Sub Fetch(ByVal rule As String)
        MainForm.SelectRule.SelectedItem = rule
        MainForm.ToolStripButton1.PerformClick()
    End Sub

    ''' <summary>
    ''' Turns the header list into one string array per row, holding each sub-item's text. The tests
    ''' read column 0 as the message number, 1 as the sender, 2 as the subject, 4 as the content
    ''' type and 5 as the size.
    ''' </summary>
    Private Shared Function Rows() As List(Of String())
        Return MainForm.MailHeaderList.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray).ToList
    End Function

    ''' <summary>
    ''' The test runs once over plain POP3 on 1110, once over SSL on 995, and once with APOP on
    ''' 1110. Each run must list both messages with sender and subject decoded, and the fetch must
    ''' start the trial.
    ''' </summary>
    <Theory>
    <InlineData("1110", "0")>
    <InlineData("995", "0")>
    <InlineData("1110", "1")>
    Public Sub HeaderListShowsMailAndStartsTrial(ByVal portNumber As String, ByVal apop As String)
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   SaveRule(0, "rule", portNumber)
                   ApopCon(0) = apop
                   ' ApopCon is set after SaveRule, so it must reach the registry through this
                   ' explicit save before the form starts.
                   ClassRegistry.setRegistryValue()
                   Dim size1 As Integer = Deliver("=?ISO-2022-JP?B?GyRCOzNFREJATzobKEI=?= <taro@example.jp>", "会議の予定")
                   Dim size2 As Integer = Deliver("plain@example.com", "hello")
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("rule")
                       Dim list As List(Of String()) = Rows()
                       Assert.Equal(2, list.Count)
                       ' The first row must show the decoded name joined to the address, the
                       ' decoded subject, the Date header's time as CStr writes it, the type, and
                       ' the exact byte count returned by Deliver.
                       Assert.Equal({"1", "山田太郎<taro@example.jp>", "会議の予定", CStr(#12/15/2026 10:00:00 AM#), "text/plain", CStr(size1)}, list(0).Take(6))
                       Assert.Equal({"2", "plain@example.com", "hello", CStr(size2)}, {list(1)(0), list(1)(1), list(1)(2), list(1)(5)})
                       Assert.Equal("メールヘッダー情報取得済（待機中）", MainForm.lblInfo.Text)
                       MainForm.Close()
                   End Using
                   ' After the form closes, the trial limit must lie within the minute before
                   ' thirty days from now, and one licence note must be recorded.
                   Assert.InRange(ClassRegistry.getTrialLimitValue(), Now.AddDays(30).AddMinutes(-1), Now.AddDays(30))
                   Assert.Equal(1, CheckLicenseNote())
               End Sub)
    End Sub

    ''' <summary>
    ''' Slots 0 and 1 hold the same lists, but only slot 1, "delete", has MailDelete on. "keep" must
    ''' list all four messages. "delete" must drop the black-listed sender and the spam-word
    ''' subject, but keep the white-listed sender whose subject also has a spam word.
    ''' </summary>
    <Fact>
    Public Sub SpamRulesDeleteOnlyWhatTheyCatch()
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   For Each slot As Short In {0, 1}
                       SaveRule(slot, If(slot = 0, "keep", "delete"))
                       MailDelete(slot) = CStr(slot)
                       BlackList(slot) = "black@spam.example"
                       ' List entries are separated by LF, the form in which the rule dialog
                       ' stores them as well.
                       WhiteList(slot) = "other@example.net" & vbLf & "friend@example.jp"
                       SpamWord(slot) = "未承諾広告" & vbLf & "当選"
                   Next
                   ClassRegistry.setRegistryValue()
                   Deliver("black@spam.example", "お知らせ")
                   Deliver("shop@example.com", "未承諾広告 セール")
                   Deliver("friend@example.jp", "未承諾広告 ご案内")
                   Deliver("plain@example.com", "こんにちは")
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("keep")
                       Assert.Equal(4, Rows.Count)
                       Fetch("delete")
                       Assert.Equal({"friend@example.jp", "plain@example.com"}, Rows.Select(Function(row) row(1)))
                       MainForm.Close()
                   End Using
                   ' After the form closes, only the two kept messages remain on the server, so
                   ' the "keep" fetch deleted nothing.
                   Assert.Equal(2, MailCount())
               End Sub)
    End Sub

    ''' <summary>
    ''' Opening the first row must show the ISO-2022-JP body decoded, with its line break kept, and
    ''' the line holding the web address must come through.
    ''' </summary>
    <Fact>
    Public Sub MessageTextIsShown()
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   SaveRule(0, "rule")
                   Deliver("taro@example.jp", "件名", "こんにちは。" & vbCrLf & "二行目です。" & vbCrLf & "See www.example.jp/a.html.")
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("rule")
                       MainForm.MailHeaderList.Items(0).Selected = True
                       MainForm.ToolStripButton2.PerformClick()
                       Assert.Contains("こんにちは。" & vbCrLf & "二行目です。", MainForm.txtHonbun.Text)
                       Assert.Contains("See www.example.jp/a.html", MainForm.txtHonbun.Text)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Slot 0 is the SSL rule with NewMsgOnly on. The first fetch lists both messages. A later
    ''' fetch of the same rule must list nothing and show the no-unread-mail status. After a third
    ''' delivery, only message 3 must appear.
    ''' </summary>
    <Fact>
    Public Sub NewMailOnlyOverSslListsOnlyNewMail()
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   SaveRule(1, "other")
                   SaveRule(0, "rule", "995")
                   NewMsgOnly(0) = "1"
                   ClassRegistry.setRegistryValue()
                   Deliver("first@example.jp", "one")
                   Deliver("second@example.jp", "two")
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("rule")
                       Assert.Equal(2, Rows.Count)
                       ' Another rule is selected before each later fetch, so the fetch of "rule"
                       ' starts from a changed selection rather than repeating the same one.
                       MainForm.SelectRule.SelectedItem = "other"
                       Fetch("rule")
                       Assert.Empty(Rows)
                       Assert.Equal("未読メールがありません（待機中）", MainForm.lblInfo.Text)
                       Deliver("third@example.jp", "three")
                       MainForm.SelectRule.SelectedItem = "other"
                       Fetch("rule")
                       Assert.Equal({"3"}, Rows.Select(Function(row) row(0)))
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' A multipart message whose text/plain part is Shift_JIS in Base64, beside an HTML part.
    ''' </summary>
    <Theory>
    <InlineData("multipart/alternative")>
    <InlineData("multipart/mixed")>
    Public Sub Base64TextPartIsShownInItsCharset(ByVal contentType As String)
        ' The message is written as text rather than through Deliver, because its plain part is
        ' Shift_JIS, code page 932. That part is Base64 broken into 76-character lines, next to an
        ' HTML part. Both multipart kinds must show the header and the decoded plain text.
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   SaveRule(0, "rule")
                   Dim mail As String = "From: taro@example.jp" & vbCrLf & "To: bitdelete@localhost" & vbCrLf & "Subject: part" & vbCrLf &
                       "MIME-Version: 1.0" & vbCrLf & "Content-Type: " & contentType & "; boundary=""XYZ""" & vbCrLf & vbCrLf &
                       "--XYZ" & vbCrLf & "Content-Type: text/plain; charset=Shift_JIS" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
                       Convert.ToBase64String(Text.Encoding.GetEncoding(932).GetBytes("シフトJISの本文です。"), Base64FormattingOptions.InsertLineBreaks) & vbCrLf &
                       "--XYZ" & vbCrLf & "Content-Type: text/html; charset=Shift_JIS" & vbCrLf & vbCrLf & "<p>html</p>" & vbCrLf & "--XYZ--" & vbCrLf
                   IO.File.WriteAllText(Maildir & "/new/part.test." & Now.Ticks, mail)
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("rule")
                       MainForm.MailHeaderList.Items(0).Selected = True
                       MainForm.ToolStripButton2.PerformClick()
                       Assert.Contains("Subject: part", MainForm.txtHonbun.Text)
                       Assert.Contains("シフトJISの本文です。", MainForm.txtHonbun.Text)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Of twelve messages, rows 0 and 11 are selected before delete is clicked. Only message 1
    ''' leaves the list, so row 11, beyond the first ten, is kept. The server still holds twelve
    ''' messages until the form closes, and eleven afterwards.
    ''' </summary>
    <Fact>
    Public Sub TrialDeletesOnlyAmongTheFirstTenRows()
        UI.Run(Sub()
                   ResetState()
                   ClearMaildir()
                   SaveRule(0, "rule")
                   For n As Integer = 1 To 12
                       Deliver("sender" & n & "@example.jp", "mail " & n)
                   Next
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("rule")
                       MainForm.MailHeaderList.Items(0).Selected = True
                       MainForm.MailHeaderList.Items(11).Selected = True
                       MainForm.ToolStripButton4.PerformClick()
                       Assert.Equal(Enumerable.Range(2, 11).Select(Function(n) CStr(n)), Rows.Select(Function(row) row(0)))
                       Assert.Equal(12, MailCount())
                       MainForm.Close()
                   End Using
                   Assert.Equal(11, MailCount())
               End Sub)
    End Sub

    ''' <summary>
    ''' The scripted server's answers for two messages from sender: the command named by refused
    ''' gets -ERR, RETR stops in the middle of the text, and any other command gets +OK.
    ''' </summary>
    Private Shared Function Answer(ByVal command As String, ByVal refused As String, ByVal sender As String) As String
        ' refused is matched against the start of the whole command line, so "LIST" also refuses
        ' "LIST 1". STAT reports two messages totalling 200 octets, and TOP gives a header closed
        ' by "." line. RETR ends mid-line with no closing line.
        If command.StartsWith(refused) Then Return "-ERR refused" & vbCrLf
        Select Case command.Split(" "c)(0)
            Case "STAT"
                Return "+OK 2 200" & vbCrLf
            Case "TOP"
                Return "+OK" & vbCrLf & "From: " & sender & vbCrLf & vbCrLf & "." & vbCrLf
            Case "RETR"
                Return "+OK" & vbCrLf & "From: " & sender & vbCrLf & vbCrLf & "The first li"
        End Select
        Return "+OK 1 100" & vbCrLf
    End Function

    ''' <summary>
    ''' Each case refuses one command and must leave the list empty. DELE is refused when the
    ''' black-listed sender's message is to be deleted, and LIST is refused for a sender on no list.
    ''' </summary>
    <Theory>
    <InlineData("DELE", "black@spam.example")>
    <InlineData("LIST", "white@example.jp")>
    Public Sub RefusedCommandEndsTheHeaderFetch(ByVal refused As String, ByVal sender As String)
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "scripted", ScriptedPop3.Port)
                   MailDelete(0) = "1"
                   BlackList(0) = "black@spam.example"
                   ClassRegistry.setRegistryValue()
                   ' Serve gets the answer function before the form opens, so every command of the
                   ' fetch is answered by Answer.
                   ScriptedPop3.Serve(Function(command) Answer(command, refused, sender))
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("scripted")
                       Assert.Empty(Rows)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' The RETR reply stops mid-line with no closing line, yet the part that did arrive must still
    ''' be shown.
    ''' </summary>
    <Fact>
    Public Sub MessageCutOffByTheServerShowsWhatCame()
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "scripted", ScriptedPop3.Port)
                   ScriptedPop3.Serve(Function(command) Answer(command, "none", "a@example.jp"))
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Fetch("scripted")
                       MainForm.MailHeaderList.Items(0).Selected = True
                       MainForm.ToolStripButton2.PerformClick()
                       Assert.Contains("The first li", MainForm.txtHonbun.Text)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' The rule dialog's test button is tried over plain POP3, with APOP, over SSL, and with a
    ''' wrong password. Each time, exactly one message box must appear, with the given text.
    ''' </summary>
    <Theory>
    <InlineData(False, False, "secret", "接続成功")>
    <InlineData(False, True, "secret", "接続成功")>
    <InlineData(True, False, "secret", "接続成功")>
    <InlineData(False, False, "wrong", "アカウント・パスワードを確認してください。")>
    Public Sub ConnectionTestLogsIn(ByVal ssl As Boolean, ByVal apop As Boolean, ByVal password As String, ByVal message As String)
        UI.Run(Sub()
                   ResetState()
                   intFRegistOpenMode = 0
                   Dim dialog As FRegist = Global.BitDelete4.My.MyProject.Forms.FRegist
                   Using answerer As New DialogAnswerer
                       dialog.Show()
                       dialog.POP3Server.Text = "localhost"
                       dialog.POP3Account.Text = "bitdelete"
                       dialog.POP3PassWord.Text = password
                       dialog.SSLCheck.Checked = ssl
                       dialog.ApopCheck.Checked = apop
                       ' With SSL, the port field keeps the dialog's own value. Otherwise, it is
                       ' set to the plain test port 1110.
                       If Not ssl Then dialog.POP3Port.Text = "1110"
                       dialog.TestButton.PerformClick()
                       Assert.Equal({message}, answerer.Seen)
                       dialog.Close()
                   End Using
                   SendQuit()
               End Sub)
    End Sub

End Class
