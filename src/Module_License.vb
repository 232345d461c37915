''' <summary>
''' Computes the 18-character serial key from the registration text, writes and counts trial rows in
''' the LicenseNote table, rejects two listed keys, and empties the ConnectRule table.
''' Serial_Formation builds a digit string, pads it to 18 characters, turns the digits at fixed
''' positions into characters, hashes the result with MD5 and keeps three slices of the hex text.
''' RegLicense then compares the key the user typed with that result. setLicenseNote and
''' CheckLicenseNote both use the login and machine names from ClassNetwork. Each database method
''' opens its own connection from setRegConnectionString and catches its own exceptions, so a failed
''' count reads as 0.
''' </summary>
Module Module_License

    '******************************************************
    '     認証キー生成
    '******************************************************
    Function Serial_Formation(ByRef Parts1 As String, ByRef Parts2 As String, ByRef wType As Short) As String

        Dim b As Byte
        Dim bHash As Byte()
        Dim bSource As Byte()
        Dim str_i As Short
        Dim strgit As String
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider
        Dim strResult As String
        Dim VersionMid As String = Nothing
        Dim sb As System.Text.StringBuilder
        Dim strResultTmp As String
        Dim strWork As String
        Dim SerialSource As String = Nothing
        Dim VersionTemp As String

        ' The shared SerialCode is cleared here, and callers assign the returned key to it.
        SerialCode = ""
        If wType = 1 Then
            VersionMid = "206"
        End If

        VersionTemp = My.Application.Info.Version.Major
        ' The work string is the version prefix (type 1 only; otherwise empty), the major version,
        ' Parts2, and the character codes of Parts1's first and last characters. Abs drops the
        ' minus sign Asc can give for double-byte characters, and Asc throws on an empty Parts1.
        strWork = VersionMid & VersionTemp & Parts2 & Math.Abs(Asc(Parts1)) & Math.Abs(Asc(Right(Parts1, 1)))   '文字列再構成

        '****************************************
        '     桁合わせ
        '****************************************
        Select Case Len(strWork)
            ' Padding brings lengths 12 to 17 up to 18. For example, type 1, major 4, code "12345"
            ' and codes 65 and 66 give "2064123456566" (13 characters), which gains "12345". Other
            ' lengths are left as they are.
            Case 12
                strWork = strWork & 123456
            Case 13
                strWork = strWork & 12345
            Case 14
                strWork = strWork & 1234
            Case 15
                strWork = strWork & 123
            Case 16
                strWork = strWork & 12
            Case 17
                strWork = strWork & 1
        End Select

        ' Positions are 1-based because Mid is used; positions past 18 match no case and are
        ' copied as they are.
        For str_i = 1 To CShort(Len(strWork))
            strgit = Mid(strWork, str_i, 1)

            Select Case str_i
                Case 1, 3, 7, 9, 12, 15, 17
                    '     指定されたバイト以外は何もせず飛ばす
                Case 2, 4, 5, 6, 8, 10, 11, 13, 14, 16, 18
                    ' Each digit at a listed position becomes the character whose code is two
                    ' digits: a leading digit chosen per case, followed by the digit itself.
                    Select Case strgit
                        Case 0
                            strgit = Chr(CInt(9 & strgit))
                        Case 1
                            strgit = Chr(CInt(5 & strgit))
                        Case 2
                            strgit = Chr(CInt(7 & strgit))
                        Case 3
                            strgit = Chr(CInt(8 & strgit))
                        Case 4
                            strgit = Chr(CInt(5 & strgit))
                        Case 5
                            strgit = Chr(CInt(6 & strgit))
                        Case 6
                            strgit = Chr(CInt(7 & strgit))
                        Case 7
                            strgit = Chr(CInt(8 & strgit))
                        Case 8
                            strgit = Chr(CInt(4 & strgit))
                        Case 9
                            strgit = Chr(CInt(6 & strgit))
                    End Select
            End Select

            SerialSource = SerialSource & strgit
        Next

        '     Md5の値は筒抜けなので値を変換した文字列を暗号化する
        md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
        ' Every character here has a code below 100, so its bytes are the same in any ANSI code
        ' page.
        bSource = System.Text.Encoding.Default.GetBytes(SerialSource)
        bHash = md5.ComputeHash(bSource)
        sb = New System.Text.StringBuilder
        For Each b In bHash
            sb.Append(b.ToString("x2"))
        Next b
        ' The 16 hash bytes give 32 uppercase hex characters.
        strResult = sb.ToString().ToUpper()

        '     生成されたMD5文字列から切り出し
        strResultTmp = Mid(strResult, 3, 5) & Mid(strResult, 11, 5) & Mid(strResult, 23, 8)

        ' The three slices are 5, 5 and 8 characters, 18 in all, which matches RegLicense's
        ' MaxLength and its 5/5/8 split.
        Return strResultTmp         '作成した文字列を返す

    End Function

    '*********************************************************
    '     ライセンスノート
    '*********************************************************
    Sub setLicenseNote()

        Dim E As System.Exception
        Dim wConnect As New System.Data.OleDb.OleDbConnection
        Dim wCommand As New System.Data.OleDb.OleDbCommand
        Dim TrialLimitDate As DateTime                              '試用期限
        Dim NowDate As DateTime                                     '現在の日付と時刻
        Dim UserName, ComputerName As String

        Try

            NowDate = DateTime.Now
            ' This limit is computed on its own from Now, so it can differ slightly from the
            ' TrialLimit that setTrialLimitValue stores.
            TrialLimitDate = NowDate.AddDays(+30)                   '試用期限は30日

            UserName = ClassNetwork.getUserName()
            ComputerName = ClassNetwork.getComputerName()

            '****************************************
            '     データベース書き込み
            '****************************************
            wConnect.ConnectionString = setRegConnectionString()
            wConnect.Open()
            ' The date is put into the SQL as a #...# literal, while the names are bound to the ?
            ' marks by position, so the AddWithValue calls must follow the order of the marks.
            wCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO LicenseNote (LoginUserName,ComputerName,TrialLimitDate) VALUES (?,?,#" & TrialLimitDate.ToString("yyyy/MM/dd HH:mm:ss") & "#)", wConnect)
            wCommand.Parameters.AddWithValue("@LoginUserName", If(UserName, ""))
            wCommand.Parameters.AddWithValue("@ComputerName", If(ComputerName, ""))
            wCommand.ExecuteNonQuery()

        Catch E
        Finally
            ' Close runs even when Open or the insert failed, and the Catch above ignores every
            ' error, so a failed write goes unreported.
            If wConnect IsNot Nothing Then wConnect.Close()
        End Try

    End Sub

    '*********************************************************
    '     ライセンスノートレコード数
    '*********************************************************
    Function CheckLicenseNote() As Short

        Dim E As System.Exception
        Dim wConnect As New System.Data.OleDb.OleDbConnection
        Dim wCommand As New System.Data.OleDb.OleDbCommand
        Dim UserName, ComputerName As String
        Dim LicenseNoteCount As Short

        Try

            UserName = ClassNetwork.getUserName()
            ComputerName = ClassNetwork.getComputerName()

            wConnect.ConnectionString = setRegConnectionString()
            wConnect.Open()
            ' This counts the LicenseNote rows kept for the current login and machine, the same
            ' pair setLicenseNote writes.
            wCommand = New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM LicenseNote WHERE LoginUserName=? AND ComputerName=?", wConnect)
            wCommand.Parameters.AddWithValue("@LoginUserName", If(UserName, ""))
            wCommand.Parameters.AddWithValue("@ComputerName", If(ComputerName, ""))
            ' A count above the Short range, or any database error, lands in the Catch, so 0 means
            ' either no rows or a failure.
            LicenseNoteCount = Short.Parse(wCommand.ExecuteScalar())

        Catch E
            LicenseNoteCount = 0
        Finally
            If wConnect IsNot Nothing Then wConnect.Close()
        End Try

        Return LicenseNoteCount

    End Function

    '*********************************************************
    '     不正チェック
    '*********************************************************
    Public Function DishonestCheck(ByVal TargetSerial As String) As Byte

        Dim Check As Byte = 0

        ' Only exact matches of these two keys give 1; RegLicense trims the text before calling.
        If TargetSerial = "E6DCF70B4AE9795003" Then
            Check = 1
        ElseIf TargetSerial = "74A7A9BDD54E31BA26" Then
            Check = 1
        Else
            Check = 0
        End If

        Return Check

    End Function

    '*********************************************************
    '     登録状態解除
    '*********************************************************
    Sub RegistDelete()

        Dim wConnection As New System.Data.OleDb.OleDbConnection

        Try
            wConnection.ConnectionString = setRegConnectionString()
            wConnection.Open()

            Dim wCommand As New System.Data.OleDb.OleDbCommand
            wCommand.Connection = wConnection
            ' This empties the whole ConnectRule table; any error, including a failed Open, is
            ' ignored.
            wCommand.CommandText = "Delete FROM ConnectRule"
            Dim Result As Integer = wCommand.ExecuteNonQuery()

        Catch E As Exception
        End Try

    End Sub

End Module
