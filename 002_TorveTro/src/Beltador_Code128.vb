''' <summary>
''' Code 128 generator: ZXing works out the modules (start code, data, the mod 103 check character
''' and stop), and each module is drawn iBarWidth pixels wide.
''' </summary>
Public Class Beltador_Code128
    Public Function GetBarcode(ByVal sBarcodeText As String, ByVal sLabelText As String, ByVal iCharHeight As Integer, ByVal iBarWidth As Integer, ByVal TextFont As Font, ByVal clrFore As Color, ByVal clrBack As Color, ByVal clrTextFore As Color, ByVal clrTextBack As Color, ByVal TextAlign As GraphicsGlobal.TextLocations) As Bitmap
        Return DrawModules(New ZXing.OneD.Code128Writer().encode(sBarcodeText), sLabelText, iCharHeight, iBarWidth, TextFont, clrFore, clrBack, clrTextFore, clrTextBack, TextAlign)
    End Function

    ''' <summary>
    ''' Draws a run of modules (True = bar) with a quiet zone of ten modules on each side, then adds
    ''' the label unless TextAlign is zero.
    ''' </summary>
    Friend Shared Function DrawModules(ByVal bModules As Boolean(), ByVal sLabelText As String, ByVal iCharHeight As Integer, ByVal iBarWidth As Integer, ByVal TextFont As Font, ByVal clrFore As Color, ByVal clrBack As Color, ByVal clrTextFore As Color, ByVal clrTextBack As Color, ByVal TextAlign As GraphicsGlobal.TextLocations) As Bitmap
        Const iQuietModules As Integer = 10

        Dim img As New Bitmap((bModules.Length + iQuietModules * 2) * iBarWidth, iCharHeight)
        Using g As Graphics = Graphics.FromImage(img)
            g.Clear(clrBack)
            Using brFore As New SolidBrush(clrFore)
                For i As Integer = 0 To bModules.Length - 1
                    If bModules(i) Then g.FillRectangle(brFore, (iQuietModules + i) * iBarWidth, 0, iBarWidth, iCharHeight)
                Next
            End Using
        End Using

        If TextAlign <> 0 Then
            img = TorveTro.GraphicsGlobal.AddLabelToImage(img, sLabelText, TextAlign, TextFont, clrTextFore, clrTextBack)
        End If
        Return img
    End Function
End Class
