' Renders barcodes with BeltadorBarcodeFactory and reads them back with the ZXing reader, so each
' test checks that the drawn symbol decodes to the expected text. Make draws black on white, 50
' high, with the label at bottom centre. Decode pads the image with white and limits the reader to
' the one expected format before decoding. Decode is Friend Shared, so other test classes in the
' project can reuse it.
Imports TorveTro
Imports Xunit
Imports ZXing
Imports Sym = TorveTro.BeltadorBarcodeFactory.BarcodeSymbology

Public Class BarcodeTests
    Private ReadOnly fnt As New Font("Arial", 10)

    ''' <summary>
    ''' The same text is both the encoded data and the label. unit and checkDigit are passed through
    ''' to the factory, with defaults 2 and True.
    ''' </summary>
    Private Function Make(s As Sym, text As String, Optional unit As Integer = 2, Optional checkDigit As Boolean = True) As Bitmap
        Return New BeltadorBarcodeFactory().GetBarcode(s, text, text, 50, unit, fnt, Color.Black, Color.White, Color.Black, Color.White, GraphicsGlobal.TextLocations.TextLocation_BottomCenter, checkDigit)
    End Function

    Friend Shared Function Decode(bmp As Bitmap, format As BarcodeFormat, Optional code39Check As Boolean = False) As String
        Dim reader As New BarcodeReader()
        ' With only the expected format allowed, the reader cannot report the image as some other
        ' symbology.
        reader.Options.PossibleFormats = {format}
        reader.Options.TryHarder = True
        ' With this hint the reader takes the last Code 39 character as a Mod 43 check.
        If code39Check Then reader.Options.Hints(DecodeHintType.ASSUME_CODE_39_CHECK_DIGIT) = True
        ' A white border, as the label stock gives, for codes drawn without a quiet zone.
        Dim bmpPadded As New Bitmap(bmp.Width + 40, bmp.Height + 40)
        Using g As Graphics = Graphics.FromImage(bmpPadded)
            g.Clear(Color.White)
            g.DrawImage(bmp, 20, 20, bmp.Width, bmp.Height)
        End Using
        ' The null-conditional gives Nothing when no barcode is found, so an unreadable image
        ' fails the Equal assertion instead of throwing.
        Return reader.Decode(bmpPadded)?.Text
    End Function

    <Theory>
    <InlineData("AB-12")>
    <InlineData("ab-12")>
    Public Sub Code39WithMod43CheckDecodes(text As String)
        ' The reader verifies and drops the Mod 43 character, so a wrong check gives no text; lower case text gets the
        ' check of its capitals.
        Assert.Equal("AB-12", Decode(Make(Sym.BeltadorBarcodeStyle_Code39, text), BarcodeFormat.CODE_39, True))
    End Sub

    <Fact>
    Public Sub Code128Decodes()
        Assert.Equal("Lot 42/b", Decode(Make(Sym.BeltadorBarcodeStyle_Code128, "Lot 42/b"), BarcodeFormat.CODE_128))
    End Sub

    <Fact>
    Public Sub UpcAAddsItsCheckDigitAndRefusesAWrongOne()
        Assert.Equal("036000291452", Decode(Make(Sym.BeltadorBarcodeStyle_UPC, "03600029145"), BarcodeFormat.UPC_A))
        ' Twelve digits already include a check digit. A last digit that does not match makes the
        ' factory throw ArgumentException rather than draw a wrong code.
        Assert.Throws(Of ArgumentException)(Function() Make(Sym.BeltadorBarcodeStyle_UPC, "036000291453"))
    End Sub

    <Fact>
    Public Sub DataMatrixDecodesInEachSchemeWithUnitSizedModules()
        For Each s As Sym In {Sym.BeltadorBarcodeStyle_DmtxSchemeAscii, Sym.BeltadorBarcodeStyle_DmtxSchemeC40, Sym.BeltadorBarcodeStyle_DmtxSchemeText,
                              Sym.BeltadorBarcodeStyle_DmtxSchemeX12, Sym.BeltadorBarcodeStyle_DmtxSchemeEdifact, Sym.BeltadorBarcodeStyle_DmtxSchemeBase256}
            ' There is no label (empty text, TextLocation_None), so the bitmap width is the symbol
            ' alone and can be bounded by module counts at 4 pixels a module.
            Dim bmp As Bitmap = New BeltadorBarcodeFactory().GetBarcode(s, "ABC123", "", 50, 4, fnt, Color.Black, Color.White, Color.Black, Color.White, GraphicsGlobal.TextLocations.TextLocation_None, True)
            ' The smallest symbols are 10 to 26 modules square.
            Assert.InRange(bmp.Width, 10 * 4, 26 * 4)
            Assert.Equal("ABC123", Decode(bmp, BarcodeFormat.DATA_MATRIX))
        Next
    End Sub

    <Fact>
    Public Sub ZenSymbologiesDecodeWithACentredLabelBand()
        Dim bmp As Bitmap = Make(Sym.BeltadorBarcodeStyle_EAN13, "590123412345")
        ' The 50-pixel bar height plus 20 for the label band.
        Assert.Equal(50 + 20, bmp.Height)
        ' Twelve digits go in and thirteen come out, because the EAN-13 check digit is appended.
        Assert.Equal("5901234123457", Decode(bmp, BarcodeFormat.EAN_13))
        Assert.Equal("QR text", Decode(Make(Sym.BeltadorBarcodeStyle_CodeQR, "QR text", 4), BarcodeFormat.QR_CODE))
    End Sub
End Class
