' Blurs a copy of a bitmap and leaves the source untouched. ReadPixels unpacks the bitmap into a
' flat array of 32-bit ARGB integers, one per pixel in row order. Process builds a normalised
' one-dimensional Gaussian kernel and runs Convolve twice, first across rows and then down
' columns, with the second pass reading the first pass's output. WritePixels packs the result into
' a new 32bpp ARGB bitmap. Two one-dimensional passes match one square kernel at far less work per
' pixel.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Blurs a bitmap with a Gaussian kernel, applied across and then down.
''' </summary>
Public Class GaussianBlur

    Private ReadOnly source As Bitmap

    Public Sub New(image As Bitmap)
        source = image
    End Sub

    ''' <summary>
    ''' Returns a blurred copy; the kernel reaches radius pixels each way (sigma = radius / 2).
    ''' </summary>
    Public Function Process(radius As Integer) As Bitmap
        Dim w = source.Width, h = source.Height
        Dim pixels = ReadPixels(source)
        ' A radius below 1 or an empty image gives an unblurred copy.
        If radius < 1 OrElse w = 0 OrElse h = 0 Then Return WritePixels(pixels, w, h)

        Dim sigma As Double = Math.Max(radius / 2.0, 0.5)
        ' The kernel holds 2 * radius + 1 weights. With radius 2 (sigma 1) they are about 0.135,
        ' 0.607, 1, 0.607, 0.135, summing to 2.484, and become 0.054, 0.244, 0.403, 0.244, 0.054
        ' after the division below.
        Dim kernel(2 * radius) As Double
        Dim sum As Double = 0
        For i = -radius To radius
            kernel(i + radius) = Math.Exp(-(i * i) / (2 * sigma * sigma))
            sum += kernel(i + radius)
        Next
        ' Weights summing to 1 keep a flat area's colour and keep each channel within 0 to 255.
        For i = 0 To kernel.Length - 1
            kernel(i) /= sum
        Next

        Dim across = Convolve(pixels, w, h, kernel, radius, True)
        Return WritePixels(Convolve(across, w, h, kernel, radius, False), w, h)
    End Function

    Private Shared Function Convolve(pixels As Integer(), w As Integer, h As Integer, kernel As Double(), radius As Integer, horizontal As Boolean) As Integer()
        Dim result(pixels.Length - 1) As Integer
        For y = 0 To h - 1
            For x = 0 To w - 1
                Dim a, r, g, b As Double
                For k = -radius To radius
                    ' Edges repeat the outermost pixel.
                    Dim sx = If(horizontal, Math.Min(w - 1, Math.Max(0, x + k)), x)
                    Dim sy = If(horizontal, y, Math.Min(h - 1, Math.Max(0, y + k)))
                    Dim p = pixels(sy * w + sx)
                    Dim f = kernel(k + radius)
                    ' Each channel is weighted separately, so alpha blurs along with colour.
                    a += ((p >> 24) And &HFF) * f
                    r += ((p >> 16) And &HFF) * f
                    g += ((p >> 8) And &HFF) * f
                    b += (p And &HFF) * f
                Next
                result(y * w + x) = (CInt(Math.Round(a)) << 24) Or (CInt(Math.Round(r)) << 16) Or (CInt(Math.Round(g)) << 8) Or CInt(Math.Round(b))
            Next
        Next
        Return result
    End Function

    Private Shared Function ReadPixels(bmp As Bitmap) As Integer()
        Dim data = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim pixels(bmp.Width * bmp.Height - 1) As Integer
        For y = 0 To bmp.Height - 1
            ' Copies row by row and steps by Stride, since a locked row may be padded beyond Width
            ' pixels.
            Marshal.Copy(data.Scan0 + y * data.Stride, pixels, y * bmp.Width, bmp.Width)
        Next
        bmp.UnlockBits(data)
        Return pixels
    End Function

    Private Shared Function WritePixels(pixels As Integer(), w As Integer, h As Integer) As Bitmap
        Dim bmp As New Bitmap(Math.Max(w, 1), Math.Max(h, 1), PixelFormat.Format32bppArgb)
        Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        For y = 0 To h - 1
            Marshal.Copy(pixels, y * w, data.Scan0 + y * data.Stride, w)
        Next
        bmp.UnlockBits(data)
        Return bmp
    End Function
End Class
