''' <summary>
''' Reads a Shift-JIS DXF text file and turns its LINE and CIRCLE entities into CSV rows.
''' fstrReadDxfFileData walks the file line by line and reads the section name after each SECTION
''' marker. A HEADER section is skipped to its ENDSEC, and an ENTITIES section is parsed by
''' fintReadDxfEntities into a string table with one row per entity. Both helpers take the caller's
''' StreamReader and line counter by reference, so each one resumes exactly where the previous one
''' stopped. The filled table is written to a CSV file in the temp folder and is also returned as
''' text.
''' </summary>
Public Class fenlario_dxf
    Friend Shared Function fstrReadDxfFileData(ByVal strFilename As String) As String
        ' The helpers are instance methods, so this Shared entry point needs an instance to call
        ' them.
        Dim c_dxf As New fenlario_dxf
        Dim intReadLineNum As Integer, strResultWork As String

        ' The table is 21 columns by 65537 rows, indexed as (column, record). Records sit in the
        ' last dimension because ReDim Preserve can only change the last one. Columns 1 to 8 hold
        ' the entity type, the layer, and the coordinate or radius values.
        Dim strDxfEntities(20, 65536) As String, intEntitiesNum As Integer
        intReadLineNum = 0

        Dim strMode As String

        'SJIS
        Using sr As New System.IO.StreamReader(strFilename, System.Text.Encoding.GetEncoding(932))

            Do While sr.EndOfStream = False
                strResultWork = sr.ReadLine : intReadLineNum += 1
                Debug.Print(strResultWork)

                ' Lines are compared untrimmed, so a SECTION or section-name line padded with
                ' spaces is not recognized. The two reads below take the group code 2 line and
                ' then the section name.
                If strResultWork.ToUpper = "SECTION" Then
                    strResultWork = sr.ReadLine : intReadLineNum += 1
                    Debug.Print(strResultWork)
                    strResultWork = sr.ReadLine : intReadLineNum += 1
                    Debug.Print(strResultWork)
                    strMode = strResultWork.ToUpper
                    ' Sections other than HEADER and ENTITIES are not consumed here; their lines
                    ' pass through this loop one at a time until the next SECTION.
                    If strMode = "HEADER" Then
                        c_dxf.fstrReadDxfHeader(sr, intReadLineNum)
                    ElseIf strMode = "CLASSES" Then
                    ElseIf strMode = "TABLES" Then
                    ElseIf strMode = "BLOCKS" Then
                    ElseIf strMode = "ENTITIES" Then
                        ' Returns the index of the last filled record and leaves the stream just
                        ' past the ENDSEC of the ENTITIES section.
                        intEntitiesNum = c_dxf.fintReadDxfEntities(sr, strDxfEntities, intReadLineNum)
                        If intEntitiesNum = -999 Then Return ("")
                    ElseIf strMode = "OBJECTS" Then
                    End If
                End If
            Loop

        End Using

        ' Overwrites any earlier output (append is False) and writes Shift-JIS like the input. The
        ' same CSV text is returned.
        Dim sbCsv As New System.Text.StringBuilder
        Using sw As New System.IO.StreamWriter(IO.Path.Combine(IO.Path.GetTempPath, "test_output_dxf-data.csv"), False, System.Text.Encoding.GetEncoding(932))
            Dim i As Integer
            ' The parser never fills row 0, so the first CSV line holds only commas. Without an
            ' ENTITIES section, intEntitiesNum stays 0 and that is the only line.
            For i = 0 To intEntitiesNum
                sbCsv.AppendLine(strDxfEntities(1, i) & "," & strDxfEntities(2, i) & "," & strDxfEntities(3, i) & "," & strDxfEntities(4, i) & "," & strDxfEntities(5, i) & "," & strDxfEntities(6, i) & "," & strDxfEntities(7, i) & "," & strDxfEntities(8, i) & ",")
            Next
            sw.Write(sbCsv.ToString)
        End Using
        Return sbCsv.ToString

    End Function

    ''' <summary>
    ''' Reads trimmed lines until one equals ENDSEC in any letter case, then returns an empty
    ''' string; header values are discarded. If the file ends first, ReadLine gives Nothing and Trim
    ''' throws.
    ''' </summary>
    Friend Function fstrReadDxfHeader(ByRef sr As IO.StreamReader, ByRef intReadLineNum As Integer) As String
        Dim strWork As String
        Do
            strWork = sr.ReadLine.Trim : intReadLineNum += 1
            If strWork.ToUpper = "ENDSEC" Then Exit Do
        Loop
        Return ("")
    End Function

    Private Sub pReadDxfClasses(ByRef sr As IO.StreamReader)
    End Sub
    Private Sub pReadDxfTables(ByRef sr As IO.StreamReader)
    End Sub
    Private Sub pReadDxfBlocks(ByRef sr As IO.StreamReader)
    End Sub

    ''' <summary>
    ''' Each outer pass reads one entity name, starting right after the section name, until ENDSEC.
    ''' Code lines are trimmed before matching, but value lines are stored as read. The table is
    ''' resized in place and trimmed at the end, so its upper bound equals the returned record
    ''' count.
    ''' </summary>
    Private Function fintReadDxfEntities(ByRef sr As IO.StreamReader, ByRef strEntities(,) As String, ByRef intReadLineNum As Integer) As Integer
        'strEntities() : エンティティ変換先のバッファー=出力先
        'intReadLineNum : 入力ファイルから読み込んだ行数のモニター(＝最後に処理したレッドラインの行番号)

        Dim intEntityRecordNum As Integer                  'Entities内のレコード数
        Dim intCheck As Integer, LineCount As Integer, CircleCount As Integer       'intCheck : (処理中の)エンティティーのレコード数チェック, LineCount : LINEエンティティーの個数, CircleCount : CIRCLEエンティティーの個数

        Dim strName As String = ""              'strWork(=読み込んだ内容)を個別のプロパティーに分類する際一時的に保存する
        Dim strWork As String                   'テキストファイルから読み込んだデータ

        intEntityRecordNum = 0
        Do
            strWork = sr.ReadLine.Trim : intReadLineNum += 1

            intEntityRecordNum += 1
            ' Grows the table before the index runs off the end. With 21 by 65537 cells, Length /
            ' 21 is 65537, so when the record number reaches 65537 the upper bound becomes 65537 +
            ' 65536 = 131073.
            If intEntityRecordNum = CType(strEntities.Length / 21, Integer) Then
                ReDim Preserve strEntities(20, CType(strEntities.Length / 21, Integer) + 65536)
            End If
            ' The name is stored before its type is known; names that are not handled are cleared
            ' below and their slot is reused.
            strEntities(1, intEntityRecordNum) = strWork

            Select Case strWork

                Case "LINE"
                    LineCount += 1
                    intCheck = 0
                    ' Each pass reads one group code and, unless it is 0, its value. The 0 that
                    ' ends the loop is the code line that starts the next entity, so the next
                    ' outer pass reads that entity's name.
                    Do
                        intCheck += 1
                        strWork = sr.ReadLine.Trim : intReadLineNum += 1
                        Select Case strWork
                            Case "5"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "330"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "100"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "8"
                                ' Group 8 is the layer. Groups 10, 20 and 30 fill columns 3 to 5
                                ' with the start point, and 11, 21 and 31 fill columns 6 to 8 with
                                ' the end point.
                                strEntities(2, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "10"
                                strEntities(3, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "20"
                                strEntities(4, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "30"
                                strEntities(5, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "11"
                                strEntities(6, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "21"
                                strEntities(7, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "31"
                                strEntities(8, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1

                            Case "0"

                            Case Else
                                ' Unknown codes still consume their value line so that codes and
                                ' values stay paired; a skipped value goes to strName, so a value of
                                ' 0 is not taken for the end of the entity.
                                strName = sr.ReadLine : intReadLineNum += 1

                        End Select
                    Loop While strWork <> "0"
                    Debug.Print("LINE : intCount = " & intEntityRecordNum & ", intCheck = " & intCheck)
                    ' intCheck counts the code lines read, including the closing 0. A count other
                    ' than 9 only prints a marker line, and parsing goes on.
                    If intCheck <> 9 Then
                        Debug.Print("**************************************************")
                    End If

                Case "CIRCLE"
                    intCheck = 0 : CircleCount += 1
                    Do
                        intCheck += 1
                        strWork = sr.ReadLine.Trim : intReadLineNum += 1
                        Select Case strWork
                            Case "5"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "330"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "100"
                                strName = sr.ReadLine : intReadLineNum += 1
                            Case "8"
                                ' For a circle, columns 3 to 5 take the centre and column 6 takes
                                ' the radius from group 40; columns 7 and 8 stay empty.
                                strEntities(2, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "10"
                                strEntities(3, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "20"
                                strEntities(4, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "30"
                                strEntities(5, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "40"
                                strEntities(6, intEntityRecordNum) = sr.ReadLine : intReadLineNum += 1
                            Case "0"

                            Case Else
                                strName = sr.ReadLine : intReadLineNum += 1

                        End Select
                    Loop While strWork <> "0"
                    Debug.Print("CIRCLE : intCount = " & intEntityRecordNum & ", intCheck = " & intCheck)
                    ' Same debug check, expecting 7 code lines for a circle.
                    If intCheck <> 7 Then
                        Debug.Print("**************************************************")
                    End If

                Case Else
                    ' Undoes the increment so the next name reuses this slot, which keeps the
                    ' record count equal to the number of LINE and CIRCLE entities found.
                    strEntities(1, intEntityRecordNum) = Nothing
                    intEntityRecordNum -= 1
                    ' Any other entity's code/value pairs are skipped up to the 0 before the next
                    ' entity; the 0 that opens the section and ENDSEC are lines of their own.
                    If strWork <> "0" AndAlso strWork.ToUpper <> "ENDSEC" Then
                        Do
                            strWork = sr.ReadLine.Trim : intReadLineNum += 1
                            If strWork <> "0" Then strName = sr.ReadLine : intReadLineNum += 1
                        Loop While strWork <> "0"
                    End If

            End Select

            Debug.Print(intEntityRecordNum & " : " & strWork & "    " & strName)

        Loop While strWork.ToUpper <> "ENDSEC"

        ' Shrinks the table so its last index is the last entity; with no entities it keeps only
        ' row 0.
        ReDim Preserve strEntities(20, intEntityRecordNum)
        Return (intEntityRecordNum)

    End Function

    Private Sub pReadDxfObjects(ByRef sr As IO.StreamReader)
    End Sub

End Class
