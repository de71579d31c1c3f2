''' <summary>
''' Checks paper lookups against the printer named "mivarex Printer": kind numbers by paper name and
''' names by kind number, with 0 or an empty string for an unknown paper or printer. It also checks
''' the message boxes that SetPaperBinComboBox raises for each kind and name, captured by Answer and
''' cut to the text after the first "|".
''' </summary>
Public Class PrinterTests

    Private Const Printer As String = "mivarex Printer"

    <Fact>
    Public Sub PaperKindsAndNamesComeFromThePrinter()
        Assert.Equal(9, fenlario_api_ptr.fintGetPaperKind_W32(Printer, "A4"))
        Assert.Equal(43, fenlario_api_ptr.fintGetPaperKind_W32(Printer, "はがき"))
        Assert.Equal(0, fenlario_api_ptr.fintGetPaperKind_W32(Printer, "A3"))
        Assert.Equal(0, fenlario_api_ptr.fintGetPaperKind_W32("No Such Printer", "A4"))
        Assert.Equal("B5 (JIS)", fenlario_api_ptr.fstrGetPaperName_W32(Printer, 13))
        Assert.Equal("はがき", fenlario_api_ptr.fstrGetPaperName_W32(Printer, 43))
        Assert.Equal("", fenlario_api_ptr.fstrGetPaperName_W32(Printer, 8))
    End Sub

    <Fact>
    Public Sub PaperBinBoxesShowEachKindAndName()
        Dim texts = Answer(DialogResult.OK, Sub() Call New fenlario_api_ptr2().SetPaperBinComboBox(Printer)) _
            .Select(Function(box) box.Substring(box.IndexOf("|"c) + 1))
        Assert.Equal({"1", "Letter", "9", "A4", "13", "B5 (JIS)", "43", "はがき"}, texts)
        Assert.Empty(Answer(DialogResult.OK, Sub() Call New fenlario_api_ptr2().SetPaperBinComboBox("No Such Printer")))
    End Sub

End Class
