''' <summary>
''' Adapts the factory's shared barcode interface to a Beltador_UPCa generator created in the
''' constructor, first normalising the text to the 11 characters the generator receives. GetBarcode
''' requires bCheckDigit to be True, then accepts 11 characters unchanged. It also accepts 12
''' characters if the last one equals GetCheckSum of the first 11, in which case that last character
''' is dropped. For example, with "036000291452", GetCheckSum("03600029145") is compared with "2".
''' Any other length, or a mismatched final character, throws ArgumentException. The check uses a
''' fresh Beltador_UPCa instance rather than the stored one.
''' </summary>
<Serializable> _
Public Class BeltadorBarcode_UPCa
   Implements IBeltadorBarcode

   Private UPCGenerator As Beltador_UPCa

   Public Sub New()
      UPCGenerator = New Beltador_UPCa
   End Sub
   Public Function GetBarcode(iSymbology As BeltadorBarcodeFactory.BarcodeSymbology, sBarcodeText As String, sLabelText As String, iBarHeight As Integer, iUnitPixelSize As Integer, fntText As Font, clrFore As Color, clrBack As Color, clrTextFore As Color, clrTextBack As Color, tlTextLocation As GraphicsGlobal.TextLocations, bCheckDigit As Boolean) As System.Drawing.Bitmap Implements TorveTro.IBeltadorBarcode.GetBarcode
      Dim sBarcodeWithoutCheckDigit As String
      Dim sBarcodeCheckDigit As String

      If Not bCheckDigit Then
         Throw New ArgumentException("UPC barcodes must have check digit enabled.")
      End If

      If sBarcodeText.Length <> 11 Then
         If sBarcodeText.Length = 12 Then
            ' If check digit was supplied then validate it and remove it
            sBarcodeWithoutCheckDigit = Mid(sBarcodeText, 1, 11)
            sBarcodeCheckDigit = Mid(sBarcodeText, 12, 1)

            Dim oUPCa As New Beltador_UPCa
            If (oUPCa.GetCheckSum(sBarcodeWithoutCheckDigit) = sBarcodeCheckDigit) Then
               sBarcodeText = sBarcodeWithoutCheckDigit
            Else
               Throw New ArgumentException("UPCa check-digit supplied, '" & sBarcodeCheckDigit & "' not valid for code '" & sBarcodeWithoutCheckDigit & "'.")
            End If
         Else
            Throw New ArgumentException("UPCa barcodes must have 11 digits.")
         End If
      End If

      Return UPCGenerator.GetBarcode(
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
