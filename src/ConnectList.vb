' Shows the stored connection settings in a sorted list and lets the user add, edit, copy, delete
' or enable/disable them. The settings live in shared parallel arrays indexed by slot
' (SettingName, Server, Account, Validity and others), with RuleCount as the number of filled
' slots. Load counts the slots and ListView1Refresh redraws the list from the arrays. The new,
' change and copy handlers set TargetSetting and intFRegistOpenMode, then open FRegist modally.
' Closing writes the settings through ClassRegistry and reloads the enabled names into
' FMailDel.SelectRule.
Option Strict Off
Option Explicit On
Friend Class ConnectList
	Inherits System.Windows.Forms.Form
    '''
    ''' 閉じるボタンを押した時の処理
    ''' 一覧を閉じる
    ''' 
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        ' Close raises FormClosed, so closing with this button also runs the registry save and the
        ' filter-list reload.
        Close()
    End Sub


    '''
    ''' 削除ボタンを押した時の処理
    ''' リストから選択した設定を削除する。
    ''' 
    Private Sub DeleteRuleButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeleteRuleButton.Click

        Dim i As Short
        Dim k As Short

        '選択されている項目を取得
        Try
            ' SelectedItems(0) throws when no row is selected, so the Catch below shows the same
            ' prompt as an empty name.
            TargetSetting = ListView1.SelectedItems(0).Text
            If TargetSetting = "" Then
                MessageBox.Show("削除する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If
            If MessageBox.Show("選択した接続先設定を削除しますか?", _AssemblyName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("削除する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End Try

        TargetSetting = Replace(TargetSetting, "'", "'")

        '選択された設定名称と同一名がある場合は、そのインデックス番号を取得する
        For i = 0 To RuleCount - 1
            ' The match is by name, not by row position, because the list is sorted ascending and
            ' its row order need not follow slot order. If nothing matches, the loop ends with i
            ' equal to RuleCount.
            If TargetSetting = SettingName(i) Then
                Exit For
            End If
        Next
        ' A row whose text names no stored setting (after a label edit) deletes nothing.
        If i = RuleCount Then
            MessageBox.Show("削除する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        '設定の削除
        For k = 0 To RuleCount - 1
            '削除対象が一番下の場合と並べた項目の途中やトップの場合と場合分けして処理
            Select Case k
                ' The Case order matters. Slots before i are kept. The last slot is tested before
                ' "Is >= i", so it is cleared and never reads k + 1 past the end. For example,
                ' with RuleCount 3 and i = 1, slot 0 stays, slot 1 takes slot 2, and slot 2 is
                ' cleared. With i = 2, only slot 2 is cleared.
                Case Is < i
                Case RuleCount - 1
                    RuleID(k) = 0
                    Validity(k) = 0
                    SettingName(k) = ""
                    Server(k) = ""
                    Account(k) = ""
                    Passwd(k) = ""
                    Port(k) = ""
                    SslCon(k) = ""
                    ApopCon(k) = ""
                    MailDelete(k) = 0
                    NewMsgOnly(k) = 0
                    SoundFile(k) = ""
                    SpamWord(k) = ""
                    BlackList(k) = ""
                    WhiteList(k) = ""
                Case Is >= i
                    '一番下、または中間の時はそれより下レコードを削除オブジェクト上にそれより上を挿入する
                    RuleID(k) = RuleID(k + 1)
                    Validity(k) = Validity(k + 1)
                    SettingName(k) = SettingName(k + 1)
                    Server(k) = Server(k + 1)
                    Account(k) = Account(k + 1)
                    Passwd(k) = Passwd(k + 1)
                    Port(k) = Port(k + 1)
                    SslCon(k) = SslCon(k + 1)
                    ApopCon(k) = ApopCon(k + 1)
                    MailDelete(k) = MailDelete(k + 1)
                    NewMsgOnly(k) = NewMsgOnly(k + 1)
                    SoundFile(k) = SoundFile(k + 1)
                    SpamWord(k) = SpamWord(k + 1)
                    BlackList(k) = BlackList(k + 1)
                    WhiteList(k) = WhiteList(k + 1)
            End Select
        Next

        'レジストリの設定情報を削除する
        ClassRegistry.delRegistryRule(RuleCount - 1)

        ' The count drops only after delRegistryRule, which needs the old last index. Only that
        ' trailing registry entry is removed here. The shifted slots stay in memory until
        ' FormClosed calls setRegistryValue.
        RuleCount = RuleCount - 1

        'リスト表示を更新する
        ListView1Refresh()

    End Sub

    '''
    ''' 画面を読み込む時の処理
    ''' 
    Private Sub ConnectList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Short

        ' Any failure while setting up the view or counting is reported once, and the form still
        ' opens.
        Try

            'リストビュー表示モード
            ListView1.FullRowSelect = True
            ListView1.GridLines = True
            ' Sorting puts rows in name order, so the handlers below find a setting's slot by its
            ' name text rather than by the selected row index.
            ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
            ListView1.View = System.Windows.Forms.View.Details

            '登録済み設定数を取得する
            For i = 0 To ARRANGE_MAX
                ' RuleCount becomes the index of the first empty name. For example, names in slots
                ' 0 and 1 with slot 2 empty give 2. If no slot up to ARRANGE_MAX is empty,
                ' RuleCount keeps its earlier value.
                If String.IsNullOrEmpty(SettingName(i)) = True Then
                    '接続先設定の件数を取得
                    RuleCount = i
                    Exit For
                End If
            Next

            'リスト表示を更新する
            ListView1Refresh()

        Catch ex As Exception

            MessageBox.Show("接続先設定リスト取得の際にエラーが発生しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Finally


        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds every row from the arrays: name, server, account and an enabled/disabled label. It
    ''' then paints enabled rows gold. Other forms can call it because it is Public.
    ''' </summary>
    Public Sub ListView1Refresh()

        'リストボックスの内容をクリア
        ListView1.Items.Clear()

        '一覧を表示する
        Dim r As String() '要素数の異なるレコードを追加するための配列
        Dim rvalidity As String

        Dim i As Short
        Dim j As Short

        For i = 0 To RuleCount - 1
            If String.IsNullOrEmpty(SettingName(i)) = True Then
                Exit For
            End If
            rvalidity = "有効"
            ' Only a Validity of exactly 1 shows as enabled; every other value shows as disabled.
            If Validity(i) = 1 Then
                rvalidity = "有効"
            Else
                rvalidity = "無効"
            End If
            r = New String() {SettingName(i), Server(i), Account(i), rvalidity}
            ListView1.Items.Add(New ListViewItem(r))

        Next

        '有効のものに色をつける
        For j = 0 To RuleCount - 1
            ' The color is chosen from the fourth column's text, so it follows each row after
            ' sorting rather than the slot order.
            If ListView1.Items(j).SubItems(3).Text = "有効" Then
                ListView1.Items(j).BackColor = System.Drawing.Color.Gold
            End If
        Next


    End Sub

    '''
    ''' 画面が閉じられる時の処理
    ''' 
    Private Sub ConnectList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '接続先設定の値を変更した時に、レジストリへ設定
        ClassRegistry.setRegistryValue()

        'メールフィルター対象選択リストボックスに設定名を追加する
        Dim j As Short

        ' The filter dropdown is rebuilt from scratch so that deleted or disabled settings
        ' disappear from it.
        FMailDel.SelectRule.Items.Clear()

        ' The loop runs to RuleCount inclusive but stops at the first empty name. Only settings
        ' with Validity 1 are offered.
        For j = 0 To RuleCount
            If String.IsNullOrEmpty(SettingName(j)) = True Then
                Exit For
            End If
            If Validity(j) = 1 Then
                FMailDel.SelectRule.Items.Add(SettingName(j))
            End If
        Next

        Me.Close()

    End Sub

    Private Sub ListView1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView1.DoubleClick

        ' Double-clicking opens the editor in change mode, like the change button. Any exception,
        ' including having no selection, is ignored without a message.
        Try

            '選択されている項目を取得
            TargetSetting = ListView1.SelectedItems(0).Text

            If TargetSetting = "" Then
                MessageBox.Show("変更する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If

            '接続先設定登録画面を表示
            intFRegistOpenMode = 1
            FRegist.ShowDialog()

        Catch ex As Exception


        End Try

    End Sub

    '''
    ''' 状態変更ボタンを押した時の処理
    ''' リストから選択した設定の有効/無効状態を変更する。
    ''' 
    Private Sub ChangeCondition_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeCondition.Click

        Dim i As Short
        Dim s As String

        Try

            '選択されている項目を取得
            TargetSetting = ListView1.SelectedItems(0).Text
            If TargetSetting = "" Then
                MessageBox.Show("変更する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show("変更する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End Try

        ' The new state comes from the row's displayed label, not from the array. A row showing
        ' disabled becomes 1, and anything else becomes 0. The matching slot is then found by
        ' name.
        s = ListView1.SelectedItems(0).SubItems(3).Text
        For i = 0 To RuleCount
            If TargetSetting = SettingName(i) Then
                If s = "無効" Then
                    Validity(i) = 1
                Else
                    Validity(i) = 0
                End If
                Exit For
            End If
        Next

        'リスト表示を更新する
        ListView1Refresh()

    End Sub

    '''
    ''' 設定新規ボタンを押した時の処理
    ''' 
    Private Sub NewRuleButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NewRuleButton.Click

        Try

            ' An empty TargetSetting with mode 0 opens the editor for a new setting. The change
            ' and double-click handlers use 1, and copy uses 2.
            TargetSetting = ""
            '接続先設定登録画面を表示
            intFRegistOpenMode = 0
            FRegist.ShowDialog()

        Catch ex As Exception


        End Try


    End Sub


    Private Sub ChangeRuleButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeRuleButton.Click

        Try

            '選択されている項目を取得
            TargetSetting = ListView1.SelectedItems(0).Text

            If TargetSetting = "" Then
                MessageBox.Show("変更する接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If

            '接続先設定登録画面を表示
            intFRegistOpenMode = 1
            FRegist.ShowDialog()

        Catch ex As Exception
            MessageBox.Show("対象となる接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)

        End Try

    End Sub

    Private Sub CopyRuleButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyRuleButton.Click

        Try

            '選択されている項目を取得
            TargetSetting = ListView1.SelectedItems(0).Text

            ' The selected name becomes the copy source. The Catch below covers having no selected
            ' row.
            If TargetSetting = "" Then
                MessageBox.Show("コピーする接続先設定をリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            End If

            '接続先設定登録画面を表示
            intFRegistOpenMode = 2
            FRegist.ShowDialog()

        Catch ex As Exception
            MessageBox.Show("コピー元となる接続先設定が選択されていません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)


        Finally


        End Try

    End Sub
End Class
