' Gathers image helpers for the rest of the program: screen capture, Base64 and compressed image
' transport, loading from Base64, file or URL with a placeholder fallback, resizing and rotating,
' cropping to content, building Regions from non-background pixels, rendering text and shapes to
' bitmaps, and a grayscale filter. The module keeps no state, so each call works only on its
' arguments and the screen. The higher-level functions chain through the lower ones: the source
' loaders fall back to GetPlaceholder, GetColorCroppedBitmap relies on GetRectangle and
' DistanceToColor, and AddLabelToImage relies on GetStringBMP. DatabasePrintedItem bundles a link,
' a layout and a mapping into one serializable record.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Reflection.Emit
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports Zen.Barcode

Public Module GraphicsGlobal

    ''' <summary>
    ''' Selects how GetBitmapFromSource reads sSource: as Base64 data, as a file path, or as a URL.
    ''' </summary>
    Public Enum ImageSourceTypes
        Encapsulated = 0
        FilePath = 1
        HTTP = 2
    End Enum

    ''' <summary>
    ''' Where AddLabelToImage places the text strip. None matches no case there, so both offsets
    ''' stay 0 and the text is drawn over the image's top-left corner.
    ''' </summary>
    Public Enum TextLocations
        TextLocation_None = 0
        TextLocation_TopLeft = 1
        TextLocation_TopCenter = 2
        TextLocation_TopRight = 3
        TextLocation_BottomLeft = 4
        TextLocation_BottomCenter = 5
        TextLocation_BottomRight = 6
    End Enum

    Public Enum PrintAlignmentStyles
        Absolute = 0
        Top_Left = 1
        Top_Right = 2
        Top_Center = 3
        Middle_Left = 4
        Middle_Right = 5
        Middle_Center = 6
        Bottom_Left = 7
        Bottom_Right = 8
        Bottom_Center = 9
    End Enum

    ''' <summary>
    ''' Declares the C runtime's memcmp, which returns 0 when the first count bytes at both pointers
    ''' are equal.
    ''' </summary>
    <DllImport("msvcrt.dll", EntryPoint:="memcmp")>
    Private Function memcmp(b1 As IntPtr, b2 As IntPtr, count As Long) As Integer
    End Function

    ''' <summary>
    ''' Returns True only when both bitmaps have the same size and identical pixels. Both are locked
    ''' as 32bpp ARGB, so bitmaps stored in different formats are still compared by colour.
    ''' </summary>
    Public Function CompareMemCmp(b1 As Bitmap, b2 As Bitmap) As Boolean
        ' The early size check also guarantees that the byte count computed below is valid for
        ' both buffers.
        If b1.Size <> b2.Size Then Return False
        Dim data1 As BitmapData = b1.LockBits(New Rectangle(New Point(0, 0), b1.Size), ImageLockMode.[ReadOnly], PixelFormat.Format32bppArgb)
        Dim data2 As BitmapData = b2.LockBits(New Rectangle(New Point(0, 0), b2.Size), ImageLockMode.[ReadOnly], PixelFormat.Format32bppArgb)
        Try
            Dim buf1 As IntPtr = data1.Scan0
            Dim buf2 As IntPtr = data2.Scan0

            ' Stride is the number of bytes per row, including padding, so Stride times Height
            ' covers the whole locked buffer. For a 100x50 image at 4 bytes per pixel that is 400
            ' x 50 = 20000 bytes.
            Dim len As Long = data1.Stride * b1.Height

            Return memcmp(buf1, buf2, len) = 0
        Finally
            ' Finally unlocks both bitmaps even when the comparison throws, because a bitmap left
            ' locked can't be drawn or locked again.
            b1.UnlockBits(data1)
            b2.UnlockBits(data2)
        End Try
    End Function

    ''' <summary>
    ''' Builds a Region from every horizontal run of non-background pixels, scanning one row at a
    ''' time. The result can serve as a non-rectangular shape. The run-start test snaps colours to
    ''' the surface's palette with GetNearestColor.
    ''' </summary>
    Public Function GetRegion(_img As Bitmap, backgroundColor As Color) As Region
        Dim g As Graphics = Graphics.FromImage(_img)
        ' The background colour is rebuilt with full alpha, so a colour passed with any alpha
        ' still matches opaque pixels.
        Dim transparent As Color = g.GetNearestColor(Color.FromArgb(backgroundColor.R, backgroundColor.G, backgroundColor.B))
        Dim imageRegion As New Region()
        ' A new Region is infinite, so it is emptied before any runs are unioned into it.
        imageRegion.MakeEmpty()
        Dim runRect As New Rectangle(0, 0, 0, 0)
        Dim inRect As Boolean = False
        Dim y As Integer = 0
        Do While y <= _img.Height - 1
            Dim x As Integer = 0
            Do While x <= _img.Width - 1
                ' A run starts at the first non-background pixel. runRect keeps that X and Y and a
                ' height of 1 until the run ends.
                If Not inRect Then
                    If g.GetNearestColor(_img.GetPixel(x, y)) <> g.GetNearestColor(transparent) Then
                        inRect = True
                        runRect.X = x
                        runRect.Y = y
                        runRect.Height = 1
                    End If
                Else
                    'currently inside rectangle; check for end of rectangle
                    If _img.GetPixel(x, y) = transparent Then
                        inRect = False
                        ' The width counts pixels from the run start up to, but not including, the
                        ' background pixel. A run starting at x=3 that ends at x=7 has width 4.
                        runRect.Width = x - runRect.X
                        imageRegion.Union(runRect)
                    End If
                End If
                x += 1
            Loop
            ' A run still open at the end of a row extends to the right edge. inRect is reset so a
            ' run never continues onto the next row.
            If inRect Then
                inRect = False
                runRect.Width = _img.Width - runRect.X
                imageRegion.Union(runRect)
            End If
            y += 1
        Loop
        g.Dispose()
        Return imageRegion
    End Function
    ''' <summary>
    ''' Finds the bounding box of all pixels whose colour distance from ExcludeColor is over 250,
    ''' then pads it. Content at x 10..20 and y 5..9 gives (10,5,10,4). Both sizes are even, so each
    ''' grows by 2, and the origin moves back by 1, giving (9,4,12,6).
    ''' </summary>
    Public Function GetRectangle(_img As Bitmap, ExcludeColor As Color) As Rectangle
        Dim eColor As Color = Color.FromArgb(ExcludeColor.R, ExcludeColor.G, ExcludeColor.B)
        Dim OutputRect As Rectangle
        ' The starts begin at the image size and the ends at 0, so the first matching pixel
        ' replaces all four.
        Dim startX As Integer = _img.Width
        Dim endX As Integer = 0
        Dim startY As Integer = _img.Height
        Dim endY As Integer = 0

        For y As Integer = 0 To _img.Height - 1
            For x As Integer = 0 To _img.Width - 1
                If DistanceToColor(_img.GetPixel(x, y), eColor) > 250 Then
                    If x < startX Then startX = x
                    If x > endX Then endX = x
                    If y < startY Then startY = y
                    If y > endY Then endY = y
                End If
            Next
        Next

        OutputRect = New Rectangle(startX, startY, endX - startX, endY - startY)

        ' yShift follows the width's parity and xShift the height's. An even size grows by 2 and
        ' an odd one by 3, so a width of 10 becomes 12 and a width of 11 becomes 14.
        Dim yShift As Boolean = OutputRect.Width Mod 2 = 0
        Dim xShift As Boolean = OutputRect.Height Mod 2 = 0

        OutputRect.Width += If(yShift, 2, 3)
        OutputRect.Height += If(xShift, 2, 3)
        OutputRect.X -= 1
        OutputRect.Y -= 1
        Return OutputRect
    End Function

    ''' <summary>
    ''' Uses reflection to collect the value of each public static property of type Color, which are
    ''' the named colours, as a candidate list for GetNearestWebColor.
    ''' </summary>
    Private Function GetWebColors() As ArrayList
        Dim propinfos As PropertyInfo() = GetType(Color).GetProperties(BindingFlags.[Static] Or BindingFlags.[Public])
        Dim arrlist As New ArrayList()

        For Each pi As PropertyInfo In propinfos
            If pi.PropertyType.Equals(GetType(Color)) Then
                ' A static property ignores the object passed to GetValue.
                Dim colors As Color = DirectCast(pi.GetValue(GetType(Color), Nothing), Color)
                arrlist.Add(colors)
            End If
        Next

        Return arrlist
    End Function
    ''' <summary>
    ''' Returns the entry of WebColors nearest to input_color by straight-line RGB distance,
    ''' ignoring alpha. The comparison is strict, so on a tie the earlier entry is kept.
    ''' </summary>
    Public Function GetNearestWebColor(input_color As Color, WebColors As ArrayList) As Color
        Dim sourceR As Double = CDbl(input_color.R)
        Dim sourceG As Double = CDbl(input_color.G)
        Dim sourceB As Double = CDbl(input_color.B)

        Dim resultColor = Color.Empty
        ' 500 is larger than the greatest possible distance, sqrt(3 x 255^2), about 441.7, so the
        ' first entry always replaces it. An empty list returns Color.Empty.
        Dim distance As Double = 500

        ' Every entry must be a Color, or DirectCast throws.
        For Each W As Object In WebColors
            Dim cR As Double = Math.Pow(CDbl(DirectCast(W, Color).R) - sourceR, 2)
            Dim cG As Double = Math.Pow(CDbl(DirectCast(W, Color).G) - sourceG, 2)
            Dim cB As Double = Math.Pow(CDbl(DirectCast(W, Color).B) - sourceB, 2)

            Dim _candidate As Double = Math.Sqrt(cB + cG + cR)

            If _candidate < distance Then
                distance = _candidate
                resultColor = DirectCast(W, Color)
            End If
        Next

        Return resultColor
    End Function

    ''' <summary>
    ''' Returns the Euclidean RGB distance between two colours, ignoring alpha and rounded by CInt.
    ''' Red (255,0,0) against black gives 255, and black against white gives 442.
    ''' </summary>
    Public Function DistanceToColor(colorIn As Color, colorOut As Color) As Integer
        Dim sourceR As Double = CDbl(colorIn.R)
        Dim sourceG As Double = CDbl(colorIn.G)
        Dim sourceB As Double = CDbl(colorIn.B)

        Dim RColor As Double = Math.Pow(colorOut.R - sourceR, 2)
        Dim GColor As Double = Math.Pow(colorOut.G - sourceG, 2)
        Dim BColor As Double = Math.Pow(colorOut.B - sourceB, 2)

        Dim _candidate As Double = Math.Sqrt(BColor + GColor + RColor)
        Return CInt(_candidate)
    End Function

    ''' <summary>
    ''' Crops bmpSource to the padded content box from GetRectangle. The source is drawn at the
    ''' box's negated origin, so the box's top-left corner lands at 0,0 of the new bitmap.
    ''' </summary>
    Public Function GetColorCroppedBitmap(bmpSource As Bitmap, clrBack As Color) As Bitmap

        If bmpSource Is Nothing Then
            Return Nothing
        Else
            Dim rect As Rectangle = GetRectangle(bmpSource, clrBack)
            Dim bmpOut As New Bitmap(rect.Width, rect.Height)
            Dim grOut As Graphics = Graphics.FromImage(bmpOut)
            grOut.DrawImage(bmpSource, New Point(0 - rect.X, 0 - rect.Y))
            grOut.Dispose()

            Return bmpOut
        End If
    End Function

    ''' <summary>
    ''' Works like GetRegion but compares colours exactly and enlarges each run. A run on row 7 from
    ''' x=5 that ends at x=10 becomes X=7, Y=9, height 3, width 10-7+4 = 7. A run that reaches the
    ''' right edge gets 3 extra pixels of width instead of 4.
    ''' </summary>
    Public Function GetRegionWithoutBackground(BaseImage As Bitmap, BackgroundColor As Color) As Region
        Dim transparent As Color = Color.FromArgb(BackgroundColor.R, BackgroundColor.G, BackgroundColor.B)
        Dim imageRegion As New Region()
        imageRegion.MakeEmpty()
        Dim runRect As New Rectangle(0, 0, 0, 0)
        Dim inRect As Boolean = False
        Dim y As Integer = 0
        Do While y <= BaseImage.Height - 1
            Dim x As Integer = 0
            Do While x <= BaseImage.Width - 1
                If Not inRect Then
                    If BaseImage.GetPixel(x, y) <> transparent Then
                        inRect = True
                        runRect.X = x + 2
                        runRect.Y = y + 2
                        runRect.Height = 3
                    End If
                Else
                    'currently inside rectangle; check for end of rectangle
                    If BaseImage.GetPixel(x, y) = transparent Then
                        inRect = False
                        runRect.Width = x - runRect.X + 4
                        imageRegion.Union(runRect)
                    End If
                End If
                x += 1
            Loop
            If inRect Then
                'we reached the far side of the image.
                inRect = False
                runRect.Width = BaseImage.Width - runRect.X + 3
                imageRegion.Union(runRect)
            End If
            y += 1
        Loop
        Return imageRegion
    End Function

    ''' <summary>
    ''' Captures the whole virtual screen, including the cursor, as Base64 text of compressed PNG
    ''' data.
    ''' </summary>
    Public Function GetCompressedScreenshot() As String
        Return GetCompressedBitmap(GetScreenShot)
    End Function

    ''' <summary>
    ''' rect has no declared type, so the value passed must convert to a Rectangle when
    ''' GetScreenShot is called.
    ''' </summary>
    Public Function GetCompressedScreenshot(rect) As String
        Return GetCompressedBitmap(GetScreenShot(rect))
    End Function

    ''' <summary>
    ''' Saves bmp as PNG into a memory stream, passes the stream and the lz4 flag to Compress, and
    ''' Base64-encodes the returned bytes so the image can travel as text.
    ''' </summary>
    Public Function GetCompressedBitmap(bmp As Bitmap, Optional lz4 As Boolean = False) As String

        Dim ms As New MemoryStream

        bmp.Save(ms, ImageFormat.Png)
        Return Convert.ToBase64String(Global.AlveZa.Global.Functions.Compress(ms, lz4))

    End Function

    ''' <summary>
    ''' Covers all monitors. The virtual screen can start at negative coordinates when a monitor
    ''' sits to the left of or above the primary one, so left and top map screen positions into the
    ''' bitmap.
    ''' </summary>
    Public Function GetScreenShot() As Bitmap
        Dim left As Integer = SystemInformation.VirtualScreen.Left
        Dim top As Integer = SystemInformation.VirtualScreen.Top
        Dim width As Integer = SystemInformation.VirtualScreen.Width
        Dim height As Integer = SystemInformation.VirtualScreen.Height

        Dim bmp As New Bitmap(width, height, PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' After the copy, the default arrow cursor is drawn at the pointer's position minus left
        ' and top. With the screen starting at x=-1920 and the pointer at x=100, the cursor lands
        ' at bitmap x=2020.
        g.CopyFromScreen(left, top, 0, 0, bmp.Size)

        ' Stamp in the current cursor
        Cursors.Default.Draw(g, New Rectangle(New Point(Cursor.Position.X - left, Cursor.Position.Y - top), Cursor.Current.Size))
        g.Dispose()

        Return bmp

    End Function

    ''' <summary>
    ''' Copies only rect, given in screen coordinates, and draws no cursor. Any exception is
    ''' swallowed, and the function then returns Nothing.
    ''' </summary>
    Public Function GetScreenShot(rect As Rectangle)
        Try
            Dim bmp As New Bitmap(rect.Width, rect.Height, PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.CopyFromScreen(rect.Left, rect.Top, 0, 0, bmp.Size)
            g.Dispose()

            Return bmp

        Catch eX As Exception

        End Try
    End Function

    ''' <summary>
    ''' Reverses GetCompressedBitmap: it decodes the Base64 text, decompresses it, and decodes the
    ''' image. The image is then flattened onto white, scaled to iWidth x iHeight and rotated. Any
    ''' failure while decoding yields the red placeholder at the requested size.
    ''' </summary>
    Public Function GetCompressedBitmapFromSource(iSourceType As ImageSourceTypes, sSource As String, iWidth As Integer, iHeight As Integer, iRotation As Integer)

        Dim imgOutput As Bitmap = Nothing

        Try
            Dim stmImg As Stream = Global.AlveZa.Global.Functions.Decompress(Convert.FromBase64String(sSource))
            Dim img As Image = Image.FromStream(stmImg)

            ' Copying onto a new bitmap lets img and its stream be disposed, because an image
            ' decoded from a stream needs that stream to stay open for as long as the image lives.
            imgOutput = New Bitmap(img.Width, img.Height)
            Dim grDraw As Graphics = Graphics.FromImage(imgOutput)
            ' The white fill makes transparent areas come out white.
            grDraw.Clear(Color.White)
            grDraw.DrawImageUnscaledAndClipped(img, New Rectangle(0, 0, imgOutput.Width, imgOutput.Height))
            grDraw.Dispose()
            img.Dispose()
            stmImg.Dispose()

        Catch eX As Exception
            imgOutput = GetPlaceholder(iWidth, iHeight)
        End Try

        ' Scaling stretches the image to the exact size without keeping its aspect ratio. A
        ' 200x100 image requested at 100x100 is squashed to half its width.
        If imgOutput.Height <> iHeight OrElse imgOutput.Width <> iWidth Then
            Dim bmpReturn As New Bitmap(iWidth, iHeight)
            Dim grReturn As Graphics = Graphics.FromImage(bmpReturn)
            grReturn.DrawImage(imgOutput, 0, 0, iWidth, iHeight)
            imgOutput = bmpReturn
        End If

        ' Only 90, 180 and 270 rotate the image clockwise; any other value leaves it unrotated. A
        ' 90 or 270 turn swaps the dimensions, so a 100x50 request returns a 50x100 bitmap.
        Select Case iRotation
            Case 90
                imgOutput.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                imgOutput.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                imgOutput.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
        Return imgOutput
    End Function

    ''' <summary>
    ''' Loads an image according to iSourceType, then resizes and rotates it the same way as
    ''' GetCompressedBitmapFromSource. A missing file, or any exception, falls back to
    ''' GetPlaceholder.
    ''' </summary>
    Public Function GetBitmapFromSource(iSourceType As ImageSourceTypes, sSource As String, iWidth As Integer, iHeight As Integer, iRotation As Integer)
        Dim imgOutput As Bitmap = Nothing

        Try
            Dim bmpSource As Bitmap

            Select Case iSourceType
                Case ImageSourceTypes.Encapsulated

                    ' Encapsulated data becomes a Bitmap through DeserializeFromBase64 and is
                    ' redrawn onto a white background of the same size.
                    bmpSource = Global.AlveZa.Global.Functions.DeserializeFromBase64(sSource)
                    imgOutput = New Bitmap(bmpSource.Width, bmpSource.Height)
                    Dim grDraw As Graphics = Graphics.FromImage(imgOutput)
                    grDraw.Clear(Color.White)
                    grDraw.DrawImageUnscaledAndClipped(bmpSource, New Rectangle(0, 0, imgOutput.Width, imgOutput.Height))

                Case ImageSourceTypes.FilePath
                    ' A missing file produces the placeholder directly, without raising an
                    ' exception.
                    If System.IO.File.Exists(sSource) = True Then
                        ' The file is copied into a new bitmap, so the returned image does not
                        ' refer to the file.
                        Using imgFile As Image = Image.FromFile(sSource)
                            imgOutput = New Bitmap(imgFile)
                        End Using
                    Else
                        imgOutput = GetPlaceholder(iWidth, iHeight)
                    End If
                Case ImageSourceTypes.HTTP
                    ' GetBitmapFromURL downloads and copies HTTP sources. Its network and decode
                    ' errors are caught by the Catch below.
                    imgOutput = GetBitmapFromURL(sSource)
            End Select
        Catch eX As Exception

            imgOutput = GetPlaceholder(iWidth, iHeight)
        End Try

        If imgOutput.Height <> iHeight OrElse imgOutput.Width <> iWidth Then
            Dim bmpReturn As New Bitmap(iWidth, iHeight)
            Dim grReturn As Graphics = Graphics.FromImage(bmpReturn)
            grReturn.DrawImage(imgOutput, 0, 0, iWidth, iHeight)
            imgOutput = bmpReturn
        End If

        Select Case iRotation
            Case 90
                imgOutput.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                imgOutput.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                imgOutput.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
        Return imgOutput
    End Function

    ''' <summary>
    ''' Scales Image to fit inside Width x Height using the smaller ratio, so the aspect ratio is
    ''' kept and the result is only as large as the scaled image. A 400x200 image fitted into
    ''' 100x100 has ratios 0.25 and 0.5, so the result is 100x50.
    ''' </summary>
    Public Function ResizeImage(Width As Single, Height As Single, ByRef Image As Image) As Image

        Dim newWidth As Integer
        Dim newHeight As Integer

        Dim originalWidth As Integer = Image.Width
        Dim originalHeight As Integer = Image.Height
        Dim widthRatio As Single = Width / originalWidth
        Dim heightRatio As Single = Height / originalHeight
        Dim scaleRatio As Single = If(heightRatio < widthRatio, heightRatio, widthRatio)

        newWidth = CInt(originalWidth * scaleRatio)
        newHeight = CInt(originalHeight * scaleRatio)

        ' Create new bitmap
        Dim result As Image = New Bitmap(newWidth, newHeight)

        ' Keep graphic object referenced and dispose it
        Using g As Graphics = Graphics.FromImage(result)
            ' Set interpolation for best results
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

            ' Draw image to canvas
            g.DrawImage(Image, 0, 0, newWidth, newHeight)
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Draws image into a new width x height bitmap on white and copies the source's resolution.
    ''' Without MaintainAspectRatio the image is stretched. With it, the image is scaled by the
    ''' smaller ratio and centred, leaving white bars.
    ''' </summary>
    Public Function ResizeBitmap(image As Bitmap, width As Integer, height As Integer, Optional ByVal MaintainAspectRatio As Boolean = False) As Bitmap
        Dim destinationRectangle As New Rectangle(0, 0, width, height)
        Dim result As New Bitmap(width, height)
        result.SetResolution(image.HorizontalResolution, image.VerticalResolution)

        Using g As Graphics = Graphics.FromImage(result)
            g.Clear(Color.White)
            ' SourceCopy overwrites the destination pixels instead of blending with them, so the
            ' source's alpha is copied unchanged into the drawn area.
            g.CompositingMode = Drawing2D.CompositingMode.SourceCopy
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            Using wrapMode As New ImageAttributes()
                ' TileFlipXY mirrors edge pixels when bicubic sampling reaches past the source
                ' border, which keeps a dark fringe from blending into the edges.
                wrapMode.SetWrapMode(Drawing2D.WrapMode.TileFlipXY)
                If MaintainAspectRatio Then
                    Dim widthRatio As Double = width / image.Width
                    Dim heightRatio As Double = height / image.Height
                    Dim ScaleFactor As Double = 0

                    If widthRatio > heightRatio Then
                        ScaleFactor = heightRatio
                    Else
                        ScaleFactor = widthRatio

                    End If

                    ' For 400x200 into 100x100, the ratios are 0.25 and 0.5, so ScaleFactor 0.25
                    ' gives a 100x50 rectangle. The next line centres it at (50-50, 50-25) = (0,
                    ' 25).
                    destinationRectangle = New Rectangle(0, 0, image.Width * ScaleFactor, image.Height * ScaleFactor)
                    destinationRectangle.Location = New Point((width / 2) - (destinationRectangle.Width / 2), (height / 2) - (destinationRectangle.Height / 2))

                    g.DrawImage(image, destinationRectangle, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, wrapMode)
                Else
                    g.DrawImage(image, destinationRectangle, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, wrapMode)
                End If

            End Using

        End Using
        Return result
    End Function

    ''' <summary>
    ''' Returns a white bitmap of the requested size with a red border and red diagonals, which the
    ''' loaders use in place of an image that can't be read.
    ''' </summary>
    Public Function GetPlaceholder(width As Integer, height As Integer)
        Dim bmpOutput As New Bitmap(width, height)
        Dim grWork As Graphics = Graphics.FromImage(bmpOutput)
        grWork.Clear(Color.White)


        grWork.DrawRectangle(Pens.Red, 0, 0, width - 1, height - 1)
        grWork.DrawLine(Pens.Red, 0, 0, width, height)
        grWork.DrawLine(Pens.Red, width, 0, 0, height)

        Return bmpOutput
    End Function

    ''' <summary>
    ''' Downloads sUrl, decodes it, and copies it onto a fresh bitmap so the web stream and the
    ''' decoded image can be disposed before returning. Network and decode errors reach the caller.
    ''' </summary>
    Public Function GetBitmapFromURL(sUrl As String) As Bitmap
        Dim objWebClient As New System.Net.WebClient()
        Dim stmWeb As Stream = objWebClient.OpenRead(sUrl)
        Dim bmpTempImage As Image = Image.FromStream(stmWeb)

        Dim bmpOutput As New Bitmap(bmpTempImage.Width, bmpTempImage.Height)

        Dim grWork As Graphics = Graphics.FromImage(bmpOutput)
        grWork.DrawImage(bmpTempImage, New Point(0, 0))
        grWork.Dispose()
        bmpTempImage.Dispose()
        stmWeb.Dispose()
        objWebClient.Dispose()

        Return bmpOutput
    End Function

    ''' <summary>
    ''' Copies section out of src in src's own pixel format. section must lie within src's bounds.
    ''' </summary>
    Public Function GetBitmapSection(src As Bitmap, section As Rectangle)
        Return src.Clone(section, src.PixelFormat)
    End Function

    ''' <summary>
    ''' Returns the raw pixel buffer in the bitmap's own format, including row padding. Its length
    ''' is Stride times Height, so a 3-pixel-wide 24bpp row of 9 bytes takes a stride of 12.
    ''' </summary>
    Public Function BitmapToByteArray(ByVal bitmap As Bitmap) As Byte()

        Dim bmpdata As BitmapData = bitmap.LockBits(New Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.[ReadOnly], bitmap.PixelFormat)
        Dim numbytes As Integer = bmpdata.Stride * bitmap.Height
        Dim bytedata As Byte() = New [Byte](numbytes - 1) {}

        Marshal.Copy(bmpdata.Scan0, bytedata, 0, numbytes)
        bitmap.UnlockBits(bmpdata)

        Return bytedata
    End Function

    ''' <summary>
    ''' Draws an ellipse or rectangle of iWidth x iHeight into a bitmap enlarged by the line weight.
    ''' The shape is offset by half the weight so a pen centred on the outline stays inside the
    ''' bitmap. With weight 4 and a 100x50 shape, the bitmap is 104x54 and the shape starts at 2,2.
    ''' </summary>
    Public Function GetShapeBMP(iShapeType As BeltadorPrintItem.ShapeTypes, clrBackColor As Color, clrInside As Color, clrBorder As Color, iLineWeight As Integer, iHeight As Integer, iWidth As Integer, bOmitBackground As Boolean) As Bitmap
        'Check to make sure we have space to draw the line
        Dim iAdjLineWeight As Integer = iLineWeight
        ' Math.Floor returns a Double, which is assigned to an Integer. An odd weight of 5 gives
        ' an offset of 2.
        Dim iLineOffset As Integer = Math.Floor(iLineWeight / 2)

        Dim bmpReturn As New Bitmap(iWidth + iAdjLineWeight, iHeight + iAdjLineWeight)
        Dim grDrawing As Graphics = Graphics.FromImage(bmpReturn)

        ' When bOmitBackground is set, the bitmap keeps its initial transparent pixels.
        If bOmitBackground = False Then grDrawing.Clear(clrBackColor)

        'Create the brush
        Dim myBrush As New SolidBrush(clrInside)

        Dim myPen As New Pen(clrBorder, iLineWeight)


        ' Any other shape type leaves only the background.
        If iShapeType = BeltadorPrintItem.ShapeTypes.Elipse Then

            ' The fill is skipped only when the background is omitted and the fill colour equals
            ' the background colour.
            If clrBackColor = clrInside And bOmitBackground = True Then
                ' Omitting the background, so no need to draw the center
            Else

                grDrawing.FillEllipse(myBrush, iLineOffset, iLineOffset, iWidth, iHeight)
            End If

            If iLineWeight > 0 Then
                grDrawing.DrawEllipse(myPen, iLineOffset, iLineOffset, iWidth, iHeight)
            End If

        ElseIf iShapeType = BeltadorPrintItem.ShapeTypes.Rectangle Then

            If clrBackColor = clrInside And bOmitBackground = True Then
                ' Omitting the background, so no need to draw the center
            Else
                grDrawing.FillRectangle(myBrush, iLineOffset, iLineOffset, iWidth, iHeight)
            End If

            If iLineWeight > 0 Then
                grDrawing.DrawRectangle(myPen, iLineOffset, iLineOffset, iWidth, iHeight)
            End If

        End If
        myBrush.Dispose()
        myPen.Dispose()
        grDrawing.Dispose()
        Return bmpReturn
    End Function

    ''' <summary>
    ''' Renders sString into a bitmap sized by MeasureString on grReference. When no Graphics is
    ''' given, a temporary 10x10 bitmap supplies one and is disposed afterwards.
    ''' </summary>
    Public Function GetStringBMP(grReference As Graphics, sString As String, myFont As Font, clrFore As Color, clrBack As Color) As Bitmap
        Dim bmpHelper As Bitmap = Nothing
        Dim fntIn As Font = myFont
        If grReference Is Nothing Then
            bmpHelper = New Bitmap(10, 10)
            grReference = Graphics.FromImage(bmpHelper)
        End If

        ' At 120 dpi the font size is divided by 1.25, so 10 pt becomes 8 pt. This new Font is
        ' disposed at the end; the caller's font is not.
        If grReference.DpiX = 120 Then
            myFont = New Font(myFont.FontFamily, CSng(myFont.Size / 1.25), myFont.Style)
        End If

        ' Nothing is rendered as the text N/A.
        If sString Is Nothing Then sString = "N/A"

        Dim mySize As SizeF = grReference.MeasureString(sString, myFont)
        ' Both sizes are rounded up so no part of the text is clipped; a measured 52.3 x 13.8
        ' becomes 53 x 14.
        Dim returnBitmap As New Bitmap(CInt(Math.Ceiling(mySize.Width)), CInt(Math.Ceiling(mySize.Height)))
        Dim grWork As Graphics = Graphics.FromImage(returnBitmap)
        grWork.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        grWork.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        grWork.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

        ' With a transparent back colour, Clear fills the bitmap with transparent pixels, so the
        ' text sits on a clear background.
        If clrBack = Color.Transparent Then
            returnBitmap.MakeTransparent()
        End If

        grWork.Clear(clrBack)
        ' Draw the string to the bitmap.
        Using brFore As New SolidBrush(clrFore)
            grWork.DrawString(sString, myFont, brFore, 0, 0)
        End Using
        grWork.Dispose()
        If bmpHelper IsNot Nothing Then
            grReference.Dispose()
            bmpHelper.Dispose()
        End If
        If myFont IsNot fntIn Then myFont.Dispose()

        Return returnBitmap
    End Function

    ''' <summary>
    ''' Returns a new bitmap with a text strip stacked above or below bmpIn. The height is the sum
    ''' of both heights, the width is the wider of the two, and the base image is centred. bmpIn's
    ''' Graphics is used only to measure the text at the image's DPI.
    ''' </summary>
    Public Function AddLabelToImage(bmpIn As Bitmap, sTextToAdd As String, tlTextLocation As TextLocations, fntText As Font, clrTextFore As Color, clrTextBack As Color) As Bitmap
        Dim grWork As Graphics = Graphics.FromImage(bmpIn)
        Dim bmpText As Bitmap = GetStringBMP(grWork, sTextToAdd, fntText, clrTextFore, clrTextBack)

        Dim iOutputWidth As Integer = bmpIn.Width
        If bmpText.Width > iOutputWidth Then iOutputWidth = bmpText.Width 'see if the text is bigger than the base image

        Dim iOutputHeight As Integer = bmpIn.Height + bmpText.Height

        Dim iTextXOffset As Integer = 0
        Dim iTextYOffset As Integer = 0
        Dim iBaseXOffset As Integer = 0
        Dim iBaseYOffset As Integer = 0

        Dim bmpOutput As New Bitmap(iOutputWidth, iOutputHeight)
        grWork.Dispose()
        grWork = Graphics.FromImage(bmpOutput)
        grWork.Clear(Color.White)

        Select Case tlTextLocation

            Case TextLocations.TextLocation_TopLeft
                iTextXOffset = 0
                iTextYOffset = 0
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = bmpText.Height

            Case TextLocations.TextLocation_TopCenter
                ' / yields a Double that is rounded when stored, with halves rounding to the even
                ' integer. Text 81 wide over a 200-wide output gives 59.5, which is stored as 60.
                iTextXOffset = (iOutputWidth - bmpText.Width) / 2
                iTextYOffset = 0
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = bmpText.Height

            Case TextLocations.TextLocation_TopRight
                iTextXOffset = iOutputWidth - bmpText.Width
                iTextYOffset = 0
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = bmpText.Height

            Case TextLocations.TextLocation_BottomLeft
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = 0
                iTextXOffset = 0
                iTextYOffset = bmpIn.Height

            Case TextLocations.TextLocation_BottomCenter
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = 0
                iTextXOffset = (iOutputWidth - bmpText.Width) / 2
                iTextYOffset = bmpIn.Height

            Case TextLocations.TextLocation_BottomRight
                iBaseXOffset = (bmpOutput.Width - bmpIn.Width) / 2
                iBaseYOffset = 0

                iTextXOffset = iOutputWidth - bmpText.Width
                iTextYOffset = bmpIn.Height

        End Select

        grWork.DrawImage(bmpIn, New Point(iBaseXOffset, iBaseYOffset))
        grWork.DrawImage(bmpText, New Point(iTextXOffset, iTextYOffset))
        grWork.Dispose()

        Return bmpOutput
    End Function

    ''' <summary>
    ''' Saves img under a Temp folder beside the executable, with a fixed name and an extension that
    ''' matches its format, then opens that file through the shell. Each call overwrites the
    ''' previous file of the same format.
    ''' </summary>
    Public Sub OpenImageInWindows(img As Image)

        Dim imgFormat As ImageFormat = Nothing
        Dim sPath As String = Application.StartupPath
        ' The system's separator, as the image is saved by native code that does not map "\".
        If sPath.EndsWith(Path.DirectorySeparatorChar) = False Then sPath += Path.DirectorySeparatorChar
        sPath += "Temp" & Path.DirectorySeparatorChar

        Dim sFileName As String = "OpenInWindows"

        ' Bitmaps created in memory report MemoryBmp and are saved as .bmp. Any format other than
        ' BMP, GIF, JPEG or PNG shows a message and returns without saving.
        If img.RawFormat.Guid = ImageFormat.Bmp.Guid OrElse img.RawFormat.Guid = ImageFormat.MemoryBmp.Guid Then
            imgFormat = ImageFormat.Bmp
            sFileName += ".bmp"
        ElseIf img.RawFormat.Guid = ImageFormat.Gif.Guid Then
            imgFormat = ImageFormat.Gif
            sFileName += ".gif"
        ElseIf img.RawFormat.Guid = ImageFormat.Jpeg.Guid Then
            imgFormat = ImageFormat.Jpeg
            sFileName += ".jpg"
        ElseIf img.RawFormat.Guid = ImageFormat.Png.Guid Then
            imgFormat = ImageFormat.Png
            sFileName += ".png"
        Else
            MsgBox("Unsupported image format '" & img.RawFormat.ToString & "'", MsgBoxStyle.Information, "Cannot Open Image")
            Exit Sub
        End If

        If Directory.Exists(sPath) = False Then Directory.CreateDirectory(sPath)

        img.Save(sPath & sFileName, imgFormat)
        If File.Exists(sPath & sFileName) = True Then
            Process.Start(sPath & sFileName)
        End If

    End Sub

    ''' <summary>
    ''' Each output channel becomes 0.3R + 0.59G + 0.11B and alpha is unchanged. Pure green
    ''' (0,255,0) becomes a gray of about 150 in every channel.
    ''' </summary>
    Public Function MakeGrayScale(original As Bitmap) As Bitmap
        'create a blank bitmap the same size as original
        Dim newBitmap As Bitmap = New Bitmap(original.Width, original.Height)
        'get a graphics object from the new image
        Dim g As Graphics = Graphics.FromImage(newBitmap)
        'create the grayscale ColorMatrix
        Dim colorMatrix As System.Drawing.Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {0.3F, 0.3F, 0.3F, 0, 0}, New Single() {0.59F, 0.59F, 0.59F, 0, 0}, New Single() {0.11F, 0.11F, 0.11F, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})
        'create some image attributes
        Dim attributes As ImageAttributes = New ImageAttributes()
        'set the color matrix attribute
        attributes.SetColorMatrix(colorMatrix)
        'draw the original image on the new image using the grayscale color matrix
        g.DrawImage(original, New Rectangle(0, 0, original.Width, original.Height), 0, 0, original.Width, original.Height, GraphicsUnit.Pixel, attributes)
        'dispose the Graphics object
        g.Dispose()

        Return newBitmap
    End Function

End Module

''' <summary>
''' Groups a link, a layout and a mapping so they can be passed around and serialized as one object.
''' Serialization succeeds only when each of the three referenced types is itself serializable.
''' </summary>
<Serializable>
Public Class DatabasePrintedItem
    ''' <summary>
    ''' The constructor stores the three references as given and makes no copies.
    ''' </summary>
    Public Sub New(Link As BeltadorPrintLink, Layout As BeltadorPrintLayout, Mapping As BeltadorPrintMapping)
        plLink = Link
        plLayout = Layout
        plMapping = Mapping
    End Sub

    Private plLink As BeltadorPrintLink
    Public Property Link As BeltadorPrintLink
        Get
            Return plLink
        End Get
        Set(ByVal value As BeltadorPrintLink)
            plLink = value
        End Set
    End Property

    Private plLayout As BeltadorPrintLayout
    Public Property Layout As BeltadorPrintLayout
        Get
            Return plLayout
        End Get
        Set(ByVal value As BeltadorPrintLayout)
            plLayout = value
        End Set
    End Property

    Private plMapping As BeltadorPrintMapping
    Public Property Mapping As BeltadorPrintMapping
        Get
            Return plMapping
        End Get
        Set(ByVal value As BeltadorPrintMapping)
            plMapping = value
        End Set
    End Property
End Class
