''' <summary>
''' Module_Main's header and body readers. "|" stands for a line break and "\e" for ESC.
''' </summary>
Public Class DecodeTests

    ''' <summary>
    ''' Lets each case write a whole message on one line: every "|" becomes CRLF and every "\e" the
    ''' ESC character that opens and closes ISO-2022-JP shift sequences. For example, "a|b" turns
    ''' into "a", CRLF, "b".
    ''' </summary>
    Private Shared Function Text(ByVal lines As String) As String
        Return lines.Replace("|", vbCrLf).Replace("\e", Chr(27))
    End Function

    ''' <summary>
    ''' Each case pairs one raw header with the text the reader must give back. The cases cover
    ''' Base64 and Q encoded words in ISO-2022-JP and UTF-8, a raw ESC sequence with no encoded
    ''' word, and headers folded onto a continuation line.
    ''' </summary>
    <Theory>
    <InlineData("Subject: =?ISO-2022-JP?B?GyRCJUYlOSVIN29MPhsoQg==?=", "テスト件名")>
    <InlineData("Subject: =?UTF-8?Q?=E4=BC=9A=E8=AD=B0_=E3=81=AE=E4=BA=88=E5=AE=9A?=", "会議 の予定")>
    <InlineData("Subject: =?UTF-8?B?6L+35oOR?=| =?UTF-8?B?44Oh44O844Or44Gu5Lu25ZCN?= (2)", "迷惑メールの件名 (2)")>
    <InlineData("Subject: \e$B%F%9%H\e(B", "テスト")>
    <InlineData("From: =?ISO-2022-JP?B?GyRCOzNFREJATzobKEI=?= <taro@example.jp>", "山田太郎<taro@example.jp>")>
    <InlineData("From: =?UTF-8?Q?=E5=B1=B1=E7=94=B0?=| <yamada@example.jp>", "山田<yamada@example.jp>")>
    Public Sub HeaderIsDecoded(ByVal header As String, ByVal expected As String)
        ' The readers take their input from the shared tmpHeader, not from an argument, so it is
        ' set first. The header under test sits between a +OK status line with a Date line and a
        ' To line, and is ended by the blank line, so the readers must find it in the middle of a
        ' header.
        tmpHeader = Text("+OK|Date: Tue, 15 Dec 2026 10:00:00 +0900|" & header & "|To: bitdelete@localhost||")
        ' From cases go to the address reader and all others to the Subject reader. The expected
        ' From text has no space before "<", so the decoded name and the address are expected
        ' joined directly.
        If header.StartsWith("From") Then
            Assert.Equal(expected, getFromAddress())
        Else
            Assert.Equal(expected, getHeaderSubject())
        End If
    End Sub

    ''' <summary>
    ''' A header with no Subject line at all must give the empty string rather than pick up text
    ''' from another line.
    ''' </summary>
    <Fact>
    Public Sub MissingSubjectIsEmpty()
        tmpHeader = Text("+OK|From: a@example.jp||")
        Assert.Equal("", getHeaderSubject())
    End Sub

    ''' <summary>
    ''' Each case gives content headers, a body, text that must appear and text that must not. The
    ''' last column is the raw encoded form or the unwanted part, such as the "=E3" of
    ''' quoted-printable, the ESC of ISO-2022-JP, the HTML alternative, the attachment's Base64, or
    ''' the inline image's content.
    ''' </summary>
    <Theory>
    <InlineData("Content-Type: text/plain; charset=ISO-2022-JP|Content-Transfer-Encoding: 7bit", "\e$B$3$s$K$A$O\e(B|", "こんにちは", "\e")>
    <InlineData("Content-Type: text/plain; charset=UTF-8|Content-Transfer-Encoding: quoted-printable", "=E3=81=93=E3=82=93=E3=81=AB=|=E3=81=A1=E3=81=AF|", "こんにちは", "=E3")>
    <InlineData("Content-Type: text/plain; charset=UTF-8|Content-Transfer-Encoding: base64", "44GT44KT44Gr44Gh44Gv44CB5LiW55WM|", "こんにちは、世界", "44GT")>
    <InlineData("Content-Type: multipart/alternative; boundary=""alt""", "--alt|Content-Type: text/plain; charset=UTF-8|Content-Transfer-Encoding: 8bit||プレーン本文|--alt|Content-Type: text/html; charset=UTF-8||<p>HTML本文</p>|--alt--|", "プレーン本文", "HTML本文")>
    <InlineData("Content-Type: multipart/mixed;| boundary=""mix""", "--mix|Content-Type: text/plain; charset=ISO-2022-JP|Content-Transfer-Encoding: 7bit||\e$BK\J8$G$9\e(B|--mix|Content-Type: application/octet-stream; name=""a.bin""|Content-Disposition: attachment; filename=""a.bin""|Content-Transfer-Encoding: base64||QUJDREVGR0g=|--mix--|", "本文です", "QUJDREVGR0g=")>
    <InlineData("Content-Type: multipart/mixed; boundary=""mix""", "--mix|Content-Type: text/plain; charset=UTF-8|Content-Transfer-Encoding: 8bit||プレーン本文|--mix|Content-Type: image/png|Content-Disposition: inline; filename=""a.png""|Content-Transfer-Encoding: base64||QUJDREVGR0g=|--mix--|", "プレーン本文", "ABCDEFGH")>
    Public Sub BodyIsDecoded(ByVal contentHeaders As String, ByVal body As String, ByVal expected As String, ByVal absent As String)
        ' The same header is used twice: once alone in tmpHeader and once in front of the body as
        ' the whole message.
        Dim header As String = "From: a@example.jp|Subject: test|MIME-Version: 1.0|" & contentHeaders & "|"
        tmpHeader = Text("+OK|" & header & "|")
        ' The message starts with a "+OK 500 octets" status line, in the shape of a RETR reply.
        Dim mail As String = AsciiMailSplit(Text("+OK 500 octets|" & header & "|" & body), 1)
        Assert.Contains(expected, mail)
        ' Text is applied to the absent column too, so an "\e" there means ESC.
        Assert.DoesNotContain(Text(absent), mail)
    End Sub

End Class
