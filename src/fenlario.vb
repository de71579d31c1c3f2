Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Shared helpers with no state, called by the other fenlario_* classes and the dialogs.
''' </summary>
Public Class fenlario

#Region "列挙体"
    ''' <summary>ファイルサイズの単位</summary>
    Enum _FileSizeUnit
        Auto        'B, KB, MB, GB, TB から自動で選ぶ
    End Enum
    ''' <summary>検索の一致条件</summary>
    Enum _MatchCondition
        Equal
    End Enum
#End Region

#Region "バイト単位の文字列操作"
    ''' <summary>
    ''' The length of the text in bytes of the given code page.
    ''' </summary>
    Public Shared Function LenB(ByVal text As String, ByVal codePage As Integer) As Long
        Return Encoding.GetEncoding(codePage).GetByteCount(text)
    End Function

    ''' <summary>
    ''' The characters that lie wholly within byteLength bytes from byte start (counted from 1).
    ''' A character that the end would cut in half is left out.
    ''' </summary>
    Public Shared Function MidB(ByVal text As String, ByVal start As Integer, _
                                ByVal byteLength As Integer, ByVal codePage As Integer) As String
        Dim ec As Encoding = Encoding.GetEncoding(codePage)
        Dim sb As New StringBuilder
        Dim pos As Integer = 1
        For Each ch As Char In text
            Dim intSize As Integer = ec.GetByteCount(ch.ToString)
            If pos >= start AndAlso pos + intSize <= start + byteLength Then
                sb.Append(ch)
            End If
            pos += intSize
        Next
        Return sb.ToString
    End Function
#End Region

#Region "ファイル情報"
    ''' <summary>
    ''' The size of the file; Auto picks the largest unit in which it is at least 1, with at
    ''' most one decimal. Example: 1,536 bytes with kilo 1024 gives "1.5 KB".
    ''' </summary>
    Public Shared Function fstrGetFileSize(ByVal strFilename As String, ByVal unit As _FileSizeUnit, _
                                           ByVal blnWithUnit As Boolean, ByVal kilo As Single) As String
        Dim strUnits() As String = {"B", "KB", "MB", "GB", "TB"}
        Dim dblSize As Double = New FileInfo(strFilename).Length
        Dim intUnit As Integer = 0
        Do While intUnit < strUnits.Length - 1 AndAlso dblSize >= kilo
            dblSize = dblSize / kilo
            intUnit += 1
        Loop
        Dim strSize As String = Math.Round(dblSize, 1).ToString("0.#")
        If blnWithUnit Then
            strSize = strSize & " " & strUnits(intUnit)
        End If
        Return strSize
    End Function

    ''' <summary>
    ''' The 32 hex digits of the file's MD5.
    ''' </summary>
    Public Shared Function fstrMd5File(ByVal strFilename As String, ByVal blnUpperCase As Boolean) As String
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create(), _
              fs As New FileStream(strFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim strHash As String = fstrToHex(md5.ComputeHash(fs))
            If blnUpperCase Then
                Return strHash.ToUpper
            End If
            Return strHash
        End Using
    End Function

    ''' <summary>
    ''' The 32 hex digits of the MD5 of the text's UTF-8 bytes.
    ''' </summary>
    Public Shared Function fstrMd5Text(ByVal text As String) As String
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Return fstrToHex(md5.ComputeHash(Encoding.UTF8.GetBytes(text)))
        End Using
    End Function

    Private Shared Function fstrToHex(ByVal bytes() As Byte) As String
        Dim sb As New StringBuilder
        For Each b As Byte In bytes
            sb.Append(b.ToString("x2"))
        Next
        Return sb.ToString
    End Function
#End Region

#Region "色"
    ''' <summary>
    ''' "#RRGGBB"; alpha is not kept.
    ''' </summary>
    Public Shared Function fstrGetHexColor(ByVal col As Color) As String
        Return "#" & col.R.ToString("X2") & col.G.ToString("X2") & col.B.ToString("X2")
    End Function

    ''' <summary>
    ''' The opaque colour of "#RRGGBB".
    ''' </summary>
    Public Shared Function fcolFromHexColor(ByVal strColor As String) As Color
        Return Color.FromArgb(Convert.ToInt32(strColor.TrimStart("#"c), 16) Or &HFF000000)
    End Function
#End Region

#Region "文字列操作"
    ''' <summary>
    ''' The part before (blnAfter False) or after (True) the first delimiter. Without the
    ''' delimiter, the whole text before and "" after.
    ''' </summary>
    Public Shared Function fstrGetString(ByVal text As String, ByVal delimiter As String, _
                                         ByVal blnAfter As Boolean, ByVal blnTrim As Boolean) As String
        Dim strResult As String
        Dim intPos As Integer = text.IndexOf(delimiter)
        If intPos < 0 Then
            strResult = If(blnAfter, "", text)
        ElseIf blnAfter Then
            strResult = text.Substring(intPos + delimiter.Length)
        Else
            strResult = text.Substring(0, intPos)
        End If
        If blnTrim Then
            strResult = strResult.Trim(" "c)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' The items joined by the delimiter.
    ''' </summary>
    Public Shared Function fstrConvineStringArray(ByVal items() As String, ByVal delimiter As String) As String
        Return String.Join(delimiter, items)
    End Function
#End Region

#Region "配列の検索"
    ''' <summary>
    ''' The indexes of the items equal to value; empty when none.
    ''' </summary>
    Public Shared Function falstGetIndexs(ByVal items() As String, ByVal value As String, _
                                          ByVal condition As _MatchCondition, ByVal blnIgnoreCase As Boolean) As ArrayList
        Dim alstResult As New ArrayList
        For i As Integer = 0 To items.Length - 1
            If String.Compare(items(i), value, blnIgnoreCase) = 0 Then
                alstResult.Add(i)
            End If
        Next
        Return alstResult
    End Function

    ''' <summary>
    ''' The same indexes as falstGetIndexs; Nothing when none.
    ''' </summary>
    Public Shared Function flngGetIndexs(ByVal items() As String, ByVal value As String, _
                                         ByVal condition As _MatchCondition, ByVal blnIgnoreCase As Boolean) As Long()
        Dim alstIndex As ArrayList = falstGetIndexs(items, value, condition, blnIgnoreCase)
        If alstIndex.Count = 0 Then
            Return Nothing
        End If
        Dim lngResult(alstIndex.Count - 1) As Long
        For i As Integer = 0 To alstIndex.Count - 1
            lngResult(i) = alstIndex(i)
        Next
        Return lngResult
    End Function
#End Region

#Region "日付"
    ''' <summary>
    ''' A mail date such as "Tue, 15 Dec 2026 10:20:30 +0900 (JST)" at the start of the text,
    ''' after any line breaks and spaces, as UTC, whatever follows it; other text goes through CDate.
    ''' </summary>
    Public Shared Function fdatCDate(ByVal text As String) As Date
        Dim mch As Match = Regex.Match(text, _
            "^\s*(?:[A-Za-z]+,\s*)?(?<d>\d{1,2})\s+(?<m>[A-Za-z]{3})\s+(?<y>\d{2,4})\s+" _
            & "(?<h>\d{1,2}):(?<n>\d{2})(?::(?<s>\d{2}))?\s*(?<z>[+-]\d{4}|[A-Za-z]+)?")
        Dim strMonths() As String = {"JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}
        Dim intMonth As Integer = Array.IndexOf(strMonths, mch.Groups("m").Value.ToUpper) + 1
        If Not mch.Success OrElse intMonth = 0 Then
            Return CDate(text)
        End If
        Dim intYear As Integer = CInt(mch.Groups("y").Value)
        If intYear < 100 Then
            intYear += If(intYear < 50, 2000, 1900)
        End If
        Dim strZone As String = mch.Groups("z").Value.ToUpper
        Dim intOffset As Integer = 0        '分
        If strZone.StartsWith("+") OrElse strZone.StartsWith("-") Then
            intOffset = CInt(strZone.Substring(1, 2)) * 60 + CInt(strZone.Substring(3, 2))
            If strZone.StartsWith("-") Then intOffset = -intOffset
        Else
            Select Case strZone
                Case "JST" : intOffset = 9 * 60
                Case "EDT" : intOffset = -4 * 60
                Case "EST", "CDT" : intOffset = -5 * 60
                Case "CST", "MDT" : intOffset = -6 * 60
                Case "MST", "PDT" : intOffset = -7 * 60
                Case "PST" : intOffset = -8 * 60
            End Select
        End If
        Dim datResult As New Date(intYear, intMonth, CInt(mch.Groups("d").Value), _
                                  CInt(mch.Groups("h").Value), CInt(mch.Groups("n").Value), _
                                  CInt(Val(mch.Groups("s").Value)), DateTimeKind.Utc)
        Return datResult.AddMinutes(-intOffset)
    End Function
#End Region

End Class
