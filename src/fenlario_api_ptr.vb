''' <summary>
''' Maps between a printer's paper names and its numeric paper codes using the Win32
''' DeviceCapabilities call. Both public functions follow the same steps. They ask the driver for
''' the paper count, then fill a Short array of paper codes and a count-by-64 byte array of names,
''' both in the driver's order, and scan the two in parallel. fintGetPaperKind_W32 goes from name to
''' code and fstrGetPaperName_W32 from code to name, and neither keeps state between calls. Errors
''' are shown in a message box and returned as 0 or an empty string, the same values that mean "not
''' found".
''' </summary>
Public Class fenlario_api_ptr
    '-------------------------------------------------------------------------
    ' 用紙のIndexを取得
    '-------------------------------------------------------------------------
    ' In the two declares that the functions call, pPort goes as a plain ANSI pointer: Mono's
    ' marshalling of VB's by-reference Declare strings throws on Nothing.
    Public Declare Function DeviceCapabilities Lib "winspool.drv" _
    Alias "DeviceCapabilitiesA" _
    (ByVal pDevice As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal pPort As String, _
    ByVal fwCapability As Short, _
    <Runtime.InteropServices.Out()> ByVal pOutput() As Short, _
    ByVal pDevMode As IntPtr) As Integer

    ''' <summary>
    ''' Same DeviceCapabilitiesA entry point, but with a two-dimensional Byte buffer. The array
    ''' reaches the driver as one contiguous row-major block, so each 64-byte row receives one
    ''' null-padded paper name.
    ''' </summary>
    Public Declare Function DeviceCapabilitiesName Lib "winspool.drv" _
    Alias "DeviceCapabilitiesA" _
    (ByVal pDevice As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal pPort As String, _
    ByVal fwCapability As Short, _
    <Runtime.InteropServices.Out()> ByVal pOutput(,) As Byte, _
    ByVal pDevMode As IntPtr) As Integer

    Public Declare Function DeviceCapabilitiesSize Lib "winspool.drv" _
    Alias "DeviceCapabilitiesA" _
    (ByVal pDevice As String, _
    ByVal pPort As String, _
    ByVal fwCapability As Short, _
    <Runtime.InteropServices.Out()> ByVal pOutput(,) As Short, _
    ByVal pDevMode As IntPtr) As Integer

    Public Declare Sub MoveMemory Lib "kernel32.dll" _
    Alias "RtlMoveMemory" _
    (ByVal Destination As String, _
    <Runtime.InteropServices.Out()> ByVal Source As Byte, _
    ByVal Length As Long)

    ''' <summary>
    ''' Selectors for fwCapability: DC_PAPERS yields one Short code per paper and DC_PAPERNAMES one
    ''' 64-byte name per paper, and the lookups rely on both lists sharing the driver's order.
    ''' </summary>
    Public Const DC_PAPERS As Integer = 2
    Public Const DC_PAPERSIZE As Integer = 3
    Public Const DC_BINS As Integer = 6
    Public Const DC_BINNAMES As Integer = 12
    Public Const DC_PAPERNAMES As Integer = 16

    Public Shared Function fintGetPaperKind_W32(ByVal strPrinterName As String, _
                                            ByVal strPaperName As String) As Integer
        Try
            'IntPtrは互換性に問題 2009/04

            Dim sPort As String = Nothing
            Dim lngrc As Long

            ' A Nothing output buffer makes the call return only the number of papers, which sizes
            ' both arrays below; a result of 0 or -1 skips straight to the not-found return.
            lngrc = DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, Nothing, IntPtr.Zero)

            If lngrc >= 1 Then
                ' VB upper bounds are inclusive, so 5 papers give PS(0) to PS(4).
                Dim PS(lngrc - 1) As Short
                sPort = Nothing
                DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, PS, IntPtr.Zero)

                Dim PPN(lngrc - 1, 63) As Byte
                sPort = Nothing
                DeviceCapabilitiesName(strPrinterName, sPort, DC_PAPERNAMES, PPN, IntPtr.Zero)

                Dim PPNB(63) As Byte
                Dim strPaperNameTmp As String
                Dim i As Long
                Dim j As Integer
                For i = 0 To lngrc - 1
                    For j = 0 To 63
                        PPNB(j) = PPN(i, j)
                    Next

                    ' Code page 932 decodes the ANSI name bytes, and TrimEnd drops the zero
                    ' padding: "A4" followed by 62 NULs becomes "A4", while a name filling all 64
                    ' bytes is kept whole.
                    strPaperNameTmp = System.Text.Encoding.GetEncoding(932).GetString(PPNB).TrimEnd(vbNullChar)
                    ' Whole trimmed names are compared and the first matching row wins; its code
                    ' sits at the same index i in PS.
                    If strPaperNameTmp = strPaperName Then
                        Return PS(i)
                    End If
                Next
            End If
            Return 0    ' 見つからない場合0を返す ※0はセットできないので見つからないと判別
        Catch ex As Exception
            ' Any failure is only shown to the user, so the caller gets 0, the same as no match.
            Dim strMsg As String
            strMsg = "fncintPaperIndexGet Error : " & vbCrLf & ex.Message
            MessageBox.Show(strMsg)
            Return 0
        End Try
    End Function

    Public Shared Function fstrGetPaperName_W32(ByVal strPrinterName As String, _
                                                ByVal intPaperIndex As Integer) As String
        Try
            'IntPtrは互換性に問題 2009/04

            Dim sPort As String = Nothing
            Dim lngrc As Long

            lngrc = DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, Nothing, IntPtr.Zero)

            If lngrc >= 1 Then
                Dim PS(lngrc - 1) As Short
                sPort = Nothing
                DeviceCapabilities(strPrinterName, sPort, DC_PAPERS, PS, IntPtr.Zero)

                Dim PPN(lngrc - 1, 63) As Byte
                sPort = Nothing
                DeviceCapabilitiesName(strPrinterName, sPort, DC_PAPERNAMES, PPN, IntPtr.Zero)

                Dim PPNB(63) As Byte
                Dim strPaperNameTmp As String
                Dim i As Long
                Dim j As Integer
                For i = 0 To lngrc - 1
                    ' Only the first row carrying this code is decoded, so a code listed twice
                    ' returns its first name.
                    If intPaperIndex = PS(i) Then
                        For j = 0 To 63
                            PPNB(j) = PPN(i, j)
                        Next
                        strPaperNameTmp = System.Text.Encoding.GetEncoding(932).GetString(PPNB).TrimEnd(vbNullChar)
                        Return strPaperNameTmp
                    End If
                Next
            End If
            Return ""        ' 見つからない場合空文字を返す
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "fncstrPaperNameGet Error : " & vbCrLf & ex.Message
            MessageBox.Show(strMsg)
            Return ""
        End Try
    End Function
End Class
