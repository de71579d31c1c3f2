Imports mivarex.fenlario_img

''' <summary>
''' Builds small solid pictures and checks single pixels by their ARGB value, so each assertion pins
''' the exact point where one picture ends and the fill begins.
''' </summary>
Public Class ImgTests

    Private Shared Function Solid(ByVal w As Integer, ByVal h As Integer, ByVal col As Color) As Bitmap
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(col)
        End Using
        Return bmp
    End Function

    Private Shared Function Px(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer) As Integer
        Return bmp.GetPixel(x, y).ToArgb
    End Function

    <Fact>
    Public Sub CombineVerticalCentresTheNarrowerPictureAndFillsTheGap()
        ' Red 4x2 over blue 2x3: SameBig takes the wider width, 4, and the summed height, 2 + 3 =
        ' 5. Centring shifts blue by (4 - 2) / 2 = 1, leaving white at x 0 and x 3 of its rows.
        Dim up = Solid(4, 2, Color.Red), low = Solid(2, 3, Color.Blue)
        Dim joined = fbmpCombineBmpV(up, low, _ImageAlignH.Center, _AdjustSize.SameBig, Color.White)
        Assert.Equal(New Size(4, 5), joined.Size)
        Assert.Equal(Color.Red.ToArgb, Px(joined, 3, 1))
        Assert.Equal(Color.White.ToArgb, Px(joined, 0, 2))
        Assert.Equal(Color.Blue.ToArgb, Px(joined, 1, 2))
        Assert.Equal(Color.White.ToArgb, Px(joined, 3, 4))
        ' SameSmall with Right alignment keeps the right side of the wider picture.
        Dim cut = fbmpCombineBmpV(Solid(3, 1, Color.Green), low, _ImageAlignH.Right, _AdjustSize.SameSmall, Color.White)
        ' The heights still add: 1 + 3 = 4.
        Assert.Equal(New Size(2, 4), cut.Size)
        Assert.Equal(Color.Green.ToArgb, Px(cut, 0, 0))
        ' The second version gives the same size; with Left alignment blue covers x 0 and 1 of its
        ' rows, and white fills from x 2.
        Dim drawn = fbmpCombineBmpV2(up, low, _ImageAlignH.Left, _AdjustSize.SameBig, Color.White)
        Assert.Equal(New Size(4, 5), drawn.Size)
        Assert.Equal(Color.Blue.ToArgb, Px(drawn, 1, 4))
        Assert.Equal(Color.White.ToArgb, Px(drawn, 2, 4))
        Assert.Equal(New Size(2, 5), fbmpCombineBmpV2(up, low, _ImageAlignH.Left, _AdjustSize.SameSmall, Color.White).Size)
    End Sub

    <Fact>
    Public Sub CombineHorizontalAlignsTheShorterPicture()
        Dim left = Solid(2, 4, Color.Red), right = Solid(3, 2, Color.Blue)
        ' Red 2x4 beside blue 3x2: the width is 2 + 3 = 5 and the height is the taller 4. Bottom
        ' alignment puts blue in rows 2 and 3, so (2, 1) is white.
        Dim joined = fbmpCombineBmpH(left, right, _ImageAlignV.Bottom, _AdjustSize.SameBig, Color.White)
        Assert.Equal(New Size(5, 4), joined.Size)
        Assert.Equal(Color.White.ToArgb, Px(joined, 2, 1))
        Assert.Equal(Color.Blue.ToArgb, Px(joined, 4, 3))
        ' SameSmall takes the shorter height, 2.
        Assert.Equal(New Size(5, 2), fbmpCombineBmpH(left, right, _ImageAlignV.Top, _AdjustSize.SameSmall, Color.White).Size)
        ' Centring offsets blue by (4 - 2) / 2 = 1 row, leaving row 0 white above it.
        Dim drawn = fbmpCombineBmpH2(left, right, _ImageAlignV.Center, _AdjustSize.SameBig, Color.White)
        Assert.Equal(New Size(5, 4), drawn.Size)
        Assert.Equal(Color.White.ToArgb, Px(drawn, 3, 0))
        Assert.Equal(Color.Blue.ToArgb, Px(drawn, 3, 1))
        Assert.Equal(Color.Red.ToArgb, Px(drawn, 0, 0))
    End Sub

    Private Shared Function Framed() As Bitmap
        ' A 10x8 white picture with a black 4x3 block at (3, 2).
        Dim bmp = Solid(10, 8, Color.White)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.Black, 3, 2, 4, 3)
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub TrimByMarginsAndByColour()
        Dim bmp = Framed()
        ' Two rows come off the top and three columns off the left, as the black pixel at (0, 0)
        ' shows; three more come off each of the other two sides.
        Dim cut = fbmpTrimBmp(bmp, 2, 3, 3, 3)
        Assert.Equal(New Size(4, 3), cut.Size)
        Assert.Equal(Color.Black.ToArgb, Px(cut, 0, 0))
        ' A trim to nothing returns the picture itself.
        Assert.Same(cut, fbmpTrimBmp(cut, 3, 0, 0, 0))

        ' Trimming only the top removes the two white rows above the block: 8 - 2 = 6.
        Assert.Equal(New Size(10, 6), fbmpTrimBmp(Framed(), _ImageSide.Top, Color.White, 0.95F).Size)
        Dim all = fbmpTrimBmp(Framed(), _ImageSide.All, Color.White, 0.95F)
        ' On all sides, exactly the 4x3 block remains.
        Assert.Equal(New Size(4, 3), all.Size)
        Assert.Equal(Color.Black.ToArgb, Px(all, 3, 2))
    End Sub

    <Fact>
    Public Sub TrimByColourWithToleranceWalksBackToAPermittedLine()
        ' Row 2 has one black pixel of ten (0.1), row 3 is half black (0.5).
        Dim bmp = Solid(10, 6, Color.White)
        bmp.SetPixel(0, 2, Color.Black)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.Black, 0, 3, 5, 3)
        End Using
        ' Row 3 is the first row over 0.2. Walking back, row 2 is still over 0.05, so it is kept
        ' and only rows 0 and 1 go.
        Dim top = fbmpTrimBmp(bmp, _ImageSide.Top, Color.White, 0.9F, 0.2F, 0.05F)
        Assert.Equal(New Size(10, 4), top.Size)
        Assert.Equal(Color.Black.ToArgb, Px(top, 0, 0))
        Dim all = fbmpTrimBmp(top, _ImageSide.All, Color.White, 0.9F, 0.2F, 0.05F)
        ' Columns 5 to 9 are white in every row and go; all four rows stay.
        Assert.Equal(New Size(5, 4), all.Size)
        ' With no line over 0.2, the margin ends at the first line over 0.05 (row 3 of 8).
        Dim sparse = Solid(10, 8, Color.White)
        For y As Integer = 3 To 5
            sparse.SetPixel(y, y, Color.Black)
        Next
        Assert.Equal(New Size(10, 5), fbmpTrimBmp(sparse, _ImageSide.Top, Color.White, 0.9F, 0.2F, 0.05F).Size)
        ' A picture of margin alone comes back whole.
        Assert.Equal(New Size(4, 4), fbmpTrimBmp(Solid(4, 4, Color.White), _ImageSide.Top, Color.White, 0.9F, 0.2F, 0.05F).Size)
    End Sub

    <Fact>
    Public Sub ResizePlacesThePictureAtTheAnchor()
        ' A 2x2 red picture on a 6x4 blue canvas: BottomRight places it at x 4 to 5, y 2 to 3.
        Dim big = fbmpResizeBmp(Solid(2, 2, Color.Red), 6, 4, Color.Blue, _ImageAnchor.BottomRight)
        Assert.Equal(New Size(6, 4), big.Size)
        Assert.Equal(Color.Red.ToArgb, Px(big, 5, 3))
        Assert.Equal(Color.Red.ToArgb, Px(big, 4, 2))
        Assert.Equal(Color.Blue.ToArgb, Px(big, 3, 3))
        Dim centred = fbmpResizeBmp(Solid(2, 2, Color.Red), 6, 4, Color.Blue, _ImageAnchor.MiddleCenter)
        ' MiddleCenter offsets the picture by (6 - 2) / 2 = 2 across and (4 - 2) / 2 = 1 down.
        Assert.Equal(Color.Red.ToArgb, Px(centred, 2, 1))
        Assert.Equal(Color.Blue.ToArgb, Px(centred, 1, 1))
        Dim same = Solid(2, 2, Color.Red)
        ' A zero width leaves the picture alone and returns the same object.
        Assert.Same(same, fbmpResizeBmp(same, 0, 4, Color.Blue, _ImageAnchor.TopLeft))
    End Sub

    <Fact>
    Public Sub GrayScaleWeighsTheChannels()
        ' Five pixels make padded rows, 16 bytes in the source and 8 in the result.
        Dim src As New Bitmap(5, 2, Imaging.PixelFormat.Format24bppRgb)
        src.SetPixel(0, 0, Color.Red)
        src.SetPixel(1, 0, Color.FromArgb(0, 255, 0))
        src.SetPixel(4, 0, Color.White)
        src.SetPixel(0, 1, Color.Blue)
        src.SetPixel(4, 1, Color.Red)
        Dim gray = fbmpGrayScale(src)
        Assert.Equal(Imaging.PixelFormat.Format8bppIndexed, gray.PixelFormat)
        ' The weights give 76 for pure red, 150 for green and 29 for blue, and 76 + 150 + 29 = 255
        ' for white.
        Assert.Equal(76, gray.GetPixel(0, 0).R)
        Assert.Equal(150, gray.GetPixel(1, 0).G)
        Assert.Equal(255, gray.GetPixel(4, 0).R)
        Assert.Equal(29, gray.GetPixel(0, 1).B)
        Assert.Equal(76, gray.GetPixel(4, 1).R)
        ' The second version keeps all three channels equal, within 1 of 76 for red.
        Dim gray2 = fbmpGrayScale2(src)
        Dim red = gray2.GetPixel(0, 0)
        Assert.InRange(CInt(red.R), 75, 77)
        Assert.Equal(red.R, red.G)
        Assert.Equal(red.R, red.B)
        ' A 32bpp source has four bytes a pixel.
        Dim argb As New Bitmap(3, 1, Imaging.PixelFormat.Format32bppArgb)
        argb.SetPixel(2, 0, Color.Red)
        Assert.Equal(76, fbmpGrayScale(argb).GetPixel(2, 0).R)
    End Sub

    <Fact>
    Public Sub ColourRulesCountEveryChannelWithAlpha()
        ' The tolerance of 10 applies to each channel: 240 against 250 passes, 239 against 250
        ' fails.
        Assert.True(fblnSameColor(Color.FromArgb(240, 250, 255), Color.FromArgb(250, 250, 250), 10))
        Assert.False(fblnSameColor(Color.FromArgb(239, 250, 250), Color.FromArgb(250, 250, 250), 10))
        ' Alpha counts as a channel, so 200 against the opaque 255 fails.
        Assert.False(fblnSameColor(Color.FromArgb(200, 250, 250, 250), Color.FromArgb(250, 250, 250), 10))
        ' A negative tolerance fails even for identical colours.
        Assert.False(fblnSameColor(Color.White, Color.White, -1))
        Assert.Equal(1.0, fdblGetColorRatio(Color.Red, Color.Red))
        ' Transparent black against white matches in no channel, which gives 0.
        Assert.Equal(0.0, fdblGetColorRatio(Color.FromArgb(0, 0, 0, 0), Color.White))
        ' The ratio averages four channels, alpha included. White against gray gives 128/255 for
        ' each of three channels plus 1 for the alpha, divided by 4.
        Assert.Equal((3 * 128 / 255 + 1) / 4, fdblGetColorRatio(Color.White, Color.FromArgb(128, 128, 128)), 6)
    End Sub

    <Fact>
    Public Sub CompareBmpLooksOnlyAtTheRegion()
        Dim a = Framed(), b = Framed()
        b.SetPixel(9, 7, Color.Red)
        ' The first region leaves out the red pixel at (9, 7); the second one covers it.
        Assert.True(fblnCompareBmp(a, b, 2, 3, 3, 4))
        Assert.False(fblnCompareBmp(a, b, 5, 5, 3, 5))
        ' Outside a picture the canvas is white, and so is a transparent pixel.
        b.SetPixel(9, 7, Color.Transparent)
        Assert.True(fblnCompareBmp(a, b, 6, 8, 4, 4))
    End Sub

End Class
