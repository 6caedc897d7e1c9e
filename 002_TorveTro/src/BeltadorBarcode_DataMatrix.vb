<Serializable> _
Public Class BeltadorBarcode_DataMatrix
   Implements IBeltadorBarcode
   Dim myDataMatrixGenerator As DmtxImageEncoder

   Public Sub New()
      myDataMatrixGenerator = New DmtxImageEncoder
   End Sub
   ''' <summary>
   ''' This function is the main interface to the Datamatrix barcode generator, it accepts data and converts it into a datamatrix as a bitmap.
   ''' </summary>
   ''' <param name="sBarcodeText">The data to convert.</param>
   ''' <param name="tlTextLocation">Where the text appears in respect to the barcode.</param>
   ''' <param name="fntText">The font to use.</param>
   ''' <param name="clrFore">The foreground color.</param>
   ''' <param name="clrBack">The background color.</param>
   Public Function GetBarcode(iSymbology As BeltadorBarcodeFactory.BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Drawing.Font, clrFore As Drawing.Color, clrBack As Drawing.Color, clrTextFore As Drawing.Color, clrTextBack As Drawing.Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As System.Drawing.Bitmap Implements IBeltadorBarcode.GetBarcode
      Dim oImgOptions As New DmtxImageEncoderOptions

      ' The cast is by numeric value, so the first six BarcodeSymbology members must keep their
      ' order to select the intended scheme.
      oImgOptions.Scheme = CType(iSymbology, DmtxConstants.DmtxScheme)
      ' No margin is added, so the modules run right to the edge of the image.
      oImgOptions.MarginSize = 0
      oImgOptions.ModuleSize = iUnitPixelSize
      oImgOptions.ForeColor = clrFore
      oImgOptions.BackColor = clrBack

      Dim bmpDataMatrix As Bitmap = myDataMatrixGenerator.EncodeImage(sBarcodeText, oImgOptions)
      ' With TextLocation_None, sLabelText is ignored and the encoder's bitmap is returned as
      ' is. Otherwise the bitmap returned is the one from AddLabelToImage.
      If Not (tlTextLocation = GraphicsGlobal.TextLocations.TextLocation_None) Then
         bmpDataMatrix = GraphicsGlobal.AddLabelToImage(bmpDataMatrix, sLabelText, tlTextLocation, fntText, clrTextFore, clrTextBack)
      End If
      Return bmpDataMatrix
   End Function
End Class
