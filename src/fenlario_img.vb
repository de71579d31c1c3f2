' Static Bitmap helpers that join two images one above the other or side by side, trim margins,
' pad an image onto a new canvas, turn it gray, and compare colours or regions. Each join comes in
' two forms with the same size and placement rules: one copies pixels one by one through
' fenlario.fstrGetHexColor strings and back, the other clears a new 32bpp canvas to the blank
' colour and draws both images onto it. The colour-based trims measure how many edge rows or
' columns match a margin colour, scored by fdblGetColorRatio, and hand those counts to the
' fixed-count trim, which does the cropping. The trims and the resize take ownership of the bitmap
' passed in: when they return a new bitmap they dispose the input, so callers must keep only the
' returned one.
Imports System.Drawing

Public Class fenlario_img

#Region "画像連結（上下）"
    ''' <summary>
    ''' ２つの画像を上下に連結する
    ''' </summary>
    ''' <param name="BmpUpper">上側のBitmap</param>
    ''' <param name="BmpLower">下側のBitmap</param>
    ''' <param name="Align">そろえかた</param>
    ''' <param name="Adjust">サイズ調節</param>
    ''' <param name="colBlank">余白の色</param>
    ''' <returns>出来上がったBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpCombineBmpV(ByVal BmpUpper As Bitmap, _
                                            ByVal BmpLower As Bitmap, _
                                            ByVal Align As _ImageAlignH, _
                                            ByVal Adjust As _AdjustSize, _
                                            ByVal colBlank As Color) As Bitmap
        ' Stacks BmpUpper over BmpLower. The result is SumW wide and height_upper + height_lower
        ' tall. Each image is shifted horizontally by its offset inside that width, and columns
        ' that fall outside an image get colBlank; with SameSmall the wider image is cut to fit.
        ' Pixels pass through three string arrays, one per source and one for the result, and the
        ' result array is then written back with SetPixel.
        Dim i, j As Integer
        Dim SumW As Integer

        Dim width_upper As Integer = BmpUpper.Width
        Dim height_upper As Integer = BmpUpper.Height
        Dim width_lower As Integer = BmpLower.Width
        Dim height_lower As Integer = BmpLower.Height

        'サイズの調節
        Select Case Adjust
            ' Only the width is adjusted here; the result height is always the sum of both
            ' heights. For widths 80 and 120, SameSmall gives 80 and SameBig gives 120.
            Case _AdjustSize.SameSmall
                SumW = Math.Min(width_upper, width_lower)
            Case _AdjustSize.SameBig
                SumW = Math.Max(width_upper, width_lower)
        End Select
        'あまった分は真ん中に来るように計算
        Dim ofst_upper As Integer = 0
        Dim ofst_lower As Integer = 0
        ' The _C offsets are vertical shifts inside each image's band; they stay 0, so each image
        ' begins at the top of its own band.
        Dim ofst_upper_C As Integer = 0
        Dim ofst_lower_C As Integer = 0
        Select Case Align
            Case _ImageAlignH.Left
                ofst_upper = 0
                ofst_lower = 0
            Case _ImageAlignH.Center
                ' CInt rounds halves to even: a width of 7 in SumW 10 gives (10 - 7) / 2 = 1.5,
                ' rounded to 2, and a width of 5 gives 2.5, also rounded to 2. With SameSmall the
                ' offset of the wider image is negative, e.g. 120 in 80 gives -20, so 20 columns
                ' are cut from each side of it.
                ofst_upper = CInt((SumW - width_upper) / 2)
                ofst_lower = CInt((SumW - width_lower) / 2)
            Case _ImageAlignH.Right
                ' Right puts each image's last column at SumW - 1; a negative offset cuts columns
                ' from the wider image's left side.
                ofst_upper = SumW - width_upper
                ofst_lower = SumW - width_lower
        End Select

        ' VB array bounds are upper indexes, so width - 1 and height - 1 give exactly one element
        ' per pixel, indexed (x, y).
        Dim BmpUpper_Original(width_upper - 1, height_upper - 1) As String
        'Bitmap→stringへ
        For i = 0 To width_upper - 1
            For j = 0 To height_upper - 1
                ' Every pixel goes through fenlario.fstrGetHexColor here and back through
                ' fenlario.fcolFromHexColor below, so the result keeps only what that string form
                ' holds.
                BmpUpper_Original(i, j) = fenlario.fstrGetHexColor(BmpUpper.GetPixel(i, j))
            Next
        Next
        Dim BmpLower_Original(width_lower - 1, height_lower - 1) As String
        'Bitmap→stringへ
        For i = 0 To width_lower - 1
            For j = 0 To height_lower - 1
                BmpLower_Original(i, j) = fenlario.fstrGetHexColor(BmpLower.GetPixel(i, j))
            Next
        Next

        Dim BmpCombine(SumW - 1, height_upper + height_lower - 1) As String
        ' For each result column, rows 0 to height_upper - 1 are filled from the upper image and
        ' the following height_lower rows from the lower one.
        For i = 0 To SumW - 1
            For j = 0 To height_upper - 1
                ' Removing the offset maps a result position back to a source pixel; with
                ' ofst_upper 20, result column 25 reads upper column 5 and result columns 0 to 19
                ' are blank.
                Dim pos_upper_x As Integer = i - ofst_upper
                Dim pos_upper_y As Integer = j - ofst_upper_C
                ' A source position past either upper edge or below 0 lies outside the image and
                ' gets colBlank; only positions passing both checks are copied.
                If Not (pos_upper_x <= width_upper - 1 AndAlso pos_upper_y <= height_upper - 1) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                ElseIf Not (pos_upper_x >= 0 AndAlso pos_upper_y >= 0) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                Else
                    BmpCombine(i, j) = BmpUpper_Original(pos_upper_x, pos_upper_y)
                End If
            Next
            For j = height_upper To height_upper + height_lower - 1
                Dim pos_lower_x As Integer = i - ofst_lower
                ' height_upper is subtracted so that the lower image's row 0 lands on result row
                ' height_upper.
                Dim pos_lower_y As Integer = j - ofst_lower_C - height_upper
                If Not (pos_lower_x <= width_lower - 1 AndAlso pos_lower_y <= height_lower - 1) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                ElseIf Not (pos_lower_x >= 0 AndAlso pos_lower_y >= 0) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                Else
                    BmpCombine(i, j) = BmpLower_Original(pos_lower_x, pos_lower_y)
                End If
            Next
        Next

        ' The array's two lengths, SumW and the summed height, set the new bitmap's size; it is
        ' built with the default Bitmap pixel format, 32bpp ARGB.
        Dim BmpNew As New Bitmap(BmpCombine.GetLength(0), BmpCombine.GetLength(1))

        For i = 0 To BmpCombine.GetLength(0) - 1
            For j = 0 To BmpCombine.GetLength(1) - 1
                Dim c As Color = fenlario.fcolFromHexColor(BmpCombine(i, j))
                BmpNew.SetPixel(i, j, c)
            Next
        Next
        Return BmpNew

    End Function
#End Region

#Region "画像連結（上下・２）"
    ''' <summary>
    ''' Builds the same stack as fbmpCombineBmpV by drawing. The canvas is SumW by SumH and cleared
    ''' to colBlank, and each image is drawn at its full size at its x offset, so anything outside
    ''' the canvas is clipped and uncovered areas keep colBlank. The canvas is 32bpp ARGB, so
    ''' colBlank's alpha is kept. The input bitmaps are not disposed here.
    ''' </summary>
    Public Shared Function fbmpCombineBmpV2(ByVal BmpUpper As Bitmap, _
                                            ByVal BmpLower As Bitmap, _
                                            ByVal Align As _ImageAlignH, _
                                            ByVal Adjust As _AdjustSize, _
                                            ByVal colBlank As Color) As Bitmap
        Dim SumW, SumH As Integer

        Dim width_upper As Integer = BmpUpper.Width
        Dim height_upper As Integer = BmpUpper.Height
        Dim width_lower As Integer = BmpLower.Width
        Dim height_lower As Integer = BmpLower.Height

        'サイズの調節
        Select Case Adjust
            Case _AdjustSize.SameSmall
                SumW = Math.Min(width_upper, width_lower)
            Case _AdjustSize.SameBig
                SumW = Math.Max(width_upper, width_lower)
        End Select
        SumH = height_upper + height_lower
        'あまった分は真ん中に来るように計算
        Dim x_upper As Single
        Dim x_lower As Single
        Select Case Align
            Case _ImageAlignH.Left
                x_upper = 0
                x_lower = 0
            Case _ImageAlignH.Center
                ' These offsets are Single, so Center can place an image at a half pixel, e.g. (10
                ' - 7) / 2 = 1.5, where fbmpCombineBmpV rounds to a whole column.
                x_upper = (SumW - width_upper) / 2
                x_lower = (SumW - width_lower) / 2
            Case _ImageAlignH.Right
                x_upper = SumW - width_upper
                x_lower = SumW - width_lower
        End Select
        Dim y_upper As Single = 0
        ' The lower image starts directly under the upper one, with no gap.
        Dim y_lower As Single = y_upper + height_upper

        Dim bmpNew As New Bitmap(SumW, SumH, Imaging.PixelFormat.Format32bppArgb)
        Dim gn As Graphics = Graphics.FromImage(bmpNew)
        gn.Clear(colBlank)
        gn.DrawImage(BmpUpper, x_upper, y_upper, BmpUpper.Width, BmpUpper.Height)
        gn.DrawImage(BmpLower, x_lower, y_lower, BmpLower.Width, BmpLower.Height)
        ' The Graphics is released before returning, and the caller owns bmpNew.
        gn.Dispose()
        Return bmpNew
    End Function
#End Region

#Region "画像連結（左右）"
    ''' <summary>
    ''' Joins BmpLeft and BmpRight side by side, mirroring fbmpCombineBmpV with the axes swapped.
    ''' The result is width_left + width_right wide and SumH tall, the size adjustment acts on
    ''' height, and Align shifts each image vertically inside SumH.
    ''' </summary>
    Public Shared Function fbmpCombineBmpH(ByVal BmpLeft As Bitmap, _
                                            ByVal BmpRight As Bitmap, _
                                            ByVal Align As _ImageAlignV, _
                                            ByVal Adjust As _AdjustSize, _
                                            ByVal colBlank As Color) As Bitmap
        Dim i, j As Integer
        Dim SumH As Integer

        Dim width_left As Integer = BmpLeft.Width
        Dim height_left As Integer = BmpLeft.Height
        Dim width_right As Integer = BmpRight.Width
        Dim height_right As Integer = BmpRight.Height

        'サイズの調節
        Select Case Adjust
            Case _AdjustSize.SameSmall
                SumH = Math.Min(height_left, height_right)
            Case _AdjustSize.SameBig
                SumH = Math.Max(height_left, height_right)
        End Select
        'あまった分は真ん中に来るように計算
        Dim ofst_left As Integer = 0
        Dim ofst_right As Integer = 0
        ' These horizontal shifts inside each image's band stay 0, so each image starts at the
        ' left edge of its band.
        Dim ofst_left_C As Integer = 0
        Dim ofst_right_C As Integer = 0
        Select Case Align
            Case _ImageAlignV.Top
                ofst_left = 0
                ofst_right = 0
            Case _ImageAlignV.Center
                ' As in the vertical join, CInt rounds halves to even, and SameSmall makes the
                ' taller image's offset negative, so rows are cut from its top and bottom.
                ofst_left = CInt((SumH - height_left) / 2)
                ofst_right = CInt((SumH - height_right) / 2)
            Case _ImageAlignV.Bottom
                ofst_left = SumH - height_left
                ofst_right = SumH - height_right
        End Select

        Dim BmpLeft_Original(width_left - 1, height_left - 1) As String
        'Bitmap→stringへ
        For i = 0 To width_left - 1
            For j = 0 To height_left - 1
                BmpLeft_Original(i, j) = fenlario.fstrGetHexColor(BmpLeft.GetPixel(i, j))
            Next
        Next
        Dim BmpRight_Original(width_right - 1, height_right - 1) As String
        'Bitmap→stringへ
        For i = 0 To width_right - 1
            For j = 0 To height_right - 1
                BmpRight_Original(i, j) = fenlario.fstrGetHexColor(BmpRight.GetPixel(i, j))
            Next
        Next

        Dim BmpCombine(width_left + width_right - 1, SumH - 1) As String
        ' The outer loop runs over result rows. Within each row, columns 0 to width_left - 1 come
        ' from the left image and the next width_right columns from the right one.
        For j = 0 To SumH - 1
            For i = 0 To width_left - 1
                Dim pos_left_x As Integer = i - ofst_left_C
                ' With ofst_left 3, result row 3 reads left-image row 0, and result rows 0 to 2
                ' are blank in that band.
                Dim pos_left_y As Integer = j - ofst_left
                If Not (pos_left_x <= width_left - 1 AndAlso pos_left_y <= height_left - 1) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                ElseIf Not (pos_left_x >= 0 AndAlso pos_left_y >= 0) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                Else
                    BmpCombine(i, j) = BmpLeft_Original(pos_left_x, pos_left_y)
                End If
            Next
            For i = width_left To width_left + width_right - 1
                ' width_left is subtracted so that the right image's column 0 lands on result
                ' column width_left.
                Dim pos_right_x As Integer = i - ofst_right_C - width_left
                Dim pos_right_y As Integer = j - ofst_right
                If Not (pos_right_x <= width_right - 1 AndAlso pos_right_y <= height_right - 1) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                ElseIf Not (pos_right_x >= 0 AndAlso pos_right_y >= 0) Then
                    BmpCombine(i, j) = fenlario.fstrGetHexColor(colBlank)
                Else
                    BmpCombine(i, j) = BmpRight_Original(pos_right_x, pos_right_y)
                End If
            Next
        Next

        ' The string grid is turned back into colours one pixel at a time, in a bitmap sized from
        ' the grid's two lengths.
        Dim BmpNew As New Bitmap(BmpCombine.GetLength(0), BmpCombine.GetLength(1))

        For i = 0 To BmpCombine.GetLength(0) - 1
            For j = 0 To BmpCombine.GetLength(1) - 1
                Dim c As Color = fenlario.fcolFromHexColor(BmpCombine(i, j))
                BmpNew.SetPixel(i, j, c)
            Next
        Next
        Return BmpNew

    End Function
#End Region

#Region "画像連結（左右・２）"
    ''' <summary>
    ''' 画像を横に連結する
    ''' </summary>
    ''' <param name="BmpLeft">左側のBitmap</param>
    ''' <param name="BmpRight">右側のBitmap</param>
    ''' <param name="Align">そろえかた</param>
    ''' <param name="Adjust">サイズ調節</param>
    ''' <param name="colBlank">余白の色</param>
    ''' <returns>出来上がったBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpCombineBmpH2(ByVal BmpLeft As Bitmap, _
                                            ByVal BmpRight As Bitmap, _
                                            ByVal Align As _ImageAlignV, _
                                            ByVal Adjust As _AdjustSize, _
                                            ByVal colBlank As Color) As Bitmap
        ' Drawing counterpart of fbmpCombineBmpH. The left image is drawn at x 0 and the right one
        ' at x width_left, each at its full size with its own y offset, on a 32bpp canvas cleared
        ' to colBlank; parts above or below SumH are clipped.
        Dim x_left, x_right, y_left, y_right As Single
        Dim SumW, SumH As Integer

        Dim width_left As Integer = BmpLeft.Width
        Dim height_left As Integer = BmpLeft.Height
        Dim width_right As Integer = BmpRight.Width
        Dim height_right As Integer = BmpRight.Height

        SumW = width_left + width_right
        'サイズの調節
        Select Case Adjust
            Case _AdjustSize.SameSmall
                SumH = Math.Min(height_left, height_right)
            Case _AdjustSize.SameBig
                SumH = Math.Max(height_left, height_right)
        End Select
        'あまった分は真ん中に来るように計算
        Select Case Align
            Case _ImageAlignV.Top
                y_left = 0
                y_right = 0
            Case _ImageAlignV.Center
                ' Fractional offsets are kept, e.g. a height of 7 in SumH 10 gives y 1.5.
                y_left = (SumH - height_left) / 2
                y_right = (SumH - height_right) / 2
            Case _ImageAlignV.Bottom
                y_left = SumH - height_left
                y_right = SumH - height_right
        End Select
        x_left = 0
        x_right = x_left + width_left

        Dim bmpNew As New Bitmap(SumW, SumH, Imaging.PixelFormat.Format32bppArgb)
        Dim gn As Graphics = Graphics.FromImage(bmpNew)
        gn.Clear(colBlank)
        gn.DrawImage(BmpLeft, x_left, y_left, BmpLeft.Width, BmpLeft.Height)
        gn.DrawImage(BmpRight, x_right, y_right, BmpRight.Width, BmpRight.Height)
        gn.Dispose()
        Return bmpNew

    End Function
#End Region

#Region "画像を切り取る"
    ''' <summary>
    ''' 余白を切り取る（座標指定）
    ''' </summary>
    ''' <param name="bmp">Bitmap</param>
    ''' <param name="top">上余白</param>
    ''' <param name="bottom">下余白</param>
    ''' <param name="left">左余白</param>
    ''' <param name="right">右余白</param>
    ''' <returns>出来上がったBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpTrimBmp(ByVal bmp As Bitmap, _
                                        ByVal top As Integer, _
                                        ByVal bottom As Integer, _
                                        ByVal left As Integer, _
                                        ByVal right As Integer) As Bitmap
        ' Cuts the given numbers of pixels from each edge by drawing the whole source at (-left,
        ' -top) on a smaller canvas, which clips everything outside it. For a 100 x 50 image with
        ' left 10 and right 5, the result is 85 wide and source column 10 becomes column 0.
        Dim w_new, h_new As Integer
        w_new = bmp.Width - left - right
        h_new = bmp.Height - top - bottom

        ' When the counts leave no width or height, the input is returned as it is and is not
        ' disposed; the colour-based trims compare references to tell this case apart.
        If w_new <= 0 OrElse h_new <= 0 Then
            'サイズが0なのにtrimしようとしてたら処理をしない　念のため
            Return bmp
        Else
            Dim bmpNew As Bitmap
            bmpNew = New Bitmap(w_new, h_new, Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bmpNew)
            ' The source is drawn at its own pixel size; the new 32bpp canvas is not cleared, so
            ' it starts transparent.
            g.DrawImage(bmp, (0 - left), (0 - top), bmp.Width, bmp.Height)
            g.Dispose()
            ' The input is disposed once it has been copied, so the caller must switch to the
            ' returned bitmap.
            bmp.Dispose()
            Return bmpNew
        End If
    End Function

    ''' <summary>
    ''' 余白を切り取る（色指定）
    ''' </summary>
    ''' <param name="bmp">Bitmap</param>
    ''' <param name="img_side">どこを対象にするか</param>
    ''' <param name="col">余白の色</param>
    ''' <param name="ratio">余白と判断する色の類似率</param>
    ''' <returns>トリミングしたBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpTrimBmp(ByVal bmp As Bitmap, _
                                        ByVal img_side As _ImageSide, _
                                        ByVal col As Color, _
                                        ByVal ratio As Single) As Bitmap
        '画像の縦横の長さを取得する
        Dim w As Integer = bmp.Width
        ' Counts consecutive lines from the chosen edge in which every pixel's fdblGetColorRatio
        ' against col is at least ratio; the first line with any pixel below ratio ends the count.
        ' Only the count for the chosen side becomes nonzero, and the counts are passed to the
        ' fixed-count trim.
        Dim h As Integer = bmp.Height
        Dim w_t, w_b, w_l, w_r As Integer
        Dim tmpcol As Color
        Dim wColorRatio As Double
        'Top, Bottom, Left, Right
        w_t = 0
        w_b = 0
        w_l = 0
        w_r = 0
        Dim interval As Single = 0.05F
        Dim tolerance As Single = 0.01F
        Select Case img_side
            Case _ImageSide.All
                ' All trims the four sides in turn, each call working on the previous result. The
                ' counts here stay 0, so the fixed trim below makes a same-size copy of the
                ' already trimmed bitmap.
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Top, col, ratio)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Bottom, col, ratio)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Left, col, ratio)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Right, col, ratio)
            Case _ImageSide.Top
                ' Rows are tested from the top down. With col opaque white and ratio 0.98, a pixel
                ' of (255, 250, 240) scores about 0.980 and passes, while an opaque black pixel
                ' scores 0.25 and stops the count.
                For j As Integer = 0 To h - 1
                    Dim blnIsMargin As Boolean = True
                    For i As Integer = 0 To w - 1
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            blnIsMargin = False
                            Exit For
                        End If
                    Next
                    If blnIsMargin Then
                        w_t += 1
                    Else
                        Exit For
                    End If
                Next
            Case _ImageSide.Bottom
                ' Rows are counted from the bottom row upward.
                For j As Integer = h - 1 To 0 Step -1
                    Dim blnIsMargin As Boolean = True
                    For i As Integer = 0 To w - 1
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            blnIsMargin = False
                            Exit For
                        End If
                    Next
                    If blnIsMargin Then
                        w_b += 1
                    Else
                        Exit For
                    End If
                Next
            Case _ImageSide.Left
                ' Columns are counted from the left edge, each tested from top to bottom.
                For i As Integer = 0 To w - 1
                    Dim blnIsMargin As Boolean = True
                    For j As Integer = 0 To h - 1
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            blnIsMargin = False
                            Exit For
                        End If
                    Next
                    If blnIsMargin Then
                        w_l += 1
                    Else
                        Exit For
                    End If
                Next
            Case _ImageSide.Right
                ' Columns are counted from the right edge leftward; every pixel tested here is
                ' also written to the debug output with its position and score.
                For i As Integer = w - 1 To 0 Step -1
                    Dim blnIsMargin As Boolean = True
                    For j As Integer = 0 To h - 1
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        System.Diagnostics.Debug.WriteLine(tmpcol.ToString)
                        System.Diagnostics.Debug.WriteLine("x = " & i & vbTab & "  y = " & j & vbTab & "  colratio = " & wColorRatio)
                        If wColorRatio < ratio Then
                            blnIsMargin = False
                            Exit For
                        End If
                    Next
                    If blnIsMargin Then
                        w_r += 1
                    Else
                        Exit For
                    End If
                Next
        End Select
        ' If every line matched, the count equals the full height or width, the fixed trim returns
        ' bmp itself, and bmp is then returned without being disposed.
        Dim bmpNew As Bitmap = fenlario_img.fbmpTrimBmp(bmp, w_t, w_b, w_l, w_r)
        If bmpNew IsNot bmp Then bmp.Dispose()
        Return (bmpNew)
    End Function
    ''' <summary>
    ''' 余白を切り取る（色指定）
    ''' </summary>
    ''' <param name="bmp">Bitmap</param>
    ''' <param name="img_side">どこを対象にするか</param>
    ''' <param name="col">余白の色</param>
    ''' <param name="ratio">余白と判断する色の類似率</param>
    ''' <param name="err_contained">許容する誤差</param>
    ''' <param name="err_permitted">許容する誤差</param>
    ''' <returns>トリミングしたBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpTrimBmp(ByVal bmp As Bitmap, _
                                        ByVal img_side As _ImageSide, _
                                        ByVal col As Color, _
                                        ByVal ratio As Single, _
                                        ByVal err_contained As Single, _
                                        ByVal err_permitted As Single) As Bitmap
        '画像の縦横の長さを取得する
        Dim w As Integer = bmp.Width
        ' err_contained and err_permitted are fractions (0 to 1) of pixels per row or column whose
        ' similarity to col is below ratio. The scan stops at the first line whose fraction
        ' exceeds err_contained, then walks back to the nearest earlier line whose fraction is at
        ' most err_permitted and trims up to and including it. With no line over err_contained,
        ' the walk starts before the first line over err_permitted, or at the last line when there
        ' is none. The passed bitmap is disposed unless it is returned itself.
        Dim h As Integer = bmp.Height
        Dim w_t, w_b, w_l, w_r As Integer
        Dim tmpcol As Color
        Dim wColorRatio As Double
        'Top, Bottom, Left, Right
        w_t = 0
        w_b = 0
        w_l = 0
        w_r = 0
        Select Case img_side
            Case _ImageSide.All
                ' All runs this trim on each side in turn, passing both tolerances through.
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Top, col, ratio, err_contained, err_permitted)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Bottom, col, ratio, err_contained, err_permitted)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Left, col, ratio, err_contained, err_permitted)
                bmp = fenlario_img.fbmpTrimBmp(bmp, _ImageSide.Right, col, ratio, err_contained, err_permitted)
            Case _ImageSide.Top
                Dim sum As Double
                Dim sumc() As Long = New Long(h - 1) {}
                Dim sumsum(h - 1) As Double
                Dim colratio(h - 1) As Double
                Dim avecolratio(h - 1) As Double
                Dim cntr As Long
                ' i_target is the last line the walk back may start from; the start value h - 1
                ' also marks that no row over err_permitted has been seen yet, since j - 1 can
                ' never equal it.
                Dim i_target As Integer = h - 1
                For j As Integer = 0 To h - 1
                    For i As Integer = 0 To w - 1
                        cntr += 1
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            ' sumc(j) counts row j's pixels below ratio; dividing by w turns it
                            ' into that row's fraction.
                            sumc(j) += 1
                            sumsum(j) += wColorRatio
                        End If
                    Next
                    colratio(j) = sumc(j) / w
                    sum += sumsum(j)
                    avecolratio(j) = sum / cntr
                    ' For h 5 with row fractions 0, 0.02, 0.3, 0.6, err_permitted 0.05 and
                    ' err_contained 0.5: row 2 is the first over 0.05 and sets i_target to 1; row
                    ' 3 exceeds 0.5, sets i_target to 2 and ends the scan. Walking back from row
                    ' 2, row 1 at 0.02 is the first within 0.05, so w_t becomes 2 and rows 0 and 1
                    ' are trimmed.
                    If colratio(j) > err_permitted AndAlso i_target = h - 1 Then i_target = j - 1
                    If colratio(j) > err_contained Then
                        i_target = j - 1
                        Exit For
                    End If
                Next
                ' If row 0 already exceeds err_contained, i_target is -1, this loop does not run
                ' and w_t stays 0; the same holds when no row from i_target down is within
                ' err_permitted.
                For i2 As Long = i_target To 0 Step -1
                    If (colratio(i2) <= err_permitted) Then
                        w_t = (i2 + 1)
                        Exit For
                    End If
                Next
            Case _ImageSide.Bottom
                Dim sum As Double
                Dim sumc() As Long = New Long(h - 1) {}
                Dim sumsum(h - 1) As Double
                Dim colratio(h - 1) As Double
                Dim avecolratio(h - 1) As Double
                Dim cntr As Long
                Dim i_target As Integer = h - 1
                For j As Integer = 0 To h - 1
                    For i As Integer = 0 To w - 1
                        cntr += 1
                        ' Row h - 1 - j is read, so index j counts rows up from the bottom edge
                        ' and w_b is measured from there.
                        tmpcol = bmp.GetPixel(i, h - 1 - j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            sumc(j) += 1
                            sumsum(j) += wColorRatio
                        End If
                    Next
                    colratio(j) = sumc(j) / w
                    sum += sumsum(j)
                    avecolratio(j) = sum / cntr
                    If colratio(j) > err_permitted AndAlso i_target = h - 1 Then i_target = j - 1
                    If colratio(j) > err_contained Then
                        i_target = j - 1
                        Exit For
                    End If
                Next
                For i2 As Long = i_target To 0 Step -1
                    If (colratio(i2) <= err_permitted) Then
                        w_b = (i2 + 1)
                        Exit For
                    End If
                Next
            Case _ImageSide.Left
                Dim sum As Double
                Dim sumc() As Long = New Long(w - 1) {}
                Dim sumsum(w - 1) As Double
                Dim colratio(w - 1) As Double
                Dim avecolratio(w - 1) As Double
                Dim cntr As Long
                Dim i_target As Integer = w - 1
                For i As Integer = 0 To w - 1
                    For j As Integer = 0 To h - 1
                        cntr += 1
                        ' Columns are scanned from left to right, and each column's fraction is
                        ' taken over the height h.
                        tmpcol = bmp.GetPixel(i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            sumc(i) += 1
                            sumsum(i) += wColorRatio
                        End If
                    Next
                    colratio(i) = sumc(i) / h
                    sum += sumsum(i)
                    avecolratio(i) = sum / cntr
                    If colratio(i) > err_permitted AndAlso i_target = w - 1 Then i_target = i - 1
                    If colratio(i) > err_contained Then
                        i_target = i - 1
                        Exit For
                    End If
                Next
                For i2 As Long = i_target To 0 Step -1
                    If (colratio(i2) <= err_permitted) Then
                        w_l = (i2 + 1)
                        Exit For
                    End If
                Next
            Case _ImageSide.Right
                Dim sum As Double
                Dim sumc() As Long = New Long(w - 1) {}
                Dim sumsum(w - 1) As Double
                Dim colratio(w - 1) As Double
                Dim avecolratio(w - 1) As Double
                Dim cntr As Long
                Dim i_target As Integer = w - 1
                For i As Integer = 0 To w - 1
                    For j As Integer = 0 To h - 1
                        cntr += 1
                        ' Column w - 1 - i is read, so index i counts columns in from the right
                        ' edge.
                        tmpcol = bmp.GetPixel(w - 1 - i, j)
                        wColorRatio = fenlario_img.fdblGetColorRatio(tmpcol, col)
                        If wColorRatio < ratio Then
                            sumc(i) += 1
                            sumsum(i) += wColorRatio
                        End If
                    Next
                    colratio(i) = sumc(i) / h
                    sum += sumsum(i)
                    avecolratio(i) = sum / cntr
                    If colratio(i) > err_permitted AndAlso i_target = w - 1 Then i_target = i - 1
                    If colratio(i) > err_contained Then
                        i_target = i - 1
                        Exit For
                    End If
                Next
                For i2 As Long = i_target To 0 Step -1
                    If (colratio(i2) <= err_permitted) Then
                        w_r = (i2 + 1)
                        Exit For
                    End If
                Next
        End Select
        ' Every count except the chosen side's is 0. If the trim would remove the whole height or
        ' width, the input comes back unchanged and is not disposed.
        Dim bmpNew As Bitmap = fenlario_img.fbmpTrimBmp(bmp, w_t, w_b, w_l, w_r)
        If bmpNew IsNot bmp Then bmp.Dispose()
        Return (bmpNew)
    End Function

#End Region

#Region "縁取りをして、画像を新しい大きさに合わせる"
    ''' <summary>
    ''' Bitmapの大きさを変更して縁を付ける
    ''' </summary>
    ''' <param name="bmp">縁付けるBitmap</param>
    ''' <param name="width">新しい横幅</param>
    ''' <param name="height">新しい高さ</param>
    ''' <param name="backcolor">縁の色</param>
    ''' <param name="anchor">配置</param>
    ''' <returns>出来上がったBitmap</returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpResizeBmp(ByVal bmp As Bitmap, _
                                        ByVal width As Integer, _
                                        ByVal height As Integer, _
                                        ByVal backcolor As Color, _
                                        ByVal anchor As _ImageAnchor) As Bitmap
        ' Places bmp at its own size on a width x height canvas filled with backcolor, at the
        ' offset picked by anchor; a canvas smaller than the image gives negative offsets that
        ' crop it. A 60 x 40 image on a 100 x 50 canvas with MiddleCenter is drawn at (20, 5).
        ' Non-positive sizes return the input unchanged and undisposed.
        If width <= 0 OrElse height <= 0 Then
            Return bmp
        End If
        Dim bmpNew As Bitmap
        bmpNew = New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bmpNew)
        g.Clear(backcolor)
        Dim x, y As Single
        Select Case anchor
            Case _ImageAnchor.TopLeft
                y = 0 : x = 0
            Case _ImageAnchor.TopCenter
                ' x and y are Single, so an odd size difference gives a half-pixel offset, e.g.
                ' (101 - 60) / 2 = 20.5.
                y = 0 : x = (width - bmp.Width) / 2
            Case _ImageAnchor.TopRight
                y = 0 : x = width - bmp.Width

            Case _ImageAnchor.MiddleLeft
                y = (height - bmp.Height) / 2 : x = 0
            Case _ImageAnchor.MiddleCenter
                y = (height - bmp.Height) / 2 : x = (width - bmp.Width) / 2
            Case _ImageAnchor.MiddleRight
                y = (height - bmp.Height) / 2 : x = width - bmp.Width

            Case _ImageAnchor.BottomLeft
                y = height - bmp.Height : x = 0
            Case _ImageAnchor.BottomCenter
                y = height - bmp.Height : x = (width - bmp.Width) / 2
            Case _ImageAnchor.BottomRight
                y = height - bmp.Height : x = width - bmp.Width
        End Select
        g.DrawImage(bmp, x, y, bmp.Width, bmp.Height)
        g.Dispose()
        ' The input is disposed after drawing, so only the returned bitmap stays usable.
        bmp.Dispose()
        Return bmpNew
    End Function
#End Region

#Region "画像を白黒（8bit）にする"
    ''' <summary>
    ''' 白黒の画像(8bpp) に変換する (速い?)
    ''' </summary>
    ''' <param name="sBmp"></param>
    ''' <returns>
    ''' 変換できたら白黒の画像(8bppグレー)を返し, 失敗したら Nothing を返す.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function fbmpGrayScale(ByVal sBmp As Bitmap) As Bitmap
        ' Copies both bitmaps' locked pixel memory into byte arrays, writes one luminance byte per
        ' pixel into the 8bpp indexed result, then copies both arrays back and unlocks. The source
        ' is locked in its own pixel format, and alpha is never read. For R 200, G 100, B 50 the
        ' value is 59.8 + 58.7 + 5.7 = 124.2, stored as 124.
        Dim sBmpLockObj As Imaging.BitmapData
        Dim dBmpLockObj As Imaging.BitmapData
        Dim sStrideBytes As Integer
        Dim dStrideBytes As Integer
        Dim dBmp As New Bitmap(sBmp.Width, sBmp.Height, _
                               Imaging.PixelFormat.Format8bppIndexed)

        ' A 256-entry gray palette makes each stored byte its own gray level: index 124 shows as
        ' (124, 124, 124).
        Dim gray(255) As Color           '灰色テーブル
        For i As Integer = 0 To 255
            gray(i) = Color.FromArgb(i, i, i)
        Next

        ' The palette is read, filled and assigned back, because changes to the ColorPalette taken
        ' from Palette reach the bitmap only when it is set again.
        Dim dBmpPal As Imaging.ColorPalette = dBmp.Palette
        For i As Integer = 0 To 255
            dBmpPal.Entries(i) = gray(i)
        Next
        dBmp.Palette = dBmpPal

        Dim sBmpScan0 As IntPtr
        Dim sBmpBuf() As Byte
        ' LockBits holds the pixel memory until UnlockBits below; Scan0 and Stride are only valid
        ' in between. Stride is the byte length of one row, padded to a multiple of 4, so it can
        ' exceed the width times the bytes per pixel.
        sBmpLockObj = sBmp.LockBits( _
                    New Rectangle(0, 0, sBmp.Width, sBmp.Height), _
                    Imaging.ImageLockMode.ReadWrite, sBmp.PixelFormat)
        sBmpScan0 = sBmpLockObj.Scan0
        sStrideBytes = sBmpLockObj.Stride * sBmp.Height
        ' ReDim takes the upper bound, so the buffer has one byte more than needed; the copies
        ' move exactly sStrideBytes.
        ReDim sBmpBuf(sStrideBytes)

        Dim dBmpScan0 As IntPtr
        Dim dBmpBuf() As Byte
        dBmpLockObj = dBmp.LockBits( _
                    New Rectangle(0, 0, dBmp.Width, dBmp.Height), _
                    Imaging.ImageLockMode.ReadWrite, dBmp.PixelFormat)
        dBmpScan0 = dBmpLockObj.Scan0
        dStrideBytes = dBmpLockObj.Stride * dBmp.Height
        ReDim dBmpBuf(dStrideBytes)

        Runtime.InteropServices.Marshal.Copy(sBmpScan0, sBmpBuf, 0, sStrideBytes)
        ' The result's bytes are copied in first, so its row padding keeps its existing contents
        ' when the whole buffer is copied back.
        Runtime.InteropServices.Marshal.Copy(dBmpScan0, dBmpBuf, 0, dStrideBytes)

        Dim c As Color
        Dim intPixelBytes As Integer = Image.GetPixelFormatSize(sBmp.PixelFormat) \ 8
        For y As Integer = 0 To sBmp.Height - 1
            For x As Integer = 0 To sBmp.Width - 1
                ' Bytes are read as B, G, R, the memory order GDI+ uses, from pixel (x, y) at
                ' y * Stride + x * the bytes per pixel (3 for 24bpp, 4 for 32bpp), and its result
                ' goes to y * the result's Stride + x.
                Dim i As Integer = y * sBmpLockObj.Stride + x * intPixelBytes
                c = Color.FromArgb(sBmpBuf(i + 2), _
                                   sBmpBuf(i + 1), _
                                   sBmpBuf(i + 0))
                ' The weights sum to 1, so the value stays within 0 to 255; Math.Min keeps any
                ' floating-point excess from overflowing CByte, which rounds to the nearest whole
                ' number.
                dBmpBuf(y * dBmpLockObj.Stride + x) = CByte(Math.Min(c.R * 0.299 + c.G * 0.587 + c.B * 0.114, 255))
            Next
        Next

        ' The loop only reads the source buffer, so copying it back writes the same bytes that
        ' were read.
        Runtime.InteropServices.Marshal.Copy(sBmpBuf, 0, sBmpScan0, sStrideBytes)
        Runtime.InteropServices.Marshal.Copy(dBmpBuf, 0, dBmpScan0, dStrideBytes)

        sBmp.UnlockBits(sBmpLockObj)
        dBmp.UnlockBits(dBmpLockObj)
        ' The source is unlocked but not disposed, and the caller owns dBmp.
        Return dBmp
    End Function


    ''' <summary>
    ''' 白黒の画像(8bpp) に変換する (安定?)
    ''' </summary>
    ''' <param name="bmp">変換するBitmap</param>
    ''' <returns>白黒の画像(8bppグレー)を返し</returns>
    Public Shared Function fbmpGrayScale2(ByVal bmp As Bitmap) As Bitmap
        'ImageAttributesオブジェクトを作成する
        Dim iga As System.Drawing.Imaging.ImageAttributes =
          New System.Drawing.Imaging.ImageAttributes()

        '白黒にする場合は次のようにする
        Dim colorMatrixElements()() As Single = {
            New Single() {0.298912F, 0.298912F, 0.298912F, 0, 0},
            New Single() {0.586611F, 0.586611F, 0.586611F, 0, 0},
          New Single() {0.114478F, 0.114478F, 0.114478F, 0, 0},
          New Single() {0, 0, 0, 1, 0},
          New Single() {0, 0, 0, 0, 1}}
        ' Rows of the matrix weight the input R, G, B, A and a constant term, and columns give the
        ' output R, G, B, A and that term. The first three rows send 0.298912 R + 0.586611 G +
        ' 0.114478 B to each of R, G and B, and alpha passes through unchanged; R 200, G 100, B 50
        ' becomes about 124.2 in every channel.
        Dim cm As System.Drawing.Imaging.ColorMatrix =
          New System.Drawing.Imaging.ColorMatrix(colorMatrixElements)

        'ColorMatrixオブジェクトをImageAttributesオブジェクトに設定する
        iga.SetColorMatrix(cm)

        ' The result is created with Bitmap's default pixel format, 32bpp ARGB, not an indexed
        ' one; the input is not disposed here.
        Dim w, h As Integer
        Dim img As Bitmap
        Dim g As Graphics

        '画像を読み込む
        w = bmp.Width
        h = bmp.Height
        'Bitmapオブジェクトを作成する
        img = New Bitmap(w, h)
        'Graphicsオブジェクトを作成する
        g = Graphics.FromImage(img)

        'ImageAttributesを使用して描画
        g.DrawImage(bmp, New Rectangle(0, 0, w, h), 0, 0, w, h,
            GraphicsUnit.Pixel, iga)

        'リソースを解放する
        g.Dispose()
        ' Both the Graphics and the ImageAttributes are released here, and the caller owns img.
        iga.Dispose()
        Return img
    End Function

#End Region

    '■カラー判定系

#Region "色が同一かどうかを判定する"

    ''' <summary>
    ''' 色が同一かどうかを判定する
    ''' </summary>
    ''' <param name="col1">色1</param>
    ''' <param name="col2">色2</param>
    ''' <param name="range">誤差</param>
    ''' <returns>同一だと判定した場合、True</returns>
    ''' <remarks></remarks>
    Public Shared Function fblnSameColor(ByVal col1 As Color, ByVal col2 As Color, ByVal range As Integer) As Boolean
        ' Each of R, G, B and A in col1 must lie within range of the same channel in col2, bounds
        ' included; the first channel outside its band returns False. With col2.R 100 and range 5,
        ' R 95 to 105 pass. Range 0 demands an exact match, and a negative range leaves every band
        ' empty, so the result is False.
        Dim rmin, rmax, gmin, gmax, bmin, bmax, amin, amax As Integer
        ' The bounds are Integers, so they may pass 0 or 255; col2.R 2 with range 5 gives the band
        ' -3 to 7.
        rmin = col2.R - range : rmax = col2.R + range
        gmin = col2.G - range : gmax = col2.G + range
        bmin = col2.B - range : bmax = col2.B + range
        amin = col2.A - range : amax = col2.A + range
        If col1.R >= rmin AndAlso col1.R <= rmax Then
        Else
            Return False
        End If
        If col1.G >= gmin AndAlso col1.G <= gmax Then
        Else
            Return False
        End If
        If col1.B >= bmin AndAlso col1.B <= bmax Then
        Else
            Return False
        End If
        If col1.A >= amin AndAlso col1.A <= amax Then
        Else
            Return False
        End If
        Return True
    End Function
#End Region

#Region "色の類似率を算出"
    ''' <summary>
    ''' Scores similarity from 0 to 1 as the mean of 1 - |difference| / 255 over R, G, B and A;
    ''' identical colours give 1 and swapping the arguments gives the same score. Opaque white
    ''' against (255, 250, 240) gives (1 + 0.980 + 0.941 + 1) / 4, about 0.980; opaque black against
    ''' opaque white gives 0.25.
    ''' </summary>
    Public Shared Function fdblGetColorRatio(ByVal col1 As Color, ByVal col2 As Color) As Double
        Dim a_r, a_g, a_b, a_a As Double
        Dim wColorRatio As Double
        ' The channels are converted to Integer first, so the difference can be negative before
        ' Math.Abs.
        a_r = Math.Abs(CInt(col1.R) - CInt(col2.R)) / 255
        a_g = Math.Abs(CInt(col1.G) - CInt(col2.G)) / 255
        a_b = Math.Abs(CInt(col1.B) - CInt(col2.B)) / 255
        a_a = Math.Abs(CInt(col1.A) - CInt(col2.A)) / 255
        wColorRatio = ((1 - a_r) + (1 - a_g) + (1 - a_b) + (1 - a_a)) / 4
        Return (wColorRatio)
    End Function
#End Region

    '■そのほか系

#Region "画像の指定した範囲が一致しているかをチェックする"
    ''' <summary>
    ''' 画像の指定範囲が一致するかをチェックする
    ''' </summary>
    ''' <param name="bmp1">１つ目のBitmap</param>
    ''' <param name="bmp2">２つ目のBitmap</param>
    ''' <param name="left">開始位置（左）</param>
    ''' <param name="top">開始位置（上）</param>
    ''' <param name="width">比較する幅</param>
    ''' <param name="height">比較する高さ</param>
    ''' <returns>すべて一致した場合、Trueを返す</returns>
    ''' <remarks></remarks>
    Public Shared Function fblnCompareBmp(ByVal bmp1 As Bitmap, ByVal bmp2 As Bitmap, _
                          ByVal top As Integer, ByVal left As Integer, _
                          ByVal height As Integer, ByVal width As Integer) As Boolean
        ' Copies the width x height region starting at (left, top) out of each bitmap onto a white
        ' canvas, then compares the two copies pixel by pixel. Parts of the region outside a
        ' source stay white, and semi-transparent pixels are blended over white, so the copies can
        ' match where the source pixels differ. The parameters come in the order top, left,
        ' height, width.
        Dim bmptmp1 As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Dim bmptmp2 As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)


        Dim gr1 As Graphics = Graphics.FromImage(bmptmp1)
        Dim gr2 As Graphics = Graphics.FromImage(bmptmp2)
        gr1.Clear(Color.White)
        gr2.Clear(Color.White)

        ' Drawing at (-left, -top) moves the region's corner to the canvas origin, and the canvas
        ' size clips everything else.
        gr1.DrawImage(bmp1, CSng(0 - left), CSng(0 - top), CSng(bmp1.Width), CSng(bmp1.Height))   '出力
        gr2.DrawImage(bmp2, CSng(0 - left), CSng(0 - top), CSng(bmp2.Width), CSng(bmp2.Height))

        gr1.Dispose()
        gr2.Dispose()

        ' Both copies are saved as bmp1s.bmp and bmp2s.bmp in the temp folder on every call,
        ' replacing the files from earlier calls.
        bmptmp1.Save(IO.Path.Combine(IO.Path.GetTempPath, "bmp1s.bmp"))  'ファイルに保存（テスト用）
        bmptmp2.Save(IO.Path.Combine(IO.Path.GetTempPath, "bmp2s.bmp"))

        '1つ目のループは横方向の座標。左から右（0～width-1）
        '2つ目のループは縦方向の座標。上から下（0～height-1）

        '一致フラグ TRUE:一致している FALSE:一致していない
        fblnCompareBmp = True
        ' Both copies are exactly width by height, so every (i, j) visited here lies inside them.
        For i As Integer = 0 To width - 1   '座標
            For j As Integer = 0 To height - 1  '座標
                ' Colours are compared by their fenlario.fstrGetHexColor strings, so equality is
                ' whatever that string form distinguishes. The first mismatch ends both loops.
                Dim colorvalue1 As String = fenlario.fstrGetHexColor(bmptmp1.GetPixel(i, j))
                Dim colorvalue2 As String = fenlario.fstrGetHexColor(bmptmp2.GetPixel(i, j))
                If (colorvalue1 <> colorvalue2) Then '不一致なら
                    fblnCompareBmp = False '不一致フラグON
                    Exit For
                End If
            Next
            If fblnCompareBmp = False Then Exit For '不一致なら
        Next
        ' Only the temporary copies are disposed; bmp1 and bmp2 are left untouched.
        bmptmp1.Dispose()
        bmptmp2.Dispose()
        Return fblnCompareBmp
    End Function
#End Region


#Region "画像関係の列挙隊"

    ''' <summary>画像連結時の調節</summary>
    Enum _AdjustSize
        ''' <summary>
        ''' The joined side takes the smaller of the two lengths, so the larger image is cut; this
        ''' is the width in vertical joins and the height in horizontal ones.
        ''' </summary>
        SameSmall   '小さいほうに合わせる
        ''' <summary>
        ''' The joined side takes the larger length, and the smaller image is padded with the blank
        ''' colour.
        ''' </summary>
        SameBig     '大きいほうに合わせる
    End Enum
    ''' <summary>画像連結時のそろえ方</summary>
    Enum _ImageAlignH
        ''' <summary>
        ''' Places each image horizontally in a vertical join; Left gives offset 0.
        ''' </summary>
        Left        '左などそろえる
        ''' <summary>
        ''' Splits the leftover width evenly, rounded to whole pixels in the pixel-copying join and
        ''' kept fractional in the drawing join.
        ''' </summary>
        Center      '上下で真ん中にそろえる
        Right       '右などそろえる
    End Enum
    ''' <summary>画像連結時のそろえ方</summary>
    Enum _ImageAlignV
        ''' <summary>
        ''' Places each image vertically in a horizontal join; Top gives offset 0 and Bottom lines
        ''' up the last rows.
        ''' </summary>
        Top         '上などそろえる
        Center      '左右で真ん中にそろえる
        Bottom      '下などそろえる
    End Enum
    ''' <summary>縁つけるときの位置決め</summary>
    Enum _ImageAnchor
        ''' <summary>
        ''' The row part of the name sets y (top, middle, bottom) and the column part sets x when
        ''' fbmpResizeBmp draws the image.
        ''' </summary>
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum
    ''' <summary>トリミングする方向</summary>
    Enum _ImageSide
        ''' <summary>
        ''' Runs the chosen trim on Top, Bottom, Left and Right in that order, each on the previous
        ''' result.
        ''' </summary>
        All         '全方向
        Top
        Bottom
        Left
        Right
    End Enum
#End Region

End Class
