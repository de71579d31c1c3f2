Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web

Public Class fenlario_net

    ' URLを渡すと、HTTPの戻り値を取得してくれる
    Public Shared Function fstrGetUriSource(ByVal strUri As String, ByVal ec As Encoding) As String

        Dim strSrc, strLine As String
        Dim req As WebRequest
        Dim res As WebResponse
        Dim s As IO.Stream
        Dim len As Integer

        strSrc = ""

        Try
            req = WebRequest.Create(strUri)
            res = req.GetResponse()
            s = res.GetResponseStream
            Using sr As New StreamReader(s, ec)
                Dim chrBuffer(256) As Char
                len = sr.Read(chrBuffer, 0, 256)
                Do While len > 0
                    strLine = New String(chrBuffer, 0, len)
                    strSrc = strSrc & strLine
                    len = sr.Read(chrBuffer, 0, 256)
                Loop
            End Using

            res.Close()

            Return strSrc

        Catch ex As Exception

            Return ""

        End Try

    End Function

    Public Shared Function fstrWebRequestPostData(ByVal strUri As String, ByVal strValue As String, ByVal ec As Encoding, ByVal blnConsoleWrite As Boolean) As String

        Dim postData As String
        Dim bytePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strLog As String

        Try
            If blnConsoleWrite = True Then
                strLog = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri _
                            & vbCrLf & "    SendData : " & strValue
                Debug.WriteLine(strLog)
            End If

            postData = "data=" & System.Web.HttpUtility.UrlEncode(strValue, ec)

            bytePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = bytePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(bytePostData, 0, bytePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using sr As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = sr.ReadToEnd()
            End Using

            If blnConsoleWrite = True Then
                Debug.WriteLine("    Response ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " ): " & resData)
            End If

            Return resData

        Catch ex As Exception

            Return ""

        End Try

    End Function
    Public Shared Function fstrGetWebRequest(ByVal strUri As String, ByVal strValue As String, ByVal ec As Encoding, ByVal blnConsoleWrite As Boolean) As String

        Dim postData As String
        Dim bytePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strLog As String
        Dim strBracket As String()
        Dim lngLoop As Long
        Dim left As String
        Dim right As String

        Try
            If blnConsoleWrite = True Then
                strLog = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri _
                            & vbCrLf & "    SendData : " & strValue
                Debug.WriteLine(strLog)
            End If

            strBracket = strValue.Split(New Char() {"&"c})
            postData = ""
            For lngLoop = 0 To strBracket.Length - 1

                left = fenlario.fstrGetString(strBracket(lngLoop), "=", False, False)
                right = fenlario.fstrGetString(strBracket(lngLoop), "=", True, False)

                postData = postData & "&" & left & "=" & System.Web.HttpUtility.UrlEncode(right, ec)

            Next
            postData = postData.TrimStart(New Char() {"&"c})


            bytePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = bytePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(bytePostData, 0, bytePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using sr As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = sr.ReadToEnd()
            End Using

            If blnConsoleWrite = True Then
                Debug.WriteLine("    Response ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " ): " & resData)
            End If

            Return resData

        Catch ex As Exception

            Return ""

        End Try

    End Function
    Public Shared Function fstrWebRequestPostData(ByVal strUri As String, ByVal strValues() As String, ByVal ec As Encoding, ByVal blnConsoleWrite As Boolean) As String

        Dim postData As String
        Dim bytePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strLog As String
        Dim i As Long
        Dim lngLoop As Long

        Try
            If blnConsoleWrite = True Then
                strLog = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri & vbCrLf
                For i = 0 To strValues.Length - 1
                    strLog = strLog & "    SendData : " & strValues(i) & vbCrLf
                Next
                Debug.WriteLine(strLog)
            End If

            postData = ""
            For lngLoop = 0 To strValues.Length - 1
                If strValues(lngLoop) <> "" Then
                    postData = postData & fenlario.fstrGetString(strValues(lngLoop), "=", False, False) & "=" & System.Web.HttpUtility.UrlEncode(fenlario.fstrGetString(strValues(lngLoop), "=", True, False), ec) & "&"
                End If
            Next
            postData = postData.TrimEnd(New Char() {"&"c})
            Debug.WriteLine(postData)

            bytePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = bytePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(bytePostData, 0, bytePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using sr As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = sr.ReadToEnd()
            End Using

            If blnConsoleWrite = True Then
                Debug.WriteLine("    Response ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " ): " & resData)
            End If

            Return resData

        Catch ex As Exception

            Return ""

        End Try

    End Function
    Public Shared Sub pWebRequestPostData(ByVal strUri As String, ByVal strValue As String, ByVal ec As Encoding)

        Dim strReturn As String

        strReturn = fstrWebRequestPostData(strUri, strValue, ec, False)

        Debug.WriteLine("---------+---------+---------+---------+---------+---------+---------+---------+")
        Debug.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & " STRT OF WEB RESPONSE by pWebRequestPostData")
        Debug.WriteLine(strReturn)
        Debug.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & " END OF WEB RESPONSE")
        Debug.WriteLine("")

    End Sub

End Class
