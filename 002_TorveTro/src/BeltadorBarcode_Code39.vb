''' <summary>
''' Adapts the factory's shared barcode interface to a Beltador_Code39 generator that is created
''' once in the constructor and reused on every call. GetBarcode passes its arguments straight
''' through and ignores iSymbology. It moves bCheckDigit ahead of tlTextLocation to fit the
''' generator's parameter order and appends a fixed final argument of -1. Either bCheckDigit value
''' is accepted and passed on.
''' </summary>
<Serializable> _
Friend Class BeltadorBarcode_Code39
   Implements TorveTro.IBeltadorBarcode

   Private Code39Generator As Beltador_Code39

   Public Sub New()
      Code39Generator = New Beltador_Code39
   End Sub

   Public Function GetBarcode(iSymbology As BeltadorBarcodeFactory.BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Font, clrFore As Color, clrBack As Color, clrTextFore As Color, clrTextBack As Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As System.Drawing.Bitmap Implements IBeltadorBarcode.GetBarcode
      Return Code39Generator.GetBarcode(
         sBarcodeText,
         sLabelText,
         iBarHeight,
         iUnitPixelSize,
         fntText,
         clrFore,
         clrBack,
         clrTextFore,
         clrTextBack,
         bCheckDigit,
         tlTextLocation,
         -1)
   End Function
End Class
