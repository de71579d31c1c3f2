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
                Dim cout(256) As Char
                len = sr.Read(cout, 0, 256)
                Do While len > 0
                    strLine = New String(cout, 0, len)
                    strSrc = strSrc & strLine
                    len = sr.Read(cout, 0, 256)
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
        Dim britePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strReturn As String

        Try
            If blnConsoleWrite = True Then
                strReturn = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri _
                            & vbCrLf & "    SendData : " & strValue
                Debug.WriteLine(strReturn)
            End If

            postData = "data=" & System.Web.HttpUtility.UrlEncode(strValue, ec)

            britePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = britePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(britePostData, 0, britePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using resStream As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = resStream.ReadToEnd()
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
        Dim britePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strReturn As String
        Dim strBracket As String()
        Dim len As Long
        Dim left As String
        Dim right As String

        Try
            If blnConsoleWrite = True Then
                strReturn = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri _
                            & vbCrLf & "    SendData : " & strValue
                Debug.WriteLine(strReturn)
            End If

            strBracket = strValue.Split(New Char() {"&"c})
            postData = ""
            For len = 0 To strBracket.Length - 1

                left = fenlario.fstrGetString(strBracket(len), "=", False, False)
                right = fenlario.fstrGetString(strBracket(len), "=", True, False)

                postData = postData & "&" & left & "=" & System.Web.HttpUtility.UrlEncode(right, ec)

            Next
            postData = postData.TrimStart(New Char() {"&"c})


            britePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = britePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(britePostData, 0, britePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using resStream As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = resStream.ReadToEnd()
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
        Dim britePostData As Byte()
        Dim req As System.Net.WebRequest
        Dim res As System.Net.WebResponse
        Dim resData As String
        Dim strReturn As String
        Dim i As Long
        Dim len As Long

        Try
            If blnConsoleWrite = True Then
                strReturn = "■fstrWebRequestPostData : ( " & Now.ToString("yyyy/MM/dd HH:mm:ss") & " )" _
                            & vbCrLf & "    Uri      : " & strUri & vbCrLf
                For i = 0 To strValues.Length - 1
                    strReturn = strReturn & "    SendData : " & strValues(i) & vbCrLf
                Next
                Debug.WriteLine(strReturn)
            End If

            postData = ""
            For len = 0 To strValues.Length - 1
                If strValues(len) <> "" Then
                    postData = postData & fenlario.fstrGetString(strValues(len), "=", False, False) & "=" & System.Web.HttpUtility.UrlEncode(fenlario.fstrGetString(strValues(len), "=", True, False), ec) & "&"
                End If
            Next
            postData = postData.TrimEnd(New Char() {"&"c})
            Debug.WriteLine(postData)

            britePostData = System.Text.Encoding.ASCII.GetBytes(postData)

            req = WebRequest.Create(strUri)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = britePostData.Length

            Using reqStream As System.IO.Stream = req.GetRequestStream()
                reqStream.Write(britePostData, 0, britePostData.Length)
            End Using

            res = req.GetResponse()

            resData = ""

            Using resStream As System.IO.StreamReader = New StreamReader(res.GetResponseStream())
                resData = resStream.ReadToEnd()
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
