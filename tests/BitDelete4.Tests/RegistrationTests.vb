''' <summary>
''' 登録: the user information and the licence key, which stay in trial mode unless the key is right.
''' </summary>
Public Class RegistrationTests

    ''' <summary>
    ''' OK with only a code number must show the missing-name message, store nothing and leave the
    ''' licence-key menu off. Once a name is entered, OK must dispose the dialog, store name, empty
    ''' group and code, and turn the menu on.
    ''' </summary>
    <Fact>
    Public Sub UserInformationNeedsAName()
        UI.Run(Sub()
                   ResetState()
                   MainForm.mnuRegKey.Enabled = False
                   Using answerer As New DialogAnswerer
                       Dim dialog As New RegUser
                       dialog.Show()
                       dialog.CodeNumber.Text = "1234"
                       dialog.OK_Button.PerformClick()
                       Assert.Equal({"「ユーザー名」を入力してください。"}, answerer.Seen)
                       ClassRegistry.getMasterValue()
                       Assert.Equal("", RegCodeNumber)
                       Assert.False(MainForm.mnuRegKey.Enabled)

                       dialog.UserName.Text = "山田太郎"
                       dialog.OK_Button.PerformClick()
                       Assert.True(dialog.IsDisposed)
                   End Using
                   ' RegUserName is cleared first, so the assertions see the values getMasterValue
                   ' reads back rather than ones left in memory.
                   RegUserName = ""
                   ClassRegistry.getMasterValue()
                   Assert.Equal({"山田太郎", "", "1234"}, {RegUserName, RegGroupName, RegCodeNumber})
                   Assert.True(MainForm.mnuRegKey.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' Each key is tried in turn, and each must give its own refusal message: the first that the
    ''' key is wrong, the second that it cannot be used. Afterwards, ModeFlag, the licensing value
    ''' and all three stored key parts must still be zero or empty.
    ''' </summary>
    <Fact>
    Public Sub WrongOrBannedKeyIsRefused()
        UI.Run(Sub()
                   ResetState()
                   RegUserName = "山田太郎"
                   RegCodeNumber = "1234"
                   Using answerer As New DialogAnswerer
                       Dim dialog As New RegLicense
                       dialog.Show()
                       For Each key As String In {"0123456789ABCDEF01", "E6DCF70B4AE9795003"}
                           dialog.SerialKey.Text = key
                           dialog.OK_Button.PerformClick()
                       Next
                       Assert.Equal({"シリアルキーが正しくありません。", "このシリアルキーは使用できません。"}, answerer.Seen)
                       dialog.Close()
                   End Using
                   Assert.Equal(0, ModeFlag)
                   Assert.Equal(0, ClassRegistry.getLicensingValue())
                   ClassRegistry.getSerialValue(1)
                   Assert.Equal("", RegSerialKey1 & RegSerialKey2 & RegSerialKey3)
               End Sub)
    End Sub

End Class
