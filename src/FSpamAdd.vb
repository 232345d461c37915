''' <summary>
''' Adds a mail's sender address or subject to the blacklist, whitelist or spam-word list of the
''' rule set selected on FMailDel, depending on which option button is checked. Each list is held as
''' one vbLf-joined string in a shared array, indexed by the rule set's position in SettingName. The
''' click handler rejects exact duplicates, appends the new entry, then calls the matching
''' ClassRegistry save method with that index. The form opens with the blacklist option checked and
''' closes itself after any attempt that is not a duplicate.
''' </summary>
Public Class FSpamAdd

    '*********************************************************
    '     ACTIONボタンクリック
    '*********************************************************
    Private Sub Action_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Action_Button.Click

        Dim SpamSplit As String = vbLf
        Dim CnameNo As Short
        Dim Parts() As String
        Dim SelectRuleName As String = FMailDel.SelectRule.Text

        '***** 選択中の環境の番号を割り出す *****
        For CnameNo = 0 To ARRANGE_MAX
            ' The index of the first SettingName entry equal to the rule name becomes CnameNo, and
            ' that index selects the list slots used below.
            If SelectRuleName = SettingName(CnameNo) Then
                Exit For
            End If
        Next

        ' Only the first checked option is handled; if none is checked, nothing is added and the
        ' form just closes.
        If AddBlackList.Checked = True Then
            Try
                Parts = Split(BlackList(CnameNo), SpamSplit)
                ' Entries are compared whole and case-sensitively, so surrounding spaces or
                ' different letter case count as a new address.
                For Each Checker In Parts                                           'ブラックリストに同じメールアドレスがないかチェック
                    If txtFrom.Text = Checker Then
                        System.Windows.Forms.MessageBox.Show("同じメールアドレスが登録されています。", _
                        _AssemblyName, _
                         System.Windows.Forms.MessageBoxButtons.OK, _
                         System.Windows.Forms.MessageBoxIcon.Error)
                        ' Returning here skips Me.Close, leaving the dialog open so the text can
                        ' be edited.
                        Exit Sub
                    End If
                Next
                ' The separator is only added between entries: an empty list becomes "a@x", and
                ' adding b@y then gives "a@x" & vbLf & "b@y".
                If String.IsNullOrEmpty(BlackList(CnameNo)) = True Then
                    BlackList(CnameNo) = txtFrom.Text
                Else
                    BlackList(CnameNo) = BlackList(CnameNo) & vbLf & txtFrom.Text
                End If
                ' Called with the same index after the shared string has changed; if it throws,
                ' the Catch reports failure but the in-memory list keeps the new entry.
                Call ClassRegistry.setRegistryBlackList(CnameNo)
                System.Windows.Forms.MessageBox.Show("ブラックアドレスに追加しました。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Information)
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("ブラックアドレスに追加できませんでした。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        ElseIf AddWhiteList.Checked = True Then
            Try
                Parts = Split(WhiteList(CnameNo), SpamSplit)
                ' Same duplicate test and append as the blacklist branch, applied to WhiteList.
                For Each Checker In Parts                                           'ホワイトリストに同じメールアドレスがないかチェック
                    If txtFrom.Text = Checker Then
                        System.Windows.Forms.MessageBox.Show("同じメールアドレスが登録されています。", _
                        _AssemblyName, _
                        System.Windows.Forms.MessageBoxButtons.OK, _
                        System.Windows.Forms.MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Next
                If String.IsNullOrEmpty(WhiteList(CnameNo)) = True Then
                    WhiteList(CnameNo) = txtFrom.Text
                Else
                    WhiteList(CnameNo) = WhiteList(CnameNo) & vbLf & txtFrom.Text
                End If
                Call ClassRegistry.setRegistryWhiteList(CnameNo)
                System.Windows.Forms.MessageBox.Show("ホワイトアドレスに追加しました。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Information)
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("ホワイトアドレスに追加できませんでした。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        ElseIf AddSpamKeyword.Checked = True Then
            Try
                ' Keyword entries come from the subject box rather than the sender box.
                Parts = Split(SpamWord(CnameNo), SpamSplit)
                For Each Checker In Parts                                           'スパム判定文字列に同じものがないかチェック
                    If txtSubject.Text = Checker Then
                        System.Windows.Forms.MessageBox.Show("同じ文字列が登録されています。", _
                        _AssemblyName, _
                        System.Windows.Forms.MessageBoxButtons.OK, _
                        System.Windows.Forms.MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Next
                If String.IsNullOrEmpty(SpamWord(CnameNo)) = True Then
                    SpamWord(CnameNo) = txtSubject.Text
                Else
                    SpamWord(CnameNo) = SpamWord(CnameNo) & vbLf & txtSubject.Text
                End If
                Call ClassRegistry.setRegistrySpamWord(CnameNo)
                System.Windows.Forms.MessageBox.Show("スパム判定文字列に追加しました。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Information)
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("スパム判定文字列に追加できませんでした。", _
                _AssemblyName, _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Error)
            End Try

        End If

        ' Reached after success, a caught failure or no checked option.
        Me.Close()

    End Sub

    '*********************************************************
    '     CLOSEボタンクリック
    '*********************************************************
    Private Sub Close_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click

        Me.Close()

    End Sub

    '*********************************************************
    '     ロード
    '*********************************************************
    Private Sub FSpamAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Blacklist is preselected so the dialog opens with an add target already chosen.
        AddBlackList.Checked = True

    End Sub
End Class
