''' <summary>
''' A barcode generator the factory can hand a symbology to: each wrapper turns the text into a
''' bitmap with its label.
''' </summary>
Public Interface IBeltadorBarcode
   Function GetBarcode(iSymbology As BeltadorBarcodeFactory.BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Font, clrFore As Color, clrBack As Color, clrTextFore As Color, clrTextBack As Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As Bitmap
End Interface
