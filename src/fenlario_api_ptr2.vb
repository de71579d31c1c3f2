Public Class fenlario_api_ptr2
    '-------------------------------------------------------------------------
    ' プリンタ依存機能
    '-------------------------------------------------------------------------
    ' pPort, which may be Nothing, goes as a plain ANSI pointer: Mono's marshalling of VB's
    ' by-reference Declare strings throws on Nothing.
    Public Declare Function DeviceCapabilities Lib "winspool.drv" _
        Alias "DeviceCapabilitiesA" _
        (ByVal pDevice As String, _
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal pPort As String, _
        ByVal fwCapability As Short, _
        <Runtime.InteropServices.Out()> ByVal pOutput() As Short, _
        ByVal pDevMode As IntPtr) As Integer

    Public Declare Function DeviceCapabilitiesName Lib "winspool.drv" _
        Alias "DeviceCapabilitiesA" _
        (ByVal pDevice As String, _
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal pPort As String, _
        ByVal fwCapability As Short, _
        <Runtime.InteropServices.Out()> ByVal pOutput(,) As Byte, _
        ByVal pDevMode As IntPtr) As Integer

    ' MoveMemory copies between byte buffers: Mono reads a string copied back from native memory
    ' as UTF-8, which a Shift_JIS paper name is not, so the name is decoded from code page 932.
    Public Declare Sub MoveMemory Lib "kernel32.dll" _
        Alias "RtlMoveMemory" _
        (ByRef Destination As Byte, _
        ByRef Source As Byte, _
        ByVal Length As Long)

    Public Const DC_PAPERS As Integer = 2
    Public Const DC_BINS As Integer = 6
    Public Const DC_BINNAMES As Integer = 12
    Public Const DC_PAPERNAMES As Integer = 16

    Public Sub SetPaperBinComboBox(ByVal strPrinterName As String)
        'IntPtrは互換性に問題 2009/04
        Dim sPort As String = Nothing
        Dim strPA As String
        Dim lngCntA As Long
        Dim lngrc As Long

        lngrc = DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, _
            Nothing, IntPtr.Zero)
        If lngrc < 1 Then Exit Sub

        Dim PPN(lngrc - 1, 63) As Byte
        Dim PPNB(23) As Byte
        Dim ps(lngrc - 1) As Short
        sPort = Nothing
        DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, ps, IntPtr.Zero)

        sPort = Nothing
        DeviceCapabilitiesName(strPrinterName, sPort, DC_PAPERNAMES, _
                                    PPN, IntPtr.Zero)

        For lngCntA = 0 To lngrc - 1
            MsgBox(ps(lngCntA))
            MoveMemory(PPNB(0), PPN(lngCntA, 0), 24)
            strPA = System.Text.Encoding.GetEncoding(932).GetString(PPNB).TrimEnd(vbNullChar)
            MsgBox(strPA)
        Next
    End Sub
End Class
