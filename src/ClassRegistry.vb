''' <summary>
''' Settings and licence state kept in the registry under
''' HKEY_CURRENT_USER\Software\Pelvolor\BitDelete4, the same two folder names as strAppDataPath.
''' The 30 rule slots are the subkeys Rule\0 to Rule\29. Values that are missing read as "" or 0.
''' </summary>
Module ClassRegistry

    ''' <summary>
    ''' Every value except the rule slots sits directly under this key, and getNumber reads only
    ''' from here.
    ''' </summary>
    Private Const REG_KEY As String = "Software\Pelvolor\BitDelete4"
    ''' <summary>
    ''' The trailing backslash lets a slot number be appended directly, so slot 7 is the subkey
    ''' Rule\7 under REG_KEY.
    ''' </summary>
    Private Const RULE_KEY As String = REG_KEY & "\Rule\"
    ''' <summary>
    ''' The same pattern and the invariant culture are used both to write and to read TrialLimit, so
    ''' the text round-trips whatever the regional settings are.
    ''' </summary>
    Private Const DATE_FORMAT As String = "yyyy/MM/dd HH:mm:ss"

    '*********************************************************
    '     値の読み書き
    '*********************************************************
    Private Function getValue(ByVal keyName As String, ByVal valueName As String) As String
        ' OpenSubKey opens the key read-only and gives Nothing when it does not exist, and Using
        ' releases the handle even on the early return.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName)
            If key Is Nothing Then Return ""
            ' The "" default covers a missing value, and CStr turns anything stored as a number
            ' into its decimal text.
            Return CStr(key.GetValue(valueName, ""))
        End Using
    End Function

    Private Sub setValue(ByVal keyName As String, ByVal valueName As String, ByVal value As Object)
        ' CreateSubKey opens the key for writing and creates it and any missing parents, so the
        ' first save on a fresh profile succeeds.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)
            ' Every value is stored as text, so numbers and check states come back as strings that
            ' getNumber or Val must parse.
            key.SetValue(valueName, CStr(value))
        End Using
    End Sub

    Private Function getNumber(ByVal valueName As String) As Integer
        Dim value As Integer
        ' The result of TryParse is not checked, because a failed parse leaves value at 0: "12"
        ' gives 12, while "" or "abc" gives 0.
        Integer.TryParse(getValue(REG_KEY, valueName), value)
        Return value
    End Function

    '*********************************************************
    '     ライセンス・バージョン情報
    '*********************************************************
    Public Function getLicensingValue() As Short
        ' A licence key is registered once RegLicense has stored its first part.
        If getValue(REG_KEY, "SerialKey1") = "" Then Return 0
        ' Only the presence of text is checked here, not whether it is a valid key.
        Return 1
    End Function

    Public Sub setFilePathValue()
        setValue(REG_KEY, "FilePath", prgDirName)
    End Sub

    Public Function getVersionValue() As String
        Return getValue(REG_KEY, "Version")
    End Function

    Public Sub setVersionValue()
        With My.Application.Info.Version
            setValue(REG_KEY, "Version", .Major & "." & .Minor & "." & .Revision)
        End With
    End Sub

    Public Function get4254Value() As Short
        ' CShort throws OverflowException if the stored number lies outside the Short range.
        Return CShort(getNumber("4254"))
    End Function

    Public Sub setPrimaryStateValue()
        setStateValue(0)
    End Sub

    Public Function getStateValue() As Short
        Return CShort(getNumber("State"))
    End Function

    Public Sub setStateValue(ByVal state As Short)
        setValue(REG_KEY, "State", state)
    End Sub

    Public Function getConnectValue() As Short
        ' This also sets the shared connectInfo, so calling it refreshes that global as well as
        ' returning the value.
        connectInfo = CShort(getNumber("Connect"))
        Return connectInfo
    End Function

    '*********************************************************
    '     試用期限
    '*********************************************************
    Public Function getTrialLimitValue() As Date
        Dim limit As Date
        ' With DateTimeStyles.None the text must match DATE_FORMAT exactly, so any other shape
        ' falls through to the fallback.
        If Date.TryParseExact(getValue(REG_KEY, "TrialLimit"), DATE_FORMAT, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, limit) Then
            Return limit
        End If
        ' A missing or unparseable limit gives a date far earlier than Now.
        Return CDate("1900/01/01")
    End Function

    ''' <summary>
    ''' Starts the trial at the first header fetch: with no limit stored, the limit becomes now +
    ''' 30 days, 4254 is set so that a new version cannot start it again, and 0 is returned so
    ''' that the caller writes the LicenseNote row. A stored limit is left as it is (1).
    ''' </summary>
    Public Function setTrialLimitValue() As Short
        ' Any non-empty text counts as a stored limit, even one that getTrialLimitValue cannot
        ' parse.
        If getValue(REG_KEY, "TrialLimit") <> "" Then Return 1
        ' The limit keeps the time of day, so it falls exactly 30 × 24 hours after this call.
        setValue(REG_KEY, "TrialLimit", Now.AddDays(30).ToString(DATE_FORMAT, Globalization.CultureInfo.InvariantCulture))
        setValue(REG_KEY, "4254", 1)
        Return 0
    End Function

    Public Sub setTrialLimitYesterday()
        ' This moves the limit one day before now, so getTrialLimitValue returns a date that has
        ' already passed.
        setValue(REG_KEY, "TrialLimit", Now.AddDays(-1).ToString(DATE_FORMAT, Globalization.CultureInfo.InvariantCulture))
    End Sub

    '*********************************************************
    '     登録者情報・シリアルキー
    '*********************************************************
    Public Sub getMasterValue()
        ' Missing values set the globals to "", which RegUser then shows as empty fields.
        RegUserName = getValue(REG_KEY, "UserName")
        RegGroupName = getValue(REG_KEY, "GroupName")
        RegCodeNumber = getValue(REG_KEY, "CodeNumber")
    End Sub

    Public Sub setMasterValue()
        setValue(REG_KEY, "UserName", RegUserName)
        setValue(REG_KEY, "GroupName", RegGroupName)
        setValue(REG_KEY, "CodeNumber", RegCodeNumber)
    End Sub

    ''' <summary>
    ''' Kind 1 is the normal read; kind 3 comes only on a Windows Server and reads the same.
    ''' </summary>
    Public Sub getSerialValue(ByVal kind As Short)
        ' kind is not read, so kind 1 and kind 3 load the same three values.
        RegSerialKey1 = getValue(REG_KEY, "SerialKey1")
        RegSerialKey2 = getValue(REG_KEY, "SerialKey2")
        RegSerialKey3 = getValue(REG_KEY, "SerialKey3")
    End Sub

    Public Sub setSerialValue()
        setValue(REG_KEY, "SerialKey1", RegSerialKey1)
        setValue(REG_KEY, "SerialKey2", RegSerialKey2)
        setValue(REG_KEY, "SerialKey3", RegSerialKey3)
    End Sub

    Public Sub delMasterValue()
        ' CreateSubKey gives a writable key even if it was missing, and DeleteValue with False
        ' ignores names that are absent, so clearing twice does not throw; the trial values and
        ' the rule slots stay.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_KEY)
            For Each valueName As String In New String() {"UserName", "GroupName", "CodeNumber", "SerialKey1", "SerialKey2", "SerialKey3"}
                key.DeleteValue(valueName, False)
            Next
        End Using
    End Sub

    '*********************************************************
    '     ウィンドウ位置
    '*********************************************************
    Public Function getWindowPos() As String
        ' The position text is stored as given; its format is up to the caller.
        Return getValue(REG_KEY, "WindowPos")
    End Function

    Public Sub setWindowPos(ByVal position As String)
        setValue(REG_KEY, "WindowPos", position)
    End Sub

    '*********************************************************
    '     接続先設定（ルール）
    '*********************************************************
    Public Function getRidCount() As Integer
        Return getNumber("RidCount")
    End Function

    Public Sub setRidCount(ByVal id As String)
        setValue(REG_KEY, "RidCount", id)
    End Sub

    ''' <summary>
    ''' Gives every one of the 30 slots a value: "" for texts and "0" for the check-box values,
    ''' which are stored as CheckState numbers.
    ''' </summary>
    Public Sub getRegistryValue()
        Dim n As Short
        Dim key As String
        ' The loop bounds are inclusive, so slot ARRANGE_MAX is read as well.
        For n = 0 To ARRANGE_MAX
            key = RULE_KEY & n
            ' Val reads the leading number and gives 0 for "", so "3x" becomes 3 and a missing
            ' RuleID becomes 0.
            RuleID(n) = CShort(Val(getValue(key, "RuleID")))
            ' CStr(Val(...)) normalises the text, so "" becomes "0" and "01" becomes "1".
            Validity(n) = CStr(Val(getValue(key, "Validity")))
            SettingName(n) = getValue(key, "SettingName")
            Server(n) = getValue(key, "Server")
            Account(n) = getValue(key, "Account")
            Passwd(n) = getValue(key, "Passwd")
            Port(n) = getValue(key, "Port")
            SslCon(n) = CStr(Val(getValue(key, "SslCon")))
            ApopCon(n) = CStr(Val(getValue(key, "ApopCon")))
            MailDelete(n) = CStr(Val(getValue(key, "MailDelete")))
            NewMsgOnly(n) = CStr(Val(getValue(key, "NewMsgOnly")))
            SoundFile(n) = getValue(key, "SoundFile")
            SpamWord(n) = getValue(key, "SpamWord")
            BlackList(n) = getValue(key, "BlackList")
            WhiteList(n) = getValue(key, "WhiteList")
        Next
    End Sub

    ''' <summary>
    ''' Writes every slot up to the first empty SettingName.
    ''' </summary>
    Public Sub setRegistryValue()
        Dim n As Short
        Dim key As String
        For n = 0 To ARRANGE_MAX
            ' Writing stops at the first gap, so slots after it are not written and keep whatever
            ' the registry already holds for them.
            If String.IsNullOrEmpty(SettingName(n)) Then Exit For
            key = RULE_KEY & n
            ' RuleID is a Short and setValue stores it as decimal text, which getRegistryValue
            ' turns back with Val.
            setValue(key, "RuleID", RuleID(n))
            setValue(key, "Validity", Validity(n))
            setValue(key, "SettingName", SettingName(n))
            setValue(key, "Server", Server(n))
            setValue(key, "Account", Account(n))
            setValue(key, "Passwd", Passwd(n))
            setValue(key, "Port", Port(n))
            setValue(key, "SslCon", SslCon(n))
            setValue(key, "ApopCon", ApopCon(n))
            setValue(key, "MailDelete", MailDelete(n))
            setValue(key, "NewMsgOnly", NewMsgOnly(n))
            setValue(key, "SoundFile", SoundFile(n))
            ' The three list values go through their own setters, which can also save one list of
            ' a slot on its own.
            setRegistrySpamWord(n)
            setRegistryBlackList(n)
            setRegistryWhiteList(n)
        Next
    End Sub

    Public Sub delRegistryRule(ByVal n As Short)
        ' With False a missing slot raises no error, and only this slot's subtree is removed; the
        ' other slots keep their numbers.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(RULE_KEY & n, False)
    End Sub

    Public Sub setRegistryBlackList(ByVal n As Short)
        setValue(RULE_KEY & n, "BlackList", BlackList(n))
    End Sub

    Public Sub setRegistryWhiteList(ByVal n As Short)
        setValue(RULE_KEY & n, "WhiteList", WhiteList(n))
    End Sub

    Public Sub setRegistrySpamWord(ByVal n As Short)
        setValue(RULE_KEY & n, "SpamWord", SpamWord(n))
    End Sub

End Module
