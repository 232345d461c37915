' Main window of a POP3 mail tool. On load it allows only one running instance and copies its data
' files into the local application-data folder. It then reconciles stored version and registration
' values, chooses full or trial mode and fills the setting drop-down. Picking a setting fills the
' side fields, and fetching headers copies those fields into shared globals and calls
' getMailHeader. The fetched list then supports viewing a body, exporting it to text, deleting
' selected mails and passing a sender to the spam form. StopFlag, ModeFlag, lngMailNo and the
' other globals are shared with the communication and registry code, and Timer1 counts 30-second
' ticks in TimeCnt until ConnectCancel fires.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class FMailDel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Held from load until FormClosed. A second instance fails the zero-wait WaitOne on the same
    ''' named mutex and ends.
    ''' </summary>
    Private objMutex As System.Threading.Mutex
    Private strSQL As String
    ''' <summary>
    ''' Counts Timer1 ticks since the last user action. DeleteMail, GetMailBodyText, mnuStop_Click
    ''' and getHeaderList reset it.
    ''' </summary>
    Private TimeCnt As Short
    ''' <summary>
    ''' Tick count at which Timer1_Tick calls ConnectCancel. It is compared with TimeCnt by
    ''' equality, so the cancel fires once as the counter passes it.
    ''' </summary>
    Private ConnectKeepTime As Short
    ''' <summary>
    ''' Raising StopFlag is the only cancel signal here. getHeaderList lowers it back to 0 before
    ''' the next fetch.
    ''' </summary>
    Private Sub ConnectCancel()
        StopFlag = 1 'Include 通信処理用モジュール
    End Sub
    ''' <summary>
    ''' Collects the IDs of all selected rows first, then sends one delete per ID. A row leaves the
    ''' list only after SendDelete returns 0 for its ID.
    ''' </summary>
    Private Sub DeleteMail()
        Dim DelList(), intListCount As Integer, intCnt, RowNo As Integer
        Dim ListNo As Integer, ReturnFlag As Short

        intCnt = MailHeaderList.Items.Count
        intListCount = 0
        ' ReDim with upper bound intCnt gives intCnt + 1 slots, which is enough even if every row
        ' is selected. intListCount is the number of slots actually filled.
        ReDim DelList(intCnt) '削除フラグが立っているメールNoの一時保存領域
        For ListNo = 0 To intCnt - 1
            If MailHeaderList.Items.Item(ListNo).Selected = True Then
                DelList(intListCount) = CInt(MailHeaderList.Items.Item(ListNo).Text)
                intListCount += 1
            End If
            ' In trial mode only row indexes 0 to 9 are scanned. For example, with rows at index 2
            ' and 11 selected only the ID at index 2 is collected. With only index 11 selected
            ' nothing is collected and the trial message below is shown.
            If ModeFlag = 0 And ListNo = 9 Then Exit For '試用モードでは１０件までしか削除できない
        Next
        ' An empty collection gets a mode-specific message. The trial text also covers the case
        ' where the only selected rows lay past the tenth.
        If intListCount = 0 Then
            If ModeFlag = 1 Then
                MessageBox.Show("削除するメールを選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            ElseIf ModeFlag = 0 Then
                MessageBox.Show("削除するメールが選択されていないか、11件目以降のメールが選択されています。" & vbCrLf & "試用モードの制限で11件名以降のメールは削除できません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
        Else
            ListNo = 0
            For ListNo = 0 To intListCount - 1
                ReturnFlag = SendDelete(DelList(ListNo))
                ' A refused DELE ends the session, so the row stays and no later mail is tried.
                If ReturnFlag <> 0 Then Exit For
                ' The row count is re-read because earlier iterations have removed rows.
                intCnt = MailHeaderList.Items.Count
                '一時保存していたリスト情報（メールNo）と一致するリストの箇所を削除
                For RowNo = 0 To intCnt - 1
                    Try
                        ' Rows are matched by the ID text in column 0, not by position, so sorting
                        ' or earlier removals do not matter. A matching row is removed and the
                        ' count lowered, and any exception ends the scan for this ID.
                        If CDbl(MailHeaderList.Items.Item(RowNo).Text) = DelList(ListNo) Then
                            MailHeaderList.Items.RemoveAt(RowNo)
                            intCnt = intCnt - 1
                        End If
                    Catch ex As Exception
                        Exit For
                    End Try
                Next
            Next

            ' A finished delete pass counts as activity, so the idle tick count restarts.
            TimeCnt = 0
        End If

    End Sub
    ''' <summary>
    ''' Stores the first selected row's ID in the global lngMailNo, calls SendRetrieve and shows its
    ''' result in txtHonbun. mnuExportText_Click relies on that text box being filled here.
    ''' </summary>
    Private Sub GetMailBodyText()
        'メール本文表示
        Dim intCnt As Integer

        If MailHeaderList.SelectedItems.Count = 0 Then
            MessageBox.Show("本文を表示するメールを選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        ' When several rows are selected, only the first one in list order is used.
        For intCnt = 0 To MailHeaderList.Items.Count - 1
            If MailHeaderList.Items.Item(intCnt).Selected = True Then
                lngMailNo = CInt(MailHeaderList.Items.Item(intCnt).Text)
                Exit For
            End If
        Next

        ' An ID text of 0 is rejected before any retrieve is sent.
        If lngMailNo = 0 Then
            MessageBox.Show("表示するメールのIDをリストから選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If
        txtHonbun.Text = SendRetrieve()
        TimeCnt = 0
    End Sub
    ''' <summary>
    ''' Ends any session through SendQuit and disables the setting picker and timer while fetching.
    ''' It then clears the list and body, runs setMailHeaderList and re-enables the action buttons.
    ''' </summary>
    Private Sub getHeaderList()
        'ヘッダーの一覧を取得
        SendQuit()
        SelectRule.Enabled = False
        mnuStop.Enabled = True
        Timer1.Enabled = False
        TimeCnt = 0
        Me.Cursor = Cursors.WaitCursor
        MailHeaderList.Items.Clear()  'リストボックス消去
        txtHonbun.Text = "" 'テキストボックス消去
        ' This is the only place in this form that lowers StopFlag, and it happens before
        ' setMailHeaderList runs.
        StopFlag = 0
        setMailHeaderList()
        ToolStripButton1.Enabled = False
        ToolStripButton4.Enabled = True
        ToolStripButton2.Enabled = True
        mnuExportText.Enabled = True
        ' The timer restarts at 30 seconds per tick with TimeCnt at 1, since it was reset to 0
        ' above. For example, the fifth tick after a fetch compares TimeCnt 5 with
        ' ConnectKeepTime.
        With Timer1
            .Enabled = True
            .Interval = 30000
            TimeCnt = TimeCnt + 1
        End With

        ToolStripButton3.Enabled = True
        SelectRule.Enabled = True
        cancelFlag = 0
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies the side fields into the shared connection globals and checks that server, account
    ''' and password are filled. It then calls getMailHeader with the setting ID and reports the
    ''' result in lblInfo.
    ''' </summary>
    Private Sub setMailHeaderList()
        Dim lngCnt1 As Short
        Dim rtnBodys As Short
        Dim buffer As String

        '受信メール設定がされているか
        If SelectRule.Text = "" Then
            MessageBox.Show("受信メール設定名を選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        Else
            ' ArrangeNumber becomes the slot whose stored name matches the picker text. With no
            ' match it keeps its previous value, and that value also selects the notification
            ' sound below.
            For lngCnt1 = 0 To ARRANGE_MAX
                If SelectRule.Text = SettingName(lngCnt1) Then
                    ArrangeNumber = lngCnt1
                    Exit For
                End If
            Next
        End If

        buffer = ""
        strPOP3ServerName = Me.SelectPOP3Server.Text
        strPop3Account = Me.SelectAccount.Text
        blnSslReceive = CBool(Me.SelectPOPSSL.Text)
        strPop3Password = Me.SelectPassword.Text
        ' A blank port means 110. Any other text goes through CShort, which throws on non-numeric
        ' input.
        If VB.Len(VB.Trim(Me.SelectPOP3Port.Text)) = 0 Then 'Ver4.9.0.0-14
            POP3PortNum = 110 '指定がないケース
        Else
            POP3PortNum = CShort(Me.SelectPOP3Port.Text) 'Ver4.9.0.0-14
        End If
        If CBool(Me.SelectAPOP.Text) Then
            Apop = 1
        Else
            Apop = 0
        End If
        ' The checks run in this order and only the first blank field is named. For example, with
        ' both account and password blank the message names only the account.
        If Trim(strPOP3ServerName) = "" Then
            buffer = "受信メールサーバー（POP3）"
        ElseIf Trim(strPop3Account) = "" Then
            buffer = "アカウント"
        ElseIf Trim(strPop3Password) = "" Then
            buffer = "パスワード"
        End If
        ' ToolStripButton3, which calls ConnectCancel, is enabled before getMailHeader is called.
        If buffer = "" Then 'ヘッダー情報読み込み
            ToolStripButton3.Enabled = True
            rtnBodys = getMailHeader(Me.SelectID.Text) 'Ver3.1.0.0-18
        Else
            MessageBox.Show(buffer & "が正しく登録されていません。" & vbCr & "受信メール設定を確認して下さい。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        'ステータス表示の切り替え
        If rtnBodys = 0 Then
            Me.lblInfo.Text = "メールヘッダー情報取得済（待機中）"
        ElseIf rtnBodys = -1 Then
            Me.lblInfo.Text = "未読メールがありません（待機中）"
        Else
            Me.lblInfo.Text = "メールヘッダー情報取得済（待機中）"
        End If
        '通知音があれば鳴らす
        If Not String.IsNullOrEmpty(SoundFile(ArrangeNumber)) Then My.Computer.Audio.Play(SoundFile(ArrangeNumber), AudioPlayMode.Background)
    End Sub
    Private Sub FMailDel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Saves state, X, Y, width and height as one comma-separated string, in the order
        ' FMailDel_Load parses it back. For example, a normal 1024x768 window at 100,50 is stored
        ' as 0,100,50,1024,768.
        objMutex.Close()
        ClassRegistry.setWindowPos(CInt(Me.WindowState) & "," & Me.Location.X & "," & Me.Location.Y & "," & Me.Size.Width & "," & Me.Size.Height)
    End Sub
    ''' <summary>
    ''' Startup runs in a fixed order: instance check, license dialog, data file copies, version and
    ''' state reconciliation, serial check, trial checks, command-line scan, window restore, then
    ''' the setting list.
    ''' </summary>
    Private Sub FMailDel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '二重起動を防ぐための工夫
        objMutex = New System.Threading.Mutex(False, "BitDelete4")
        ' WaitOne(0) returns False at once when another process already holds the named mutex. End
        ' then stops this process before anything else loads.
        If Not objMutex.WaitOne(0, False) Then
            System.Windows.Forms.MessageBox.Show("BitDeleteは既に起動しているので二重に起動することはできません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End
        End If

        'ライセンス認証起動の処理
        If ClassRegistry.getLicensingValue = 1 Then
            'ライセンス認証完了の為処理を行なわない
        Else
            DialogLicensing.StartPosition = FormStartPosition.CenterScreen
            DialogLicensing.ShowDialog()
        End If
        '動作前処理
        '///場所設定の取得
        '///データファイルの存在をチェック
        'ディレクトリが存在するかチェック
        Dim sFlag As Short
        Dim con As System.Data.OleDb.OleDbConnection
        Dim userProfile As String
        Dim normal_version, current_version As Integer
        ' Each data file is copied only when it is absent from the application-data folder, first
        ' from the VirtualStore copy and otherwise from the install folder. Every exception in
        ' this block is swallowed, so the log-file check below is what stops startup.
        Try
            strAppDataPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\Pelvolor\BitDelete4"
            userProfile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile) & "\AppData\Local\VirtualStore\Program Files\BitDelete4"
            If Not System.IO.Directory.Exists(strAppDataPath) Then
                System.IO.Directory.CreateDirectory(strAppDataPath & "\")
            End If

            'ファイルが存在するかチェック
            If Not System.IO.File.Exists(strAppDataPath & "\bdReg.nbs") Then
                'データファイルを古いバージョンから継承する
                If System.IO.File.Exists(userProfile & "\bdReg.nbs") Then
                    System.IO.File.Copy(userProfile & "\bdReg.nbs", strAppDataPath & "\bdReg.nbs")
                Else
                    System.IO.File.Copy(System.Windows.Forms.Application.StartupPath & "\bdReg.nbs", strAppDataPath & "\bdReg.nbs")
                End If
            End If

            'ファイルが存在するかチェック
            If Not System.IO.File.Exists(strAppDataPath & "\bdLog.nbs") Then
                '古いバージョンからファイルの継承を行う
                If System.IO.File.Exists(userProfile & "\bdLog.nbs") Then
                    System.IO.File.Copy(userProfile & "\bdLog.nbs", strAppDataPath & "\bdLog.nbs")
                Else
                    System.IO.File.Copy(System.Windows.Forms.Application.StartupPath & "\bdLog.nbs", strAppDataPath & "\bdLog.nbs")
                End If
            End If
        Catch ex As Exception

        End Try
        regFileName = strAppDataPath & "\bdReg.nbs"
        eventLogFileName = strAppDataPath & "\bdLog.nbs"

        ' Only the log file is checked here. If copying failed it is missing, and the program
        ' ends.
        If FileExists(eventLogFileName) Then

        Else
            MessageBox.Show("bdLog.nbsが存在しないためプログラムを起動できません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End
        End If


        Dim windowsName As String
        windowsName = WindowsCheck.WindowsVesionCheck()
        prgDirName = My.Application.Info.DirectoryPath
        ClassRegistry.setFilePathValue()
        RegVersion = ClassRegistry.getVersionValue()
        Dim numVer As Integer
        If String.IsNullOrEmpty(RegVersion) Then
            numVer = 0
        Else
            ' Dots are stripped so versions can be compared as integers. With stored 4.8.1 and an
            ' assembly of major 4, minor 9, build 0, numVer is 481, normal_version is 400 and
            ' current_version is 490, so the version value is written. An empty stored version
            ' counts as 0.
            numVer = Integer.Parse(RegVersion.Replace(".", ""))
        End If
        current_version = Integer.Parse(My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Build)
        normal_version = Integer.Parse(My.Application.Info.Version.Major & "00")
        If numVer >= normal_version And numVer < current_version Then 'Version4.0.0.4-14 ' Version4.8.1.1-06追記
            ' バージョン情報もレジストリから読み込む
            ClassRegistry.setVersionValue()
        End If

        'Ver5.0.1.0-10 基本データのみのレジストリから必須データを登録する
        If ClassRegistry.get4254Value() = 1 Then
            ClassRegistry.setStateValue(1)
        ElseIf RegVersion = "" Then
            ClassRegistry.setPrimaryStateValue()
        Else
            ' A stored major number that differs from the running one resets the primary state
            ' values, just as an empty stored version does.
            If CDbl(RegVersion.Substring(0, RegVersion.IndexOf("."c))) <> My.Application.Info.Version.Major Then
                ClassRegistry.setPrimaryStateValue()
            End If
        End If

        ' The stored version is compared against Major.Minor.Revision, and any difference rewrites
        ' it.
        If RegVersion <> (My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision) Then
            'バージョン情報の書き込み
            ClassRegistry.setVersionValue()
        End If

        ClassRegistry.getMasterValue()
        ClassRegistry.getSerialValue(1) '登録者情報と認証コードの取得
        ClassRegistry.getRegistryValue()

        ' The serial is computed from the group name when one is stored, otherwise from the user
        ' name. It must equal the three stored key parts joined with no separator.
        If Not String.IsNullOrEmpty(RegSerialKey1) Then
            If String.IsNullOrEmpty(RegGroupName) Then
                'シリアルコードを計算
                SerialCode = Serial_Formation(RegUserName, RegCodeNumber, 1)
            Else
                'シリアルコードを計算（グループウェア用）
                SerialCode = Serial_Formation(RegGroupName, RegCodeNumber, 1)
            End If
            'シリアル番号の照合
            If SerialCode = RegSerialKey1 & RegSerialKey2 & RegSerialKey3 Then
                ' Full mode (ModeFlag 1) is set only when the Windows name lacks "Server". On a
                ' server the authorization code is loaded again, and ModeFlag is not set in this
                ' branch.
                If Not windowsName.IndexOf("Server") <> -1 Then '認可ユーザーのシリアルが入れられたらメニュー項目を消す
                    'Windows Server を示すコード（もし、ServerならＴｒｕｅの時に処理）
                    mnuRegKey.Enabled = False	' 登録メニューを無効にする
                    ModeFlag = 1
                Else
                    ClassRegistry.getSerialValue(3) 'サーバーの場合.bdRefからAuthCodeをロードしてシスコン問題に対応
                End If
            Else
                'シリアルコードが異なる場合
                MessageBox.Show("シリアル番号が正しくないため試用モードで起動します。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                mnuRegKey.Enabled = True
                ModeFlag = 0
            End If
        Else
            'シリアルコード未入力
            If String.IsNullOrEmpty(RegUserName) Then
                mnuRegKey.Enabled = False
                ModeFlag = 0
            Else
                mnuRegKey.Enabled = True
                ModeFlag = 0
                ' メニューが有効になっていてシリアルナンバーが入力されていない状態
            End If
        End If

        StateValue = ClassRegistry.getStateValue()

        '試用期間のチェック
        Dim LimitDay As String 'しばらく有効にしておく
        ' When StateValue is 1, the stored trial limit date is checked. Otherwise a
        ' CheckLicenseNote result above zero forces state 1 and locks the menus.
        If ModeFlag = 0 Then
            If StateValue = 1 Then
                Dim Trial As Date
                Trial = ClassRegistry.getTrialLimitValue()
                ' The date 1900/01/01 marks an unreadable limit. It locks the File, Connect and
                ' setup menus and the toolbar.
                If Trial = CDate("1900/01/01") Then
                    MessageBox.Show("システムが管理している情報が正しくないためライセンス登録モードでプログラムを起動します。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    mnuFile.Enabled = False
                    mnuConnect.Enabled = False
                    mnuEstablish.Enabled = False
                    ToolStrip1.Enabled = False
                ElseIf Trial >= Now Then
                    ' Days left is the whole-day part of the difference. For example, a limit 10.5
                    ' days away gives 10 and shows the trial dialog. More than 30 days is treated
                    ' as invalid: the limit is moved to yesterday and the UI is locked.
                    LimitDay = CStr(Trial.Subtract(Now).Days)
                    If CDbl(LimitDay) > 30 Then
                        'レジストリから取り出すデータに31日以上先の情報を書き込もうとした場合の処理
                        MessageBox.Show("システムが管理している試用期限の情報が正しくないためライセンス登録モードでプログラムを起動します。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ClassRegistry.setTrialLimitYesterday()
                        mnuFile.Enabled = False
                        mnuConnect.Enabled = False
                        mnuEstablish.Enabled = False
                        ToolStrip1.Enabled = False
                    Else
                        DialogTrial.StartPosition = FormStartPosition.CenterScreen
                        DialogTrial.ShowDialog()
                    End If
                ElseIf Trial < Now Then
                    DialogTrialEnd.StartPosition = FormStartPosition.CenterScreen
                    DialogTrialEnd.ShowDialog()
                    mnuFile.Enabled = False
                    mnuConnect.Enabled = False
                    mnuEstablish.Enabled = False
                    ToolStrip1.Enabled = False
                End If
            ElseIf CheckLicenseNote() > 0 Then
                MessageBox.Show("システムが管理している情報が正しくないためライセンス登録モードでプログラムを起動します。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClassRegistry.setStateValue(1)
                mnuFile.Enabled = False
                mnuConnect.Enabled = False
                mnuEstablish.Enabled = False
                ToolStrip1.Enabled = False
            End If
            ' This notice is shown only in trial mode, after the trial checks.
            If windowsName.IndexOf("Server") > 0 Then
                'Windows Server を示すコード（もし、ServerならＴｒｕｅの時に処理）
                MessageBox.Show("オペレーティングシステムが、Windows Serverのようです。" & vbCrLf & _
                                "Windows Serverに本製品をインストールしてご利用いただくためには、" & vbCrLf & _
                                "通常ライセンスの他に別途サーバー用のライセンスが必要となります。" & vbCrLf & _
                                "あらかじめご了承ください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        connectInfo = 0

        '年間契約ライセンス用処理
        If TrialLevel = 2 Then
            mnuConnect.Enabled = False
            mnuEstablish.Enabled = False
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = False
            ToolStripButton3.Enabled = False
            ToolStripButton4.Enabled = False
        End If
        ClassRegistry.getConnectValue()
        Dim arr() As String
        Dim word As String
        Try
            arr = System.Environment.GetCommandLineArgs()
            For Each word In arr
                ' The first argument is the program path. "--auto" anywhere sets AutoFlag and ends
                ' the scan, so a later argument cannot reset it.
                If word.StartsWith("--auto") Then
                    AutoFlag = 1
                    Exit For
                Else
                    AutoFlag = 0
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            Dim asWork() As String
            ' A missing or non-numeric part throws, and the Catch falls back to the fixed bounds.
            ' SetBounds runs only for the normal state.
            asWork = Split(ClassRegistry.getWindowPos(), ",", -1, CompareMethod.Text)
            If CDbl(asWork(0)) = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf CDbl(asWork(0)) = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Minimized
            Else
                Me.WindowState = FormWindowState.Normal
                SetBounds(CInt(asWork(1)), CInt(asWork(2)), CInt(asWork(3)), CInt(asWork(4)), BoundsSpecified.All)
            End If
        Catch ex As Exception
            Me.WindowState = FormWindowState.Normal
            SetBounds(-4, -4, 1288, 778, BoundsSpecified.All)
        End Try
        ' With --auto given, the process ends here. This is after the connect settings and window
        ' position are read and before the setting list is filled.
        If AutoFlag = 1 Then End

        ' Clearing the picker and side fields leaves no setting active until the user picks one,
        ' and that pick is what enables ToolStripButton1.
        SelectRule.Text = "" 'Ver4.9.0.0-14 リストに選択されていたら初期化
        SelectRule.SelectedIndex = -1
        txtHonbun.Text = "" '初期化

        Me.SelectPOP3Server.Text = ""
        Me.SelectAccount.Text = ""
        Me.SelectPassword.Text = ""
        Me.SelectPOP3Port.Text = "" 'Ver4.9.0.0-14
        Me.SelectAPOP.Text = ""
        SelectPOPSSL.Text = ""
        SelectID.Text = ""

        '受信メール設定一覧の読み込み
        con = New System.Data.OleDb.OleDbConnection()
        Try
            SelectRule.Items.Clear()
            ' Slots are read in order and the first empty name ends the scan, so any slot after a
            ' gap is not listed. Only slots whose Validity is 1 are added.
            For sFlag = 0 To ARRANGE_MAX ' Version4.0.0.3-09
                If String.IsNullOrEmpty(SettingName(sFlag)) Then Exit For
                'データが存在するか検査します
                If CDbl(Validity(sFlag)) = 1 Then
                    SelectRule.Items.Add(SettingName(sFlag))
                End If
            Next
            ' The action buttons stay disabled until a header fetch enables them.
            ToolStripButton3.Enabled = False
            ToolStripButton4.Enabled = False
            ToolStripButton2.Enabled = False
            mnuExportText.Enabled = False
            mnuConnectStart.Enabled = False
            mnuStop.Enabled = False
            setMailHeaderListCol()
        Catch ex As Exception
            MessageBox.Show("受信メール設定リスト取得時にエラーが発生しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not con Is Nothing Then
                con.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' From and Subject split whatever width remains after 580 pixels; for example, a 1280-pixel
    ''' client gives each 350. SortID and SortSize have zero width, and ColumnClick uses them as
    ''' sort columns.
    ''' </summary>
    Private Sub setMailHeaderListCol()

        Dim icol As Integer
        icol = Me.ClientSize.Width
        With Me.MailHeaderList
            .Width = icol
            .Columns(0).Text = "ID"
            .Columns(0).Width = 40
            .Columns(1).Text = "From"
            .Columns(1).Width = CInt((icol - 580) / 2)
            .Columns(2).Text = "Subject"
            .Columns(2).Width = CInt((icol - 580) / 2)
            .Columns(3).Text = "Date"
            .Columns(3).Width = 145
            .Columns(4).Text = "Type"
            .Columns(4).Width = 120
            .Columns(5).Text = "Size"
            .Columns(5).Width = 50
            .Columns(6).Text = "Character Code"
            .Columns(6).Width = 110
            .Columns(7).Text = "SortID"
            .Columns(7).Width = 0
            .Columns(8).Text = "SortSize"
            .Columns(8).Width = 0
            .Columns(9).Text = "Encoding"
            .Columns(9).Width = 75
        End With

    End Sub
    Private Sub FMailDel_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '閉じられる時に接続を終了
        SendQuit()

    End Sub
    Private Sub FMailDel_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Call setFDelMailSize()
    End Sub
    Public Sub mnuConnectStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuConnectStart.Click
        getHeaderList()
    End Sub
    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reserves the top 56 pixels, splits the rest evenly between the header list and the body box,
    ''' and places the setting labels and values in a 300-pixel strip right of the body. For
    ''' example, a 1280x776 client gives both halves 360 pixels, the body at y 416, labels at x 995,
    ''' values at x 1095, and rows every 30 pixels from y 466. Exceptions during layout are ignored.
    ''' </summary>
    Private Sub setFDelMailSize()
        Dim i As Integer
        Dim iHight, iWidth As Integer
        Dim size As Size
        size = Me.ClientSize
        Try
            iWidth = size.Width
            iHight = size.Height
            MailHeaderList.Width = iWidth
            MailHeaderList.Height = CInt((iHight - 56) / 2)
            MailHeaderList.Location = New Point(0, 56)
            txtHonbun.Width = iWidth - 300
            txtHonbun.Height = CInt((iHight - 56) / 2)
            i = CInt(56 + (iHight - 56) / 2)
            txtHonbun.Location = New Point(0, i)
            '初期表示値を格納
            Dim width, posX, posY, margin As Integer
            width = iWidth - 300 + 115
            posX = iWidth - 300 + 15
            posY = i
            margin = 30
            lblInfo.Location = New Point(posX, posY + 20)
            SelectPOP3Server.Location = New Point(width, posY + margin + 20)
            POP3Server_Label.Location = New Point(posX, posY + margin + 20)
            SelectAccount.Location = New Point(width, posY + (margin * 2) + 20)
            AccountLabel.Location = New Point(posX, posY + (margin * 2) + 20)
            SelectPassword.Location = New Point(width, posY + (margin * 3) + 20)
            Password_Label.Location = New Point(posX, posY + (margin * 3) + 20)
            SelectPOP3Port.Location = New Point(width, posY + (margin * 4) + 20)
            POP3Port_Label.Location = New Point(posX, posY + (margin * 4) + 20)
            SelectAPOP.Location = New Point(width, posY + (margin * 5) + 20)
            APOP_Label.Location = New Point(posX, posY + (margin * 5) + 20)
            SelectPOPSSL.Location = New Point(width, posY + (margin * 6) + 20)
            POPSSL_Label.Location = New Point(posX, posY + (margin * 6) + 20)
            SelectID.Location = New Point(width, posY + (margin * 7) + 20)
            ID_Label.Location = New Point(posX, posY + (margin * 7) + 20)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each click flips the sort direction and mirrors it in ListViewSort as 1 or -1. The ID and
    ''' Size columns pass hidden columns 7 and 8 to ListViewItemComparer, and other columns pass
    ''' their own index.
    ''' </summary>
    Private Sub MailHeaderList_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles MailHeaderList.ColumnClick
        Dim ColumnHeader As System.Windows.Forms.ColumnHeader = MailHeaderList.Columns(eventArgs.Column)
        With MailHeaderList
            If .Sorting = System.Windows.Forms.SortOrder.Descending Then
                .Sorting = System.Windows.Forms.SortOrder.Ascending
                ListViewSort = 1
            Else
                .Sorting = System.Windows.Forms.SortOrder.Descending
                ListViewSort = -1
            End If
            Select Case eventArgs.Column
                Case 0
                    .ListViewItemSorter = New ListViewItemComparer(7)
                Case 5
                    .ListViewItemSorter = New ListViewItemComparer(8)
                Case Else
                    .ListViewItemSorter = New ListViewItemComparer(eventArgs.Column)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' The Delete key on the list runs the same path as ToolStripButton4.
    ''' </summary>
    Private Sub MailHeaderList_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MailHeaderList.KeyUp
        If eventArgs.KeyCode = Keys.Delete Then
            DeleteMail()
        End If
    End Sub
    ''' <summary>
    ''' The body is fetched through GetMailBodyText before saving. The default file name is the
    ''' Subject text of SelectedItems(0).
    ''' </summary>
    Public Sub mnuExportText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportText.Click

        If MailHeaderList.SelectedItems.Count = 0 Then
            MessageBox.Show("本文を出力するメールを選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        Dim CommonDialog1Save As System.Windows.Forms.SaveFileDialog
        Dim strFileName As String = MailHeaderList.SelectedItems(0).SubItems(2).Text
        Dim strGetText As String
        'メール本文表示
        GetMailBodyText()
        ' An empty text box after the fetch means no body arrived, so the save dialog is not
        ' shown.
        If txtHonbun.Text = "" Then
            MessageBox.Show("本文が取得できないため処理を中止します。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        With CommonDialog1Save
            .Title = "テキスト形式出力"
            .FileName = strFileName
            .Filter = "テキスト ファイル|*.txt|すべてのファイル|*.*"
            .FilterIndex = 1
            .AddExtension = True
            .RestoreDirectory = True

            'OKボタンがクリックされたとき、選択されたファイルへ本文を書き出す
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Len(.FileName) > 0 Then
                    strGetText = RTrim(txtHonbun.Text)
                    ' File number 1 is opened for output, which replaces any existing file. The
                    ' text is trimmed on both sides, and PrintLine ends it with a line break.
                    FileOpen(1, .FileName, OpenMode.Output)
                    PrintLine(1, Trim(strGetText))
                    FileClose(1)
                End If
            End If
            .Dispose()
        End With

    End Sub
    ''' <summary>
    ''' This also stops the idle timer, so ConnectCancel cannot fire until a new fetch restarts it.
    ''' </summary>
    Public Sub mnuStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuStop.Click
        StopFlag = 1
        Timer1.Enabled = False
        TimeCnt = 0
    End Sub
    Private Sub SelectRule_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Runs every 30 seconds after a fetch. The cancel fires on the tick whose count equals
    ''' ConnectKeepTime, and the count keeps rising afterwards, so it fires once per reset.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        '２０秒間接続が無い場合は Timer1は通信中は常に停止状態であるため、既に通信はストップしている
        If TimeCnt = ConnectKeepTime Then
            ConnectCancel()
        End If
        TimeCnt = TimeCnt + 1
    End Sub
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        getHeaderList()
    End Sub
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ConnectCancel()
    End Sub
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        DeleteMail()
    End Sub
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Me.Cursor = Cursors.WaitCursor
        GetMailBodyText()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Finds the slot whose name matches the picker text and copies its connection values into the
    ''' side fields, which setMailHeaderList later reads. A blank stored port is shown as 110.
    ''' </summary>
    Private Sub SelectRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectRule.SelectedIndexChanged
        Dim lngCnt As Short
        ToolStripButton1.Enabled = True 'Version4.7.0.0 -16 追記
        For lngCnt = 0 To ARRANGE_MAX
            If SettingName(lngCnt) = SelectRule.Text Then
                Exit For
            End If
        Next
        SelectID.Text = CStr(RuleID(lngCnt))
        SettingName(lngCnt) = SelectRule.Text
        SelectPOP3Server.Text = Server(lngCnt)
        SelectAccount.Text = Account(lngCnt)
        SelectPassword.Text = Passwd(lngCnt)
        If Port(lngCnt) = "" Then
            SelectPOP3Port.Text = "110"
        Else
            SelectPOP3Port.Text = Port(lngCnt)
        End If
        SelectPOPSSL.Text = SslCon(lngCnt)
        SelectAPOP.Text = ApopCon(lngCnt)
        ' MsgReceiveFlag is set as soon as a setting is picked, before any fetch.
        MsgReceiveFlag = CShort(NewMsgOnly(lngCnt))

    End Sub
    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        AboutVersion.ShowDialog()
    End Sub
    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Try
            System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\bitdelete.chm")
        Catch ex As Exception
            MessageBox.Show("ヘルプファイルが見つからないため開くことができません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub mnuSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupport.Click
        Dim serial As String
        Try
            ' The three key parts are joined with hyphens as the support page query value. Any
            ' failure to launch is ignored.
            serial = RegSerialKey1 & "-" & RegSerialKey2 & "-" & RegSerialKey3
            System.Diagnostics.Process.Start("http://www.vendor.example/software/support.php?serial=" & serial)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHome.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuRegUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegUser.Click
        RegUser.ShowDialog()
    End Sub
    Private Sub mnuRegKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegKey.Click
        RegLicense.ShowDialog()
    End Sub
    ''' <summary>
    ''' After confirmation, deletes the stored master value, clears the in-memory registration and
    ''' drops to trial mode with both registration menus disabled. An exception leaves whatever had
    ''' already been cleared.
    ''' </summary>
    Private Sub mnuRegClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegClear.Click
        Dim str1 As String

        str1 = "ユーザー情報ならびにシリアルコードをクリアしてよろしいですか？"

        Dim resultFlag As DialogResult
        resultFlag = MessageBox.Show(str1, _AssemblyName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
        If resultFlag = DialogResult.Cancel Then
            Exit Sub
        End If
        Try
            ClassRegistry.delMasterValue()

            RegUserName = ""
            RegGroupName = ""
            RegCodeNumber = ""
            RegSerialKey1 = ""
            RegSerialKey2 = ""
            RegSerialKey3 = ""

            mnuRegKey.Enabled = False
            mnuRegClear.Enabled = False
            ModeFlag = 0

        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuConnectList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectList.Click
        ConnectList.ShowDialog()
    End Sub
    ''' <summary>
    ''' Opens the spam form with the sender and subject. The sender is the text between the first
    ''' '&lt;' and '&gt;': for 'Foo &lt;abc&gt;', separate1 is 5 and separate2 is 8, giving
    ''' Substring(5, 3), 'abc'. A From with no '&lt;' is used whole.
    ''' </summary>
    Private Sub MailHeaderList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MailHeaderList.MouseDoubleClick
        FSpamAdd.Show()
        Dim separate1, separate2 As Integer
        Dim str1 As String
        str1 = MailHeaderList.SelectedItems(0).SubItems(1).Text            'From
        separate1 = str1.IndexOf("<") + 1
        separate2 = str1.IndexOf(">")
        If separate1 > 0 Then
            str1 = str1.Substring(separate1, separate2 - separate1)
        End If
        FSpamAdd.txtFrom.Text = str1.Trim()
        FSpamAdd.txtSubject.Text = MailHeaderList.SelectedItems(0).SubItems(2).Text.Trim 'Subject
    End Sub
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ConnectList.ShowDialog()
    End Sub
    ''' <summary>
    ''' Uses the same sender extraction as MailHeaderList_MouseDoubleClick, after checking that a
    ''' row is selected.
    ''' </summary>
    Private Sub mnuAddSpam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddSpam.Click
        If MailHeaderList.SelectedItems.Count = 0 Then
            MessageBox.Show("スパム判定条件に追加登録するメールを選択してください。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If
        Dim separate1, separate2 As Integer
        Dim str1 As String

        FSpamAdd.Show()
        str1 = MailHeaderList.SelectedItems(0).SubItems(1).Text            'From

        separate1 = str1.IndexOf("<") + 1
        separate2 = str1.IndexOf(">")
        If separate1 > 0 Then
            str1 = str1.Substring(separate1, separate2 - separate1)
        End If
        FSpamAdd.txtFrom.Text = str1.Trim()
        FSpamAdd.txtSubject.Text = MailHeaderList.SelectedItems(0).SubItems(2).Text.Trim 'Subject

    End Sub
End Class
