Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.IO

Module Module_Main

    Public Const EXE_FILE_NAME As String = "BitDelete4.exe"
    Public Const LOG_FILE_NAME As String = "bdLog.nbs"
    Public Const SYS_FILE_NAME As String = "bdReg.nbs"
    Public Const DEFAULT_CHARSET As String = "iso-2022-jp"
    Public Const REGPASS As String = "<REG_DB_PASSWORD>"

    ''' <summary>
    ''' An upper bound, not a count: each rule array below is declared with it and so has 30 slots,
    ''' indexed 0 to 29.
    ''' </summary>
    Public Const ARRANGE_MAX As Short = 29

    ''' <summary>
    ''' Chooses the connection string that setConnectionString and setConnString build: 0 and 1 are
    ''' a Jet or ACE database with a password, 10 and 11 a spreadsheet workbook, 20 SQLOLEDB with
    ''' Windows authentication, 21 SQLOLEDB with a user and password, 30 the OraOLEDB provider, and
    ''' 40 and 50 an ODBC DSN. The getMailStr routines also branch on it and treat 10 and 11 as
    ''' spreadsheet targets whose lines need their trailing CR cut.
    ''' </summary>
    Public dbFileTypeFlag As Short
    Public tableFileName As String
    ''' <summary>
    ''' Caption for the module's error message boxes, filled from the running assembly's name when
    ''' the module is first used.
    ''' </summary>
    Public _AssemblyName As String = My.Application.Info.AssemblyName 'アセンブリ名
    Public regFileName As String
    Public logFileName As String
    Public eventLogFileName As String
    Public prgDirName As String
    Public strAppDataPath As String

    '202012
    Public fromName As String
    ''' <summary>
    ''' Read only by the plain-connection branch of getMailHeader: nonzero logs in with APOP, zero
    ''' logs in with USER and PASS. The SSL branch does not look at it, and POP3ConnectTest reads
    ''' the form's APOP check box instead.
    ''' </summary>
    Public Apop As Byte

    ' ソート用のフィールド名
    Public CollateFldName As String
    Public MarkFldName As String
    Public CollateType As Short

    '抽出テキスト送信用
    Public strFromAddress As String

    ' テーブル書き込み用文字列
    Public MessageFldName As String
    Public HeaderFldName As String
    Public convSubject As New VB6.FixedLengthString(256)    'ヘッダー[subject]のデコード用変数
    ''' <summary>
    ''' The rule table is a set of parallel arrays in which slot n of every array belongs to the
    ''' same rule. Arrange_Addition and ConnectList_Refresh treat the first slot with an empty
    ''' SettingName as the end of the list, and RuleCount counts the slots in use.
    ''' </summary>
    Public RuleID(ARRANGE_MAX) As Short                     ' 受信ルール設定ID
    ''' <summary>
    ''' Validity and the other check-box columns hold a CheckState stored as text, so a checked box
    ''' becomes "1". Because Option Strict is Off, comparisons such as MailDelete(n) = 1 turn the
    ''' text into a number before comparing.
    ''' </summary>
    Public Validity(ARRANGE_MAX) As String                  ' 有効・無効
    Public SettingName(ARRANGE_MAX) As String               ' POP3アカウント名
    Public Server(ARRANGE_MAX) As String                    ' POP3サーバー名
    Public Account(ARRANGE_MAX) As String                   ' POP3アカウント
    Public Passwd(ARRANGE_MAX) As String                    ' POP3パスワード
    Public Port(ARRANGE_MAX) As String                      ' POP3ポート番号
    Public SslCon(ARRANGE_MAX) As String                    ' SSL接続の有無
    Public ApopCon(ARRANGE_MAX) As String                   ' APOP接続の有無
    Public MailDelete(ARRANGE_MAX) As String                ' メール削除の実施
    Public NewMsgOnly(ARRANGE_MAX) As String                ' 新着メールのみ
    Public SoundFile(ARRANGE_MAX) As String                 ' 受信通知音ファイル
    ''' <summary>
    ''' SpamWord, BlackList and WhiteList each hold several entries in one string, one per line.
    ''' getMailHeader splits them on LF and matches each non-empty entry as a case-sensitive
    ''' substring of the From or Subject text.
    ''' </summary>
    Public SpamWord(ARRANGE_MAX) As String                  ' 迷惑キーワード
    Public BlackList(ARRANGE_MAX) As String                 ' BlackList
    Public WhiteList(ARRANGE_MAX) As String                 ' WhiteList
    Public strHeaderDate As String

    ''' <summary>
    ''' Credentials and names that setConnectionString inserts into the connection string; which of
    ''' them it reads depends on dbFileTypeFlag.
    ''' </summary>
    Public dbPassword As String
    Public MdbPwd As String
    Public ServerName As String
    Public DatabaseName As String
    Public dbUserID As String

    'メール受信情報
    Public lngMailNo As Integer
    ''' <summary>
    ''' Whole text of the current message; addMailLog logs everything after its first blank line as
    ''' the body.
    ''' </summary>
    Public TmpMessage As String

    '自動接続情報
    Public autoConnectMode As Short
    Public autoConnectTime As Date
    Public autoConnectInterval As Short
    Public nextExecTime As Date

    ''' <summary>
    ''' Plain network stream of the open POP3 session. SendData and ReceiveData read and write it
    ''' directly; on the SSL path _sslstream wraps it and closes it along with itself.
    ''' </summary>
    Public _stream As System.Net.Sockets.NetworkStream
    ''' <summary>
    ''' Last reply read on the plain connection; after each command the POP3 routines test its start
    ''' for +OK or -ERR.
    ''' </summary>
    Public _recMsg As String
    Public _sslstream As System.Net.Security.SslStream
    Public _sslrecMsg As String

    '試用限界処理用
    Public StateValue As Short

    ' 受信確認用
    Public strPOP3ServerName As String
    ''' <summary>
    ''' Connection settings that getMailHeader reads. POP3ConnectTest overwrites them from the
    ''' FRegist form, so after a test they hold the form's values.
    ''' </summary>
    Public strPop3Account As String
    Public strPop3Password As String
    Public POP3PortNum As Short

    '変換メールフォルダ
    Public strConvertFolder As String

    ' メール転送用
    Public SendErrFlag As Boolean
    Public strFromAdd As String
    Public strToAdd As String
    Public strSMTPServer As String
    Public SMTPAuthFlag As Boolean
    Public strSMTPAccount As String
    Public strSMTPPasswd As String
    Public SMTPPortNo As Short

    ' 汎用バッファ
    Public strLineData As String

    ' 自動実行フラグ
    Public AutoFlag As Short

    '処理結果格納用
    Public Structure rtnInfoCode
        ''' <summary>
        ''' Result of one run for one account, written to the eventLog table by addEventLogStart and
        ''' addEventLog, where the three Char arrays are turned into strings and cut to 255
        ''' characters.
        ''' </summary>
        Dim execDate As Date                            '実行時刻
        <VBFixedString(256), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> Public Account() As Char
        <VBFixedString(256), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> Public Result() As Char
        <VBFixedString(256), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> Public subject() As Char 'ルール判定件名
        Dim rtnCode As Short                            '処理結果コード
        Dim rtnOK As Integer                            '処理成功件数
        Dim rtnNG As Integer                            '処理失敗件数
        Dim delOK As Integer                            '削除成功件数
        Dim delNG As Integer                            '削除失敗件数
    End Structure

    ''' <summary>
    ''' addEventLog writes entries 0 to rtnCount - 1 of this array.
    ''' </summary>
    Public rtnInfo() As rtnInfoCode
    Public rtnCount As Integer

    ' コネクションの情報
    Public connectInfo As Short

    ' メール受信中断
    Public cancelFlag As Integer

    ' メール削除の有効無効 0:削除無効,1:削除有効
    Public delMale As Short

    'メール受信記録 0:記録なし,1:記録あり
    Public MsgReceiveFlag As Short

    'メッセージタイプ 1:text/plain,  2:multipart/mixed
    Public TypeCheckFlag As Short
    ''' <summary>
    ''' Charset that CheckCharset and getCharset return when the text holds no charset parameter.
    ''' getFromAddress declares a local variable with the same name, so it neither reads nor changes
    ''' this field.
    ''' </summary>
    Public strCharset As String                 'メールから取得したcharset
    ''' <summary>
    ''' In setTextStr, a nonzero value reduces From, To and Return-Path to the bare address and
    ''' parses Date with ConvertHeaderDate; zero uses the decoded header values as they are.
    ''' </summary>
    Public PickOutFlag As Short                 'アドレス項目の処理フラグ
    ''' <summary>
    ''' getMailHeader resets this to 0 before it reads each message.
    ''' </summary>
    Public CheckSubFlag As Short                'ヘッダにsubjectフィールドが必要か否か

    ' テキストメール解析用
    Public mailTextNo As Short                  ' 行数カウンタ
    ''' <summary>
    ''' analysisMailStr fills these arrays, which are used from index 1: mailText holds the lines
    ''' and mailNo holds the field number each line belongs to, or 0 where there is none. mailTextNo
    ''' is the last used index.
    ''' </summary>
    Public mailText() As String                 ' 行格納配列
    Public mailNo() As Short                    ' 行番号格納配列

    ' DB(テーブル)フィールド格納用構造定義
    Public Structure DBFiledDef
        ''' <summary>
        ''' Describes one target column. getMailStr compares Type with fixed codes: 201 and 203
        ''' gather the following lines of the same field, while 200 and 202 do so only when Size is
        ''' above 255.
        ''' </summary>
        Dim name As String      ' フィールドname
        Dim Size As Integer     ' フィールドサイズ
        Dim Type As Integer     ' フィールドタイプ
    End Structure

    ''' <summary>
    ''' serchFieldName and setTextStr read it from index 1 to fieldNum and return or fill the same
    ''' index in fieldData.
    ''' </summary>
    Public DBField() As DBFiledDef      ' DBフィールド格納用配列
    Public fieldNum As Integer          ' ターゲットフィールド数(Memo型フィールドは最大4個)
    Public fieldData() As String        ' フィールドの読み込みデータ
    Public fieldMemo As String          ' 複数行フィールドの格納バッファ
    Public fieldMemoNo As Short         ' 取り込みフィールドがMemo型の時の行番号

    ''' <summary>
    ''' Of the modes listed below, analysisMailStr numbers lines by field name only for modes 1 and
    ''' 3.
    ''' </summary>
    Public TableMode As Short           ' テーブルフォーマットタイプ設定変数
    'テーブルフォーマットタイプ説明
    '0)フリータイプテーブル
    '   最初にMemo以外の一般フィールドを、
    '   続いてMemo型フィールド(1フィールドのみ)を定義する。
    '1)Memo説明付きMemo選択テーブル
    '   説明(フィールド名)と内容を交互に持つテーブル
    '2)Memo説明無しMemo－交互配置テーブル
    '   内容フィールドの直前に説明(フィールド名)が有る形式
    '3)Tableフォーマットテーブル
    '   説明、内容でTableになっているテーブル
    '4)Referenceフォーマットテーブル
    '   サマリーと内容が明確の場合に使われるテーブル
    '5)Cherry Testフォーマットテーブル
    '   サマリーが一行で表される場合に使われるテーブル
    '6)Cherry Testアンケートフォーマットテーブル
    '   サマリーが一行で表される場合に使われるテーブル
    ' テーブルフォーマットタイプの設定は、2つの要素で設定されます。
    ' 該当する数字と右の11足した数字になります。
    ' 左記11足した場合、最終値は設定値に50が加算されます。
    ' 括弧がついているのは前回値を引き継ぐ場合です。
    '1)()
    '2)=
    '3):
    '4)-
    '5)]()
    '11)()
    '12)=
    '13)：
    '14)－
    '15)］()

    Public fieldNo() As Short           ' 前回保管のフィールド識別番号
    ''' <summary>
    ''' Selects the separator between label and value in getMailStr, serchFieldName and setTextStr:
    ''' 1 is ':', 2 ';', 3 '=', 4 '-', 5 ']', 11 to 15 the full-width forms of the same characters,
    ''' 21 '】', and any other value ':'. For 5, 15 and 21 the label is read from the second
    ''' character on, so "[Name]value" gives the label Name and the value value.
    ''' </summary>
    Public Separator As Short           ' セパレータタイプ

    ' ファイル汎用文字列格納
    Public tmpHeader As String
    ''' <summary>
    ''' tmpHeader holds the header of the current message. getFromAddress, getHeaderSubject and
    ''' AsciiMailSplit read the global instead of taking a parameter, so it must be set before they
    ''' are called. tmpUidl holds the UIDL listing without its status line.
    ''' </summary>
    Public tmpUidl As String

    Public PerSubject As Byte

    ' Message-ID格納用データセット
    Public aryMessageID() As String

    Public intFRegistOpenMode As Short  'Frgist表示モード
    ''' <summary>
    ''' Name of the rule the form was opened for; Arrange_Change uses it to find the rule's slot.
    ''' </summary>
    Public TargetSetting As String      '設定対象

    '2009改修追加項目
    Public RegUserName As String        'レジストリユーザー名
    Public RegGroupName As String       'レジストリグループ名
    Public RegCodeNumber As String      'レジストリコード
    ''' <summary>
    ''' When ModeFlag and TrialLevel are both 0, every getMailHeader run that reaches its end calls
    ''' the ClassRegistry trial routines.
    ''' </summary>
    Public ModeFlag As Short
    Public TrialLevel As Short
    Public SerialCode As String         'シリアルコード
    Public RegSerialKey1 As String      '暗号化シリアルキー1
    Public RegSerialKey2 As String      '暗号化シリアルキー2
    Public RegSerialKey3 As String      '暗号化シリアルキー3
    Public CryptFlag As String          '暗号化フラグ
    Public CryptCode As String          '暗号化パスワード
    Public OrgCode As String            'デコードパスワード
    Public RegVersion As String         'レジストリ記録のバージョン情報
    Public OrgPasswd As String          '復号化された解除コード
    Public CryptPasswd As String        '解除コードをハッシュコード化したもの
    Public SerialCodeMD5 As String      'シリアルコードをハッシュコード化したもの

    Public ydata1 As Short
    Public ydata2 As Short
    Public mdata As Short
    Public ddata As Short
    Public TrialStartDate As Date

    '2009追加項目(修正しやすいように、ShareModuleから移動)
    Public lngHeaderID As Integer
    Public strErrorCode As String
    ''' <summary>
    ''' Decoded header values of the current message. getMailHeader fills the date, sender and
    ''' subject; AsciiMailSplit and TextPlainPart overwrite the type, charset and transfer encoding;
    ''' addMailLog and setTextStr read them.
    ''' </summary>
    Public strHeaderFrom As String
    Public strHeaderSubject As String
    Public strHeaderOrgDate As String
    Public strHeaderType As String
    Public strHeaderTo As String
    Public strHeaderChar As String
    Public strTransferEncoding As String
    Public strBoundary As String
    Public strMessageID As String

    Public q As Short
    Public bytDecode() As Byte
    ''' <summary>
    ''' Setting this to 1 makes getMailHeader send QUIT and leave its message loop after the current
    ''' message.
    ''' </summary>
    Public StopFlag As Byte

    '2012追加項目
    Public intWindowState As Short
    Public intTop As Short
    Public intLeft As Short
    Public intHeight As Short
    Public intWidth As Short
    Public strReadMail As String
    Public WindowsType As String        '実行環境(NT系OSか否か)
    ''' <summary>
    ''' Chooses the SSL or plain branch in each POP3 routine here; _sslstream exists only for a
    ''' session opened while this was True.
    ''' </summary>
    Public blnSslReceive As Boolean     'SSL通信のフラグ(ポートが通常ポートの場合対応)

    Public ListViewSort As Short        'リストビューの並び替え(0:なし 1=昇順 -1:降順)
    Public strFID As String             'XPモードのフォームを指定

    '2014追加項目
    Public RuleCount As Short
    ''' <summary>
    ''' RuleCount is the number of rule slots in use. ArrangeNumber is the slot whose MailDelete,
    ''' BlackList, SpamWord and WhiteList entries getMailHeader applies.
    ''' </summary>
    Public ArrangeNumber As Short

    'ルールの追加
    Public Function Arrange_Addition() As Short
        Try
            ' Looks for the first slot below RuleCount that has an empty name. When every slot is
            ' named, the loop ends with num equal to RuleCount and the rule is appended, so with
            ' three rules num is 3. With 30 rules num is 30, which is past the last slot, so the
            ' first array write throws and the function returns -1.
            Dim num As Short
            Dim MyForm As FRegist
            For num = 0 To RuleCount - 1
                If String.IsNullOrEmpty(SettingName(num)) Then
                    Exit For
                End If
            Next

            ' MyForm is the default instance of FRegist, so the values come from the form the user
            ' just edited.
            MyForm = FRegist
            With MyForm
                ' The ID is converted first. If its text is not a number, the exception happens
                ' before any array is written and -1 is returned.
                RuleID(num) = CShort(.SettingID.Text)
                Validity(num) = .ValidityCheck.CheckState
                SettingName(num) = .Setting_Name.Text       ' POP3アカウント名
                Server(num) = .POP3Server.Text
                Account(num) = .POP3Account.Text
                Passwd(num) = .POP3PassWord.Text
                Port(num) = .POP3Port.Text
                SslCon(num) = .SSLCheck.CheckState
                ApopCon(num) = .ApopCheck.CheckState
                MailDelete(num) = .MailDeleteCheck.CheckState
                NewMsgOnly(num) = .NewMsgOnlyCheck.CheckState
                SoundFile(num) = .SoundFilePath.Text
                SpamWord(num) = .SpamKeyword.Text
                BlackList(num) = .BlackAddress.Text
                WhiteList(num) = .WhiteAddress.Text
            End With
            MyForm = Nothing

            '登録ファイル記入
            Call ClassRegistry.setRidCount(CStr(RuleID(num)))
            ' The rule's ID has just been handed to ClassRegistry as text. The filled slot now
            ' becomes the last one counted, so the refreshed list includes it; appending at num 3
            ' makes RuleCount 4.
            RuleCount = num + 1

            'ルール一覧の再表示
            Call ConnectList_Refresh()

            ' Returns 0 on success and -1 for any exception.
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    'ルールの修正
    Public Function Arrange_Change() As Short
        ' The rule is found by the name it was opened with (TargetSetting), so a new name in the
        ' form renames it. When no rule has that name, num ends at RuleCount and the values go
        ' into the slot just past the list without RuleCount growing.
        Try
            Dim num As Short
            Dim MyForm As FRegist

            For num = 0 To RuleCount - 1
                If TargetSetting = SettingName(num) Then
                    Exit For
                End If
            Next

            ' The values are copied field by field as in Arrange_Addition, but RuleCount and
            ' ClassRegistry are left untouched; only the arrays change, and then the list is
            ' rebuilt so that a renamed or disabled rule shows at once.
            MyForm = FRegist
            With MyForm
                RuleID(num) = CShort(.SettingID.Text)
                Validity(num) = .ValidityCheck.CheckState
                SettingName(num) = .Setting_Name.Text
                Server(num) = .POP3Server.Text
                Account(num) = .POP3Account.Text
                Passwd(num) = .POP3PassWord.Text
                Port(num) = .POP3Port.Text
                SslCon(num) = .SSLCheck.CheckState
                ApopCon(num) = .ApopCheck.CheckState
                MailDelete(num) = .MailDeleteCheck.CheckState
                NewMsgOnly(num) = .NewMsgOnlyCheck.CheckState
                SoundFile(num) = .SoundFilePath.Text
                SpamWord(num) = .SpamKeyword.Text
                BlackList(num) = .BlackAddress.Text
                WhiteList(num) = .WhiteAddress.Text
            End With
            MyForm = Nothing

            ' ルール一覧の再表示
            Call ConnectList_Refresh()

            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    '接続先表示リスト再表示
    Public Function ConnectList_Refresh() As Short
        '一度リストを削除
        ConnectList.ListView1.Items.Clear()

        'OK、NGに関わらずListViewに追記
        Dim i As Short
        Dim StrValidity As String
        Dim bufList() As String
        ' Rows are built from slots 0 to RuleCount - 1 and stop at the first empty name, which
        ' matches how Arrange_Addition ends the table. Every slot below RuleCount must hold a
        ' string, because Length is read without a null check.
        For i = 0 To RuleCount - 1
            If SettingName(i).Length > 0 Then
                StrValidity = "有効"
                ' Validity holds the check state as text. "1" (checked) compares equal to 1 and
                ' shows 有効; anything else, including the indeterminate state, shows 無効.
                Select Case Validity(i)
                    Case 1
                        StrValidity = "有効"
                    Case Else
                        StrValidity = "無効"
                End Select
                ' Columns in order: rule name, POP3 server, account, validity.
                bufList = New String() {SettingName(i), Server(i), Account(i), StrValidity}
                ConnectList.ListView1.Items.Add(New ListViewItem(bufList))
            Else
                ' Spaceが現れた段階で処理終了
                Exit For
            End If
        Next
    End Function

    '20150220
    'データベース接続列構成（ファイルパス優先）
    Public Function setConnectionString() As String
        ' Builds the OleDb connection string for the database kind in dbFileTypeFlag from the
        ' module's globals. File kinds read tableFileName, and server kinds read ServerName and
        ' DatabaseName. Names are trimmed but the password is inserted as it is. Any flag value
        ' not listed here returns an empty string.
        Dim connectionString As String = ""
        Select Case dbFileTypeFlag
            Case 0
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Trim(tableFileName) + ";Jet OLEDB:Database Password=" + dbPassword + ";"
            Case 1
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + Trim(tableFileName) + ";Jet OLEDB:Database Password=" + dbPassword + ";"
            Case 10
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Trim(tableFileName) + ";;Extended Properties=Excel 8.0;"
            Case 11
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + Trim(tableFileName) + ";Extended Properties=""Excel 12.0;HDR=YES"";"
            Case 20
                ' With 20 the connection uses the Windows account of the running user, so dbUserID
                ' and dbPassword are not used.
                connectionString = "Provider=SQLOLEDB;Server=" + Trim(ServerName) + ";Database=" + Trim(DatabaseName) + ";Persist Security Info=FALSE;Integrated Security=SSPI"
            Case 21
                connectionString = "PROVIDER=SQLOLEDB;Data Source=" + Trim(ServerName) + ";Initial catalog=" + Trim(DatabaseName) + ";User ID=" + dbUserID + ";Password=" + dbPassword + ";"
            Case 30
                connectionString = "Provider=OraOLEDB.Oracle;Data Source='" + ServerName + "';User ID='" + dbUserID + "';Password='" + dbPassword + "'"
            Case 40
                ' 40 and 50 produce the same ODBC string; the DSN name comes from ServerName.
                connectionString = "dsn=" + Trim(ServerName) + ";UID=" + dbUserID + ";PWD=" + dbPassword + ";"
            Case 50
                connectionString = "dsn=" + Trim(ServerName) + ";UID=" + dbUserID + ";PWD=" + dbPassword + ";"
        End Select
        Return connectionString
    End Function

    'レジストリデータベース接続
    Public Function setRegConnectionString() As String
        Dim retVal As String
        ' Connection to the registration database in regFileName. It always uses the Jet 4.0
        ' provider with the database password written into the string; dbFileTypeFlag has no
        ' effect here.
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + regFileName.Trim + ";Jet OLEDB:Database Password=<REG_DB_PASSWORD>;"
        retVal = connectionString
        Return retVal
    End Function

    'ログデータベース接続文字列
    Public Function setLogConnectionString() As String
        ' The log database that addMailLog and LogExport use for the errorLog table; no password
        ' is supplied.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + logFileName.Trim
    End Function

    'イベントログ接続文字列
    Public Function setEVLogConnectionString() As String
        ' The event-log database; the eventLog, last_msgid, uidl and last_uidl tables are all
        ' opened through this string.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + eventLogFileName.Trim
    End Function

    'データベース接続列構成（別ファイルパス）
    Public Function setConnString(ByRef strFile As String, ByRef strSrv As String, ByRef strDb As String, ByRef strUsr As String, ByRef strPass As String) As String
        ' Same mapping as setConnectionString, but the file, server, database, user and password
        ' come from the arguments instead of the globals, and only the DSN cases trim the server
        ' name. The ByRef arguments are only read, never changed.
        Dim connectionString As String = ""
        Select Case dbFileTypeFlag
            Case 0
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + strFile + ";Jet OLEDB:Database Password=" + strPass + ";"
            Case 1
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + strFile + ";Jet OLEDB:Database Password=" + strPass + ";"
            Case 10
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + strFile + ";Extended Properties=Excel 8.0;"
            Case 11
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + strFile + ";Extended Properties=""Excel 12.0;HDR=YES"";"
            Case 20
                connectionString = "Provider=SQLOLEDB;Server=" + strSrv + ";Database=" + strDb + ";Persist Security Info=FALSE;Integrated Security=SSPI"
            Case 21
                connectionString = "PROVIDER=SQLOLEDB;Data Source=" + strSrv + ";Initial catalog=" + strDb + ";User ID=" + strUsr + ";Password=" + strPass + ";"
            Case 30
                connectionString = "Provider=OraOLEDB.Oracle;Data Source='" + strSrv + "';User ID='" + strUsr + "';Password='" + strPass + "'"
            Case 40
                connectionString = "DSN=" + Trim(strSrv) + ";UID=" + strUsr + ";PWD=" + strPass + ";"
            Case 50
                connectionString = "DSN=" + Trim(strSrv) + ";UID=" + strUsr + ";PWD=" + strPass + ";"
        End Select
        Return connectionString
    End Function

    '20150220
    'POP3サーバー接続確認用ルーチン
    Public Function POP3ConnectTest() As Short
        '20211009
        Dim client As New System.Net.Sockets.TcpClient
        ' Tests the settings currently in the FRegist form by connecting and logging in. Any
        ' failure is reported in a message box and returns -1; 0 means the login was accepted.
        Dim APOP As Boolean
        Dim strKey As String
        Dim buf As Byte
        Dim tmpMD5() As Byte
        Dim tmpvalue() As Byte
        Dim md5Obj As System.Security.Cryptography.MD5CryptoServiceProvider

        Dim md5Str As String
        Dim startL As System.Text.StringBuilder

        Dim _rMsg As String
        Dim msg As Byte()

        ' The form values are copied into the shared POP3 globals that getMailHeader also reads,
        ' so a test leaves those globals set to the form's values.
        With FRegist
            strPOP3ServerName = .POP3Server.Text
            strPop3Account = .POP3Account.Text
            strPop3Password = .POP3PassWord.Text
            If .SSLCheck.CheckState = CheckState.Checked Then
                blnSslReceive = True
            Else
                blnSslReceive = False
            End If

            If .ApopCheck.CheckState = CheckState.Checked Then
                APOP = True
            Else
                APOP = False
            End If
            POP3PortNum = CShort(.POP3Port.Text)
        End With

        ' Plain connection: commands go out through SendData and replies come back into _recMsg
        ' through ReceiveData.
        If blnSslReceive = False Then
            Try
                '20211009
                client.Connect(strPOP3ServerName, POP3PortNum)
                _stream = client.GetStream()

            Catch ex As Exception
                MessageBox.Show("POP3サーバー名ならびにポート番号を確認してください。",
                                _AssemblyName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return -1
            End Try
            ' The greeting has to be read before any command is sent; the APOP branch takes its
            ' timestamp from it.
            ReceiveData()

            If APOP = False Then
                ' Sends USER and then PASS, testing each reply only for a leading +OK. A refusal
                ' sends QUIT, closes the client and tells the user which value to check.
                SendData("USER " & strPop3Account & vbCrLf)
                ReceiveData()
                If _recMsg.StartsWith("+OK") Then
                    SendData("PASS " & strPop3Password & vbCrLf)
                    ReceiveData()
                    If _recMsg.StartsWith("+OK") Then
                    Else
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        MessageBox.Show("アカウント・パスワードを確認してください。",
                                        _AssemblyName,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Error)
                        Return -1
                    End If
                Else
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    MessageBox.Show("アカウントを確認してください。",
                                    _AssemblyName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Return -1
                End If
            Else
                Try
                    ' The APOP timestamp is the text from the first "<" to the first ">" of the
                    ' greeting, both brackets included, so "+OK ready <1.2@x>" gives "<1.2@x>". A
                    ' greeting without "<" makes Substring throw, and that is reported as missing
                    ' APOP support.
                    strKey = _recMsg.Substring(_recMsg.IndexOf("<"), _recMsg.IndexOf(">") - _recMsg.IndexOf("<") + 1)
                Catch ex As Exception
                    MessageBox.Show("サーバーのAPOP対応を確認してください。",
                                    _AssemblyName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Return -1
                End Try
                ' The digest is the MD5 of the timestamp followed by the password, with the bytes
                ' taken in the system default ANSI code page.
                strKey += strPop3Password

                md5Obj = New System.Security.Cryptography.MD5CryptoServiceProvider()
                tmpvalue = System.Text.Encoding.Default.GetBytes(strKey)
                tmpMD5 = md5Obj.ComputeHash(tmpvalue)
                startL = New System.Text.StringBuilder

                ' Each of the 16 hash bytes becomes two lowercase hex digits, which gives the
                ' 32-character string sent after APOP.
                For Each buf In tmpMD5
                    ' 16進数表現の文字列に16を渡し、小文字文字列に変換する
                    startL.Append(buf.ToString("x2"))
                Next

                md5Str = startL.ToString().ToLower()

                SendData("APOP " & strPop3Account & " " & md5Str & vbCrLf)
                ReceiveData()
                If _recMsg.StartsWith("+OK") Then
                Else
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    MessageBox.Show("ユーザー名・パスワードを確認してください。",
                                    _AssemblyName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Return -1
                End If

            End If
            'SSLでの処理

        Else
            ' ssl 通信によるメールサーバーへの接続
            Try
                ' On SSL only port 995 is accepted here; any other port is refused with a message
                ' before a connection is attempted.
                If POP3PortNum = 995 Then
                    client.Connect(strPOP3ServerName, POP3PortNum)
                    ' The SslStream built next wraps this stream and is told not to leave it open,
                    ' so closing _sslstream also closes the network stream.
                    ' ValidateServerCertificate decides whether to accept the certificate. The
                    ' server name is passed as the target host, and a failed handshake or a
                    ' refused certificate ends in the Catch below.
                    _stream = client.GetStream()
                    ' SSL ストリームを作成する
                    _sslstream = New System.Net.Security.SslStream(_stream, False, AddressOf ValidateServerCertificate, Nothing)
                    ' SSL/TLS 通信をおこなう(SSLで良い場合目的のサーバー名のみで可 System.Authentication.SslProtocols.Auto)
                    _sslstream.AuthenticateAsClient(strPOP3ServerName)

                Else
                    MessageBox.Show("ポート番号を確認してください。",
                                    _AssemblyName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Return -1
                End If
            Catch ex As Exception
                MessageBox.Show("POP3サーバー名・ポート番号を確認してください。",
                                _AssemblyName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return -1
            End Try

            ' The greeting is read and discarded. On SSL the login is always USER and PASS, and
            ' commands are encoded as UTF-8 rather than through SendData.
            _rMsg = ReadMessage(_sslstream)
            msg = System.Text.Encoding.UTF8.GetBytes("USER " & strPop3Account & vbCrLf)
            _sslstream.Write(msg)
            _sslstream.Flush()

            _rMsg = ReadMessage(_sslstream)
            If _rMsg.StartsWith("+OK") Then
                msg = System.Text.Encoding.UTF8.GetBytes("PASS " & strPop3Password & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                _rMsg = ReadMessage(_sslstream)
                If _rMsg.StartsWith("+OK") Then
                Else
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    _rMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    MessageBox.Show("アカウント・パスワードを確認してください。",
                                    _AssemblyName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                    Return -1
                End If
            Else
                msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                _rMsg = ReadMessage(_sslstream)
                _sslstream.Close()
                client.Close()
                MessageBox.Show("アカウントを確認してください。",
                                _AssemblyName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return -1
            End If

        End If
        Return 0
    End Function


    'Pop3サーバーからメール受信
    '   Inputパラメーター
    '       rid - 実行ID（nullの時、全処理する）
    Public Function getMailHeader(ByRef rid As Short) As Short
        '20211009
        Dim client As New System.Net.Sockets.TcpClient
        ' Lists the headers of new messages for the current rule and deletes those caught by its
        ' lists. It requires strPOP3ServerName, POP3PortNum, blnSslReceive, strPop3Account,
        ' strPop3Password, MsgReceiveFlag and ArrangeNumber to be set beforehand. Early returns
        ' are 100 (connect failed), 101 (login refused), 102 (empty UIDL reply), 103 (UIDL/STAT
        ' failure, or a refused DELE or LIST), 104 (-ERR during UIDL or TOP) and -1 (no new mail).
        ' A full run returns 0 and leaves the session open for SendRetrieve, SendDelete and
        ' SendQuit unless StopFlag closed it.
        Dim buffer As Byte() = Nothing

        Dim valueStr As String
        Dim fileid As Integer
        Dim cMailNo As Integer
        Dim stopNo As Long
        Dim uFlag As Short
        Dim StartNo As Long
        Dim lngMailCount As Long
        Dim msgSize As Integer

        Dim RecvBufText As String = ""
        Dim strUidl As String = ""
        Dim StrMsgHead As String = ""

        ' Reset so this run starts from 0; the message loop below then sets it to each message
        ' number in turn.
        lngMailNo = 0

        ' Lets the form repaint before the blocking connect.
        Application.DoEvents()

        If blnSslReceive = False Then
            Try
                '20211009
                client.Connect(strPOP3ServerName, POP3PortNum)
                _stream = client.GetStream()
            Catch ex As Exception
                Return 100
            End Try
            ReceiveData()
            ' On this path the global Apop, not a form control, selects the login method.
            If Apop = 0 Then
                SendData("USER " & strPop3Account & vbCrLf)
                ReceiveData()
                If _recMsg.StartsWith("+OK") Then
                    SendData("PASS " & strPop3Password & vbCrLf)
                    ReceiveData()
                    If _recMsg.StartsWith("+OK") Then
                    Else
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        MessageBox.Show("パスワードを確認してください。")
                        client.Close()
                        Return 101
                    End If
                Else
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Return 101
                End If
            Else
                valueStr = _recMsg.Substring(_recMsg.IndexOf("<"), _recMsg.IndexOf(">") - _recMsg.IndexOf("<") + 1)
                valueStr += strPop3Password

                Dim tmpvalue As Byte() = System.Text.Encoding.Default.GetBytes(valueStr)
                Dim tmpMD5 As Byte() = New System.Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(tmpvalue)
                Dim md5Str As String
                Dim startL As New System.Text.StringBuilder

                Dim buf As Byte
                For Each buf In tmpMD5
                    ' 16進数表現の文字列に16を渡し、小文字文字列に変換する
                    startL.Append(buf.ToString("x2"))
                Next

                md5Str = startL.ToString().ToLower()

                SendData("APOP " & strPop3Account & " " & md5Str & vbCrLf)
                ReceiveData()
                If _recMsg.StartsWith("+OK") Then
                Else
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Return 101
                End If
            End If

            ' With UIDL in use, the full listing is read before anything else, because
            ' LastReadMsgNo needs every number/UIDL pair to find where the new mail starts. The
            ' UidlClear and UidlCopy steps further down run only when the flag is exactly 1.
            If MsgReceiveFlag <> 0 Then
                'UIDL確認
                SendData("UIDL " & vbCrLf)
                strUidl = ""
                cMailNo = 0
                Do
                    ' New Byte(2048) has 2049 elements, so each read takes at most 2049 bytes. A
                    ' read of 0 bytes at the end of the stream gives an empty chunk and an empty
                    ' _recMsg, which ends the loop.
                    Dim uidlBuff As Byte() = New Byte(2048) {}
                    Dim uidlSize As Integer = -1
                    Dim uidlValue As Byte()
                    uidlSize = _stream.Read(uidlBuff, 0, uidlBuff.Length)
                    ReDim uidlValue(uidlSize - 1)
                    Array.Copy(uidlBuff, uidlValue, uidlSize)
                    _recMsg = System.Text.Encoding.UTF8.GetString(uidlValue)
                    ' -ERR is only recognised at the start of a chunk, which is where it appears
                    ' in the first chunk of a reply.
                    If _recMsg.StartsWith("-ERR") Then
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        Return 104
                    Else
                        ' The first chunk is cloned into buffer and later chunks are appended;
                        ' 2049 bytes followed by 300 give a 2349-byte buffer. The whole buffer is
                        ' decoded again after every read, so a character split across two reads
                        ' decodes correctly once both halves have arrived.
                        If cMailNo = 0 Then
                            buffer = DirectCast(uidlValue.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + uidlSize)
                            Array.Copy(uidlValue, 0, buffer, orgsize, uidlValue.Length)
                        End If
                    End If
                    ' The reply is complete once the decoded text contains CRLF "." CRLF, the
                    ' terminator of a multi-line POP3 reply.
                    strUidl = System.Text.Encoding.UTF8.GetString(buffer)
                    cMailNo += 1
                Loop While strUidl.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

                If strUidl.StartsWith("+OK") Then
                    Select Case strUidl
                        Case StrMsgHead, ""
                            SendData("QUIT" & vbCrLf)
                            ReceiveData()
                            client.Close()
                            Return 102
                    End Select

                    ' The status line is cut at its CR, so the listing starts with the LF that
                    ' followed it, and the final terminator becomes a plain CRLF: "+OK" CRLF "1
                    ' aaa" CRLF "2 bbb" CRLF "." CRLF turns into LF "1 aaa" CRLF "2 bbb" CRLF.
                    tmpUidl = strUidl
                    If tmpUidl.StartsWith("+OK") Then
                        Dim spos As Integer = tmpUidl.IndexOf(vbCrLf)
                        tmpUidl = tmpUidl.Substring(spos + 1)
                    End If
                    tmpUidl = Replace(tmpUidl, vbCrLf & "." & vbCrLf, vbCrLf)

                    '既に読み込んでいるメール数を取得する
                    StartNo = LastReadMsgNo(rid, tmpUidl)
                    ' LastReadMsgNo has stored this listing in the uidl table and returned the
                    ' highest current message number whose UIDL was already stored for the rule,
                    ' or 0; reading resumes after it, so with messages 1 to 5 already seen it
                    ' starts at 6. tmpUidl was passed ByRef and comes back with its spaces turned
                    ' into CRLF.
                    cMailNo = StartNo + 1
                Else
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Return 103
                End If
            Else
                ' Without UIDL, every message on the server is listed from 1 on each run.
                cMailNo = 1
            End If

            'Preparation of reception
            SendData("STAT" & vbCrLf)
            ReceiveData()
            ' STAT answers with the message count and total size. "+OK 12 34567" is cut from index
            ' 4 to the last space, which gives 12.
            If _recMsg.StartsWith("+OK") Then
                'Receive possible mail count
                lngMailCount = CLng(_recMsg.Substring(4, _recMsg.LastIndexOf(" ") - 4))

                ' stopNo is the number of messages to list; 12 on the server with 5 already seen
                ' gives 7.
                If MsgReceiveFlag = 0 Then      'UIDL不使用時
                    stopNo = lngMailCount
                Else
                    stopNo = lngMailCount - StartNo
                End If
                ' With nothing new, the listing LastReadMsgNo just wrote to uidl is removed again,
                ' so last_uidl keeps its earlier state.
                If stopNo = 0 Then              '新着メールなしの場合
                    If MsgReceiveFlag = 1 Then
                        UidlClear()
                    End If
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Return -1
                End If
            Else
                SendData("QUIT" & vbCrLf)
                ReceiveData()
                client.Close()
                Return 103
            End If

            ' Messages are fetched one at a time from the first unseen number to the last. The
            ' loop variable is the global lngMailNo, so the UIDL step below and later calls to
            ' SendRetrieve see where it stopped.
            For lngMailNo = cMailNo To lngMailCount
                'メール受信処理中の表示
                FMailDel.lblInfo.Text = "メール受信処理中  " + CStr(lngMailNo) + "/" + CStr(lngMailCount)
                ' The progress label shows the current and last message numbers, such as 6/12, and
                ' DoEvents lets it repaint.
                Application.DoEvents()

                CheckSubFlag = 0

                uFlag = 0

                ' TOP n 0 asks for the header only, with no body lines; the reply is read with the
                ' same chunk loop as the UIDL listing.
                SendData("TOP " & lngMailNo.ToString & " 0" & vbCrLf)
                RecvBufText = ""
                Do
                    Dim buff As Byte() = New Byte(2048) {}
                    Dim size As Integer = -1
                    Dim value As Byte()
                    size = _stream.Read(buff, 0, buff.Length)
                    ReDim value(size - 1)
                    Array.Copy(buff, value, size)
                    _recMsg = System.Text.Encoding.UTF8.GetString(value)
                    If _recMsg.StartsWith("-ERR") Then
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        Return 104
                    Else
                        If uFlag = 0 Then
                            buffer = DirectCast(value.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + size)
                            Array.Copy(value, 0, buffer, orgsize, value.Length)
                        End If
                    End If
                    RecvBufText = System.Text.Encoding.UTF8.GetString(buffer)
                    uFlag += 1
                Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

                Dim tmpText As String
                Try
                    ' The reply is first decoded as UTF-8. When the header names cp932 or
                    ' shift_jis, or no charset at all, the raw bytes are decoded again with the
                    ' system default ANSI code page; any failure keeps the UTF-8 text.
                    tmpText = CheckCharset(RecvBufText).ToLower

                    If tmpText = "cp932" Or tmpText = "shift_jis" Or tmpText = "" Then
                        RecvBufText = System.Text.Encoding.Default.GetString(buffer)
                    End If
                Catch ex As Exception

                End Try

                ' tmpHeader must hold this header before getFromAddress and getHeaderSubject run,
                ' because both read the global instead of a parameter. Fields are searched in a
                ' lowercase copy and cut from the original at the same positions.
                tmpHeader = RecvBufText

                ' 変数の初期化
                lngHeaderID = lngMailNo

                'ヘッダーの中身を小文字変換
                Dim ReadStr As String = tmpHeader.ToLower

                'Header.Date抽出
                strHeaderDate = getDate(tmpHeader, ReadStr)
                'Header.From抽出
                strHeaderFrom = getFromAddress()

                '迷惑メール対策処理
                Dim Checking As Boolean = False
                ' Spam handling runs only when the rule's delete option is checked. A From line
                ' that contains any black-list entry marks the message at once. Otherwise a
                ' subject that contains any spam word marks it, unless From also contains a
                ' white-list entry. Without the option the subject is only decoded for display.
                If MailDelete(ArrangeNumber) = 1 Then
                    '変数の初期化
                    If String.IsNullOrEmpty(BlackList(ArrangeNumber)) = False Then
                        Dim BlackListItems As String()
                        BlackListItems = BlackList(ArrangeNumber).Split(CChar(vbLf))
                        For Each BlackListItem As String In BlackListItems
                            If String.IsNullOrEmpty(BlackListItem) = False Then
                                If strHeaderFrom.IndexOf(BlackListItem) >= 0 Then
                                    '「受信対象外」に移動
                                    Checking = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If Checking = False Then
                        'Header.Subject抽出
                        strHeaderSubject = getHeaderSubject()
                        Dim SpamListItems As String()
                        SpamListItems = SpamWord(ArrangeNumber).Split(CChar(vbLf))
                        Dim WhiteListItems As String()
                        WhiteListItems = WhiteList(ArrangeNumber).Split(CChar(vbLf))
                        For Each SpamListItem As String In SpamListItems
                            If String.IsNullOrEmpty(SpamListItem) = False Then
                                If strHeaderSubject.IndexOf(SpamListItem) >= 0 Then
                                    Checking = True
                                    '例外条件(即時受信・WhiteList)の判定
                                    If String.IsNullOrEmpty(WhiteList(ArrangeNumber)) = False Then
                                        For Each WhiteListItem As String In WhiteListItems
                                            If String.IsNullOrEmpty(WhiteListItem) = False Then
                                                If strHeaderFrom.IndexOf(WhiteListItem) >= 0 Then
                                                    'WhiteList適用条件
                                                    Checking = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next

                    End If
                Else
                    'Header.Subject抽出
                    strHeaderSubject = getHeaderSubject()
                End If
                ' A marked message is sent DELE and is not added to the list; the server removes
                ' it when the session ends with QUIT. If DELE is refused, the session ends with
                ' 103.
                If Checking = True Then
                    'ブラックリップにあたった場合
                    SendData("DELE " & lngMailNo.ToString & vbCrLf)
                    ReceiveData()
                    If _recMsg.StartsWith("-ERR") Then
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        Return 103
                    End If
                Else
                    'Header.Content-Type抽出
                    strHeaderType = getContentType(tmpHeader, ReadStr)
                    'Header.Charset抽出
                    strHeaderChar = getCharset(tmpHeader, ReadStr)
                    'Header.content-transfer-encoding抽出
                    strTransferEncoding = getTransferEncoding(tmpHeader, ReadStr)

                    'ヘッダーをShift_Jisの文字列に変換
                    If strHeaderChar = "shift_jis" Then
                        ' Only kept messages have their type, charset and transfer encoding read.
                        ' For a shift_jis header the saved TOP bytes are decoded again in that
                        ' code page, so tmpHeader holds the right characters.
                        Dim enc As Integer = getCodePage(strHeaderChar)
                        tmpHeader = System.Text.Encoding.GetEncoding(enc).GetString(buffer)
                    End If

                    If _recMsg.StartsWith("-ERR") Then
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        Return 104
                    End If
                    ' LIST n replies "+OK n size", and the third space-separated item is the size
                    ' in octets, so "+OK 6 4821" gives 4821.
                    SendData("LIST " & lngMailNo.ToString & vbCrLf)
                    ReceiveData()

                    If _recMsg.StartsWith("+OK") Then
                        msgSize = 0
                        Dim arrSMsg() As String = _recMsg.Split(CChar(" "))
                        msgSize = CInt(arrSMsg(2))
                    Else
                        SendData("QUIT" & vbCrLf)
                        ReceiveData()
                        client.Close()
                        Return 103
                    End If

                    ' Columns: number, From, Subject, Date, type, size, charset, then the number
                    ' padded to 7 digits and the size padded to 10 (6 becomes 0000006, 4821
                    ' becomes 0000004821) so the padded copies compare in numeric order as text,
                    ' and last the transfer encoding.
                    FMailDel.MailHeaderList.Items.Add(New ListViewItem(New String() {CStr(lngHeaderID), strHeaderFrom, strHeaderSubject, strHeaderDate, strHeaderType, CStr(msgSize),
                        strHeaderChar, Format(lngHeaderID, "0000000"), Format(msgSize, "0000000000"), strTransferEncoding}))

                    ' Scrolls the list so the newest row stays in view.
                    fileid = FMailDel.MailHeaderList.Items.Count - 1
                    FMailDel.MailHeaderList.EnsureVisible(fileid)
                End If

                ' StopFlag ends the session here. The function still goes on to store the UIDLs
                ' and returns 0.
                If StopFlag = 1 Then
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Exit For
                End If
            Next

            ' When cancelFlag is 0 the whole listing is stored as seen. Otherwise only messages
            ' before lngMailNo are stored: if the loop stopped at message 8, messages 1 to 7 count
            ' as seen and 8 is listed again next time. After a normal end lngMailNo is one past
            ' the last message.
            If MsgReceiveFlag = 1 Then
                If cancelFlag = 0 Then
                    UidlCopy(rid, 0)
                Else
                    UidlCopy(rid, lngMailNo - 1)
                End If
            End If
        Else
            ' ssl 通信によるメールサーバーへの接続
            Try
                '20211009
                client.Connect(strPOP3ServerName, POP3PortNum)
                _stream = client.GetStream()
                ' SSL ストリームを作成する
                _sslstream = New System.Net.Security.SslStream(_stream, False, AddressOf ValidateServerCertificate, Nothing)
                ' SSL/TLS 通信をおこなう(SSLで良い場合目的のサーバー名のみで可 System.Authentication.SslProtocols.Auto)
                _sslstream.AuthenticateAsClient(strPOP3ServerName)
            Catch ex As Exception
                Return 100
            End Try

            ' ログイン
            Dim rMsg As String = ReadMessage(_sslstream)
            Dim msg As Byte() = System.Text.Encoding.UTF8.GetBytes("USER " & strPop3Account & vbCrLf)
            _sslstream.Write(msg)
            _sslstream.Flush()

            rMsg = ReadMessage(_sslstream)
            If rMsg.StartsWith("+OK") Then
                msg = System.Text.Encoding.UTF8.GetBytes("PASS " & strPop3Password & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                rMsg = ReadMessage(_sslstream)
                If rMsg.StartsWith("+OK") Then
                Else
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Return 101
                End If
            Else
                msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                rMsg = ReadMessage(_sslstream)
                _sslstream.Close()
                client.Close()
                Return 101
            End If

            If MsgReceiveFlag <> 0 Then

                'UIDL確認
                msg = System.Text.Encoding.UTF8.GetBytes("UIDL " & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                strUidl = ""
                cMailNo = 0
                Do
                    Dim uidlBuff As Byte() = New Byte(2048) {}
                    Dim uidlSize As Integer = -1
                    Dim uidlValue As Byte()
                    uidlSize = _sslstream.Read(uidlBuff, 0, uidlBuff.Length)
                    ReDim uidlValue(uidlSize - 1)
                    Array.Copy(uidlBuff, uidlValue, uidlSize)
                    rMsg = System.Text.Encoding.UTF8.GetString(uidlValue)
                    If rMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        rMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        Return 104
                    Else
                        If cMailNo = 0 Then
                            buffer = DirectCast(uidlValue.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + uidlSize)
                            Array.Copy(uidlValue, 0, buffer, orgsize, uidlValue.Length)
                        End If
                    End If
                    strUidl = System.Text.Encoding.UTF8.GetString(buffer)
                    cMailNo += 1
                Loop While strUidl.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso rMsg <> ""

                If strUidl.StartsWith("+OK") Then
                    ' Drops the +OK status line as the plain path does, and collapses the terminator.
                    tmpUidl = strUidl.Substring(strUidl.IndexOf(vbCrLf) + 1)
                    tmpUidl = Replace(tmpUidl, vbCrLf & "." & vbCrLf, vbCrLf)

                    '既に読み込んでいるメール数を取得する
                    StartNo = LastReadMsgNo(rid, tmpUidl)
                    cMailNo = StartNo + 1
                Else
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Return 103
                End If
            Else
                cMailNo = 1
            End If
            'Preparation of reception
            msg = System.Text.Encoding.UTF8.GetBytes("STAT" & vbCrLf)
            _sslstream.Write(msg)
            _sslstream.Flush()
            rMsg = ReadMessage(_sslstream)
            If rMsg.StartsWith("+OK") Then
                'Receive possible mail count
                lngMailCount = CLng(rMsg.Substring(4, rMsg.LastIndexOf(" ") - 4))

                If MsgReceiveFlag = 0 Then      'UIDL不使用時
                    stopNo = lngMailCount
                Else
                    stopNo = lngMailCount - StartNo
                End If
                If stopNo = 0 Then              '新着メールなしの場合
                    If MsgReceiveFlag = 1 Then
                        UidlClear()
                    End If
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Return -1
                End If
            Else
                msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                rMsg = ReadMessage(_sslstream)
                _sslstream.Close()
                client.Close()
                Return 103
            End If

            ' Same per-message steps as the plain path. On this path TOP asks for the header and
            ' the first ten body lines, and the reply keeps its UTF-8 decoding with no charset
            ' check.
            For lngMailNo = cMailNo To lngMailCount
                Application.DoEvents()

                CheckSubFlag = 0
                msg = System.Text.Encoding.UTF8.GetBytes("TOP " & lngMailNo.ToString & " 10" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()

                RecvBufText = ""
                uFlag = 0
                Do
                    Dim buff As Byte() = New Byte(2048) {}
                    Dim size As Integer = -1
                    Dim value As Byte()
                    size = _sslstream.Read(buff, 0, buff.Length)
                    ReDim value(size - 1)
                    Array.Copy(buff, value, size)
                    rMsg = System.Text.Encoding.UTF8.GetString(value)
                    If rMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        rMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        Return 104
                    Else
                        If uFlag = 0 Then
                            buffer = DirectCast(value.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + size)
                            Array.Copy(value, 0, buffer, orgsize, value.Length)
                        End If
                    End If
                    RecvBufText = System.Text.Encoding.UTF8.GetString(buffer)
                    uFlag += 1
                Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso rMsg <> ""

                tmpHeader = RecvBufText

                '変数の初期化
                lngHeaderID = lngMailNo

                'ルールの早期適用
                'ヘッダーの中身を小文字変換
                Dim ReadStr As String = tmpHeader.ToLower

                'Header.Date抽出
                strHeaderDate = getDate(tmpHeader, ReadStr)
                'Header.From抽出
                strHeaderFrom = getFromAddress()

                '迷惑メール対策処理
                Dim Checking As Boolean = False
                If MailDelete(ArrangeNumber) = 1 Then
                    '変数の初期化
                    If String.IsNullOrEmpty(BlackList(ArrangeNumber)) = False Then
                        Dim BlackListItems As String()
                        BlackListItems = BlackList(ArrangeNumber).Split(CChar(vbLf))
                        For Each BlackListItem As String In BlackListItems
                            If String.IsNullOrEmpty(BlackListItem) = False Then
                                If strHeaderFrom.IndexOf(BlackListItem) >= 0 Then
                                    '「受信対象外」に移動
                                    Checking = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If Checking = False Then
                        'Header.Subject抽出
                        strHeaderSubject = getHeaderSubject()
                        Dim SpamListItems As String()
                        SpamListItems = SpamWord(ArrangeNumber).Split(CChar(vbLf))
                        Dim WhiteListItems As String()
                        WhiteListItems = WhiteList(ArrangeNumber).Split(CChar(vbLf))
                        For Each SpamListItem As String In SpamListItems
                            If String.IsNullOrEmpty(SpamListItem) = False Then
                                If strHeaderSubject.IndexOf(SpamListItem) >= 0 Then
                                    Checking = True
                                    '例外条件(即時受信・WhiteList)の判定
                                    If String.IsNullOrEmpty(WhiteList(ArrangeNumber)) = False Then
                                        For Each WhiteListItem As String In WhiteListItems
                                            If String.IsNullOrEmpty(WhiteListItem) = False Then
                                                If strHeaderFrom.IndexOf(WhiteListItem) >= 0 Then
                                                    'WhiteList適用条件
                                                    Checking = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next

                    End If
                Else
                    'Header.Subject抽出
                    strHeaderSubject = getHeaderSubject()
                End If
                ' A refused DELE ends the session and returns 103, as on the plain path.
                If Checking = True Then
                    'ブラックリップにあたった場合
                    msg = System.Text.Encoding.UTF8.GetBytes("DELE " & lngMailNo.ToString & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    If rMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        rMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        Return 103
                    End If
                Else
                    'Header.Content-Type抽出
                    strHeaderType = getContentType(tmpHeader, ReadStr)
                    'Header.Charset抽出
                    strHeaderChar = getCharset(tmpHeader, ReadStr)
                    'Header.content-transfer-encoding抽出
                    strTransferEncoding = getTransferEncoding(tmpHeader, ReadStr)

                    If rMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        rMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        Return 104
                    End If
                    msg = System.Text.Encoding.UTF8.GetBytes("LIST " & lngMailNo.ToString & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    If rMsg.StartsWith("+OK") Then
                        msgSize = 0
                        Dim arrSMsg() As String = rMsg.Split(CChar(" "))
                        msgSize = CInt(arrSMsg(2))
                    Else

                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        rMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        Return 103
                    End If

                    FMailDel.MailHeaderList.Items.Add(New ListViewItem(New String() {CStr(lngHeaderID), strHeaderFrom, strHeaderSubject, strHeaderDate, strHeaderType, CStr(msgSize),
                        strHeaderChar, Format(lngHeaderID, "0000000"), Format(msgSize, "0000000000"), strTransferEncoding}))

                    fileid = FMailDel.MailHeaderList.Items.Count - 1
                    FMailDel.MailHeaderList.EnsureVisible(fileid)
                End If

                If StopFlag = 1 Then
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    rMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Exit For
                End If
            Next

            If MsgReceiveFlag = 1 Then
                If cancelFlag = 0 Then
                    UidlCopy(rid, 0)
                Else
                    UidlCopy(rid, lngMailNo - 1)
                End If
            End If
        End If

        ' The trial routines run only after a run that reaches this point; the early returns above
        ' skip them.
        If ModeFlag = 0 Then
            If TrialLevel = 0 Then
                '試用回数の制限
                ClassRegistry.setStateValue(1)

                If ClassRegistry.setTrialLimitValue() = 0 Then
                    setLicenseNote()
                End If
            End If
        End If
        Return 0
    End Function

    'メール文字コードの確認（Subject解釈用）
    Public Function CheckCharset(ByVal str As String) As String
        ' Returns the charset parameter found anywhere in str, in its original case with quotes
        ' removed, or the global strCharset when there is none or parsing throws. The search is
        ' case-sensitive, so only a lowercase "charset=" or "charset =" is found.
        Dim retstr As String

        Try
            Dim index As Integer = str.IndexOf("charset=")
            Dim pos As Short = 8
            '20211219
            If index = -1 Then
                index = str.IndexOf("charset =")
                pos = 9
            End If

            If index >= 0 Then
                Dim semicolonPos As Integer = str.IndexOf(";"c, index)
                Dim crlfPos As Integer = str.IndexOf(vbCrLf, index)
                index = index + pos
                Dim charsetTemp As String

                ' The value ends at whichever of ";" and CRLF comes first. "charset=UTF-8;"
                ' followed by CRLF gives UTF-8; "charset="ISO-2022-JP"" followed by CRLF gives
                ' ISO-2022-JP once the quotes are removed. If neither delimiter follows the value,
                ' the result is an empty string.
                If semicolonPos = -1 And crlfPos >= 0 Then
                    charsetTemp = str.Substring(index, crlfPos - index).Trim
                ElseIf semicolonPos > crlfPos Then
                    charsetTemp = str.Substring(index, crlfPos - index).Trim
                ElseIf semicolonPos < crlfPos Then
                    charsetTemp = str.Substring(index, semicolonPos - index).Trim
                Else
                    Return ""
                End If

                '最後の-2を削除する（iso-2022-jp-2のエンコードに対応）
                If charsetTemp.ToLower = "iso-2022-jp-2" Then
                    charsetTemp = charsetTemp.Substring(0, 11)
                End If
                retstr = charsetTemp.Replace("""", "")
            Else
                retstr = strCharset
            End If

        Catch ex As Exception
            retstr = strCharset
        End Try

        Return retstr
    End Function

    ''' <summary>
    ''' Turns a whole received message s into header plus readable text. The header comes from the
    ''' global tmpHeader, which SendRetrieve sets before calling, and the top-level content type
    ''' decides which body text is chosen. The argument c is passed on to PartDecode. The chosen
    ''' text is then decoded by its transfer encoding and charset; any exception gives an empty
    ''' string.
    ''' </summary>
    Public Function AsciiMailSplit(ByVal s As String, ByVal c As Byte) As String

        'マルチパートを分解する(boundary)
        'content-type: multipart/mixed;
        'content-type: multipart/alternative;
        'content-type: multipart/mixed;

        'テキストコンテンツのヘッダー情報を取得する
        '-content-type: text/plain;
        'Disposition = attachment;　line = attachment;(出力フラグ)
        '-content-type: audio/midi; name="koe.mid";
        'Disposition = attachment;
        'line = koe.mid;　information=koe.mid

        'base64を分解する(blMultipart)
        'content-transfer-encoding: base64

        Dim rValue As String
        Try
            Dim tmpValue As String
            Dim tmpContentType As String
            Dim lenHeader As Integer
            Dim tmpHeaderLow As String
            Dim fHeader As String
            Dim fBoundary As String
            Dim fBody As String
            Dim cnt As Short
            Dim tmpStr() As String
            Dim tmpBoundary As String
            Dim text() As String
            Dim rScript As String

            fHeader = tmpHeader
            tmpHeaderLow = tmpHeader.ToLower
            ' lenHeader is used at the end to find where the text after the header begins in
            ' rScript, so the branches that build rScript from fHeader keep that offset valid.
            lenHeader = tmpHeader.Length
            tmpContentType = getContentType(tmpHeader, tmpHeaderLow)
            strHeaderType = tmpContentType
            tmpStr = Nothing
            rScript = Nothing

            Select Case tmpContentType
                Case "multipart/mixed", "multipart/related"
                    'boundaryを特定する
                    Dim mPos As Integer
                    Dim mPos2 As Integer
                    ' The boundary is the text after "boundary=" up to the end of that header
                    ' line, with quotes removed and "--" added in front, so boundary="abc" becomes
                    ' --abc. A boundary on the last header line runs to the end of the header.
                    mPos = tmpHeaderLow.IndexOf("content-type")
                    mPos = tmpHeaderLow.IndexOf("boundary=", mPos) + 9
                    mPos2 = tmpHeaderLow.IndexOf(vbCrLf, mPos)
                    If mPos2 = -1 Then
                        mPos2 = tmpHeaderLow.Length
                    End If

                    fBoundary = tmpHeader.Substring(mPos, mPos2 - mPos)
                    fBoundary = "--" + fBoundary.Replace("""", "")

                    Dim mBoundaryEnd As Integer
                    Dim mailEnd As Integer

                    ' The last occurrence is the closing delimiter "--abc--". Parts are visited
                    ' from delimiter to delimiter until that one is reached. A body without the
                    ' boundary gives -1 here, so the loop never runs and the function returns an
                    ' empty string.
                    mBoundaryEnd = s.LastIndexOf(fBoundary)
                    mailEnd = 0
                    cnt = 0
                    fBody = Nothing
                    Do While mailEnd <= mBoundaryEnd
                        If cnt = 0 Then
                            mailEnd = s.IndexOf(fBoundary)
                            ReDim tmpStr(cnt)
                        Else
                            mailEnd = s.IndexOf(fBoundary, mailEnd + fBoundary.Length)
                            ReDim Preserve tmpStr(cnt)
                        End If
                        If mailEnd = mBoundaryEnd Then
                            Exit Do
                        End If
                        ' A nested multipart/alternative part is searched with its own boundary
                        ' for a text/plain subpart, trying the first subpart and then the second;
                        ' the one found becomes the whole text after the header.
                        tmpStr(cnt) = PartExtract(s, fBoundary, mailEnd)
                        If getContentType(tmpStr(cnt), tmpStr(cnt).ToLower) = "multipart/alternative" Then
                            '文字コードの変換処理
                            ReDim text(1)   'pointerをクリア
                            Dim ctstart As Integer
                            Dim ctend As Integer
                            ctstart = tmpStr(cnt).IndexOf("boundary=", tmpStr(cnt).ToLower.IndexOf("content-type"))
                            ctstart = ctstart + 9
                            ctend = tmpStr(cnt).IndexOf(vbCrLf, ctstart)
                            tmpBoundary = tmpStr(cnt).Substring(ctstart, ctend - ctstart)
                            tmpBoundary = "--" + tmpBoundary.Replace("""", "")
                            text(0) = PartExtract(tmpStr(cnt), tmpBoundary, 0)
                            If getContentType(text(0), text(0).ToLower) = "text/plain" Then
                                rScript = fHeader & text(0)
                            Else
                                'text/htmlの部分を削除する
                                text(1) = PartExtract(tmpStr(cnt), tmpBoundary, text(0).Length)
                                If getContentType(text(1), text(1).ToLower) = "text/plain" Then
                                    rScript = fHeader & text(1)
                                End If
                            End If

                        Else
                            ' Every other part goes through PartDecode, which returns text only
                            ' for text and message types; non-empty results are added after the
                            ' header, separated by blank lines.
                            tmpValue = PartDecode(tmpStr(cnt), c)
                            If tmpValue <> "" Then
                                If String.IsNullOrEmpty(rScript) Then
                                    rScript = fHeader & vbCrLf & vbCrLf & tmpValue
                                Else
                                    rScript = fHeader & vbCrLf & vbCrLf & rScript & vbCrLf & vbCrLf & tmpValue
                                End If
                            End If
                        End If
                        cnt += 1
                    Loop

                ' For a top-level alternative or report message, the first part is used when it is
                ' text/plain; otherwise the next part is tried. Nothing is produced when neither
                ' part is text/plain.
                Case "multipart/alternative", "multipart/report"
                    Dim mPos As Integer
                    Dim mPos2 As Integer
                    mPos = tmpHeaderLow.IndexOf("content-type")
                    mPos = tmpHeaderLow.IndexOf("boundary=", mPos) + 9
                    mPos2 = tmpHeaderLow.IndexOf(vbCrLf, mPos)

                    tmpBoundary = tmpHeader.Substring(mPos, mPos2 - mPos)
                    tmpBoundary = "--" + tmpBoundary.Replace("""", "")

                    ReDim text(1)
                    Dim rmsgID As String = Nothing
                    'text/htmlの部分を削除する
                    text(0) = PartExtract(s, tmpBoundary, 0)
                    If getContentType(text(0), text(0).ToLower) = "text/plain" Then
                        rScript = fHeader & text(0)
                    Else
                        'text/htmlの部分を削除する
                        text(1) = PartExtract(s, tmpBoundary, text(0).Length)
                        If getContentType(text(1), text(1).ToLower) = "text/plain" Then
                            rScript = fHeader & text(1)
                        End If
                    End If

                Case "message/rfc822"
                    Dim ctstart As Integer
                    Dim ctend As Integer
                    Dim rmsg As String
                    Dim rmsg2 As String
                    Dim rcType As String
                    Dim rcHeader As String
                    Dim rcHeaderLow As String

                    '12/12/08 マルチパートの取得
                    ctstart = s.IndexOf(vbCrLf & vbCrLf)
                    ' A message/rfc822 body is itself a whole message. Its header is the text
                    ' between the outer header's blank line and the next blank line. Only a
                    ' multipart/alternative inner message is split; any other inner type is
                    ' returned as received.
                    rmsg = s.Substring(ctstart + 4).Trim
                    ctend = rmsg.IndexOf(vbCrLf & vbCrLf)
                    rmsg2 = rmsg.Substring(0, ctend)
                    rcHeader = rmsg2
                    rcHeaderLow = rcHeader.ToLower
                    rcType = getContentType(rcHeader, rcHeaderLow)
                    Select Case rcType
                        Case "multipart/alternative"
                            ctstart = rcHeaderLow.IndexOf("content-type")
                            ctstart = rcHeaderLow.IndexOf("boundary=", ctstart) + 9
                            ctend = rcHeaderLow.IndexOf(vbCrLf, ctstart)
                            tmpBoundary = rmsg2.Substring(ctstart, ctend - ctstart)
                            tmpBoundary = "--" + tmpBoundary.Replace("""", "")

                            ReDim text(1)
                            Dim rmsgID As String = Nothing
                            'text/htmlの部分を削除する
                            text(0) = PartExtract(rmsg, tmpBoundary, 0)
                            If getContentType(text(0), text(0).ToLower) = "text/plain" Then
                                rScript = rcHeader & text(0)
                            Else
                                'text/htmlの部分を削除する
                                text(1) = PartExtract(rmsg, tmpBoundary, text(0).Length)
                                If getContentType(text(1), text(1).ToLower) = "text/plain" Then
                                    rScript = rcHeader & text(1)
                                End If
                            End If
                        Case Else
                            rScript = s
                    End Select
                Case Else
                    rScript = s
            End Select

            ' Post-processing on the chosen text: trailing white space and the "." left from the
            ' POP3 terminator are removed, then the text after the outer header is examined for
            ' its own transfer encoding and charset.
            If String.IsNullOrEmpty(rScript) = False Then
                rScript = rScript.TrimEnd
                If rScript.EndsWith(".") Then
                    rScript = rScript.Substring(0, rScript.Length - 1)
                End If

                Dim strText As String = rScript.Substring(lenHeader)
                Dim strTextLow As String = strText.ToLower

                'TransferEncoding取得
                strTransferEncoding = getTransferEncoding(strText, strTextLow)
                'Charset取得
                strHeaderChar = getCharset(strText, strTextLow)

                '本文中にcharset・encodingの宣言がないケースに対応
                If strTransferEncoding = "unknown" Then
                    ' When the part declares no encoding or charset, the search is repeated over
                    ' the whole text, outer header included.
                    strTransferEncoding = getTransferEncoding(rScript, rScript.ToLower)
                End If
                If strHeaderChar = "" Then
                    strHeaderChar = getCharset(rScript, rScript.ToLower)
                End If

                'UTF-8のデコード処理は存在しないと判断
                If strHeaderChar = "utf-8" And strTransferEncoding = "7bit" Then
                    ' UTF-8 text marked 7bit is treated as 8bit, so none of the conversions below
                    ' touches it.
                    strTransferEncoding = "8bit"
                End If

                ' 7bit text is taken octet by octet and decoded in its charset. Quoted-printable
                ' is decoded over the whole text, header included. Base64 is decoded from the last
                ' blank line on. Other encodings are converted only when the charset is
                ' ISO-2022-JP.
                If strTransferEncoding = "7bit" Then
                    rScript = ToSjis_Conv(rScript, strHeaderChar)
                ElseIf strTransferEncoding = "quoted-printable" Then
                    rScript = DecodeQPCharset(rScript, strHeaderChar)
                ElseIf strTransferEncoding = "base64" Then
                    '2009追加処理
                    '添付ファイルのデコードを追加する
                    'Base64デコード処理
                    Dim c1 As Byte()
                    Dim strHead As String
                    Dim strBody As String
                    ' InStrRev is 1-based: strHead runs up to and including the CR of the last
                    ' blank line, so a part's own header stays in it, and the body starts after
                    ' CRLF CRLF. Line breaks are removed before the Base64 decode.
                    strHead = Mid(rScript, 1, InStrRev(rScript, vbCrLf & vbCrLf))
                    strBody = Mid(rScript, InStrRev(rScript, vbCrLf & vbCrLf) + 4)
                    strBody = Replace(strBody, vbCrLf, "")
                    c1 = Base64Decode(strBody)
                    rScript = strHead + vbCrLf + vbCrLf + ToSjis_ConvB(c1, strHeaderChar) + vbCrLf
                ElseIf strHeaderChar = "iso-2022-jp" Then
                    rScript = ToSjis_Conv(rScript, strHeaderChar)
                End If

                rValue = rScript
            Else
                rValue = ""
            End If
        Catch ex As Exception
            rValue = ""
        End Try

        Return rValue

    End Function

    ''' <summary>
    ''' Decodes one MIME part (header, blank line, body) into plain text for AsciiMailSplit. Only
    ''' text and message types give text; every other top-level type, text/plain marked as an
    ''' attachment, and message/rfc822 all give an empty string. A part without a blank line makes
    ''' Substring throw, and since there is no handler here the exception reaches the caller.
    ''' </summary>
    Public Function PartDecode(ByVal charStr As String, ByVal c As Short) As String
        Dim ret As String = ""
        Dim attachment As String
        Dim contentType As String
        Dim disposition As String
        Dim enc As Integer
        Dim transferEncoding As String
        Dim charset As String

        '2019.12.15
        Dim pointSep() As String
        Dim B64data As Byte()

        Dim CPos As Integer = charStr.IndexOf(vbCrLf & vbCrLf)
        Dim tmpHeader As String = charStr.Substring(0, CPos)
        Dim tmpBody As String = charStr.Substring(CPos + 4)
        Dim ReadStr As String = tmpHeader.ToLower

        ' Type, charset, transfer encoding and disposition are all read from the part's own
        ' header. The code page used for base64 text comes from the charset, or UTF-8 when the
        ' charset is unknown.
        contentType = getContentType(tmpHeader, ReadStr)
        charset = getCharset(tmpHeader, ReadStr)
        transferEncoding = getTransferEncoding(tmpHeader, ReadStr)
        enc = getCodePage(charset)
        disposition = getDisposition(tmpHeader, ReadStr)
        attachment = Nothing

        pointSep = contentType.Split(CChar("/"))
        Select Case pointSep(0)
            Case "text", "message"
                If pointSep(1) = "plain" Then
                    If disposition = "attachment" Then

                    Else
                        ' Quoted-printable text is decoded as UTF-8 through DecodeQP over the
                        ' whole part, header included. Text with no recognised transfer encoding
                        ' is returned together with its header.
                        If transferEncoding = "quoted-printable" Then
                            ret = DecodeQP(charStr)
                        ElseIf transferEncoding = "base64" Then
                            '本文の切り出し
                            Dim head As String = Mid(charStr, 1, InStr(charStr, vbCrLf & vbCrLf))
                            Dim body As String = Mid(charStr, InStr(charStr, vbCrLf & vbCrLf) + 4)

                            ' Base64 bodies are read in the part's charset.
                            ' Convert.FromBase64String ignores the CR/LF line breaks in the body.
                            B64data = Convert.FromBase64String(body)
                            ret = System.Text.Encoding.GetEncoding(enc).GetString(B64data)
                        Else
                            ret = charStr
                        End If
                    End If
                ElseIf pointSep(1) = "html" Then
                    ' UntaggedText reduces HTML to text. Base64 HTML is decoded as UTF-8 whatever
                    ' its charset, and it keeps its tags.
                    If transferEncoding = "quoted-printable" Then
                        ret = UntaggedText(DecodeQP(charStr))
                    ElseIf transferEncoding = "base64" Then
                        '本文の切り出し
                        Dim head As String = Mid(charStr, 1, InStr(charStr, vbCrLf & vbCrLf))
                        Dim body As String = Mid(charStr, InStr(charStr, vbCrLf & vbCrLf) + 4)

                        B64data = Convert.FromBase64String(body)
                        ret = System.Text.Encoding.UTF8.GetString(B64data)
                    Else
                        ret = UntaggedText(charStr)
                    End If
                ElseIf pointSep(1) = "rfc822" Then
                    Try
                    Catch ex As Exception
                    End Try

                    ret = ""
                Else
                    ' Other text subtypes are decoded when they are quoted-printable and otherwise
                    ' returned as they are.
                    If transferEncoding = "quoted-printable" Then
                        ret = DecodeQP(charStr)
                    Else
                        ret = charStr
                    End If
                End If

            Case "application"
                ret = ""

            Case "image"
                ret = ""

            Case "audio", "video"
                ret = ""

            Case "model"
                ret = ""

            Case Else
                ret = ""

        End Select

        If pointSep(0) = "text" Then

        ElseIf contentType = "text/html" Then

        End If

        Return ret
    End Function

    ''' <summary>
    ''' Finds the first text/plain part of RecvBufText using the boundary in the global strBoundary
    ''' and returns it with its header. It also sets strHeaderType, strHeaderChar and
    ''' strTransferEncoding from that part. Positions are 1-based InStr values, and any runtime
    ''' error returns an empty string through On Error.
    ''' </summary>
    Public Function TextPlainPart(ByRef RecvBufText As String) As String
        On Error GoTo ErrAddress
        Dim strText As String
        Dim spos As Integer
        Dim tpos As Integer
        Dim epos As Integer
        Dim pos As Integer = 1
        Dim blockCode As String
        Dim delLength As Integer
        Dim tmpStr2 As String

        delLength = RecvBufText.Length
        strText = LCase(RecvBufText)
        TextPlainPart = ""
        ' Inside the loop, pos lands on the first character after the delimiter line: InStr gives
        ' the CR before "--", and the extra 6 covers CRLF, "--" and the CRLF after the boundary.
        ' With boundary "b" found at 10, the part starts at 17.
        Do While pos < delLength
            '添付ファイル情報を探す
            pos = InStr(RecvBufText, vbCrLf & "--" & strBoundary) + strBoundary.Length + 6
            '本文を抽出する
            tpos = InStr(pos, strText, vbCrLf & vbCrLf)
            ' The part is text/plain when its text/plain Content-Type line comes before the part's
            ' blank line. The part then runs up to the next delimiter and keeps the CRLF in front
            ' of it.
            If tpos > InStr(pos, strText, "content-type: text/plain") Then
                epos = InStr(pos, RecvBufText, vbCrLf & "--" & strBoundary) + 2
                TextPlainPart = Mid(RecvBufText, pos, epos - pos)
                Exit Do
            ElseIf tpos > InStr(pos, strText, "content-type: multipart/") Then
                ' For a nested multipart part, pos moves to its text/plain Content-Type line, the
                ' inner boundary is read back from the nearest CRLF "--" before that line, and the
                ' text runs to the next inner delimiter.
                pos = InStr(pos, strText, vbCrLf & "content-type: text/plain") + 2
                '内部パート構造がある場合
                spos = InStrRev(RecvBufText, vbCrLf & "--", pos) + 2
                'Boundaryの切り出し
                blockCode = Mid(RecvBufText, spos, pos - spos - 2)
                epos = InStr(pos, RecvBufText, vbCrLf & blockCode) + 2
                TextPlainPart = Mid(RecvBufText, pos, epos - pos)
                Exit Do
            Else
                pos = epos + strBoundary.Length + 6
            End If
        Loop

        ' When no text/plain part is found, the three header globals are left untouched.
        If TextPlainPart = "" Then
            Return ""
        End If

        strHeaderType = ""
        strHeaderChar = ""
        strTransferEncoding = ""

        ' tmpStr2 is the part's header up to the first CRLF of the blank line, which is what
        ' ContentCharset and ContentTransferEncoding search.
        tmpStr2 = Left(TextPlainPart, InStr(TextPlainPart, vbCrLf & vbCrLf) + 2)
        strHeaderType = "text/plain"
        strHeaderChar = ContentCharset(tmpStr2)
        strTransferEncoding = ContentTransferEncoding(tmpStr2)

        Exit Function
ErrAddress:
        Return ""
    End Function

    ''' <summary>
    ''' 1-based version of the charset lookup. It returns the value lowercased with surrounding
    ''' quotes removed, or an empty string when the parameter is absent or a runtime error occurs.
    ''' </summary>
    Public Function ContentCharset(ByRef HeaderText As String) As String
        On Error GoTo ErrInstr
        Dim strCharset As String = ""
        Dim strLowHeader As String = LCase(HeaderText)
        Dim CharsetPos As Integer = 0
        Dim CharsetEndPos As Integer = 0
        ' InStr gives 0 when "charset=" is missing, so CharsetPos is then exactly 8; any real
        ' match gives more than 8.
        CharsetPos = InStr(strLowHeader, "charset=") + 8

        If CharsetPos > 8 Then      '存在している場合の処理
            ' The value ends at the first ";" or CRLF after it, or at the end of the text when
            ' neither follows, so "charset=utf-8" followed by CRLF gives utf-8.
            If InStr(CharsetPos, HeaderText, ";") = 0 And InStr(CharsetPos, HeaderText, vbCrLf) > 0 Then
                strCharset = Mid(HeaderText, CharsetPos, InStr(CharsetPos, HeaderText, vbCrLf) - CharsetPos)
            ElseIf InStr(CharsetPos, HeaderText, ";") = 0 And InStr(CharsetPos, HeaderText, vbCrLf) = 0 Then
                strCharset = Mid(HeaderText, CharsetPos)
            ElseIf InStr(CharsetPos, HeaderText, ";") > InStr(CharsetPos, HeaderText, vbCrLf) Then
                strCharset = Mid(HeaderText, CharsetPos, InStr(CharsetPos, HeaderText, vbCrLf) - CharsetPos)
            ElseIf InStr(CharsetPos, HeaderText, ";") < InStr(CharsetPos, HeaderText, vbCrLf) Then
                strCharset = Mid(HeaderText, CharsetPos, InStr(CharsetPos, HeaderText, ";") - CharsetPos)
            End If
            ' A quoted value loses its first and last characters.
            If Left(strCharset, 1) = """" Then
                strCharset = Mid(strCharset, 2, strCharset.Length - 2)
            End If
            ContentCharset = LCase(strCharset)
        Else                        '存在しない場合の処理
            ContentCharset = ""
        End If
        Exit Function
ErrInstr:
        ContentCharset = ""
    End Function

    ''' <summary>
    ''' Reads one reply on the plain connection into _recMsg. After a failed or timed-out read
    ''' _recMsg is empty, so the next StartsWith("+OK") test fails.
    ''' </summary>
    Public Function ReceiveData() As Short
        ' Decodes with code page 50220 (ISO-2022-JP), the same encoding SendData uses. It reads
        ' 1025-byte chunks with a 10-second timeout and stops when no more data is waiting, so a
        ' reply that arrives in pieces may come back incomplete; the multi-line replies in
        ' getMailHeader and SendRetrieve are read with their own loops instead.
        Try
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(50220)
            Dim data As Byte() = New Byte(1024) {}
            Dim totalsize As Integer = 0
            Dim msg As String = ""
            ' memory stream
            Dim ms As New MemoryStream()
            ' non blocking
            If _stream.CanRead Then
                Dim numBytesRead As Integer
                Do
                    _stream.ReadTimeout = 10000
                    numBytesRead = _stream.Read(data, 0, data.Length)
                    ' A read of 0 bytes means the server closed the connection, and the reply is
                    ' then empty even if earlier chunks were read.
                    If numBytesRead = 0 Then
                        msg = ""
                        Exit Do
                    End If
                    ms.Write(data, 0, numBytesRead)
                    ' All the bytes collected so far are decoded again after each read, so text
                    ' split between chunks comes out whole.
                    msg = encoding.GetString(ms.ToArray())
                Loop While _stream.DataAvailable
            End If
            ms.Close()

            _recMsg = msg
        Catch ex As Exception
            _recMsg = ""
        End Try
    End Function

    ' サーバーにデータを送信する
    Public Function SendData(ByVal str As String) As Short
        ' Encodes the command with code page 50220 and writes it to the plain _stream. Write
        ' failures are swallowed, so the caller learns of them only through the next reply. POP3
        ' commands are ASCII, which this encoding leaves unchanged.
        Try
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(50220)
            Dim swrite As Byte() = encoding.GetBytes(str)
            _stream.Write(swrite, 0, swrite.Length)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Certificate callback for the SslStreams: it accepts a certificate only when there are no
    ''' policy errors at all. For a chain error alone, it first writes each chain element's subject,
    ''' issuer, validity and status to the console. Name mismatches and other errors are refused
    ''' without that output.
    ''' </summary>
    Public Function ValidateServerCertificate( _
         ByVal sender As Object, _
         ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, _
         ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
         ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Console.WriteLine("sslPolicyErrors: {0}", sslPolicyErrors)
        ' 証明書チェーンの検証に失敗した時のみcallbackする
        If sslPolicyErrors = System.Net.Security.SslPolicyErrors.RemoteCertificateChainErrors Then
            ' すべてのチェーンエレメントをチェック

            Dim element As System.Security.Cryptography.X509Certificates.X509ChainElement
            For Each element In chain.ChainElements
                '証明書の情報を得る 
                'サブジェクトから
                Console.WriteLine("発行先: {0}", element.Certificate.Subject)
                '発行元から
                Console.WriteLine("発行者: {0}", element.Certificate.Issuer)
                '有効期間を見てみる
                Console.WriteLine("有効期間: {0} から {1}", element.Certificate.GetEffectiveDateString(), element.Certificate.GetExpirationDateString())

                Dim i As Integer
                For i = 0 To element.ChainElementStatus.Length - 1
                    Console.WriteLine("Status: {0}", element.ChainElementStatus(i).Status)
                    Console.WriteLine("StatusInformation: {0}", element.ChainElementStatus(i).StatusInformation)
                Next i
            Next element
        End If
        ' Trueは受け入れる、Falseは受け入れない
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Reads once from the SSL stream, at most 2049 bytes, and decodes them as UTF-8. A longer
    ''' reply, or one split across records, comes back only in part, so the multi-line replies on
    ''' the SSL path are read with chunk loops that wait for the terminator. The text is also
    ''' written to the console.
    ''' </summary>
    Public Function ReadMessage(ByVal sslStream As System.Net.Security.SslStream) As String
        Dim serverMessage As New System.Text.StringBuilder()
        Dim buffer As Byte() = New Byte(2048) {}
        Dim bytes As Integer = -1
        bytes = sslStream.Read(buffer, 0, buffer.Length)
        Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
        Dim chars As Char() = New Char(decoder.GetCharCount(buffer, 0, bytes)) {}
        decoder.GetChars(buffer, 0, bytes, chars, 0)
        serverMessage.Append(chars)
        Console.WriteLine(serverMessage)
        Return serverMessage.ToString()
    End Function

    ''' <summary>
    ''' Reads once from the SSL stream and returns the received bytes as an Integer array, one
    ''' element per byte, typed as Object.
    ''' </summary>
    Public Function bytReadMessage(ByVal sslStream As System.Net.Security.SslStream)
        Dim serverMessage As New System.Text.StringBuilder()
        Dim buffer As Byte() = New Byte(2048) {}
        Dim bytes As Integer = -1
        bytes = sslStream.Read(buffer, 0, buffer.Length)
        Dim byt() As Integer
        ReDim byt(bytes - 1)
        Array.Copy(buffer, byt, bytes)

        Return byt
    End Function

    ''' <summary>
    ''' 1-based lookup of the Content-Transfer-Encoding value, returned in lowercase, or an empty
    ''' string when it is absent or an error occurs.
    ''' </summary>
    Public Function ContentTransferEncoding(ByRef HeaderText As String) As String
        Dim strTransferEncoding As String
        Dim bPos As Integer
        Dim bEndPos As Integer
        Dim lcHeader As String
        Dim tmpStr As String

        Try
            lcHeader = HeaderText.ToLower
            If InStr(lcHeader, "content-transfer-encoding:") > 0 Then
                ' The form with a space after the colon is tried first: a match at position 1
                ' gives 1 + 27 = 28, the first character of the value. When only the form without
                ' a space exists, InStr gives 0, bPos is 27, and the second search skips 26
                ' characters instead.
                bPos = InStr(lcHeader, "content-transfer-encoding: ") + 27
                If bPos = 27 Then
                    bPos = InStr(lcHeader, "content-transfer-encoding:") + 26
                End If
                'ヘッダーオプションの終端探索
                bEndPos = InStr(bPos, HeaderText, vbCrLf)
                ' The value runs to the end of its line, or to the end of the text when no CRLF
                ' follows.
                If bEndPos > 0 Then
                    tmpStr = Trim(Mid(HeaderText, bPos, bEndPos - bPos))
                ElseIf bEndPos = 0 And bPos < HeaderText.Length Then
                    tmpStr = Trim(Mid(HeaderText, bPos))
                Else
                    tmpStr = ""
                End If
            Else
                tmpStr = ""
            End If
            strTransferEncoding = tmpStr.ToLower
        Catch ex As Exception
            strTransferEncoding = ""
        End Try

        Return strTransferEncoding
    End Function

    ''' <summary>
    ''' Reads a boundary value that starts at the 1-based BoundaryPos and ends at the first ";" or
    ''' CRLF, or at the end of the text, and drops surrounding quotes: "abc"; at BoundaryPos gives
    ''' abc. Errors give an empty string.
    ''' </summary>
    Public Function BoundaryText(ByRef HeaderText As String, ByRef BoundaryPos As Integer) As String
        Dim strBoundary As String
        Try
            strBoundary = ""

            If InStr(BoundaryPos, HeaderText, ";") = 0 And InStr(BoundaryPos, HeaderText, vbCrLf) > 0 Then
                strBoundary = Mid(HeaderText, BoundaryPos, InStr(BoundaryPos, HeaderText, vbCrLf) - BoundaryPos)
            ElseIf InStr(BoundaryPos, HeaderText, ";") = 0 And InStr(BoundaryPos, HeaderText, vbCrLf) = 0 Then
                strBoundary = Mid(HeaderText, BoundaryPos)
            ElseIf InStr(BoundaryPos, HeaderText, ";") > InStr(BoundaryPos, HeaderText, vbCrLf) Then
                strBoundary = Mid(HeaderText, BoundaryPos, InStr(BoundaryPos, HeaderText, vbCrLf) - BoundaryPos)
            ElseIf InStr(BoundaryPos, HeaderText, ";") < InStr(BoundaryPos, HeaderText, vbCrLf) Then
                strBoundary = Mid(HeaderText, BoundaryPos, InStr(BoundaryPos, HeaderText, ";") - BoundaryPos)
            End If

            If Left(strBoundary, 1) = """" Then
                strBoundary = Mid(strBoundary, 2, strBoundary.Length - 2)
            End If

            BoundaryText = strBoundary
        Catch ex As Exception
            BoundaryText = ""
        End Try
    End Function

    ''' <summary>
    ''' Fetches message lngMailNo on the session getMailHeader left open. TOP n 0 first puts the
    ''' bare header into tmpHeader, then RETR n gets the whole message, which AsciiMailSplit turns
    ''' into header plus decoded text. Returns "104" when TOP is refused and "107" when RETR is
    ''' refused, both after QUIT, and an empty string when the header reply cannot be cut.
    ''' </summary>
    Public Function SendRetrieve() As String
        SendRetrieve = ""
        '20211009
        Dim client As New System.Net.Sockets.TcpClient

        Dim buffer As Byte() = Nothing
        Dim cMailNo As Short

        Dim tmpBuff As String

        Dim RecvBufText As String
        tmpBuff = ""

        If blnSslReceive = False Then
            'Message.Header取得
            '--------------------------------------------------------------
            'メール本体情報を取得する
            cMailNo = 0

            SendData("TOP " & lngMailNo.ToString & " 0" & vbCrLf)

            RecvBufText = ""
            Do
                Dim buff As Byte() = New Byte(2048) {}
                Dim size As Integer = -1
                Dim value As Byte()
                ' A failed read, such as a timeout, ends the loop with whatever was collected so
                ' far.
                Try
                    size = _stream.Read(buff, 0, buff.Length)
                Catch ex As Exception
                    Exit Do
                End Try

                ReDim value(size - 1)
                Array.Copy(buff, value, size)
                _recMsg = System.Text.Encoding.UTF8.GetString(value)
                If _recMsg.StartsWith("-ERR") Then
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    SendRetrieve = "104"
                    Exit Function
                Else
                    If cMailNo = 0 Then
                        buffer = DirectCast(value.Clone(), Byte())
                    Else
                        Dim orgsize As Long = buffer.Length
                        Array.Resize(buffer, buffer.Length + size)
                        Array.Copy(value, 0, buffer, orgsize, value.Length)
                    End If
                End If

                RecvBufText = System.Text.Encoding.UTF8.GetString(buffer)
                cMailNo += 1
            Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

            Try
                Dim head_len As Integer
                ' Cutting at the last "." removes the terminator line and keeps the CRLF before
                ' it. tmpHeader has to be set here, before RETR, because AsciiMailSplit uses its
                ' length to find where the body begins.
                head_len = RecvBufText.LastIndexOf(".")
                RecvBufText = RecvBufText.Substring(0, head_len)
            Catch ex As Exception
                SendRetrieve = ""
                Exit Function
            End Try
            tmpHeader = RecvBufText


            '----------------------------------------------------------------------

            '--------------------------------------------------------------
            'メール本体情報を取得する
            SendData("RETR " & lngMailNo.ToString & vbCrLf)

            RecvBufText = ""
            cMailNo = 0

            Do
                Dim buff As Byte() = New Byte(2048) {}
                Dim size As Integer = -1
                Dim value As Byte()
                size = _stream.Read(buff, 0, buff.Length)
                ReDim value(size - 1)
                Array.Copy(buff, value, size)
                _recMsg = System.Text.Encoding.UTF8.GetString(value)
                If _recMsg.StartsWith("-ERR") Then
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    SendRetrieve = "107"
                    Exit Function
                Else
                    If cMailNo = 0 Then
                        buffer = DirectCast(value.Clone(), Byte())
                    Else
                        Dim orgsize As Long = buffer.Length
                        Array.Resize(buffer, buffer.Length + size)
                        Array.Copy(value, 0, buffer, orgsize, value.Length)
                    End If
                End If

                RecvBufText = System.Text.Encoding.UTF8.GetString(buffer)
                cMailNo += 1
            Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

            If _recMsg.StartsWith("-ERR") Then
                SendData("QUIT" & vbCrLf)
                ReceiveData()
                client.Close()
                Exit Function
            End If

            ' Same charset check as in getMailHeader: cp932, shift_jis or no charset means the raw
            ' bytes are decoded again with the system default ANSI code page.
            Dim tmpText As String
            Try
                tmpText = CheckCharset(RecvBufText).ToLower

                If tmpText = "cp932" Or tmpText = "shift_jis" Or tmpText = "" Then
                    RecvBufText = System.Text.Encoding.Default.GetString(buffer)
                End If
            Catch ex As Exception

            End Try

            tmpBuff = RecvBufText
        Else
            ' ssl 通信によるメールサーバーへの接続
            Try
                'メール本体情報を取得する
                Dim msg As Byte() = System.Text.Encoding.UTF8.GetBytes("TOP " & lngMailNo.ToString & " 0" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                '読み取り準備
                RecvBufText = ""
                cMailNo = 0

                'end read
                Do
                    Dim buff As Byte() = New Byte(2048) {}
                    Dim size As Integer = -1
                    Dim value As Byte()
                    size = _sslstream.Read(buff, 0, buff.Length)
                    ReDim value(size - 1)
                    Array.Copy(buff, value, size)
                    _recMsg = System.Text.Encoding.UTF8.GetString(value)
                    If _recMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        _recMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        SendRetrieve = "104"
                        Exit Function
                    Else
                        If cMailNo = 0 Then
                            buffer = DirectCast(value.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + size)
                            Array.Copy(value, 0, buffer, orgsize, value.Length)
                        End If
                    End If

                    RecvBufText = System.Text.Encoding.UTF8.GetString(buffer)
                    cMailNo += 1
                Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

                Try
                    Dim head_len As Integer
                    head_len = RecvBufText.LastIndexOf(".")
                    RecvBufText = RecvBufText.Substring(0, head_len)
                Catch ex As Exception
                    SendRetrieve = ""
                    Exit Function
                End Try
                tmpHeader = RecvBufText

                msg = System.Text.Encoding.UTF8.GetBytes("RETR " & lngMailNo.ToString & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                '読み取り準備
                RecvBufText = ""
                cMailNo = 0

                Do
                    Dim buff As Byte() = New Byte(2048) {}
                    Dim size As Integer = -1
                    Dim value As Byte()
                    size = _sslstream.Read(buff, 0, buff.Length)
                    ReDim value(size - 1)
                    Array.Copy(buff, value, size)
                    _recMsg = System.Text.Encoding.UTF8.GetString(value)
                    If _recMsg.StartsWith("-ERR") Then
                        msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                        _sslstream.Write(msg)
                        _sslstream.Flush()
                        _recMsg = ReadMessage(_sslstream)
                        _sslstream.Close()
                        client.Close()
                        SendRetrieve = "107"
                        Exit Function
                    Else
                        If cMailNo = 0 Then
                            buffer = DirectCast(value.Clone(), Byte())
                        Else
                            Dim orgsize As Long = buffer.Length
                            Array.Resize(buffer, buffer.Length + size)
                            Array.Copy(value, 0, buffer, orgsize, value.Length)
                        End If
                    End If
                    ' On the SSL path the RETR text is decoded with the system default ANSI code
                    ' page, and there is no charset check.
                    RecvBufText = System.Text.Encoding.Default.GetString(buffer)
                    cMailNo += 1
                Loop While RecvBufText.IndexOf(vbCrLf & "." & vbCrLf) + 1 <= 0 AndAlso _recMsg <> ""

                If _recMsg.StartsWith("-ERR") Then
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    _recMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Exit Function
                End If

                tmpBuff = RecvBufText
            Catch ex As Exception
                ' Any exception on the SSL path is shown to the user and leaves tmpBuff empty.
                MessageBox.Show(ex.ToString())
            End Try
        End If

        ' The terminator CRLF "." CRLF becomes a single CRLF before the message is split into
        ' parts.
        RecvBufText = Replace(tmpBuff, vbCrLf & "." & vbCrLf, vbCrLf)

        'メール本文全体の情報を取得する
        tmpBuff = AsciiMailSplit(RecvBufText, 1)

        SendRetrieve = tmpBuff
    End Function

    'メール削除実行関数
    Public Function _
    SendDelete(ByVal TargetMailNo As Integer) As Short
        '20211007
        Dim client As New System.Net.Sockets.TcpClient

        '送信
        Try
            ' Uses the open session. Returns 1 when the server answers -ERR, after ending the
            ' session with QUIT, or when an exception is thrown, after showing it.
            If blnSslReceive = False Then
                ' DELE only marks the message; the server removes it when SendQuit ends the
                ' session. TargetMailNo is the server's message number within this session.
                SendData("DELE " & TargetMailNo.ToString & vbCrLf)
                ReceiveData()

                If _recMsg.StartsWith("-ERR") Then
                    SendData("QUIT" & vbCrLf)
                    ReceiveData()
                    client.Close()
                    Return 1
                End If
            Else
                Dim msg As Byte() = System.Text.Encoding.UTF8.GetBytes("DELE " & TargetMailNo.ToString & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                _recMsg = ReadMessage(_sslstream)

                If _recMsg.StartsWith("-ERR") Then
                    msg = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                    _sslstream.Write(msg)
                    _sslstream.Flush()
                    _recMsg = ReadMessage(_sslstream)
                    _sslstream.Close()
                    client.Close()
                    Return 1
                End If
            End If
            SendDelete = 0
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            SendDelete = 1
        End Try
    End Function

    'メール終了実行関数
    Public Function SendQuit() As Short
        '20211007
        Dim client As New System.Net.Sockets.TcpClient

        '送信
        Try
            ' QUIT ends the session and makes the server carry out the DELE commands sent during
            ' it. The plain path closes _stream; on the SSL path closing _sslstream also closes
            ' _stream. Returns 1 on any exception, for example when no session was opened.
            If blnSslReceive = False Then
                SendData("QUIT" & vbCrLf)
                ReceiveData()
                _stream.Close()
                client.Close()
            Else
                Dim msg As Byte() = System.Text.Encoding.UTF8.GetBytes("QUIT" & vbCrLf)
                _sslstream.Write(msg)
                _sslstream.Flush()
                _recMsg = ReadMessage(_sslstream)
                _sslstream.Close()
                client.Close()
            End If
            SendQuit = 0
        Catch ex As Exception
            SendQuit = 1
        End Try
    End Function

    'メール受信ログ書き込み
    Public Function addMailLog(ByRef tmpFlag As Short) As Short
        ' Writes one errorLog row for the current message: the time, the code in tmpFlag, Subject,
        ' From, To, the whole header and the body. Returns 0, or 1 on any exception, which
        ' includes strHeaderSubject, strHeaderFrom or strHeaderTo being Nothing.
        Try
            Dim msgStr As String
            Dim errStr As String

            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setLogConnectionString())
            dbConnection.Open()

            '標準的なエラー処理の追加手順
            '(1)トラブルを引き起こす文字列を文字列変換
            Dim convStr As String = "'"
            Dim replaceStr As String = "'"

            strHeaderSubject = Replace(strHeaderSubject.Trim, convStr, replaceStr)
            ' Subject, From and To are cut to 255 characters before the insert, and the trimmed
            ' values are written back to the globals, so a 300-character subject keeps its first
            ' 255.
            If 255 <= strHeaderSubject.Length Then
                strHeaderSubject = strHeaderSubject.Substring(0, 255)
            End If

            strHeaderFrom = Replace(strHeaderFrom.Trim, convStr, replaceStr)
            If 255 <= strHeaderFrom.Length Then
                strHeaderFrom = strHeaderFrom.Substring(0, 255)
            End If

            strHeaderTo = Replace(strHeaderTo.Trim, convStr, replaceStr)
            If 255 <= strHeaderTo.Length Then
                strHeaderTo = strHeaderTo.Substring(0, 255)
            End If

            tmpHeader = Replace(tmpHeader, convStr, replaceStr)

            ' The body is everything after the first blank line of TmpMessage.
            msgStr = TmpMessage.Substring(TmpMessage.IndexOf(vbCrLf & vbCrLf) + 4)
            msgStr = Replace(msgStr, convStr, replaceStr)

            ' OleDb fills the ? markers by position, so the parameters below must be added in the
            ' order of the column list; their names play no part in the matching.
            errStr = "INSERT INTO errorLog ([Date], [ErrorCode], [subject], [From], [To], [Header], [Body]) VALUES (?, ?, ?, ?, ?, ?, ?)"

            'SQLコマンドオブジェクトを作成する
            Dim myOleDbCommand As New OleDbCommand(errStr, dbConnection)
            myOleDbCommand.Parameters.Add("@Date", OleDbType.Date).Value = Now()
            myOleDbCommand.Parameters.Add("@ErrorCode", OleDbType.Integer).Value = CInt(tmpFlag)
            myOleDbCommand.Parameters.AddWithValue("@subject", strHeaderSubject)
            myOleDbCommand.Parameters.AddWithValue("@From", strHeaderFrom)
            myOleDbCommand.Parameters.AddWithValue("@To", strHeaderTo)
            ' If() turns Nothing into an empty string for the header and the body.
            myOleDbCommand.Parameters.AddWithValue("@Header", If(tmpHeader, ""))
            myOleDbCommand.Parameters.AddWithValue("@Body", If(msgStr, ""))

            'SQLコマンドの実行
            myOleDbCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            myOleDbCommand.Dispose()

            dbConnection.Close()

            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    'イベントログの書き込み（起動時のレコード作成）
    Public Function addEventLogStart(ByVal i As Integer) As Short
        ' Writes the start row for rtnInfo(i) into eventLog: the account, the fixed start message,
        ' the subject and zero counters. Returns 0, or -1 on any exception, such as an index
        ' beyond rtnInfo.
        Try
            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            Dim msgStr As String
            Dim errStr As String
            Dim outPut As String
            Dim strSubject As String

            '標準的なエラー処理の追加手順
            '(1)トラブルを引き起こす文字列を文字列変換　ログイン情報
            outPut = New String(rtnInfo(i).Account)
            ' New String over the whole Char array keeps every character in it, so the text is cut
            ' to 255 characters to fit the column.
            If 255 <= outPut.Length Then
                outPut = outPut.Substring(0, 255)
            End If

            'トラブルの原因となる記号は存在しないと判断
            msgStr = "受信処理を開始しました。"


            strSubject = New String(rtnInfo(i).subject)
            If 255 <= strSubject.Length Then
                strSubject = strSubject.Substring(0, 255)
            End If

            errStr = "INSERT INTO eventLog ([Date], [Account], [Result], [subject], rtnOK, rtnNG, delOK, delNG) VALUES (?, ?, ?, ?, 0, 0, 0, 0)"

            'SQLコマンドオブジェクトを作成する
            Dim myOleDbCommand As New OleDbCommand(errStr, dbConnection)
            myOleDbCommand.Parameters.Add("@Date", OleDbType.Date).Value = Now()
            myOleDbCommand.Parameters.AddWithValue("@Account", outPut)
            myOleDbCommand.Parameters.AddWithValue("@Result", msgStr)
            myOleDbCommand.Parameters.AddWithValue("@subject", strSubject)

            'SQLコマンドの実行
            myOleDbCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            myOleDbCommand.Dispose()

            dbConnection.Close()

            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    'イベントログの書き込み
    '20150331
    '件数の管理強化
    Public Function addEventLog() As Short
        ' Writes one eventLog row for each entry 0 to rtnCount - 1 and returns how many entries
        ' had at least one success, so rtnOK values of 2, 0 and 5 give 2. On an exception, rows
        ' already written stay and 0 is returned.
        Try
            Dim i As Integer
            Dim outPut As String
            Dim msgStr As String
            Dim errStr As String
            Dim strSubject As String
            addEventLog = 0

            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            For i = 0 To rtnCount - 1
                '標準的なエラー処理の追加手順
                '(1)トラブルを引き起こす文字列を文字列変換　ログイン情報
                outPut = New String(rtnInfo(i).Account)
                If 255 <= outPut.Length Then
                    outPut = outPut.Substring(0, 255)
                End If

                'トラブルの原因となる記号は存在しないと判断
                msgStr = New String(rtnInfo(i).Result)
                If 255 <= msgStr.Length Then
                    msgStr = msgStr.Substring(0, 255)
                End If

                strSubject = New String(rtnInfo(i).subject)
                If 255 <= strSubject.Length Then
                    strSubject = strSubject.Substring(0, 255)
                End If

                ' The counters are integers, so they are written into the SQL text directly; the
                ' text columns go through parameters.
                errStr = "INSERT INTO eventLog ([Date], [Account], [Result], [subject], rtnOK, rtnNG, delOK, delNG) VALUES (?, ?, ?, ?, " _
                        + CStr(rtnInfo(i).rtnOK) + "," + CStr(rtnInfo(i).rtnNG) + "," _
                        + CStr(rtnInfo(i).delOK) + "," + CStr(rtnInfo(i).delNG) + ")"

                'SQLコマンドオブジェクトを作成する
                Dim myOleDbCommand As New OleDbCommand(errStr, dbConnection)
                myOleDbCommand.Parameters.Add("@Date", OleDbType.Date).Value = Now()
                myOleDbCommand.Parameters.AddWithValue("@Account", outPut)
                myOleDbCommand.Parameters.AddWithValue("@Result", msgStr)
                myOleDbCommand.Parameters.AddWithValue("@subject", strSubject)

                'SQLコマンドの実行
                myOleDbCommand.ExecuteNonQuery()
                'オブジェクトを解放する
                myOleDbCommand.Dispose()

                If rtnInfo(i).rtnOK > 0 Then
                    addEventLog = CShort(addEventLog + 1)
                End If
            Next

            dbConnection.Close()

            Return addEventLog
        Catch ex As Exception
            Return 0
        End Try
    End Function

    'イベントログのMsgIDデータクリア
    Public Function DelMessageID() As Short
        ' Empties last_msgid; returns 0 on success and -1 on error.
        Try
            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            Dim myCommand = New OleDbCommand("DELETE FROM last_msgid", dbConnection)
            myCommand.ExecuteNonQuery()

            dbConnection.Close()
            Return 0
        Catch ex As Exception
            Return -1
        End Try

    End Function

    'イベントログのMsgIDデータ書き込み
    Public Function AddMessageID(ByVal n As Integer) As Short
        ' Appends aryMessageID(0) through aryMessageID(n) to last_msgid, so n is the last index
        ' and n + 1 rows are added. The command builder derives the INSERT from the SELECT. Errors
        ' are swallowed and the function returns 0.
        Dim ds As New DataSet("UIDL")
        Dim dbConnection As New OleDbConnection(setEVLogConnectionString())

        Dim i As Integer
        'SELECT命令を設定
        Dim selCommand As String = "SELECT * FROM last_msgid"

        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Try
            da = New OleDbDataAdapter(selCommand, dbConnection)
            ' Fill opens and closes the connection itself.
            da.Fill(ds, "t_msgid")

            For i = 0 To n
                dr = ds.Tables("t_msgid").NewRow()
                'テキストボックスの入力値をセット
                dr.Item("MessageID") = aryMessageID(i)
                ds.Tables("t_msgid").Rows.Add(dr)
            Next

            Dim cb As New OleDbCommandBuilder(da)
            da.Update(ds, "t_msgid")
        Catch ex As Exception
        End Try
    End Function

    'イベントログエクセル書き込み
    Public Function LogExport(ByRef msgid As String) As Short
        ' Exports every errorlog row to a CSV file in strAppDataPath, named errorlog plus today's
        ' date in yyyyMMdd form; a second export on the same day replaces that file.
        Dim ds As New DataSet("ErrorLog")
        Dim dbConnection As New OleDbConnection(setLogConnectionString())
        Dim da As OleDbDataAdapter

        'DataSetをクリア
        ds.Clear()

        da = New OleDbDataAdapter("SELECT * FROM errorlog", dbConnection)
        da.Fill(ds, "ErrorLog")

        Dim tmpFileName As String = strAppDataPath + "\errorlog" + Now.ToString("yyyyMMdd") + ".csv"

        ExportCSV(ds, "ErrorLog", tmpFileName)

    End Function

    'MsgIDの重複チェック
    Public Function CheckMessageID(ByRef msgid As String) As Short
        ' Counts the last_msgid rows with this Message-ID: 0 means not seen, a positive count
        ' means seen, and -1 means an error. Nothing is searched as an empty string.
        Try
            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            Dim myCommand = New OleDbCommand("SELECT COUNT(*) FROM last_msgid WHERE MessageID = ?", dbConnection)
            myCommand.Parameters.AddWithValue("@MessageID", If(msgid, ""))
            Dim iCount As Integer = CInt(myCommand.ExecuteScalar)

            dbConnection.Close()
            Return CShort(iCount)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ' 最新読込メールを未読に変更
    Public Function LastReadMsgNo(ByRef rid As Short, ByRef orgTextData As String) As Short
        ' Stores the server's UIDL listing in the uidl table under the rule ID and returns the
        ' highest current message number whose UIDL is also in last_uidl for the same rule. It
        ' returns 0 when nothing matches, because MAX then yields NULL, GetInt32 throws and retNum
        ' keeps its default.
        Dim ds As DataSet
        Dim dbConnection As OleDbConnection
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim dr As DataRow
        Dim readMsgID() As String
        Dim i As Integer
        Dim myReader As OleDbDataReader
        Dim retNum As Short
        Dim myCommand As OleDbCommand

        ' Spaces become CRLF so the listing splits into alternating numbers and UIDLs: LF "1 aaa"
        ' CRLF "2 bbb" CRLF gives LF "1", "aaa", "2", "bbb" and a final empty item, with UBound 4.
        ' The ByRef argument is changed as well.
        orgTextData = Replace(orgTextData, " ", vbCrLf)
        readMsgID = Split(orgTextData, vbCrLf)

        ds = New DataSet("UIDL")

        dbConnection = New OleDbConnection(setEVLogConnectionString())

        'SELECT命令を設定
        Dim selCommand As String = "SELECT * FROM uidl"

        Try
            da = New OleDbDataAdapter(selCommand, dbConnection)
            da.Fill(ds, "t_uidl")
        Catch ex As Exception
            MessageBox.Show("システムファイルに必要なテーブルがありません。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            ' Pairs are taken at 0, 2 and so on up to UBound - 1, so the trailing empty item is
            ' never used as a message number.
            For i = 0 To UBound(readMsgID) - 1 Step 2
                dr = ds.Tables("t_uidl").NewRow()
                dr.Item("Ruleid") = rid
                dr.Item("MsgNo") = readMsgID(i)
                dr.Item("UIDL") = readMsgID(i + 1)
                ds.Tables("t_uidl").Rows.Add(dr)
            Next
        Catch ex As Exception

        End Try

        ' A command builder over SELECT * FROM uidl generates the INSERT that Update sends for the
        ' new rows.
        da = New OleDbDataAdapter(selCommand, dbConnection)
        cb = New OleDbCommandBuilder(da)
        da.Update(ds, "t_uidl")

        '読込　SQLコマンドオブジェクトを作成する
        myCommand = New OleDbCommand()
        dbConnection.Open()
        myCommand.Connection = dbConnection

        '対象を設定
        myCommand.CommandText = "SELECT Max(uidl.MsgNo) FROM uidl INNER JOIN last_uidl ON (uidl.Uidl = last_uidl.Uidl) AND (uidl.Ruleid = last_uidl.Ruleid)"

        ' Joining on UIDL rather than on number finds the messages already seen even after earlier
        ' ones were deleted and the rest renumbered.
        Try
            myReader = myCommand.ExecuteReader()
            Dim myMaxNo As Integer = 0

            ' データをすべて読込
            While myReader.Read()
                myMaxNo = myReader.GetInt32(0)
            End While

            retNum = CShort(myMaxNo)
        Catch ex As Exception
        End Try
        dbConnection.Close()

        Return retNum
    End Function

    'UIDLコピー実装　2010/12/17
    Public Function UidlCopy(ByRef rid As Short, ByRef lngMsgNo As Integer) As Integer
        ' Replaces the rule's rows in last_uidl with the listing held in uidl: all of it when
        ' lngMsgNo is 0, otherwise only message numbers up to lngMsgNo. It then empties uidl so
        ' the next LastReadMsgNo starts from a clean table. Errors are swallowed.
        Try
            '読込　SQLコマンドオブジェクトを作成する
            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            Dim actCommand As OleDbCommand
            Dim strSQL As String

            'UIDLクリア
            strSQL = "DELETE * From last_uidl WHERE Ruleid=" & rid
            ' rid is a number, so it is joined into the SQL text directly.
            actCommand = New OleDbCommand(strSQL, dbConnection)

            'SQLコマンドの実行
            actCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            actCommand.Dispose()

            ' uidl holds only the listing LastReadMsgNo stored during this run, so copying all of
            ' it stores this rule's listing.
            If lngMsgNo = 0 Then
                strSQL = "INSERT INTO last_uidl SELECT uidl.* FROM uidl"
            Else
                strSQL = "INSERT INTO last_uidl ( Ruleid, MsgNo, Uidl ) SELECT uidl.Ruleid, uidl.MsgNo, uidl.Uidl From uidl WHERE uidl.MsgNo<=" & CStr(lngMsgNo)
            End If

            actCommand = New OleDbCommand(strSQL, dbConnection)

            'SQLコマンドの実行
            actCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            actCommand.Dispose()

            'UIDLクリア
            strSQL = "DELETE * From uidl"
            actCommand = New OleDbCommand(strSQL, dbConnection)

            'SQLコマンドの実行
            actCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            actCommand.Dispose()

            dbConnection.Close()
        Catch ex As Exception
        End Try

    End Function

    'UIDLクリア処理
    Public Function UidlClear() As Integer
        ' Empties uidl without touching last_uidl; errors are shown in a message box.
        Try
            '読込　SQLコマンドオブジェクトを作成する
            Dim dbConnection As OleDbConnection
            dbConnection = New OleDbConnection(setEVLogConnectionString())
            dbConnection.Open()

            Dim actCommand As OleDbCommand
            Dim strSQL As String

            'UIDLクリア
            strSQL = "DELETE * From uidl"
            actCommand = New OleDbCommand(strSQL, dbConnection)

            'SQLコマンドの実行
            actCommand.ExecuteNonQuery()
            'オブジェクトを解放する
            actCommand.Dispose()

            dbConnection.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try

    End Function

    ' 送信日付取得
    Public Function getDate(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        ' Returns the Date header as a date string in the current culture, the raw header text
        ' when it cannot be parsed, or an empty string when there is no Date line.
        Try
            Dim Pos As Integer
            Dim iPos As Integer
            Dim strDate As String
            Dim pPos As String
            Dim conv As System.Globalization.DateTimeFormatInfo
            Dim dateF As String

            ' Only a Date line that follows a CRLF is found; 7 and 8 skip the CRLF and "date:" or
            ' "date :".
            Pos = HeaderTxtLow.IndexOf(vbCrLf & "date:")
            iPos = 7
            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf(vbCrLf & "date :")
                iPos = 8
            End If

            ' A match at index 0 would mean the text starts with that CRLF; it is treated the same
            ' as no match.
            If Pos <= 0 Then
            Else
                Dim epos As Integer
                epos = HeaderTxtLow.IndexOf(vbCrLf, Pos + 2)
                Pos = Pos + iPos
                If epos = -1 Then
                    strDate = HeaderTxt.Substring(Pos)
                Else
                    strDate = HeaderTxt.Substring(Pos, epos - Pos)
                End If

                Dim cPos As Integer
                ' The weekday and its comma are dropped when present.
                cPos = strDate.IndexOf(","c)
                If cPos > 0 Then
                    strDate = strDate.Substring(cPos + 1)
                End If

                '20191210
                '20150207
                '実際のメール受信時間の表示するように変更
                '20150209
                '変換処理を追加
                '20150210
                '外国語メールによる変換エラーの場合は変換前の文字列を返す
                '20150403 受信時間対応
                strHeaderOrgDate = strDate
                ' The header's original text was kept in strHeaderOrgDate and is returned whenever
                ' parsing fails.
                Try
                    Dim strArray() As String
                    strDate = strDate.Trim
                    strArray = strDate.Split(CChar(" "))
                    conv = New System.Globalization.DateTimeFormatInfo()

                    ' The value splits on single spaces into day, month name, year and time. The
                    ' day is padded to two digits and the month name is looked up in the invariant
                    ' English abbreviations, so "3 Jun" becomes "03 06". A lowercase month name or
                    ' a double space makes the exact parse fail. The zone is ignored, so the time
                    ' is used as written.
                    dateF = strArray(0).PadLeft(2, "0"c) + " " _
                            + (Array.IndexOf(conv.AbbreviatedMonthNames, strArray(1)) + 1).ToString.PadLeft(2, "0"c) + " " + strArray(2) + " " + strArray(3)
                    pPos = "dd MM yyyy HH:mm:ss"
                    Return CStr(Date.ParseExact(dateF, pPos, Nothing))
                Catch ex As Exception
                    Return strHeaderOrgDate
                End Try
            End If

            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' Message-ID取得
    Public Function getMessageID(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        ' Returns the Message-ID value, angle brackets included, trimmed and running to the end of
        ' its line, or an empty string when there is none.
        Try
            Dim strMessageID As String
            Dim Pos As Integer
            Dim iPos As Integer

            ' A match at the start of a line is preferred; the forms without CRLF also find the
            ' header at the very start of the text. iPos skips the CRLF (2), "message-id" (10) and
            ' the colon, plus one more for a space before the colon.
            Pos = HeaderTxtLow.IndexOf(vbCrLf & "message-id:")
            iPos = 13

            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf(vbCrLf & "message-id :")
                iPos = 14

                If Pos = -1 Then
                    Pos = HeaderTxtLow.IndexOf("message-id:")
                    iPos = 11

                    If Pos = -1 Then
                        Pos = HeaderTxtLow.IndexOf("message-id :")
                        iPos = 12
                    End If
                End If
            End If

            If Pos >= 0 Then
                Dim CPos As Integer
                Pos = Pos + iPos
                CPos = HeaderTxt.IndexOf(vbCrLf, Pos)
                If CPos >= 0 Then
                    strMessageID = HeaderTxt.Substring(Pos, CPos - Pos).Trim
                Else
                    strMessageID = HeaderTxt.Substring(Pos).Trim
                End If
            Else
                strMessageID = ""
            End If
            Return strMessageID
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' 種別情報取得
    Public Function getContentType(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        Try
            Dim strContentType As String
            Dim Pos As Integer
            Dim iPos As Integer

            ' A match after a CRLF is tried first, then one anywhere, so a MIME part that begins
            ' with its Content-Type line is still found. iPos skips the CRLF (2) and
            ' "content-type:" (13).
            Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-type:")
            iPos = 15
            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-type :")
                iPos = 16
                If Pos = -1 Then
                    Pos = HeaderTxtLow.IndexOf("content-type:")
                    iPos = 13
                    If Pos = -1 Then
                        Pos = HeaderTxtLow.IndexOf("content-type :")
                        iPos = 14
                    End If
                End If
            End If

            If Pos >= 0 Then
                Dim ePos As Integer
                Dim crlf As Integer
                ' ePos is searched from Pos, which may sit on the leading CRLF. crlf is searched
                ' from Pos + 2 so that it finds the end of this line rather than its start. The
                ' type ends at ";" when one comes first on its line, else at the line end. Example:
                ' CRLF + "Content-Type: text/plain; charset=UTF-8" gives text/plain. Anything that
                ' cannot be parsed gives text/plain.
                ePos = HeaderTxt.IndexOf(";"c, Pos) '終端部二つの区切り値の大小比較
                crlf = HeaderTxt.IndexOf(vbCrLf, Pos + 2)
                Pos = Pos + iPos
                If ePos >= 0 And ePos < crlf Then
                    strContentType = HeaderTxt.Substring(Pos, ePos - Pos).Trim
                    Return strContentType
                ElseIf (ePos = -1 Or ePos > crlf) And crlf >= 0 Then '内容がない場合
                    strContentType = HeaderTxt.Substring(Pos, crlf - Pos).Trim
                    Return strContentType
                ElseIf ePos >= 0 And crlf = -1 Then
                    strContentType = HeaderTxt.Substring(Pos, ePos - Pos).Trim
                    Return strContentType
                Else
                    Return "text/plain"
                End If
            End If

            Return "text/plain"
        Catch ex As Exception
            Return "text/plain"
        End Try
    End Function

    ' 文字コード取得
    Public Function getCharset(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        ' Like CheckCharset, except that the value is cut from the lowercase copy, so the result
        ' is always lowercase: charset="UTF-8" gives utf-8. With neither ";" nor CRLF after the
        ' value it returns the rest of the text, and with no charset parameter at all it returns
        ' the global strCharset.
        Try
            Dim strTmpCharset As String
            Dim Pos As Integer
            Dim iPos As Integer

            Pos = HeaderTxtLow.IndexOf("charset=")
            iPos = 8
            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf("charset =")
                iPos = 9
            End If

            If Pos >= 0 Then
                Dim ePos As Integer
                Dim crlf As Integer
                ePos = HeaderTxt.IndexOf(";"c, Pos) '終端部二つの区切り値の大小
                crlf = HeaderTxt.IndexOf(vbCrLf, Pos)

                Pos = Pos + iPos

                If ePos = -1 And crlf >= 0 Then '内容がない場合
                    strTmpCharset = HeaderTxtLow.Substring(Pos, crlf - Pos).Trim
                ElseIf ePos = -1 And crlf = -1 Then
                    strTmpCharset = HeaderTxtLow.Substring(Pos).Trim
                ElseIf ePos > crlf Then
                    strTmpCharset = HeaderTxtLow.Substring(Pos, crlf - Pos).Trim
                ElseIf ePos < crlf Then
                    strTmpCharset = HeaderTxtLow.Substring(Pos, ePos - Pos).Trim
                Else
                    Return ""
                End If
            Else
                Return strCharset ' * グローバル変数を使い回します
            End If

            If strTmpCharset.ToLower = "iso-2022-jp-2" Then
                strTmpCharset = strTmpCharset.Substring(0, 11)
            End If
            Return strTmpCharset.Replace("""", "")
        Catch ex As Exception
            Return strCharset ' * グローバル変数を使い回します
        End Try
    End Function

    ' 添付ファイル名取得
    Public Function getAttachFileName(ByVal tmpHeader As String, ByVal tmpHeaderLow As String) As String
        ' Reads and decodes the name parameter of a part header. It joins up to six folded lines,
        ' decodes =?charset?B?...?= and =?charset?Q?...?= words in their charset, and converts raw
        ' ISO-2022-JP text; quotes and NUL characters are removed. Returns an empty string when
        ' there is no name parameter. There is no handler here, so exceptions reach the caller.
        Dim namesBuffer As String = ""
        Dim Pos As Integer
        Dim iPos As Short
        Dim blnEndPos As Boolean
        Dim p1() As Integer = New Integer(6) {}
        Dim strTemp() As String = New String(6) {}
        Dim nextPos As Integer
        Dim codePos As Integer
        Dim dfChar() As String = New String(6) {}
        Dim base64Pos As Integer
        Dim nameStart As Integer
        Dim ReadFileName As String = ""
        Dim tmpText As String = Nothing
        Dim strCode As String

        ' A "name=" at the start of a line is preferred; the later searches without CRLF also
        ' match inside "filename=". iPos skips the CRLF and the "name=" or "name =" characters.
        Pos = tmpHeaderLow.IndexOf(vbCrLf & "name=")
        iPos = 7
        If Pos = -1 Then
            Pos = tmpHeaderLow.IndexOf(vbCrLf & "name =")
            iPos = 8
            If Pos = -1 Then
                Pos = tmpHeaderLow.IndexOf("name=")
                iPos = 5
                If Pos = -1 Then
                    Pos = tmpHeaderLow.IndexOf("name =")
                    iPos = 6
                End If
            End If
        End If

        If Pos = -1 Then
            Return ""
        End If

        Pos = Pos + iPos
        p1(0) = tmpHeader.IndexOf(vbCrLf, Pos)
        blnEndPos = False

        If p1(0) = -1 Then
            p1(0) = tmpHeader.Length
            blnEndPos = True
        End If

        If p1(0) >= 0 Then
            strTemp(0) = tmpHeader.Substring(Pos, p1(0) - Pos).Trim
        Else
            strTemp(0) = tmpHeader.Substring(Pos).Trim
        End If

        ' When the value is empty on its own line, as when the line breaks right after "name=",
        ' the name is taken from the next encoded word on the following line.
        If p1(0) = Pos Then
            p1(0) = tmpHeader.IndexOf(vbCrLf, Pos + 2)
            nameStart = tmpHeader.IndexOf("=?", Pos + 2)
            strTemp(0) = tmpHeader.Substring(nameStart, p1(0) - Pos).Trim
        Else
            strTemp(0) = tmpHeader.Substring(Pos, p1(0) - Pos).Trim
        End If

        '添付ファイル名の文字コードを取得
        codePos = strTemp(0).IndexOf("=?") + 2

        ' The charset is read from the first encoded word, so "=?UTF-8?B?..." gives UTF-8. When
        ' there is no encoded word, codePos is 1, the test fails and strCode is empty.
        If codePos >= 2 Then
            strCode = strTemp(0).Substring(codePos, strTemp(0).IndexOf("?", codePos) - codePos)
        Else
            strCode = ""
        End If

        If strTemp(0).ToLower.StartsWith("=?utf-8?q?=") AndAlso _
                        Not strTemp(0).EndsWith("?=" & vbCrLf) Then
            p1(0) = tmpHeader.IndexOf("?=" & vbCrLf, Pos) + 2
            strTemp(0) = tmpHeader.Substring(nameStart, p1(0) - nameStart).Trim
            strTemp(0) = strTemp(0).Replace(vbCrLf, "")
        End If
        ' iPos1 is the length of the encoded-word prefix, "=?" plus charset plus "?B?": for UTF-8
        ' that is 5 + 5 = 10 characters to skip before the encoded text.
        Dim iPos1 As Short = CShort(strCode.Length + 5)
        Dim tmpText4 As String = strCode.ToUpper
        For i As Integer = 0 To 5
            dfChar(i) = strTemp(i).ToUpper
            base64Pos = dfChar(i).IndexOf("=?" + tmpText4 + "?B?")
            nextPos = dfChar(i).IndexOf("=?" + tmpText4 + "?Q?")

            If base64Pos >= 0 Then '名称がBase64エンコードである場合
                Dim startpos As Integer
                Dim Cutpos As Integer
                Dim ct As Integer
                Dim byteBuff As Byte()

                startpos = 0
                ' Each B word on the line is decoded, and the plain text between words is kept,
                ' trimmed; ReadFileName gathers the result across lines.
                Do
                    If base64Pos >= 0 Then
                        ReadFileName &= strTemp(i).Substring(startpos, base64Pos - startpos).Trim
                    Else
                        ReadFileName &= strTemp(i).Substring(startpos).Trim
                    End If

                    If base64Pos >= 0 Then
                        ct = base64Pos + iPos1 '文字コードの無い場合に対応すること

                        Cutpos = strTemp(i).IndexOf("?=", ct)
                        If Cutpos = -1 Then
                            base64Pos = -1
                        Else
                            byteBuff = Base64Decode(strTemp(i).Substring(ct, Cutpos - ct))
                            ReadFileName &= System.Text.Encoding.GetEncoding(getCodePage(tmpText4)).GetString(byteBuff)
                        End If
                    End If

                    If base64Pos = -1 Then
                        Exit Do
                    End If

                    startpos = dfChar(i).IndexOf("?=", base64Pos) + 2
                    base64Pos = dfChar(i).IndexOf("=?" + tmpText4 + "?B?", startpos)
                Loop
                strTemp(i) = ReadFileName.Replace(vbCrLf, "")
            ElseIf nextPos >= 0 Then 'Quoted-Printableによりファイル名がエンコードされている場合
                ReadFileName = (ReadFileName & DecodeQPCharset(strTemp(i).Substring(nextPos + iPos1, strTemp(i).IndexOf("?=", nextPos + iPos1) - (nextPos + iPos1)), strCode))
                strTemp(i) = ReadFileName.Replace(vbCrLf, "")
            Else 'エンコードされていない場合＆２行目以降の情報がある場合
                If strTemp(i).IndexOf(Chr(27) & Chr(36) & Chr(66)) = -1 Then
                    ReadFileName = ReadFileName + strTemp(i)
                Else
                    ReadFileName = ReadFileName & ToSjis_Conv(strTemp(i), "iso-2022-jp")
                End If
                strTemp(i) = ReadFileName.Replace(vbCrLf, "")
            End If

            tmpText = strTemp(i)

            ' A following line that starts with a space or tab continues the value and is loaded
            ' into the next slot; any other line ends the name.
            If Not blnEndPos Then
                If tmpHeader.Substring(p1(i) + 2, 1) = " " Then
                    p1(i + 1) = tmpHeader.IndexOf(vbCrLf, p1(i) + 3)
                    strTemp(i + 1) = tmpHeader.Substring(p1(i) + 2, p1(i + 1) - p1(i)).Trim
                ElseIf tmpHeader.Substring(p1(i) + 2, 1) = vbTab Then
                    p1(i + 1) = tmpHeader.IndexOf(vbCrLf, p1(i) + 3)
                    strTemp(i + 1) = tmpHeader.Substring(p1(i) + 2, p1(i + 1) - p1(i)).Trim
                    strTemp(i + 1) = strTemp(i + 1).Replace(vbTab, "")
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next

        tmpText = tmpText.Replace("""", "")
        namesBuffer = tmpText.Trim().Replace(vbNullChar, "")
        Return namesBuffer
    End Function

    ' 転送形式取得
    Public Function getTransferEncoding(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        Try
            Dim strCoding As String
            Dim Pos As Integer
            Dim iPos As Short

            ' Returns the value in lowercase, "unknown" when the header is missing, and an empty
            ' string on an exception. iPos skips the CRLF (2) and "content-transfer-encoding:"
            ' (26), plus one more for a space before the colon. The value ends at its own line's
            ' CRLF, which is searched from just past the leading one.
            Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-transfer-encoding:")
            iPos = 28
            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-transfer-encoding :")
                iPos = 29
                If Pos = -1 Then
                    Pos = HeaderTxtLow.IndexOf("content-transfer-encoding:")
                    iPos = 26
                    If Pos = -1 Then
                        Pos = HeaderTxtLow.IndexOf("content-transfer-encoding :")
                        iPos = 27
                    End If
                End If
            End If

            If Pos >= 0 Then
                Dim cPos As Integer
                cPos = HeaderTxt.IndexOf(vbCrLf, Pos + 2)
                Pos = Pos + iPos
                If Pos > 0 And cPos <> -1 Then
                    strCoding = HeaderTxtLow.Substring(Pos, cPos - Pos).ToLower.Trim
                ElseIf cPos = -1 And Pos < HeaderTxt.Length Then
                    strCoding = HeaderTxtLow.Substring(Pos).ToLower.Trim
                Else
                    Return "unknown"
                End If
            Else
                Return "unknown"
            End If

            Return strCoding
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' 内容展開形式取得
    Public Function getDisposition(ByVal HeaderTxt As String, ByVal HeaderTxtLow As String) As String
        ' Returns the disposition type in lowercase, such as attachment from "Content-Disposition:
        ' attachment; filename=...". Only a line that follows a CRLF is found, and "unknown" is
        ' returned when there is none. The value ends at the next ";" after the header name.
        Try
            Dim strDisposition As String
            Dim Pos As Integer
            Dim iPos As Short

            Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-disposition:")
            iPos = 22
            If Pos = -1 Then
                Pos = HeaderTxtLow.IndexOf(vbCrLf & "content-disposition :")
                iPos = 23
            End If

            If Pos >= 0 Then
                Dim cPos As Integer
                cPos = HeaderTxt.IndexOf(";", Pos + 2)
                Pos = Pos + iPos
                If Pos > 0 Then '終端部がある場合
                    strDisposition = HeaderTxtLow.Substring(Pos, cPos - Pos).ToLower.Trim
                ElseIf cPos = -1 And Pos < HeaderTxt.Length Then '終端部がない場合
                    strDisposition = HeaderTxtLow.Substring(Pos).ToLower.Trim
                Else
                    Return "unknown"
                End If
            Else
                Return "unknown"
            End If

            Return strDisposition
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Decodes the From header of the global tmpHeader: it joins up to five folded lines, decodes B
    ''' words in their charset and Q words as UTF-8 through DecodeQP, and converts raw ISO-2022-JP.
    ''' Each step is written into the global strHeaderFrom, which is returned trimmed. No From line
    ''' after a CRLF, or any exception, returns an empty string.
    ''' </summary>
    Public Function getFromAddress() As String
        Dim nameStart As Integer

        ' This local shadows the module's strCharset. It holds the charset of the first encoded
        ' word, or "unknown" when there is none.
        Dim strCharset As String
        Dim strFromAddress As String = ""
        Dim lcHeader As String = Nothing
        Dim StartPos As Integer
        Dim StartOps As Short
        Dim CutPos As Integer
        Dim CutPos2 As Integer
        Dim p1(5) As Integer
        Dim tmpTemp(5) As String
        Dim lcTemp(5) As String

        Try
            lcHeader = tmpHeader.ToLower
            'Start Index
            StartPos = lcHeader.IndexOf(vbCrLf & "from:")
            StartOps = 7

            If StartPos = -1 Then
                Return ""
            End If

            StartPos = StartPos + StartOps

            p1(0) = tmpHeader.IndexOf(vbCrLf, StartPos)

            If p1(0) = -1 Then
                p1(0) = tmpHeader.Length
            End If

            If p1(0) >= 0 Then
                tmpTemp(0) = tmpHeader.Substring(StartPos, p1(0) - StartPos).Trim
            Else
                tmpTemp(0) = tmpHeader.Substring(StartPos).Trim
            End If

            If p1(0) = StartPos Then
                p1(0) = tmpHeader.IndexOf(vbCrLf, StartPos + 2)
                nameStart = tmpHeader.IndexOf("=?", StartPos + 2)
                tmpTemp(0) = tmpHeader.Substring(nameStart, p1(0) - StartPos).Trim
            Else
                tmpTemp(0) = tmpHeader.Substring(StartPos, p1(0) - StartPos).Trim
            End If

            Dim posi As Integer = tmpTemp(0).IndexOf("=?") + 2

            If posi >= 2 Then
                strCharset = tmpTemp(0).Substring(posi, tmpTemp(0).IndexOf("?", posi) - posi)
            Else
                strCharset = "unknown"
            End If

            If tmpTemp(0).ToLower.StartsWith("=?utf-8?q?=") AndAlso _
                            Not tmpTemp(0).EndsWith("?=" & vbCrLf) Then
                p1(0) = tmpHeader.IndexOf("?=" & vbCrLf, StartPos) + 2
                tmpTemp(0) = tmpHeader.Substring(nameStart, p1(0) - nameStart).Trim
                tmpTemp(0) = tmpTemp(0).Replace(vbCrLf, "")
            End If

            ' Length of "=?" + charset + "?B?": for ISO-2022-JP that is 11 + 5 = 16.
            Dim iPos1 As Short = CShort(strCharset.Length + 5)
            Dim strTemp As String = strCharset.ToUpper

            For i As Integer = 0 To 4
                lcTemp(i) = tmpTemp(i).ToUpper
                CutPos = lcTemp(i).IndexOf("=?" & strTemp & "?B?")
                CutPos2 = lcTemp(i).IndexOf("=?" + strTemp + "?Q?")

                If CutPos >= 0 Then
                    Dim saveStart As Integer
                    Dim byteBuff As Byte()

                    saveStart = 0
                    'デコードの処理
                    '最初のデコード処理を行う対称部に関して処理を行い戻り値を設定する
                    Do
                        If CutPos >= 0 Then
                            strFromAddress = strFromAddress + tmpTemp(i).Substring(saveStart, CutPos - saveStart).Trim
                        Else
                            strFromAddress = strFromAddress + tmpTemp(i).Substring(saveStart).Trim
                        End If

                        If CutPos >= 0 Then
                            If tmpTemp(i).IndexOf("?=", CutPos) = -1 Then
                                CutPos = -1
                            Else
                                ' The encoded text lies between the prefix and the next "?="; it
                                ' is decoded from Base64 and then from the charset.
                                byteBuff = Base64Decode(tmpTemp(i).Substring(CutPos + iPos1, tmpTemp(i).IndexOf("?=", CutPos) - (CutPos + iPos1)))
                                strFromAddress = strFromAddress + ToSjis_ConvB(byteBuff, strCharset)
                            End If
                        End If

                        If CutPos = -1 Then
                            Exit Do
                        End If

                        saveStart = lcTemp(i).IndexOf("?=", CutPos) + 2
                        CutPos = lcTemp(i).IndexOf("=?" + strTemp + "?B?", saveStart)
                    Loop

                    tmpTemp(i) = strFromAddress.Replace(vbCrLf, "")
                Else
                    If CutPos2 >= 0 Then
                        strFromAddress = DecodeQP(tmpTemp(i).Substring(CutPos2 + iPos1, tmpTemp(i).IndexOf("?=", CutPos2 + iPos1) - (CutPos2 + iPos1)))
                        tmpTemp(i) = strFromAddress.Replace(vbCrLf, "")
                    Else
                        If tmpTemp(i).IndexOf(Chr(27) & Chr(36) & Chr(66)) = -1 Then
                            strFromAddress = strFromAddress + tmpTemp(i)
                        Else
                            strFromAddress = strFromAddress & ToSjis_Conv(tmpTemp(i), "iso-2022-jp")
                        End If
                        tmpTemp(i) = strFromAddress.Replace(vbCrLf, "")
                    End If
                End If

                strHeaderFrom = tmpTemp(i)

                ' A following line that starts with a space or tab is a folded part of From and is
                ' decoded in the next pass; otherwise the loop ends.
                If tmpHeader.Substring(p1(i) + 2, 1) = Chr(32) Then
                    p1(i + 1) = tmpHeader.IndexOf(vbCrLf, p1(i) + 3)
                    tmpTemp(i + 1) = tmpHeader.Substring(p1(i) + 2, p1(i + 1) - p1(i)).Trim
                ElseIf tmpHeader.Substring(p1(i) + 2, 1) = vbTab Then
                    p1(i + 1) = tmpHeader.IndexOf(vbCrLf, p1(i) + 3)
                    tmpTemp(i + 1) = tmpHeader.Substring(p1(i) + 2, p1(i + 1) - p1(i)).Trim
                    tmpTemp(i + 1) = tmpTemp(i + 1).Replace(vbTab, "")
                Else
                    Exit For
                End If
            Next

            Return strHeaderFrom.Trim

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reduces an address field to the text between the first "&lt;" and the first "&gt;", then
    ''' removes every double quote: "Name" &lt;x&gt; gives x, and "x" without brackets also gives x.
    ''' The argument is ByRef and is changed too, so the global that setTextStr passes is altered.
    ''' </summary>
    Public Function AddressPickOut(ByRef strTarget As String) As String
        If InStr(strTarget, "<") > 0 Then   '形式が
            strTarget = Mid(strTarget, InStr(strTarget, "<") + 1, InStr(strTarget, ">") - InStr(strTarget, "<") - 1)
        End If
        Dim qPos As Short = 0
        Do While InStr(strTarget, """") > 0
            qPos = CShort(InStr(strTarget, """"))
            If qPos = 1 Then
                strTarget = Mid(strTarget, 2)
            Else
                strTarget = Mid(strTarget, 1, qPos - 1) + Mid(strTarget, qPos + 1)
            End If
        Loop
        AddressPickOut = strTarget
    End Function

    ''' <summary>
    ''' Parses a Date header into a time shifted to UTC+9: the zone divided by 100 is subtracted
    ''' from 9, so +0900 adds nothing, +0000 adds 9 hours and -0500 adds 14. Text without a weekday
    ''' gets a dummy one so that day, month, year, time and zone sit at indexes 1 to 5. Any error
    ''' returns the OLE zero date.
    ''' </summary>
    Public Function ConvertHeaderDate(ByRef strdate As String) As Date
        On Error GoTo ErrProc
        strdate = Replace(Trim(strdate), "  ", " ")
        Dim strD() As String
        Dim strT As String
        Dim Zone As Short
        strT = Left(strdate, 5)
        If InStr(strT, ",") Then
            strD = Split(strdate, " ")
        Else
            strD = Split("AAA, " + strdate, " ")
        End If
        ConvertHeaderDate = VB6.Format(strD(1) + "-" + strD(2) + "-" + strD(3) + " " + strD(4))
        If InStrRev(strD(5), vbLf) Then
            Zone = 9 - CShort(Left(strD(5), InStrRev(strD(5), vbLf))) / 100
        Else
            Zone = 9 - CShort(strD(5)) / 100
        End If
        ConvertHeaderDate = Date.FromOADate(CDate(ConvertHeaderDate).ToOADate + Zone / 24)
        Exit Function
ErrProc:
        ConvertHeaderDate = Date.FromOADate(0)
    End Function

    ' 通貨情報取得
    Public Function getCurrency(ByRef tmpStr As String) As String
        ' Returns the number between the first and last digit of tmpStr, with the leading space
        ' Str gives a positive value: "USD 1,250 total" gives " 1250" when the comma is the
        ' culture's group separator. Text with no digits gives an empty string.
        Dim startNumPos As Short
        Dim endNumPos As Short
        Dim i, sLength As Short

        getCurrency = ""

        sLength = CShort(tmpStr.Length)

        For i = 1 To sLength
            If IsNumeric(Mid(tmpStr, i, 1)) Then
                startNumPos = i
                Exit For
            End If
        Next

        If startNumPos = 0 Then
            Exit Function
        End If

        For i = sLength To 1 Step -1
            If IsNumeric(Mid(tmpStr, i, 1)) Then
                endNumPos = i
                Exit For
            End If
        Next

        If startNumPos = 0 Then
            Exit Function
        End If

        getCurrency = Str(CDec(Mid(tmpStr, startNumPos, (endNumPos - startNumPos) + 1)))

    End Function

    ' テキスト解析用
    ' テキストの行解析処理ルーチン
    Public Function analysisMailStr(ByRef mailStr As String) As Short
        ' Splits mailStr into lines and numbers each line by field for the getMailStr routines. A
        ' CR is appended so the last line ends like the others; because the parameter is ByRef,
        ' the caller's string changes too.
        mailStr = mailStr & vbCr

        Dim tPos As Integer
        Dim tLen As Integer

        tPos = 1

        Dim cPos As Integer

        ' The first pass counts the CRs to size the arrays; index 0 is left unused.
        mailTextNo = 0
        cPos = InStr(tPos, mailStr, vbCr)
        Do While cPos > 0
            mailTextNo = CShort(mailTextNo + 1)
            tPos = cPos + 1
            cPos = InStr(tPos, mailStr, vbCr)
        Loop
        ReDim mailText(mailTextNo)
        ReDim mailNo(mailTextNo)
        tPos = 1
        mailTextNo = 0
        cPos = InStr(tPos, mailStr, vbCr)
        ' In the second pass the first line ends before its CR, while every later line starts
        ' after the CR, loses its leading LF and keeps its own trailing CR: "A" CRLF "B" CRLF "C"
        ' gives "A", "B" CR, "C" CR.
        Do While cPos > 0
            '20211122
            mailTextNo = CShort(mailTextNo + 1)
            tLen = cPos - tPos
            mailText(mailTextNo) = Mid(mailStr, tPos, tLen)
            If Left(mailText(mailTextNo), 1) = vbLf Then
                mailText(mailTextNo) = Mid(mailText(mailTextNo), 2)
            End If
            tPos = cPos + 1
            cPos = InStr(tPos, mailStr, vbCr)
            If cPos > 0 Then
                cPos += 1
            End If
        Loop

        'テキストメール内部番号設定

        Dim s As Integer
        Dim sPos As Short

        'シリアル番号領域の初期化
        sPos = 1

        'Table型データの処理
        For s = 1 To mailTextNo
            ' Modes 1 and 3 give each line the index of the DBField its label matches, or 0 when
            ' none matches.
            If TableMode = 1 Then
                mailNo(s) = CShort(serchFieldName(mailText(s)))
            ElseIf TableMode = 2 Then
                If mailNo(s) > 0 Then
                    sPos = mailNo(s)
                End If
            ElseIf TableMode = 3 Then
                mailNo(s) = CShort(serchFieldName(mailText(s)))
            ElseIf TableMode = 4 Then
                '未使用
            End If
        Next

        'Table外のデータ（改行データ含む）への適合処理
        cPos = mailNo(1)
        ' Lines without a field number take the number of the last numbered line, so a multi-line
        ' value stays with its label: 2, 0, 0, 3, 0 becomes 2, 2, 2, 3, 3. Lines before the first
        ' numbered one stay 0.
        For s = 1 To mailTextNo
            If cPos > 0 And mailNo(s) = 0 Then
                mailNo(s) = CShort(cPos)
            Else
                cPos = mailNo(s)
            End If
        Next
    End Function

    ' 該当フィールドのデータ抽出処理
    Public Function getMailStr(ByRef tmpStr As String,
                                    ByRef tmpType As Integer, ByRef tmpSize As Integer, ByRef tmpOfs As Short, ByRef rtnStr As Object) As Short
        ' Looks up field tmpStr in the lines from analysisMailStr and puts its value in rtnStr
        ' with trailing white space removed, or an empty string when no line matches. A line
        ' matches when its label before the separator equals tmpStr, or when tmpStr equals "_"
        ' plus the label or the label with "-" turned into "_"; the field Return_Path matches a
        ' "Return-Path:" line.
        Dim i As Integer
        Dim j As Short
        Dim k As Integer
        Dim s As String = ""
        Dim trmStr As String
        Dim subStr As String
        Dim colonPos As Short
        Dim no As Integer
        Try
            j = 0
            'テーブルの行毎にループ
            For i = 1 To mailTextNo
                trmStr = mailText(i).TrimStart
                If Separator = 1 Then
                    colonPos = CShort(trmStr.IndexOf(":"))     ':区切りの場合
                ElseIf Separator = 2 Then
                    colonPos = CShort(trmStr.IndexOf(";"))     ';区切りの場合
                ElseIf Separator = 3 Then
                    colonPos = CShort(trmStr.IndexOf("="))     '=区切りの場合
                ElseIf Separator = 4 Then
                    colonPos = CShort(trmStr.IndexOf("-"))     '-区切りの場合
                ElseIf Separator = 5 Then
                    colonPos = CShort(trmStr.IndexOf("]"))     ']区切りの場合
                    j = 1
                ElseIf Separator = 11 Then
                    colonPos = CShort(trmStr.IndexOf("："))    '：区切りの場合
                ElseIf Separator = 12 Then
                    colonPos = CShort(trmStr.IndexOf("；"))    '；区切りの場合
                ElseIf Separator = 13 Then
                    colonPos = CShort(trmStr.IndexOf("＝"))    '＝区切りの場合
                ElseIf Separator = 14 Then
                    colonPos = CShort(trmStr.IndexOf("－"))    '－区切りの場合
                ElseIf Separator = 15 Then
                    colonPos = CShort(trmStr.IndexOf("］"))    '］区切りの場合
                    j = 1
                ElseIf Separator = 21 Then
                    colonPos = CShort(trmStr.IndexOf("】"))    '】区切りの場合
                    j = 1
                Else
                    colonPos = CShort(trmStr.IndexOf(":"))     ':区切りの場合
                End If

                'セパレータフィールドが見つかった場合、メンバーフィールドデータの取得
                If colonPos > 0 Then
                    '指定された区切り位置の行であった場合のチェック部(j<>1)
                    If j = 0 Then
                        ' A separator at index 0 does not count, so a line needs a label in front
                        ' of it.
                        subStr = trmStr.Substring(0, colonPos).TrimEnd
                        If subStr = tmpStr Or "_" & subStr = tmpStr _
                            Or Replace(subStr, "-", "_") = tmpStr Then
                            no = mailNo(i)
                            ' The value starts after the separator and leaves out the CR that
                            ' analysisMailStr leaves on lines after the first.
                            s = trmStr.Substring(colonPos + 1).TrimEnd(CChar(vbCr))
                            Select Case dbFileTypeFlag
                                Case 0, 1, 20, 21, 30, 40
                                    ' Multi-line types gather the following lines that carry the
                                    ' same field number, joined by LF. When another field starts,
                                    ' the inner loop is ended by setting k to its last value, and
                                    ' i moves to the line before.
                                    If tmpType = 201 Or tmpType = 203 Then '' Memo型ならば添付処理を行う
                                        For k = i + 1 To mailTextNo
                                            If mailNo(k) = no Then   '同じシリアル番号ならば
                                                s = s & vbLf & mailText(k)  '内容追加
                                            Else
                                                i = k - 1
                                                k = mailTextNo
                                            End If
                                        Next
                                    ElseIf tmpType = 200 Or tmpType = 202 Then
                                        If tmpSize > 255 Then
                                            For k = i + 1 To mailTextNo
                                                If mailNo(k) = no Then  '同じシリアル番号ならば
                                                    s = s & vbLf & mailText(k)  '内容追加
                                                Else
                                                    i = k - 1
                                                    k = mailTextNo
                                                End If
                                            Next
                                        End If
                                    End If
                                ' For spreadsheet targets the trailing CR is cut from the value
                                ' and from each gathered line.
                                Case 10, 11
                                    If s.IndexOf(CChar(vbCr)) > 0 Then
                                        s = s.Substring(0, s.Length - 1)
                                    End If
                                    For k = i + 1 To mailTextNo
                                        If mailNo(k) = no Then   '同じシリアル番号ならば
                                            If s.IndexOf(CChar(vbCr)) = 0 Then
                                                s = ""
                                            ElseIf s.IndexOf(CChar(vbLf)) = 0 Then
                                                s = s.Substring(0, 2)
                                            End If
                                            If mailText(k).IndexOf(CChar(vbCr)) > 0 Then
                                                If s <> "" Then
                                                    s = s & vbLf & mailText(k).Substring(0, mailText(k).Length - 1)
                                                Else
                                                    s = mailText(k).Substring(0, mailText(k).Length - 1)
                                                End If
                                            End If
                                        Else
                                            i = k - 1
                                            k = mailTextNo
                                        End If
                                    Next
                            End Select
                            Exit For    '取得したデータをリターン値を格納する
                        End If
                    Else
                        If j = 1 Then
                            subStr = trmStr.Substring(1, colonPos - 1).TrimEnd
                            If subStr = tmpStr Then
                                no = mailNo(i)
                                s = trmStr.Substring(colonPos + 1).TrimEnd(CChar(vbCr))
                                Select Case dbFileTypeFlag
                                    Case 0, 1, 20, 21, 30, 40
                                        If tmpType = 201 Or tmpType = 203 Then '' Memo型ならば添付処理を行う
                                            For k = i + 1 To mailTextNo
                                                If mailNo(k) = no Then   '同じシリアル番号ならば
                                                    s = s & vbLf & mailText(k)  '内容追加
                                                Else
                                                    i = k - 1
                                                    k = mailTextNo
                                                End If
                                            Next
                                        ElseIf tmpType = 200 Or tmpType = 202 Then
                                            If tmpSize > 255 Then
                                                For k = i + 1 To mailTextNo
                                                    If mailNo(k) = no Then  '同じシリアル番号ならば
                                                        s = s & vbLf & mailText(k)  '内容追加
                                                    Else
                                                        i = k - 1
                                                        k = mailTextNo
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Case 10, 11
                                        If s.IndexOf(CChar(vbCr)) > 0 Then
                                            s = s.Substring(0, s.Length - 1)
                                        End If
                                        For k = i + 1 To mailTextNo
                                            If mailNo(k) = no Then   '同じシリアル番号ならば
                                                If s.IndexOf(CChar(vbCr)) = 0 Then
                                                    s = ""
                                                ElseIf s.IndexOf(CChar(vbLf)) = 0 Then
                                                    s = s.Substring(0, 2)
                                                End If
                                                If mailText(k).IndexOf(CChar(vbCr)) > 0 Then
                                                    If s <> "" Then
                                                        s = s & vbLf & mailText(k).Substring(0, mailText(k).Length - 1)
                                                    Else
                                                        s = mailText(k).Substring(0, mailText(k).Length - 1)
                                                    End If
                                                End If
                                            Else
                                                i = k - 1
                                                k = mailTextNo
                                            End If
                                        Next
                                End Select
                                Exit For    '取得したデータをリターン値を格納する
                            End If
                        End If
                    End If
                End If
            Next
            rtnStr = s.TrimEnd ' *格納時にTrimEndをかけること

            Return 0
        Catch ex As Exception
            MessageBox.Show("getMailStrの処理でエラーが発生しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


    ''' <summary>
    ''' Finds, from line startNo on, the first line that begins with tmpStr and returns the rest of
    ''' that line, together with the following same-field lines for multi-line types. startNo is
    ''' moved forward (ByRef) so the next call continues after the lines used. When tmpStr has
    ''' leading or trailing spaces, lines are compared untrimmed; otherwise they are trimmed.
    ''' </summary>
    Public Function getMailStrE(ByRef startNo As Integer, ByRef tmpStr As String,
                                        ByRef tmpType As Integer, ByRef tmpSize As Integer, ByRef rtnStr As Object) As Short

        Dim i As Integer
        Dim k As Integer
        Dim s As String = ""
        Dim trmStr As String

        Dim serchStr As String
        Dim no As Integer

        Try
            For i = startNo To mailTextNo
                If tmpStr.Length - Trim(tmpStr).Length > 0 Then
                    trmStr = mailText(i)
                Else
                    trmStr = mailText(i).Trim
                End If

                If trmStr.Length < tmpStr.Length Then
                    serchStr = ""
                Else
                    Try
                        serchStr = trmStr.Substring(0, tmpStr.Length)
                    Catch ex As Exception
                        serchStr = ""
                    End Try
                End If

                If serchStr = tmpStr Then

                    no = mailNo(i)
                    ' The value keeps everything after the prefix, including a leading space, so
                    ' prefix "Name:" on the line "Name: Taro" gives " Taro".
                    s = trmStr.Substring(tmpStr.Length, trmStr.Length - tmpStr.Length)
                    '最初の行の文字列を切り出す

                    'タイプ毎の処理
                    Select Case dbFileTypeFlag
                        Case 0, 1, 20, 21, 30, 40 'Access、SQL処理
                            '増分分の追加処理
                            '条件分岐[200 = Text   201 = Memo   202 = OLE様の処理]
                            If tmpType = 201 Or tmpType = 203 Then 'Memoは次行を追加する
                                For k = i + 1 To mailTextNo
                                    If mailNo(k) = no Then   '同じシリアル番号ならば
                                        s = s & vbLf & mailText(k)  '内容追加
                                    Else
                                        i = k - 1
                                        k = mailTextNo
                                    End If
                                Next
                                startNo = i
                            ElseIf tmpType = 200 Or tmpType = 202 Then
                                If tmpSize > 255 Then
                                    For k = i + 1 To mailTextNo
                                        If mailNo(k) = no Then  '同じシリアル番号ならば
                                            s = s & vbLf & mailText(k)  '内容追加
                                        Else
                                            i = k - 1
                                            k = mailTextNo
                                        End If
                                    Next
                                    startNo = i
                                End If
                            Else
                                ' Single-line types resume at the next line.
                                startNo = i + 1
                            End If
                            GoTo SkipOut
                        Case 10, 11 'Excel
                            If s.IndexOf(CChar(vbCr)) > 0 Then
                                s = s.Substring(0, s.Length - 1)
                            End If
                            For k = i + 1 To mailTextNo
                                If mailNo(k) = no Then   '同じシリアル番号ならば
                                    If mailText(k).IndexOf(CChar(vbCr)) > 0 Then
                                        s = s & vbLf & mailText(k).Substring(0, mailText(k).Length - 1)
                                    End If
                                Else
                                    i = k - 1
                                    k = mailTextNo
                                End If
                            Next
                            startNo = i
                            GoTo SkipOut
                    End Select

                End If

            Next

SkipOut:
            rtnStr = s.TrimEnd
            Return 0
        Catch ex As Exception
            MessageBox.Show("getMailStrEの処理でエラーが発生しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Header-style lookup: the label before the first ":" is compared with tmpStr without regard
    ''' to case, and the value starts right after the colon. A trailing CR is dropped from the
    ''' result, and no match gives an empty string. The function always returns 0.
    ''' </summary>
    Public Function getMailStrH(ByRef tmpStr As String, ByRef tmpType As Integer, ByRef tmpSize As Integer, ByRef tmpOfs As Short, ByRef rtnStr As Object) As Short
        Dim i As Integer
        Dim cPos As Short
        Dim s As String = ""
        Dim no As Integer
        Dim k As Integer

        Dim itemText As String

        itemText = LCase(tmpStr)
        For i = 1 To mailTextNo
            cPos = CShort(mailText(i).TrimStart.IndexOf(":"))
            If cPos > 0 Then
                If LCase(RTrim(Left(LTrim(mailText(i)), cPos))) = itemText Then
                    no = mailNo(i)
                    ' cPos is the 0-based index of the colon, so Mid's 1-based start cPos + 2 is
                    ' the first character after it: "Subject: hi" gives " hi".
                    s = Mid(LTrim(mailText(i)), cPos + 2, mailText(i).Length)
                    '最初の行の文字列を切り出す
                    If tmpType = 203 Or tmpType = 201 Then  'Memoは次行を追加する
                        For k = i + 1 To mailTextNo
                            If mailNo(k) = no Then  '同じシリアル番号ならば
                                s = s & vbLf & mailText(k)  '内容追加
                            Else
                                i = k - 1
                                k = mailTextNo
                            End If
                        Next
                    Else
                        If dbFileTypeFlag = 10 Or dbFileTypeFlag = 11 Then
                            If InStr(s, vbCr) > 1 Then
                                s = Left(s, s.Length - 1)
                            End If
                            For k = i + 1 To mailTextNo 'Excelならば次行を追加する
                                If mailNo(k) = no Then  '同じシリアル番号ならば
                                    If InStr(mailText(k), vbCr) > 1 Then
                                        If s <> "" Then
                                            s = s & vbLf & Left(mailText(k), mailText(k).Length - 1)    '内容追加
                                        Else
                                            s = Left(mailText(k), mailText(k).Length - 1)
                                        End If
                                    End If
                                Else
                                    i = k - 1
                                    k = mailTextNo
                                End If
                            Next
                        Else
                            If tmpType = 202 Then
                                If tmpSize > 255 Then
                                    For k = i + 1 To mailTextNo
                                        If mailNo(k) = no Then  '同じシリアル番号ならば
                                            s = s & vbLf & mailText(k)  '内容追加
                                        Else
                                            i = k - 1
                                            k = mailTextNo
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                    Exit For
                End If
            End If
        Next

        If Right(RTrim(s), 1) = vbCr Then
            rtnStr = Left(RTrim(s), RTrim(s).Length - 1)
        Else
            rtnStr = RTrim(s)
        End If

        getMailStrH = 0
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the DBField whose trimmed name matches the label of line
    ''' tmpStr, accepting the same "_" and "-" to "_" forms as getMailStr, or 0 when nothing matches
    ''' or an error occurs. A "Return-Path:" line matches a field named Return_Path.
    ''' </summary>
    Public Function serchFieldName(ByRef tmpStr As String) As Short
        Dim i, k As Short
        Dim tmpPos As Short
        Dim tmpS As String
        Dim tmpS2 As String
        Dim fieldValue As Short

        fieldValue = 0

        k = 0
        Try
            For i = 1 To fieldNum
                'Tableデータの区切り文字による切り分け
                If Separator = 1 Then    ':区切り
                    tmpPos = CShort(tmpStr.IndexOf(":"))
                ElseIf Separator = 2 Then    ';区切り
                    tmpPos = CShort(tmpStr.IndexOf(";"))
                ElseIf Separator = 3 Then    '=区切り
                    tmpPos = CShort(tmpStr.IndexOf("="))
                ElseIf Separator = 4 Then    '-区切り
                    tmpPos = CShort(tmpStr.IndexOf("-"))
                ElseIf Separator = 5 Then    ']区切り
                    tmpPos = CShort(tmpStr.IndexOf("]"))
                    k = 1
                ElseIf Separator = 11 Then    '：区切り
                    tmpPos = CShort(tmpStr.IndexOf("："))
                ElseIf Separator = 12 Then    '；区切り
                    tmpPos = CShort(tmpStr.IndexOf("；"))
                ElseIf Separator = 13 Then    '＝区切り
                    tmpPos = CShort(tmpStr.IndexOf("＝"))
                ElseIf Separator = 14 Then    '－区切り
                    tmpPos = CShort(tmpStr.IndexOf("－"))
                ElseIf Separator = 15 Then    '］区切り
                    tmpPos = CShort(tmpStr.IndexOf("］"))
                    k = 1
                ElseIf Separator = 21 Then    '】区切り
                    tmpPos = CShort(tmpStr.IndexOf("】"))
                    k = 1
                Else
                    tmpPos = CShort(tmpStr.IndexOf(":"))
                End If
                'セパレータフィールドが見つかった場合
                If tmpPos > 0 Then
                    '指定された区切り位置の行であった場合のチェック部(j<>1)
                    If k = 0 Then
                        tmpS = DBField(i).name.Trim
                        tmpS2 = tmpStr.Substring(0, tmpPos).TrimEnd
                        If tmpS = tmpS2 _
                            Or tmpS = "_" & tmpS2 _
                            Or tmpS = Replace(tmpS2, "-", "_") Then
                            fieldValue = i
                            Exit For
                        End If
                    Else
                        If k = 1 Then
                            tmpS = DBField(i).name.Trim
                            tmpS2 = tmpStr.Substring(1, tmpPos - 1).TrimEnd
                            If tmpS = tmpS2 _
                                Or tmpS = "_" & tmpS2 _
                                Or tmpS = Replace(tmpS2, "-", "_") Then
                                fieldValue = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        serchFieldName = fieldValue
    End Function

    ''' <summary>
    ''' For one text line, finds the first DBField whose name matches the line's label, fills
    ''' fieldData at that index and returns 0; returns -1 when no field matches. The search stops at
    ''' the first field without a name.
    ''' </summary>
    Public Function setTextStr(ByRef tmpStr As String, ByRef tmpStr2 As String) As Short
        Dim retStr As String
        Dim i As Integer
        Dim tmpPos As Integer
        Dim tmpS As String
        Dim tmpS2 As String
        Dim k As Short

        Try
            setTextStr = 0
            retStr = New String(" "c, tmpStr2.Length)
            k = 0

            For i = 1 To fieldNum
                If String.IsNullOrEmpty(DBField(i).name) Then
                    Exit For
                End If

                tmpStr = tmpStr.TrimStart

                'Tableデータの区切り文字による切り分け
                If Separator = 1 Then    ':区切り
                    tmpPos = tmpStr.IndexOf(":")
                ElseIf Separator = 2 Then    ';区切り
                    tmpPos = tmpStr.IndexOf(";")
                ElseIf Separator = 3 Then    '=区切り
                    tmpPos = tmpStr.IndexOf("=")
                ElseIf Separator = 4 Then    '-区切り
                    tmpPos = tmpStr.IndexOf("-")
                ElseIf Separator = 5 Then    ']区切り
                    tmpPos = tmpStr.IndexOf("]")
                    k = 1
                ElseIf Separator = 11 Then    '：区切り
                    tmpPos = tmpStr.IndexOf("：")
                ElseIf Separator = 12 Then    '；区切り
                    tmpPos = tmpStr.IndexOf("；")
                ElseIf Separator = 13 Then    '＝区切り
                    tmpPos = tmpStr.IndexOf("＝")
                ElseIf Separator = 14 Then    '－区切り
                    tmpPos = tmpStr.IndexOf("－")
                ElseIf Separator = 15 Then    '］区切り
                    tmpPos = tmpStr.IndexOf("］")
                    k = 1
                ElseIf Separator = 21 Then    '】区切り
                    tmpPos = tmpStr.IndexOf("】")
                    k = 1
                Else
                    tmpPos = tmpStr.IndexOf(":")
                End If

                'セパレータフィールドが見つかった場合
                If tmpPos > 0 Then
                    '指定された区切り位置の行であった場合のチェック部(j<>1)
                    If k = 0 Then
                        tmpS = DBField(i).name.Trim
                        tmpS2 = tmpStr.Substring(0, tmpPos).TrimEnd
                        If tmpS = tmpS2 _
                            Or tmpS = "_" & tmpS2 _
                            Or tmpS = Replace(tmpS2, "-", "_") Then
                            If PickOutFlag = 0 Then

                                ' Subject, From, To and Date, in exactly these spellings, take the
                                ' decoded header values. Every other name is looked up with
                                ' getMailStr over all lines, so the value comes from the first
                                ' line carrying that label.
                                Select Case DBField(i).name
                                    Case "Subject", "subject", _
                                         "_subject"
                                        fieldData(i) = strHeaderSubject
                                    Case "From", "from", _
                                         "_from"    ' From
                                        fieldData(i) = strHeaderFrom
                                    Case "To", "to", _
                                         "_to"    ' To
                                        fieldData(i) = strHeaderTo
                                    Case "Date", "date", _
                                         "_date"    '20150203 正確な日付に修正
                                        fieldData(i) = strHeaderDate
                                    Case Else
                                        If getMailStr(DBField(i).name, DBField(i).Type, _
                                                      DBField(i).Size, 2, retStr) = 0 Then
                                            ' Both ASCII spaces and full-width spaces are trimmed.
                                            fieldData(i) = retStr.Trim(" "c, "　"c)
                                        End If
                                End Select
                            Else
                                Select Case DBField(i).name
                                    Case "Subject", "subject", "_subject"
                                        fieldData(i) = strHeaderSubject
                                    Case "From", "from", "_from"    ' From
                                        ' AddressPickOut takes its argument ByRef, so
                                        ' strHeaderFrom and strHeaderTo are themselves reduced to
                                        ' the bare address.
                                        fieldData(i) = AddressPickOut(strHeaderFrom)
                                    Case "To", "to", "_to"    ' To
                                        fieldData(i) = AddressPickOut(strHeaderTo)
                                    Case "Return-Path", "Return-path", "return-path", "Return_Path", "Return_path", "return_path"    'Return_path
                                        If getMailStr(DBField(i).name, DBField(i).Type, _
                                                      DBField(i).Size, 2, retStr) = 0 Then
                                            fieldData(i) = AddressPickOut(retStr)
                                        End If
                                    Case "Date", "date", "_date"    '20150203 正確な日付に修正
                                        If getMailStr(DBField(i).name, DBField(i).Type, _
                                                      DBField(i).Size, 2, retStr) = 0 Then
                                            ' Date is read from the text line and converted with
                                            ' ConvertHeaderDate, rather than taken from
                                            ' strHeaderDate.
                                            fieldData(i) = ConvertHeaderDate(retStr).ToString
                                        End If
                                    Case Else
                                        If getMailStr(DBField(i).name, DBField(i).Type, _
                                                      DBField(i).Size, 2, retStr) = 0 Then
                                            fieldData(i) = retStr.Trim(" "c, "　"c)
                                        End If
                                End Select
                            End If

                            Exit Function
                        End If
                    Else
                        ' Bracket separators always use getMailStr, whatever the value of
                        ' PickOutFlag.
                        If k = 1 Then
                            tmpS = DBField(i).name.Trim
                            tmpS2 = RTrim(Mid(LTrim(tmpStr), 2, tmpPos - 1))
                            If tmpS = tmpS2 _
                                Or tmpS = "_" & tmpS2 _
                                Or tmpS = Replace(tmpS2, "-", "_") Then
                                If getMailStr(DBField(i).name, DBField(i).Type, _
                                                DBField(i).Size, 2, retStr) = 0 Then

                                    fieldData(i) = retStr.Trim(" "c, "　"c)
                                End If
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next
            setTextStr = -1
        Catch ex As Exception
            MessageBox.Show("setTextStrの処理でエラーが発生しました。", _AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    '*********************************************************
    '     ファイルの存在確認
    '*********************************************************
    Public Function FileExists(ByVal path As String) As Boolean
        ' Also returns False for a directory, an empty or invalid path, or a path the caller is
        ' not allowed to read.
        Return System.IO.File.Exists(path)
    End Function

    '*********************************************************
    '     件名（Subject）の取得
    '*********************************************************
    Public Function getHeaderSubject() As String
        ' Decodes the Subject header of the global tmpHeader like getFromAddress decodes From:
        ' folded continuation lines are joined, =?charset?B/Q?...?= words are decoded in their
        ' charset (white space between two words dropped), and raw ISO-2022-JP is converted.
        ' Returns "" when no Subject line follows a CRLF.
        Try
            Dim StartPos As Integer = tmpHeader.ToLower.IndexOf(vbCrLf & "subject:")
            If StartPos = -1 Then
                Return ""
            End If
            ' 10 skips the CRLF and "subject:", so the value starts right after the colon.
            StartPos = StartPos + 10
            Dim EndPos As Integer = tmpHeader.IndexOf(vbCrLf, StartPos)
            ' A CRLF followed by a space or tab continues the Subject, so EndPos moves on to the
            ' next CRLF. The CRLFs are removed below, and the leading white space of each
            ' continuation line is kept.
            Do While EndPos >= 0 AndAlso EndPos + 2 < tmpHeader.Length AndAlso (tmpHeader(EndPos + 2) = " "c Or tmpHeader(EndPos + 2) = vbTab)
                EndPos = tmpHeader.IndexOf(vbCrLf, EndPos + 2)
            Loop
            If EndPos = -1 Then
                EndPos = tmpHeader.Length
            End If

            Dim strSubject As String = tmpHeader.Substring(StartPos, EndPos - StartPos).Replace(vbCrLf, "")
            strSubject = System.Text.RegularExpressions.Regex.Replace(strSubject, "\?=\s+=\?", "?==?")
            ' Each encoded word is decoded with its own charset: B words from Base64, Q words with
            ' underscores read as spaces, so "=?UTF-8?Q?a_b?=" gives "a b".
            strSubject = System.Text.RegularExpressions.Regex.Replace(strSubject, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=",
                Function(m As System.Text.RegularExpressions.Match)
                    If m.Groups(2).Value.ToUpper = "B" Then
                        Return ToSjis_ConvB(Base64Decode(m.Groups(3).Value), m.Groups(1).Value)
                    End If
                    Return DecodeQPCharset(m.Groups(3).Value.Replace("_", " "), m.Groups(1).Value)
                End Function)
            ' ESC $ B marks raw ISO-2022-JP text, which is converted as a whole.
            If strSubject.IndexOf(Chr(27) & Chr(36) & Chr(66)) >= 0 Then
                strSubject = ToSjis_Conv(strSubject, "iso-2022-jp")
            End If
            Return strSubject.Trim
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '*********************************************************
    '     デコード処理
    '*********************************************************
    Public Function Base64Decode(ByVal text As String) As Byte()
        ' Throws FormatException when the trimmed text is not valid Base64.
        Return Convert.FromBase64String(text.Trim)
    End Function

    ''' <summary>
    ''' Code page of a charset name in any case; UTF-8's for an unknown or empty name. Example:
    ''' iso-2022-jp gives 50220 and shift_jis 932.
    ''' </summary>
    Public Function getCodePage(ByVal charset As String) As Integer
        Try
            Return System.Text.Encoding.GetEncoding(charset.Trim.ToLower).CodePage
        Catch ex As Exception
            Return System.Text.Encoding.UTF8.CodePage
        End Try
    End Function

    Public Function ToSjis_ConvB(ByVal bytes As Byte(), ByVal charset As String) As String
        ' Decodes the bytes in the charset's code page, or in UTF-8 when the charset name is
        ' unknown.
        Return System.Text.Encoding.GetEncoding(getCodePage(charset)).GetString(bytes)
    End Function

    ''' <summary>
    ''' Takes each character of text as one received octet and decodes the octets in charset; this
    ''' is how 7bit ISO-2022-JP text becomes Japanese. Text holding a character above 255 has been
    ''' decoded already and comes back as it is.
    ''' </summary>
    Public Function ToSjis_Conv(ByVal text As String, ByVal charset As String) As String
        Dim bytes(text.Length - 1) As Byte
        For i As Integer = 0 To text.Length - 1
            If AscW(text(i)) > 255 Then
                Return text
            End If
            ' Each character below 256 becomes one octet, so ESC (27) stays byte 27 and
            ' ISO-2022-JP escape sequences reach the decoder intact.
            bytes(i) = CByte(AscW(text(i)))
        Next
        Return ToSjis_ConvB(bytes, charset)
    End Function

    ''' <summary>
    ''' Quoted-printable: =XX becomes that octet, "=" before a line break joins the two lines, and
    ''' the octets are decoded in charset. Any other "=" stays as it is.
    ''' </summary>
    Public Function DecodeQPCharset(ByVal text As String, ByVal charset As String) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(getCodePage(charset))
        Dim bytes As New List(Of Byte)
        Dim i As Integer = 0
        Do While i < text.Length
            ' A soft line break, "=" followed by CRLF, is dropped together with its three
            ' characters.
            If text(i) = "="c AndAlso text.Substring(i + 1).StartsWith(vbCrLf) Then
                i = i + 3
            ElseIf text(i) = "="c AndAlso i + 2 < text.Length AndAlso Uri.IsHexDigit(text(i + 1)) AndAlso Uri.IsHexDigit(text(i + 2)) Then
                bytes.Add(Convert.ToByte(text.Substring(i + 1, 2), 16))
                i = i + 3
            Else
                ' A character above 255 has already been decoded, so it is encoded again in the
                ' charset to keep it.
                bytes.AddRange(If(AscW(text(i)) > 255, enc.GetBytes(text(i)), New Byte() {CByte(AscW(text(i)))}))
                i = i + 1
            End If
        Loop
        Return enc.GetString(bytes.ToArray)
    End Function

    Public Function DecodeQP(ByVal text As String) As String
        ' Decodes quoted-printable as UTF-8, whatever charset the part declares.
        Return DecodeQPCharset(text, "utf-8")
    End Function

    ''' <summary>
    ''' HTML to plain text: tags removed, entities decoded.
    ''' </summary>
    Public Function UntaggedText(ByVal html As String) As String
        ' "<p>a &amp; b</p>" becomes "a & b"; everything between a tag's angle brackets is removed
        ' along with the tag.
        Return System.Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(html, "<[^>]*>", ""))
    End Function

    ''' <summary>
    ''' The MIME part after the first delimiter found at or after start: from the line after that
    ''' delimiter to just before the next one. Returns "" when there is no delimiter.
    ''' </summary>
    Public Function PartExtract(ByVal text As String, ByVal boundary As String, ByVal start As Integer) As String
        ' Example: "--b" CRLF "X" CRLF "--b--" with boundary "--b" and start 0 gives "X" CRLF.
        Dim Pos As Integer = text.IndexOf(boundary, start)
        If Pos = -1 Then
            Return ""
        End If
        Pos = text.IndexOf(vbCrLf, Pos)
        If Pos = -1 Then
            Return ""
        End If
        Pos = Pos + 2
        Dim ePos As Integer = text.IndexOf(boundary, Pos)
        If ePos = -1 Then
            ePos = text.Length
        End If
        Return text.Substring(Pos, ePos - Pos)
    End Function

    '*********************************************************
    '     CSV出力
    '*********************************************************
    Public Sub ExportCSV(ByVal ds As DataSet, ByVal tableName As String, ByVal fileName As String)
        ' One line for the column names, then one a row; every field double-quoted.
        Dim table As DataTable = ds.Tables(tableName)
        ' Quotes inside a value are doubled and DBNull becomes an empty field, so He said "hi" is
        ' written as "He said ""hi""". The file is overwritten and written as UTF-8 with a
        ' byte-order mark.
        Dim quote As Func(Of Object, String) = Function(v) """" & CStr(If(IsDBNull(v), "", v)).Replace("""", """""") & """"
        Using writer As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.UTF8)
            writer.WriteLine(String.Join(",", table.Columns.Cast(Of DataColumn).Select(Function(col) quote(col.ColumnName))))
            For Each row As DataRow In table.Rows
                writer.WriteLine(String.Join(",", row.ItemArray.Select(quote)))
            Next
        End Using
    End Sub

End Module
