Public Class fenlario_api_ptr2
    '-------------------------------------------------------------------------
    ' プリンタ依存機能
    '-------------------------------------------------------------------------
    ' Strings that may be Nothing go as plain ANSI pointers: Mono's marshalling of VB's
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

    Public Declare Sub MoveMemory Lib "kernel32.dll" _
        Alias "RtlMoveMemory" _
        (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal Destination As String, _
        <Runtime.InteropServices.Out()> ByVal Source As Byte, _
        ByVal Length As Long)

    Public Const DC_PAPERS As Integer = 2
    Public Const DC_BINS As Integer = 6
    Public Const DC_BINNAMES As Integer = 12
    Public Const DC_PAPERNAMES As Integer = 16

    Public Sub SetPaperBinComboBox(ByVal strPrinterName As String)
        'IntPtrは互換性に問題 2009/04
        Dim strBin As String = ""
        Dim sPort As String = Nothing
        Dim strPA As String
        Dim lngCntA As Long
        Dim lngrc As Long
        Dim lngFindPosition As Long = -1

        lngrc = DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, _
            Nothing, IntPtr.Zero)
        If lngrc < 1 Then Exit Sub

        Dim PPN(64, lngrc - 1) As Byte
        Dim ps(lngrc - 1) As Short
        sPort = Nothing
        DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, ps, IntPtr.Zero)

        sPort = Nothing
        DeviceCapabilitiesName(strPrinterName, sPort, DC_PAPERNAMES, _
                                    PPN, IntPtr.Zero)

        For lngCntA = 0 To lngrc - 1
            MsgBox(ps(lngCntA))
            MoveMemory(strPA, PPN(0, lngCntA), 24)
            MsgBox(strPA)
        Next
    End Sub
End Class
