''' <summary>
''' The library's example: the About box, then the overwrite confirmation for the two files named
''' on the command line (the file to copy, then the file it would overwrite).
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.WriteLine("usage: example.exe FROM_FILE TO_FILE")
            Environment.Exit(2)
        End If

        Using about As New dlgAbout_v3("mivarex example", "1.0", "2026")
            about.ShowDialog()
        End Using

        Using dlg As New dlgVerifyOverWrite("mivarex example", args(0), args(1))
            dlg.ShowDialog()
            Console.WriteLine("OverWrite: " & dlg.OverWrite)
            Console.WriteLine("ShowVerifyMessage: " & dlg.ShowVerifyMessage)
        End Using
    End Sub

End Module
