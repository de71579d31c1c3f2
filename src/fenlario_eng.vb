''' <summary>
''' Declares a public class that has no members or code.
''' </summary>
Public Class fenlario_eng
End Class
