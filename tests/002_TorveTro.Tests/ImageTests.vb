' Exercises GraphicsGlobal's bitmap helpers: pixel comparison, colour cropping, nearest-colour
' matching, compressed and serialised round trips, loading from file and HTTP, resizing, labels,
' shapes and grey scale. Filled gives a one-colour bitmap for the tests to paint on.
' CompareMemCmp, checked in the first test, is then the proof of several round trips, and pixels
' elsewhere are compared by ARGB value.
Imports TorveTro
Imports Xunit

Public Class ImageTests
    Private Shared Function Filled(w As Integer, h As Integer, clr As Color) As Bitmap
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(clr)
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub MemCmpComparesPixels()
        Dim a As Bitmap = Filled(20, 10, Color.White), b As Bitmap = Filled(20, 10, Color.White)
        Assert.True(GraphicsGlobal.CompareMemCmp(a, b))
        ' The very last pixel is changed, so a comparison that stopped short of the end would miss
        ' it.
        b.SetPixel(19, 9, Color.Black)
        Assert.False(GraphicsGlobal.CompareMemCmp(a, b))
    End Sub

    <Fact>
    Public Sub CropByColourKeepsTheContentWithEvenPadding()
        Dim bmp As Bitmap = Filled(50, 40, Color.White)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.Black, 10, 5, 11, 8)
        End Using
        Dim cropped As Bitmap = GraphicsGlobal.GetColorCroppedBitmap(bmp, Color.White)
        ' Content spans 10..20 by 5..12: extents 10 and 7 become 12 and 10, starting one pixel before.
        Assert.Equal(New Size(12, 10), cropped.Size)
        ' Pixel (1,1) is the first black pixel and (0,0) is the white border before it.
        Assert.Equal(Color.Black.ToArgb, cropped.GetPixel(1, 1).ToArgb)
        Assert.Equal(Color.White.ToArgb, cropped.GetPixel(0, 0).ToArgb)
    End Sub

    <Fact>
    Public Sub NearestWebColour()
        Dim colours As New ArrayList From {Color.Black, Color.Red, Color.White}
        ' (200, 30, 20) lies nearest to red of the three candidates, so that list entry comes
        ' back.
        Assert.Equal(Color.Red, GraphicsGlobal.GetNearestWebColor(Color.FromArgb(200, 30, 20), colours))
    End Sub

    <Fact>
    Public Sub CompressedBitmapComesBackFromBase64()
        Dim bmp As Bitmap = Filled(30, 20, Color.Blue)
        bmp.SetPixel(3, 4, Color.Red)
        ' The flag is run off and on, and each compressed string must decode back pixel for pixel.
        For Each lz4 As Boolean In {False, True}
            Dim s As String = GraphicsGlobal.GetCompressedBitmap(bmp, lz4)
            ' The same 30 by 20 size and a rotation of 0 are requested, as the pixel comparison
            ' needs.
            Dim back As Bitmap = GraphicsGlobal.GetCompressedBitmapFromSource(GraphicsGlobal.ImageSourceTypes.Encapsulated, s, 30, 20, 0)
            Assert.True(GraphicsGlobal.CompareMemCmp(bmp, back))
        Next
    End Sub

    <Fact>
    Public Sub ScreenshotCoversTheScreen()
        Dim bmp As Bitmap = GraphicsGlobal.GetScreenShot()
        ' The capture spans the virtual screen, the bounds of all monitors, so this test needs a
        ' desktop session.
        Assert.Equal(SystemInformation.VirtualScreen.Size, bmp.Size)
        Assert.NotEmpty(GraphicsGlobal.GetCompressedScreenshot(New Rectangle(0, 0, 40, 30)))
    End Sub

    <Fact>
    Public Sub BitmapFromSourceIsSizedAndRotated()
        Dim bmp As Bitmap = Filled(20, 10, Color.Green)
        Dim s As String = AlveZa.Global.Functions.SerializeToBase64(bmp)
        ' A 20 by 10 image asked for at 40 by 10 and turned 90 degrees comes back 10 wide and 40
        ' high, still green inside.
        Dim back As Bitmap = GraphicsGlobal.GetBitmapFromSource(GraphicsGlobal.ImageSourceTypes.Encapsulated, s, 40, 10, 90)
        Assert.Equal(New Size(10, 40), back.Size)
        Assert.Equal(Color.Green.ToArgb, back.GetPixel(5, 20).ToArgb)
    End Sub

    <Fact>
    Public Sub MissingFileGivesThePlaceholder()
        ' An unreadable path yields the placeholder GetPlaceholder draws at the requested size,
        ' not an exception.
        Dim back As Bitmap = GraphicsGlobal.GetBitmapFromSource(GraphicsGlobal.ImageSourceTypes.FilePath, "/nonexistent/x.png", 30, 20, 0)
        Assert.True(GraphicsGlobal.CompareMemCmp(GraphicsGlobal.GetPlaceholder(30, 20), back))
    End Sub

    <Fact>
    Public Sub BitmapFromUrl()
        Dim listener As New Net.HttpListener()
        ' A random port between 20000 and 40000 makes a clash with another listener less likely.
        Dim port As Integer = New Random().Next(20000, 40000)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Try
            ' The server task answers a single request with an 8 by 6 red PNG and then closes the
            ' response.
            Dim served = Task.Run(Sub()
                                      Dim ctx = listener.GetContext()
                                      Filled(8, 6, Color.Red).Save(ctx.Response.OutputStream, Imaging.ImageFormat.Png)
                                      ctx.Response.Close()
                                  End Sub)
            Dim bmp As Bitmap = GraphicsGlobal.GetBitmapFromSource(GraphicsGlobal.ImageSourceTypes.HTTP, "http://127.0.0.1:" & port & "/logo.png", 8, 6, 0)
            Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(4, 3).ToArgb)
        Finally
            ' Stopping in Finally frees the port even when the fetch or the assertion fails.
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ResizeBitmapKeepsTheAspectCentred()
        Dim source As Bitmap = Filled(400, 200, Color.Black)
        ' Mono gives a new bitmap no resolution; .NET gives 96 DPI, which ResizeBitmap copies.
        source.SetResolution(96, 96)
        ' A 2:1 image fitted to 100 by 100 with its aspect kept becomes 100 by 50, centred. So row
        ' 50 is black and row 10 is white background.
        Dim bmp As Bitmap = GraphicsGlobal.ResizeBitmap(source, 100, 100, True)
        Assert.Equal(Color.White.ToArgb, bmp.GetPixel(50, 10).ToArgb)
        Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(50, 50).ToArgb)
        ' ResizeImage fits 400 by 200 into 50 by 50 as 50 by 25.
        Assert.Equal(New Size(50, 25), GraphicsGlobal.ResizeImage(50, 50, Filled(400, 200, Color.Black)).Size)
    End Sub

    <Fact>
    Public Sub LabelGoesUnderTheImage()
        Dim fnt As New Font("Arial", 10)
        Dim bmp As Bitmap = GraphicsGlobal.AddLabelToImage(Filled(100, 30, Color.Black), "Serial", GraphicsGlobal.TextLocations.TextLocation_BottomCenter, fnt, Color.Red, Color.Yellow)
        Dim text As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Serial", fnt, Color.Red, Color.Yellow)
        ' The label is added below the image, so the height grows by exactly the label bitmap's
        ' height and the width stays 100.
        Assert.Equal(New Size(100, 30 + text.Height), bmp.Size)
        Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(50, 15).ToArgb)
        ' Row 31 is just under the image. The x one pixel inside the centred label's left edge
        ' shows the yellow back colour.
        Assert.Equal(Color.Yellow.ToArgb, bmp.GetPixel((100 - text.Width) \ 2 + 1, 31).ToArgb)
    End Sub

    <Fact>
    Public Sub ShapeIsDrawnInsideItsLineWeight()
        Dim bmp As Bitmap = GraphicsGlobal.GetShapeBMP(BeltadorPrintItem.ShapeTypes.Rectangle, Color.White, Color.Blue, Color.Black, 4, 20, 30, False)
        ' The arguments 20 and 30 come out 24 high and 34 wide, each grown by the line weight 4.
        ' The border pixel (2,10) is black and the inner pixel (15,10) is blue.
        Assert.Equal(New Size(34, 24), bmp.Size)
        Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(2, 10).ToArgb)
        Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(15, 10).ToArgb)
    End Sub

    <Fact>
    Public Sub GreyScaleWeighsTheChannels()
        Dim grey As Color = GraphicsGlobal.MakeGrayScale(Filled(4, 4, Color.FromArgb(100, 200, 50))).GetPixel(1, 1)
        ' The common luminance weights 0.299, 0.587 and 0.114 give about 153 for (100, 200, 50).
        ' The range allows for rounding.
        Assert.InRange(CInt(grey.R), 152, 154)
        ' R equal to B shows the pixel turned grey rather than only its red channel changing.
        Assert.Equal(grey.R, grey.B)
    End Sub
End Class
