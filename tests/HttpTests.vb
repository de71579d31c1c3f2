Imports System.Net
Imports System.Net.Sockets
Imports mivarex.fenlario_net

''' <summary>
''' Each test gets its own HttpListener on a free loopback port. A background thread records every
''' request as its method, a space and its body, then answers with the code page 932 bytes of 応答.
''' </summary>
Public Class HttpTests
    Implements IDisposable

    Private ReadOnly listener As New HttpListener
    Private ReadOnly url As String
    Private ReadOnly requests As New Concurrent.BlockingCollection(Of String)

    Public Sub New()
        ' Port 0 lets the system choose a free port. The TcpListener is stopped at once so that
        ' HttpListener can take that port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        url = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port & "/"
        free.Stop()
        listener.Prefixes.Add(url)
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                While listener.IsListening
                    Try
                        Dim context = listener.GetContext()
                        Using reader As New StreamReader(context.Request.InputStream, Encoding.ASCII)
                            requests.Add(context.Request.HttpMethod & " " & reader.ReadToEnd())
                        End Using
                        Dim body() As Byte = Encoding.GetEncoding(932).GetBytes("応答")
                        context.Response.OutputStream.Write(body, 0, body.Length)
                        context.Response.Close()
                    Catch ex As Exception
                        ' GetContext throws once the listener is stopped or closed, and that ends
                        ' the loop.
                        Exit While
                    End Try
                End While
            End Sub) With {.IsBackground = True}
        serve.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub

    Private Function Received() As String
        Dim request As String = Nothing
        ' Waits up to five seconds for the next recorded request, so a request that is never sent
        ' fails the test instead of hanging it.
        Assert.True(requests.TryTake(request, 5000))
        Return request
    End Function

    <Fact>
    Public Sub GetReturnsTheBodyInTheGivenEncoding()
        Assert.Equal("応答", fstrGetUriSource(url, Encoding.GetEncoding(932)))
        ' A GET has no body, so only the method and a space are recorded.
        Assert.Equal("GET ", Received())
    End Sub

    <Fact>
    Public Sub PostsAreUrlEncodedInTheGivenEncoding()
        Dim sjis As Encoding = Encoding.GetEncoding(932)
        ' The reply is read as UTF-8 whatever the encoding given.
        Assert.Equal(Encoding.UTF8.GetString(sjis.GetBytes("応答")), fstrWebRequestPostData(url, "あ b&c", sjis, True))
        ' A single string is sent as the data field. Its bytes in the given encoding are
        ' percent-escaped in lower case, & becomes %26 and a space becomes +.
        Assert.Equal("POST data=%82%a0+b%26c", Received())
        fstrWebRequestPostData(url, {"a=1", "", "b=あ=い"}, sjis, True)
        ' The empty item is dropped. Only the first = separates name from value; the second is
        ' escaped as %3d.
        Assert.Equal("POST a=1&b=%82%a0%3d%82%a2", Received())
        fstrGetWebRequest(url, "a=1&b=x y", Encoding.UTF8, True)
        Assert.Equal("POST a=1&b=x+y", Received())
        pWebRequestPostData(url, "日本", Encoding.UTF8)
        Assert.Equal("POST data=%e6%97%a5%e6%9c%ac", Received())
    End Sub

    <Fact>
    Public Sub NothingListeningGivesEmptyText()
        ' With the listener stopped, every request fails and each helper returns an empty string
        ' instead of throwing.
        listener.Stop()
        Assert.Equal("", fstrGetUriSource(url, Encoding.UTF8))
        Assert.Equal("", fstrWebRequestPostData(url, "x", Encoding.UTF8, False))
        Assert.Equal("", fstrWebRequestPostData(url, {"a=1"}, Encoding.UTF8, False))
        Assert.Equal("", fstrGetWebRequest(url, "a=1", Encoding.UTF8, False))
    End Sub

End Class
