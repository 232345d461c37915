''' <summary>
''' The two databases on SQLite: the UIDL lists of the new-mail-only fetch and the trial's record.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' A UIDL list as getMailHeader hands it on: the +OK line cut after its CR.
    ''' </summary>
    Private Shared Function UidlList(ByVal ParamArray uidls As String()) As String
        Return vbLf & String.Join("", uidls.Select(Function(uidl, i) (i + 1) & " " & uidl & vbCrLf))
    End Function

    <Fact>
    Public Sub UidlListsFindOnlyNewMail()
        UI.Run(Sub()
                   ResetState()
                   Assert.Equal(0, LastReadMsgNo(1, UidlList("aa", "bb")))
                   UidlCopy(1, 0)
                   Assert.Equal(2, LastReadMsgNo(1, UidlList("aa", "bb")))
                   UidlClear()
                   Assert.Equal(2, LastReadMsgNo(1, UidlList("aa", "bb", "cc")))
                   UidlCopy(1, 0)
                   Assert.Equal(0, LastReadMsgNo(2, UidlList("aa")))
                   UidlClear()
                   Assert.Equal(3, LastReadMsgNo(1, UidlList("aa", "bb", "cc")))
               End Sub)
    End Sub

    <Fact>
    Public Sub LicenseNoteCountsThisUserAndMachine()
        UI.Run(Sub()
                   ResetState()
                   Assert.Equal(0, CheckLicenseNote())
                   setLicenseNote()
                   Assert.Equal(1, CheckLicenseNote())
               End Sub)
    End Sub

End Class
