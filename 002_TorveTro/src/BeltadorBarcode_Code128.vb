''' <summary>
''' Adapts the factory's shared barcode interface to a Beltador_Code128 generator that is created
''' once in the constructor and reused on every call. GetBarcode throws ArgumentException when
''' bCheckDigit is False, before anything is drawn. Otherwise it forwards the text, label, sizes,
''' font, colours and text location, and iSymbology goes unused.
''' </summary>
<Serializable> _
Friend Class BeltadorBarcode_Code128
   Implements TorveTro.IBeltadorBarcode

   Private Code128Generator As Beltador_Code128

   Public Sub New()
      Code128Generator = New Beltador_Code128
   End Sub

   Public Function GetBarcode(iSymbology As BeltadorBarcodeFactory.BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Font, clrFore As Color, clrBack As Color, clrTextFore As Color, clrTextBack As Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As Bitmap Implements IBeltadorBarcode.GetBarcode
      If Not bCheckDigit Then
         Throw New ArgumentException("Code 128 barcodes must have check digit enabled.")
      End If

      Return Code128Generator.GetBarcode(
         sBarcodeText,
         sLabelText,
         iBarHeight,
         iUnitPixelSize,
         fntText,
         clrFore,
         clrBack,
         clrTextFore,
         clrTextBack,
         tlTextLocation)
   End Function
End Class
