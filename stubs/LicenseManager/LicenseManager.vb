' Stand-in for the LicenseManager program that fenlario_lm starts. It only appends each command
' line it receives, one a line, to LicenseManager.log beside itself, and always refuses: its
' exit code is 0, which fenlario_lm reads as not activated. It holds no key and activates
' nothing.
Module LicenseManager

    Function Main(ByVal args() As String) As Integer
        Dim log As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseManager.log")
        IO.File.AppendAllText(log, String.Join(" ", args) & vbLf)
        Return 0
    End Function

End Module
