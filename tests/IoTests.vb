Imports mivarex.fenlario_io

Public Class IoTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance and so its own empty folder under the temp path, and Dispose
    ''' deletes that folder with everything in it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath, "mivarex-io-" & Guid.NewGuid.ToString("N"))
    Private Shared ReadOnly sjis As Encoding = Encoding.GetEncoding(932)

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    Private Function F(ByVal name As String) As String
        Return Path.Combine(dir, name)
    End Function

    <Fact>
    Public Sub WrittenTextReadsBackWithTrims()
        ' The expectations below show that each write ends with Environment.NewLine and that True
        ' in the second argument appends, so the file holds CRLF, "  本文 ", CRLF, NewLine, " ",
        ' NewLine.
        Assert.True(fblnWriteString(F("a.txt"), False, sjis, vbCrLf & "  本文 " & vbCrLf))
        Assert.True(fblnWriteString(F("a.txt"), True, sjis, " "))
        ' With both flags True, spaces and line breaks are trimmed from both ends, and the code
        ' page may be given as a number instead of an Encoding.
        Assert.Equal("本文", fstrGetTextBody(F("a.txt"), 932, True, True))
        Dim nl As String = Environment.NewLine
        ' With only the last flag True, the outer line breaks go but spaces and inner breaks stay;
        ' with both flags False the file comes back whole.
        Assert.Equal("  本文 " & vbCrLf & nl & " ", fstrGetTextBody(F("a.txt"), sjis, False, True))
        Assert.Equal(vbCrLf & "  本文 " & vbCrLf & nl & " " & nl, fstrGetTextBody(F("a.txt"), sjis, False, False))
        ' A missing file reads as Nothing, and a path in a missing folder makes the write return
        ' False rather than throw.
        Assert.Null(fstrGetTextBody(F("missing.txt"), sjis, True, True))
        Assert.False(fblnWriteString(F("no\such.txt"), False, sjis, "x"))
    End Sub

    <Fact>
    Public Sub LogKeepsTheNewestLinesUpToTheLimit()
        ' Five writes with a limit of 3 leave only the three newest lines.
        For i As Integer = 1 To 5
            pWriteLog(F("log.txt"), "行" & i, False, True, False, "", 3)
        Next
        Assert.Equal({"行3", "行4", "行5"}, File.ReadAllLines(F("log.txt"), sjis))
        ' By default each line starts with a timestamp in the form yyyy/MM/dd - HH:mm:ss followed
        ' by two spaces; False in the third argument leaves the timestamp out.
        pWriteLog(F("log.txt"), "時刻")
        Assert.Matches("^\d{4}/\d{2}/\d{2} - \d{2}:\d{2}:\d{2}  時刻$", File.ReadAllLines(F("log.txt"), sjis).Last)
        pWriteLog(F("log.txt"), "素", False)
        Assert.Equal("素", File.ReadAllLines(F("log.txt"), sjis).Last)
        ' False in the fourth argument replaces the file instead of appending to it.
        pWriteLog(F("log.txt"), "新", False, False, False)
        Assert.Equal({"新"}, File.ReadAllLines(F("log.txt"), sjis))
        ' An empty path writes nothing and must not throw.
        pWriteLog("", "nothing")
        Assert.True(fblnWriteLog(F("w.txt"), "一", True))
        Assert.True(fblnWriteLog(F("w.txt"), "二"))
        Assert.Equal({"一", "二"}, File.ReadAllLines(F("w.txt"), sjis))
    End Sub

    <Fact>
    Public Sub ErrorLogFoldsMessagesAndKeepsTheNewest()
        ' Each message carries a line break that the log folds away, and a tab separates the
        ' timestamp from the message.
        For i As Integer = 1 To 4
            Assert.True(fblnWriteErrorLog(F("err.log"), "エラー" & i & vbCrLf & "続き", 3))
        Next
        ' The empty entry after the last line break counts toward the limit.
        Dim lines = File.ReadAllLines(F("err.log"), sjis)
        Assert.Equal(2, lines.Length)
        Assert.Matches("^\d{4}/\d{2}/\d{2} \d{2}:\d{2}:\d{2}" & vbTab & "エラー3続き$", lines(0))
        Assert.EndsWith("エラー4続き", lines(1))
        Assert.False(fblnWriteErrorLog(F("no/err.log"), "x"))
    End Sub

    <Fact>
    Public Sub GetCodeTellsTheJapaneseEncodings()
        Const text As String = "日本語のテキストです"
        ' Each encoding is told from the bytes alone; code pages are compared by number, while
        ' UTF-8, UTF-16 and ASCII are compared as the shared Encoding instances.
        Assert.Equal(932, GetCode(sjis.GetBytes(text)).CodePage)
        Assert.Equal(51932, GetCode(Encoding.GetEncoding(51932).GetBytes(text)).CodePage)
        Assert.Equal(Encoding.UTF8, GetCode(Encoding.UTF8.GetBytes(text)))
        Assert.Equal(50220, GetCode(Encoding.GetEncoding(50220).GetBytes(text)).CodePage)
        Assert.Equal(Encoding.Unicode, GetCode(Encoding.Unicode.GetBytes("abc")))
        Assert.Equal(Encoding.ASCII, GetCode(Encoding.ASCII.GetBytes("abc")))
        ' Bytes that fit none of these encodings give Nothing.
        Assert.Null(GetCode({&H41, &HFF, &H80}))
    End Sub

    <Fact>
    Public Sub AdjustLineCountCutsOrPads()
        ' Four lines: the lone CR between 3 and 4 counts as a break.
        Dim text As String = "1" & vbCrLf & "2" & vbCrLf & "3" & vbCr & "4"
        ' Cutting to 2 keeps the last two lines and rejoins them with CRLF, so the CR becomes
        ' CRLF; True in the fifth argument keeps the first two lines instead.
        Assert.Equal("3" & vbCrLf & "4", fstrAdjustLineCount(text, 2))
        Assert.Equal("1" & vbCrLf & "2", fstrAdjustLineCount(text, 2, False, False, True))
        ' Padding adds empty lines and leaves the original text untouched: above the text when the
        ' fourth flag is True, below it when False. 6 lines need two CRLFs and 5 lines need one.
        Assert.Equal(vbCrLf & vbCrLf & text, fstrAdjustLineCount(text, 6, True, True, True))
        Assert.Equal(text & vbCrLf, fstrAdjustLineCount(text, 5, True, True, False))
        ' A count above the line count without padding, or a count of 0, returns the text
        ' unchanged.
        Assert.Equal(text, fstrAdjustLineCount(text, 9))
        Assert.Equal(text, fstrAdjustLineCount(text, 0))
    End Sub

    <Fact>
    Public Sub RandomAccessRecordsReadBackByNumber()
        Assert.True(fblnWriteRandomBinary(F("r1"), "AAAA", 0, 0, True))
        ' Records are 4 bytes long, so offset 4 starts record 2, and the two characters read back
        ' whole from it.
        Assert.True(fblnWriteRandomBinary(F("r1"), "漢字", 4))
        Assert.False(fblnWriteRandomBinary(F("r1"), "B", 0, 5))
        Assert.Equal("漢字", fstrRndAscRead(F("r1"), 2, 4))
        Assert.Equal("AAAA", fstrRndAscRead(F("r1"), 1, 4))

        Assert.True(fblnRndAscWrite(F("r2"), "一二", 1, 4, True))
        Assert.True(fblnRndAscWrite(F("r2"), "ab", 3, 4))
        Assert.Equal("一二", fstrRndAscRead(F("r2"), 1, 4))
        ' A short value is padded with NUL characters to the record length, and record 2 is left
        ' unwritten.
        Assert.Equal("ab" & New String(ChrW(0), 2), fstrRndAscRead(F("r2"), 3, 4))

        Assert.True(fblnRndBinWrite(F("r3"), "first", 1, 16, True))
        Assert.True(fblnRndBinWrite(F("r3"), "二番目", 2, 16))
        Assert.Equal("二番目", fstrRndBinRead(F("r3"), 2, 16))
        Assert.Equal("first", fstrRndBinRead(F("r3"), 1, 16))
        ' The read leaves the file free.
        File.Open(F("r3"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        ' Unlike fstrGetTextBody, a missing file reads as an empty string.
        Assert.Equal("", fstrRndBinRead(F("missing"), 1, 16))

        ' These methods take the record length before the record number; writing record 2 first
        ' shows that the file grows to reach it.
        prcRndAscWrite(F("r4"), 16, 2, "second")
        prcRndAscWrite(F("r4"), 16, 1, "first")
        Assert.Equal("second", fncstrRndAscRead(F("r4"), 16, 2))
        Assert.Equal("first", fncstrRndAscRead(F("r4"), 16, 1))
    End Sub

End Class
