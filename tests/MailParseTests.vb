Imports mivarex.fenlario_mail

Public Class MailParseTests

    ''' <summary>
    ''' The To header is folded onto a second line that starts with a space.
    ''' </summary>
    Private Const Header As String =
        "Received: from a.example by b.example; Tue, 15 Dec 2026 10:20:30 +0900" & vbCrLf &
        "From: =?UTF-8?B?5aSq6YOO?= <taro@example.jp>" & vbCrLf &
        "To: Hanako <hanako@example.jp>," & vbCrLf & " Jiro <jiro@example.jp>" & vbCrLf &
        "Cc: cc@example.jp" & vbCrLf &
        "Subject: Re: =?ISO-2022-JP?B?GyRCJCpDTiRpJDsbKEI=?=" & vbCrLf &
        "Date: Mon, 14 Dec 2026 23:00:00 GMT" & vbCrLf &
        "Content-Type: text/plain; charset=""UTF-8"""

    <Fact>
    Public Sub HeaderAndBodySplitAtTheFirstBlankLine()
        Dim mail As String = Header & vbCrLf & vbCrLf & "line 1" & vbCrLf & vbCrLf & "line 2"
        ' The header is everything before the first blank line and the body everything after it,
        ' with the body's own blank lines kept; a single-part mail gives a one-element array.
        Assert.Equal(Header, fstrGetMailHeader(mail))
        Assert.Equal("line 1" & vbCrLf & vbCrLf & "line 2", fstrGetMailBody(mail))
        Assert.Equal({"line 1" & vbCrLf & vbCrLf & "line 2"}, fstrSeparateMailBody(mail))
    End Sub

    <Fact>
    Public Sub MultipartBodiesAreSeparatedByTheBoundary()
        ' The boundary parameter sits on a folded line. The preamble before the first boundary is
        ' dropped, each part runs up to the CRLF before the next boundary, and the closing --XYZ--
        ' ends the list; the second part has no headers, so it begins with CRLF.
        Dim mail As String = "Content-Type: multipart/mixed;" & vbCrLf & " boundary=""XYZ""" & vbCrLf & vbCrLf &
            "preamble" & vbCrLf & "--XYZ" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "one" & vbCrLf &
            "--XYZ" & vbCrLf & vbCrLf & "two" & vbCrLf & "--XYZ--" & vbCrLf
        Assert.Equal({"Content-Type: text/plain" & vbCrLf & vbCrLf & "one" & vbCrLf, vbCrLf & "two" & vbCrLf},
                     fstrSeparateMailBody(mail))
    End Sub

    <Fact>
    Public Sub HeaderValuesAreReadByItem()
        ' From gives only the address inside the angle brackets, and the folded To gives each
        ' address, joined by commas with no spaces.
        Assert.Equal("taro@example.jp", fstrGetValueFromMailHeader(Header, _MailHeaderItem.From))
        Assert.Equal("hanako@example.jp,jiro@example.jp", fstrGetValueFromMailHeader(Header, _MailHeaderItem.To))
        ' A bare address, without angle brackets, is taken as it stands.
        Assert.Equal("cc@example.jp", fstrGetValueFromMailHeader(Header, _MailHeaderItem.Cc))
        ' The encoded subject is decoded, and the space between Re: and the encoded word is
        ' dropped.
        Assert.Equal("Re:お知らせ", fstrGetValueFromMailHeader(Header, _MailHeaderItem.Subject))
        ' Dates come back as strings of the UTC time: GMT stays at 23:00:00, while 10:20:30 at
        ' +0900 in the Received line becomes 01:20:30.
        Assert.Equal(CStr(New Date(2026, 12, 14, 23, 0, 0)), fstrGetValueFromMailHeader(Header, _MailHeaderItem.Date))
        Assert.Equal(CStr(New Date(2026, 12, 15, 1, 20, 30)), fstrGetValueFromMailHeader(Header, _MailHeaderItem.ReceivedDate))
        Assert.Equal("text/plain; charset=""UTF-8""", fstrGetValueFromMailHeader(Header, _MailHeaderItem.ContentType))
        ' Without a Date the received date stands in; without either, 1900/01/01.
        Dim noDate As String = Header.Replace("Date:", "X-Date:")
        Assert.Equal(CStr(New Date(2026, 12, 15, 1, 20, 30)), fstrGetValueFromMailHeader(noDate, _MailHeaderItem.Date))
        ' With neither header, the result is a fixed minimum date written as a string.
        Assert.Equal("1900/01/01 00:00:00", fstrGetValueFromMailHeader("Subject: x", _MailHeaderItem.ReceivedDate))
        ' The date follows the semicolon on the folded continuation line; 16:20:30 +0900 gives
        ' 07:20:30, and the (JST) comment is ignored.
        Dim folded As String = "Received: by mx.example.jp (Postfix) with SMTP id 4F2A1;" & vbCrLf &
            "        Tue, 15 Dec 2026 16:20:30 +0900 (JST)" & vbCrLf & "Subject: x"
        Assert.Equal(CStr(New Date(2026, 12, 15, 7, 20, 30)), fstrGetValueFromMailHeader(folded, _MailHeaderItem.ReceivedDate))
        ' Given a name, matched without regard to case and with or without its colon, the call
        ' returns whole header lines with their continuations joined; True in the last argument
        ' returns only the value.
        Assert.Equal({"To: Hanako <hanako@example.jp>, Jiro <jiro@example.jp>"}, fstrGetValueFromMailHeader(Header, "to", False))
        Assert.Equal({"cc@example.jp"}, fstrGetValueFromMailHeader(Header, "Cc:", True))
        ' A name of Nothing returns every header, 7 here, with the folded To counted once.
        Assert.Equal(7, fstrGetValueFromMailHeader(Header, Nothing, False).Length)
    End Sub

    <Fact>
    Public Sub MailDatesAreReadAsUtc()
        ' Each offset is taken off the time: +0900 moves 10:20:30 back to 01:20:30, the named zone
        ' JST counts as +0900, -0530 moves the time on to 15:50:30, UT leaves it alone, and a
        ' plain date string is read as it stands.
        Assert.Equal(New Date(2026, 12, 15, 1, 20, 30), fenlario.fdatCDate(" Tue, 15 Dec 2026 10:20:30 +0900 (JST)"))
        Assert.Equal(New Date(2026, 12, 15, 1, 20, 0), fenlario.fdatCDate("15 Dec 2026 10:20 JST"))
        Assert.Equal(New Date(2026, 12, 15, 15, 50, 30), fenlario.fdatCDate("Tue, 15 Dec 2026 10:20:30 -0530"))
        Assert.Equal(New Date(2026, 12, 15, 10, 20, 30), fenlario.fdatCDate("Tue, 15 Dec 2026 10:20:30 UT"))
        Assert.Equal(New Date(2026, 12, 15, 10, 20, 30), fenlario.fdatCDate("2026/12/15 10:20:30"))
    End Sub

    <Fact>
    Public Sub EncodedWordsAreDecoded()
        ' A space after an encoded word is kept, while the space before one is dropped; text with
        ' no encoded word is unchanged, and Q encoding turns =20 into a space.
        Assert.Equal("太郎 様", fstrDecode("=?UTF-8?B?5aSq6YOO?= 様"))
        Assert.Equal("件名:お知らせ", fstrDecode("件名: =?ISO-2022-JP?B?GyRCJCpDTiRpJDsbKEI=?="))
        Assert.Equal("plain text", fstrDecode("plain text"))
        Assert.Equal("a b", fstrDecode("=?UTF-8?Q?a=20b?="))
    End Sub

    <Fact>
    Public Sub MailIdsAndDeleteItems()
        Dim mail As String = Header & vbCrLf & vbCrLf & "body"
        Dim d As New Date(2026, 12, 15)
        ' The id is 32 lowercase hex digits made from the sender address, the decoded subject, the
        ' size and the date. So the whole-mail overload matches the one given those parts, and a
        ' size of 101 gives a different id.
        Dim id As String = fstrMakeMailId(mail, 100, d)
        Assert.Matches("^[0-9a-f]{32}$", id)
        Assert.Equal(id, fstrMakeMailId("taro@example.jp", "Re:お知らせ", 100, d))
        Assert.NotEqual(id, fstrMakeMailId(mail, 101, d))
        ' Keeps the items of the second list that are found in the first, compared without case,
        ' written as in the first list and each followed by a comma; an empty first list gives an
        ' empty string.
        Assert.Equal("b,", fstrCheckDeleteItem("a,b,c", "B,d"))
        Assert.Equal("", fstrCheckDeleteItem("", "b"))
    End Sub

    <Fact>
    Public Sub MailFoldersAreMadeInTheParentOrTheUserDataFolder()
        Dim parent As String = Path.Combine(Path.GetTempPath, "mivarex-mf-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(parent)
        Dim receive As String = "", send As String = "", delete As String = ""
        ' Receive, Send and Delete are made under an existing parent and returned with a trailing
        ' backslash.
        fenlario_mail.pMakeMailFolder(parent, receive, send, delete)
        Assert.Equal(parent & "\Receive\", receive)
        Assert.Equal(parent & "\Send\", send)
        Assert.Equal(parent & "\Delete\", delete)
        For Each name In {"Receive", "Send", "Delete"}
            Assert.True(Directory.Exists(Path.Combine(parent, name)))
        Next
        Directory.Delete(parent, True)
        ' Once the parent is gone, the folders are made under Application.UserAppDataPath instead.
        fenlario_mail.pMakeMailFolder(parent, receive, send, delete)
        Assert.Equal(Application.UserAppDataPath & "\Receive\", receive)
        Assert.True(Directory.Exists(Path.Combine(Application.UserAppDataPath, "Send")))
    End Sub

End Class
