Imports System.Net
Imports System.Net.Sockets
Imports mivarex.fenlario_mail

''' <summary>
''' Runs Dovecot on 127.0.0.1 at a free port with tests/mail/dovecot.conf, for the POP3 tests.
''' </summary>
Public Class DovecotServer
    Implements IDisposable

    ''' <summary>
    ''' The server's home, maildir and generated config all live under this folder, which Dispose
    ''' deletes.
    ''' </summary>
    Public ReadOnly Base As String = Path.Combine(Path.GetTempPath, "mivarex-pop-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly conf As String

    Public Sub New()
        ' Port 0 lets the system pick a free port, and the listener is stopped at once so the mail
        ' server can bind that port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Port = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Directory.CreateDirectory(Path.Combine(Base, "home", "Maildir"))
        conf = Path.Combine(Base, "dovecot.conf")
        ' The config template shipped with the tests has @BASE@ and @PORT@ filled in.
        File.WriteAllText(conf, File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "mail", "dovecot.conf")) _
            .Replace("@BASE@", Base).Replace("@PORT@", Port.ToString))
        ' The mail user must own the home folder before the server starts.
        Run("chown", "-R mail:mail " & Path.Combine(Base, "home"))
        Run("dovecot", "-c " & conf)
        ' The server counts as started once a TCP connection to the port succeeds; a
        ' SocketException means it is not listening yet.
        Assert.True(WaitFor(Function()
                                Try
                                    Using c As New TcpClient("127.0.0.1", Port)
                                        Return True
                                    End Using
                                Catch ex As SocketException
                                    Return False
                                End Try
                            End Function), "Dovecot did not start")
    End Sub

    ''' <summary>
    ''' Waits for the program to exit, so a chown has finished before the next step.
    ''' </summary>
    Private Shared Sub Run(ByVal program As String, ByVal args As String)
        Using p As Process = Process.Start(New ProcessStartInfo(program, args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Puts a message into the maildir as new mail; returns its file.</summary>
    Public Function Deliver(ByVal text As String) As String
        ' Tick counts keep the file names apart, and messages placed in new count as unseen mail.
        Dim file As String = Path.Combine(Base, "home", "Maildir", "new", Date.UtcNow.Ticks & ".test")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Messages are built with LF endings and turned into CRLF here, written as ASCII.
        IO.File.WriteAllText(file, text.Replace(vbLf, vbCrLf), Encoding.ASCII)
        ' The file is made by the test process, so ownership is handed back to the mail user after
        ' each delivery.
        Run("chown", "-R mail:mail " & Path.Combine(Base, "home"))
        Return file
    End Function

    ''' <summary>
    ''' Counts the messages still on the server, looking in both new and cur.
    ''' </summary>
    Public Function Stored() As Integer
        Dim count As Integer = 0
        For Each folder In {"new", "cur"}
            Dim d As String = Path.Combine(Base, "home", "Maildir", folder)
            If Directory.Exists(d) Then count += Directory.GetFiles(d).Length
        Next
        Return count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Run("dovecot", "-c " & conf & " stop")
        Directory.Delete(Base, True)
    End Sub

End Class

''' <summary>
''' One server is shared by every test in this class, so mailbox contents carry over between tests.
''' </summary>
Public Class PopTests
    Implements IClassFixture(Of DovecotServer)

    Private ReadOnly server As DovecotServer

    Public Sub New(ByVal server As DovecotServer)
        Me.server = server
    End Sub

    Private Shared Function Message(ByVal subject As String, ByVal body As String, Optional ByVal folded As Boolean = False) As String
        ' One hour in the past, with a +0000 offset, formatted in the invariant culture so day and
        ' month names are English.
        Dim now As String = Date.UtcNow.AddHours(-1).ToString("ddd, dd MMM yyyy HH:mm:ss +0000", Globalization.CultureInfo.InvariantCulture)
        ' The folded form puts the date on an indented continuation line of the Received header.
        Return "Received: from sender.example by 127.0.0.1;" & If(folded, vbLf & "        ", " ") & now & vbLf &
               "From: Taro <taro@example.jp>" & vbLf & "To: hanako@example.jp" & vbLf &
               "Subject: " & subject & vbLf & "Date: " & now & vbLf & vbLf & body & vbLf
    End Function

    Private Function Receive(ByVal remain As Boolean, ByRef history As String, ByRef deleteItem As String,
                             Optional ByVal password As String = "secret", Optional ByRef errorMessage As String = "") As ArrayList
        ' The port, user, remain flag and three numeric limits are passed through; history and
        ' deleteItem are updated in place, and errorMessage receives any failure text.
        Return falstReceivePopMail("127.0.0.1", server.Port, "user", password, remain, 30, 4000, 5000,
                                   history, deleteItem, errorMessage)
    End Function

    Private Shared Function Ids(ByVal mails As ArrayList) As String
        Dim result As String = ""
        For Each mail As String In mails
            Assert.StartsWith("Mail-Id: ", mail)
            ' Each received mail starts with a Mail-Id line. The 32 characters after "Mail-Id: "
            ' are its id, collected in the same id-comma form as history.
            result &= mail.Substring(9, 32) & ","
        Next
        Return result
    End Function

    <Fact>
    Public Sub ReceivingKeepsHistoryAndDeletesOnTheServer()
        Dim japanese As String = "=?ISO-2022-JP?B?" & Convert.ToBase64String(Encoding.GetEncoding(50220).GetBytes("お知らせ")) & "?="
        server.Deliver(Message(japanese, "first"))
        server.Deliver(Message("second", "body", True))
        ' This 5000-character body is larger than the limit, so the mail is not returned; Stored
        ' below shows that it is also gone from the server.
        server.Deliver(Message("too big", New String("x"c, 5000)))
        Dim history As String = "", deleteItem As String = ""
        Dim mails = Receive(True, history, deleteItem)
        Assert.Equal(2, mails.Count)
        Assert.Contains("Subject: " & japanese, CStr(mails(0)))
        Assert.Contains(vbCrLf & vbCrLf & "body", CStr(mails(1)))
        ' History now holds both ids, each followed by a comma, and two messages remain on the
        ' server: 3 delivered, minus the one that was too large.
        Assert.Equal(Ids(mails), history)
        Assert.Equal(2, server.Stored)

        Dim firstId As String = history.Split(","c)(0)
        ' Ids already in history are not returned again.
        Assert.Empty(Receive(True, history, deleteItem))
        Assert.Equal(Ids(mails), history)

        ' An id in deleteItem, in any letter case, is deleted on the server and removed from
        ' history.
        deleteItem = firstId.ToUpper
        Assert.Empty(Receive(True, history, deleteItem))
        Assert.Equal(1, server.Stored)
        Assert.DoesNotContain(firstId, history)

        Dim lastHistory As String = ""
        ' With remain False, the last message is returned and deleted, and history is not filled.
        Assert.Single(Receive(False, lastHistory, ""))
        Assert.Equal("", lastHistory)
        Assert.Equal(0, server.Stored)
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsReported()
        Dim errorMessage As String = ""
        ' A rejected login gives no mails and this error text.
        Assert.Empty(Receive(True, "", "", "wrong", errorMessage))
        Assert.Equal("Mail Received Error" & vbCrLf & "アカウントとパスワードを確認してください。", errorMessage)
    End Sub

End Class

''' <summary>
''' POP3 sessions against a server of the test's own on 127.0.0.1, for replies that Dovecot does not send.
''' </summary>
Public Class PopSessionTests

    ''' <summary>Serves one connection with the given session; returns the port.</summary>
    Private Shared Function Serve(ByVal session As Action(Of NetworkStream, StreamReader)) As Integer
        ' The listener is started before the port is returned, so the client's connect waits in
        ' the backlog until the task accepts it. Only one connection is served, and the listener
        ' then stops.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Task.Run(Sub()
                     Using client As TcpClient = listener.AcceptTcpClient()
                         session(client.GetStream(), New StreamReader(client.GetStream(), Encoding.ASCII))
                     End Using
                     listener.Stop()
                 End Sub)
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Shared Sub Send(ByVal stream As NetworkStream, ByVal text As String)
        ' text.Length equals the byte count only because the text is ASCII.
        stream.Write(Encoding.ASCII.GetBytes(text), 0, text.Length)
    End Sub

    <Fact>
    Public Sub AListThatComesInPartsIsReadWhole()
        Dim mail As String = "From: <taro@example.jp>" & vbCrLf & "Subject: parts" & vbCrLf & vbCrLf & "body" & vbCrLf
        ' A scripted server that answers +OK to any command it does not know.
        Dim port As Integer = Serve(Sub(stream, reader)
                                        Send(stream, "+OK ready" & vbCrLf)
                                        Do
                                            Select Case reader.ReadLine().Split(" "c)(0)
                                                Case "STAT" : Send(stream, "+OK 1 " & mail.Length & vbCrLf)
                                                Case "LIST"
                                                    ' The LIST reply is sent in two writes 300 ms apart,
                                                    ' so the client must keep reading until it reaches
                                                    ' the line holding only a dot.
                                                    Send(stream, "+OK 1 messages:" & vbCrLf)
                                                    Threading.Thread.Sleep(300)
                                                    Send(stream, "1 " & mail.Length & vbCrLf & "." & vbCrLf)
                                                Case "RETR" : Send(stream, "+OK" & vbCrLf & mail & "." & vbCrLf)
                                                Case "QUIT" : Send(stream, "+OK" & vbCrLf) : Exit Do
                                                Case Else : Send(stream, "+OK" & vbCrLf)
                                            End Select
                                        Loop
                                    End Sub)
        Dim errorMessage As String = ""
        Dim mails = falstReceivePopMail("127.0.0.1", port, "user", "secret", True, 30, 4000, 5000, "", "", errorMessage)
        Assert.Equal("", errorMessage)
        Assert.Contains("Subject: parts", CStr(Assert.Single(mails)))
    End Sub

    <Fact>
    Public Sub AServerThatClosesMidLineEndsTheSessionAndKeepsTheHistory()
        ' The server sends +OK without a line break and then closes the connection.
        Dim port As Integer = Serve(Sub(stream, reader) Send(stream, "+OK"))
        Dim history As String = "a,b,", deleteItem As String = "B", errorMessage As String = ""
        ' The call runs on a task bounded by 10 seconds, so a client that waits forever fails the
        ' test instead of hanging it.
        Dim receiving = Task.Run(Function() falstReceivePopMail("127.0.0.1", port, "user", "secret", True, 30, 4000, 5000,
                                                                history, deleteItem, errorMessage))
        Assert.True(receiving.Wait(10000), "receiving did not end")
        Assert.Empty(receiving.Result)
        Assert.Equal("Mail Received Error" & vbCrLf & "Received Error", errorMessage)
        ' History is left as it was, and deleteItem keeps only the items found in history: B
        ' matches b, giving b,.
        Assert.Equal("a,b,", history)
        Assert.Equal("b,", deleteItem)
    End Sub

End Class
