''' <summary>
''' Picks a generator for each symbology: its own wrappers for Code 39, Code 128, UPC-A and Data
''' Matrix, and Zen.Barcode drawers for the rest.
''' </summary>
<Serializable> _
Public Class BeltadorBarcodeFactory
   Dim BarcodeGenerators As List(Of IBeltadorBarcode)

   Public Sub New()
      BarcodeGenerators = New List(Of IBeltadorBarcode)
   End Sub

   ''' <summary>
   ''' The six Dmtx members are cast by value to DmtxScheme in BeltadorBarcode_DataMatrix, so
   ''' they must stay first and in this order.
   ''' </summary>
   Public Enum BarcodeSymbology
      BeltadorBarcodeStyle_DmtxSchemeAscii
      BeltadorBarcodeStyle_DmtxSchemeC40
      BeltadorBarcodeStyle_DmtxSchemeText
      BeltadorBarcodeStyle_DmtxSchemeX12
      BeltadorBarcodeStyle_DmtxSchemeEdifact
      BeltadorBarcodeStyle_DmtxSchemeBase256
      BeltadorBarcodeStyle_Code39
      BeltadorBarcodeStyle_Code128
      BeltadorBarcodeStyle_UPC
      BeltadorBarcodeStyle_Code11
      BeltadorBarcodeStyle_Code25
      BeltadorBarcodeStyle_Code93
      BeltadorBarcodeStyle_EAN8
      BeltadorBarcodeStyle_EAN13
      BeltadorBarcodeStyle_CodeQR
   End Enum
   ''' <summary>
   ''' This function is the main interface to the barcode generators, it accepts data and converts it into a barcode as a bitmap.
   ''' </summary>
   ''' <param name="sBarcodeText">The data to convert.</param>
   ''' <param name="sLabelText">The text to display in the label.</param>
   ''' <param name="iBarHeight">The bar height of the barcode.</param>
   ''' <param name="iUnitPixelSize">The size of the narrowest bar or module</param>
   ''' <param name="tlTextLocation">Where the text appears in respect to the barcode.</param>
   ''' <param name="fntText">The font to use.</param>
   ''' <param name="clrFore">The foreground color.</param>
   ''' <param name="clrBack">The background color.</param>
   Public Function GetBarcode(iSymbology As BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Font, clrFore As Color, clrBack As Color, clrTextFore As Color, clrTextBack As Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As Bitmap
      ' This is Object because the generator is either an IBeltadorBarcode or a Zen
      ' BarcodeDraw, and the two share no type.
      Dim BarcodeGenerator As Object

      BarcodeGenerator = GetGenerator(iSymbology)

      ' On the Zen path the colours, tlTextLocation and bCheckDigit are not used. The label is
      ' always drawn in black and centered below, even with TextLocation_None.
      If TypeOf BarcodeGenerator Is Zen.Barcode.BarcodeDraw Then
         Using barImage As System.Drawing.Image = CType(BarcodeGenerator, Zen.Barcode.BarcodeDraw).Draw(
            sBarcodeText,
            iBarHeight,
            iUnitPixelSize)
            Return DrawCenteredLabel(
               barImage,
               fntText,
               sLabelText)
         End Using
      Else
         ' This is a late-bound call on Object, resolved at run time, so it compiles only with
         ' Option Strict Off.
         Return BarcodeGenerator.GetBarcode(
         iSymbology,
         sBarcodeText,
         sLabelText,
         iBarHeight,
         iUnitPixelSize,
         fntText,
         clrFore,
         clrBack,
         clrTextFore,
         clrTextBack,
         tlTextLocation,
         bCheckDigit)
      End If
   End Function

   ''' <summary>
   ''' Adds a fixed 20-pixel band under the image, then draws the text centered horizontally and
   ''' aligned to the bottom of the whole image. A 100x50 bar image becomes 100x70, and text
   ''' taller than 20 pixels overlaps the bars.
   ''' </summary>
   Public Shared Function DrawCenteredLabel(ByVal i As System.Drawing.Image, ByVal font As Font, ByVal text As String)
      Dim newHeight As Integer = 20

      i = Global.TorveTro.BeltadorBarcodeFactory.ResizeImage(i, New System.Drawing.Size(i.Width, i.Height + newHeight))

      Using g = System.Drawing.Graphics.FromImage(i)
         Dim textFormat As New System.Drawing.StringFormat
         textFormat.Alignment = System.Drawing.StringAlignment.Center
         textFormat.LineAlignment = System.Drawing.StringAlignment.Far

         g.DrawString(text, font, System.Drawing.Brushes.Black, i.GetBounds(Global.System.Drawing.GraphicsUnit.Pixel), textFormat)
      End Using
      Return i
   End Function

   ''' <summary>
   ''' Copies the image unscaled to the top-left corner of a new white bitmap. A smaller size
   ''' crops the image, and a larger one pads it with white on the right and bottom.
   ''' </summary>
   Public Shared Function ResizeImage(imgToResize As System.Drawing.Image, size As System.Drawing.Size) As System.Drawing.Image
      Dim b As New System.Drawing.Bitmap(size.Width, size.Height)
      Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(b)
         g.Clear(System.Drawing.Color.White)
         g.DrawImageUnscaled(imgToResize, 0, 0, imgToResize.Width, imgToResize.Height)
      End Using
      Return b
   End Function

   ''' <summary>
   ''' Returns a matching entry from BarcodeGenerators when there is one, otherwise a new wrapper
   ''' or a Zen drawer.
   ''' </summary>
   Private Function GetGenerator(iSymbology As BarcodeSymbology) As Object
      Dim BarcodeGenerator As Object = Nothing

      For i As Integer = 0 To BarcodeGenerators.Count - 1
         Select Case iSymbology
            Case BarcodeSymbology.BeltadorBarcodeStyle_Code128
               If BarcodeGenerators.Item(i).GetType Is GetType(Beltador_Code128) Then
                  BarcodeGenerator = BarcodeGenerators.Item(i)
                  Exit For
               End If
            Case BarcodeSymbology.BeltadorBarcodeStyle_Code39
               If BarcodeGenerators.Item(i).GetType Is GetType(Beltador_Code39) Then
                  BarcodeGenerator = BarcodeGenerators.Item(i)
                  Exit For
               End If
            Case BarcodeSymbology.BeltadorBarcodeStyle_UPC
               If BarcodeGenerators.Item(i).GetType Is GetType(BeltadorBarcode_UPCa) Then
                  BarcodeGenerator = BarcodeGenerators.Item(i)
                  Exit For
               End If
            Case BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeAscii, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeC40, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeText, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeX12, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeEdifact, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeBase256
               If BarcodeGenerators.Item(i).GetType Is GetType(BeltadorBarcode_DataMatrix) Then
                  BarcodeGenerator = BarcodeGenerators.Item(i)
                  Exit For
               End If
            Case Else
               Throw New NotSupportedException("Unknown Barcode Symbology")
         End Select
      Next

      ' Nothing in the list matched, so a generator is made for this call only. It is not added
      ' to BarcodeGenerators.
      If BarcodeGenerator Is Nothing Then
         Select Case iSymbology
            Case BarcodeSymbology.BeltadorBarcodeStyle_Code128
               BarcodeGenerator = New BeltadorBarcode_Code128
            Case BarcodeSymbology.BeltadorBarcodeStyle_Code39
               BarcodeGenerator = New BeltadorBarcode_Code39
            Case BarcodeSymbology.BeltadorBarcodeStyle_UPC
               BarcodeGenerator = New BeltadorBarcode_UPCa
            Case BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeAscii, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeC40, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeText, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeX12, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeEdifact, BarcodeSymbology.BeltadorBarcodeStyle_DmtxSchemeBase256
               BarcodeGenerator = New BeltadorBarcode_DataMatrix
            Case BarcodeSymbology.BeltadorBarcodeStyle_Code11
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.Code11WithoutChecksum

            Case BarcodeSymbology.BeltadorBarcodeStyle_Code25
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.Code25StandardWithoutChecksum

            Case BarcodeSymbology.BeltadorBarcodeStyle_Code93
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.Code93WithChecksum

            Case BarcodeSymbology.BeltadorBarcodeStyle_EAN8
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.CodeEan8WithChecksum

            Case BarcodeSymbology.BeltadorBarcodeStyle_EAN13
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.CodeEan13WithChecksum

            Case BarcodeSymbology.BeltadorBarcodeStyle_CodeQR
               BarcodeGenerator = Zen.Barcode.BarcodeDrawFactory.CodeQr

            ' Any value outside BarcodeSymbology throws NotSupportedException.
            Case Else
               Throw New NotSupportedException("Unknown Barcode Symbology")
         End Select
      End If

      Return BarcodeGenerator
   End Function

End Class
