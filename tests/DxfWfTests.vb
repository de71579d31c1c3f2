''' <summary>
''' Checks three helpers: reading a small DXF drawing into CSV text, the question asked about
''' unsaved data, and the key-name list for a combo box. The DXF file is written in code page 932 to
''' the temp folder, and the test expects the same CSV both returned and written there as
''' test_output_dxf-data.csv. Message boxes are answered through Answer, which returns what was
''' shown.
''' </summary>
Public Class DxfWfTests

    <Fact>
    Public Sub DxfLinesAndCirclesBecomeCsvRows()
        Dim dxf As String = Path.Combine(Path.GetTempPath, "mivarex-test.dxf")
        Dim lines() As String = {
            "0", "SECTION", "2", "HEADER", "9", "$ACADVER", "1", "AC1015", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "5", "2A", "100", "AcDbLine", "8", "壁", "62", "0", "10", "1.0", "20", "2.0", "30", "0.0", "11", "4.0", "21", "6.0", "31", "0.0",
            "0", "TEXT", "8", "0", "1", "note",
            "0", "CIRCLE", "8", "穴", "10", "5.0", "20", "5.0", "30", "0.0", "40", "2.5",
            "0", "ENDSEC", "0", "EOF"}
        File.WriteAllLines(dxf, lines, Encoding.GetEncoding(932))
        ' A skipped value of 0 (the colour 62) does not end the LINE.
        Dim csv As String = fenlario_dxf.fstrReadDxfFileData(dxf)
        ' Each row has nine fields, eight commas, starting with an empty first row. TEXT is
        ' dropped, and a circle leaves its last three fields empty.
        Assert.Equal(String.Join(Environment.NewLine, {",,,,,,,,", "LINE,壁,1.0,2.0,0.0,4.0,6.0,0.0,", "CIRCLE,穴,5.0,5.0,0.0,2.5,,,", ""}), csv)
        Assert.Equal(csv, File.ReadAllText(Path.Combine(Path.GetTempPath, "test_output_dxf-data.csv"), Encoding.GetEncoding(932)))
    End Sub

    <Fact>
    Public Sub VerifySaveAsksOnlyWhenUnsaved()
        Dim result As DialogResult
        Dim seen = Answer(DialogResult.Cancel, Sub() result = fenlario_wf.fdrVerifySave(True, "編集"))
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal("編集|データが保存されていません。" & vbCrLf & "保存しますか。", Assert.Single(seen))
        seen = Answer(DialogResult.Yes, Sub() result = fenlario_wf.fdrVerifySave(False, "編集"))
        ' With nothing unsaved, no box appears and the result is No, whatever reply Answer holds
        ' ready.
        Assert.Equal(DialogResult.No, result)
        Assert.Empty(seen)
    End Sub

    <Fact>
    Public Sub KeyListHoldsMouseModifierAndKeyNames()
        Using cmb As New ComboBox
            cmb.Items.Add("old")
            fenlario_wf.pAddKeyList(cmb)
            Assert.Equal(58, cmb.Items.Count)
            Assert.Equal({"なし", "左クリック", "右クリック", "Alt", "Ctrl"}, cmb.Items.Cast(Of String).Take(5))
            Assert.Equal("F12", cmb.Items(21))
            Assert.Equal("Z", cmb.Items(57))
        End Using
    End Sub

End Class
