' Checks that a print layout read from XML renders its items with the variable values filled in,
' and that a printed item keeps its layout, link and mapping through base 64 serialization.
' Layout() is the shared starting point for both tests: it parses LayoutXml into a DataSet and
' builds the layout from the single LAYOUT row. Each test then gives the variables values before
' rendering, and compares either pixels or the decoded barcode.
Imports System.IO
Imports TorveTro
Imports Xunit

Public Class PrintTests
    ' A 2 x 1 inch label at 200 DPI: a rectangle, the serial as Code 128 and as text.
    Private Const LayoutXml As String =
        "<LAYOUTS><LAYOUT name=""Unit"" height=""1"" width=""2"" dpi=""200"" backcolor=""-1"">" &
        "<TEXT x=""10"" y=""150"" basetext=""S/N %%SERIAL%%"" fontsize=""10"" fontfamily=""Arial"" fontstyle=""0"" forecolor=""-16777216"" backcolor=""-1"" rotation=""0"" forcedheight=""30"" />" &
        "<BARCODE x=""20"" y=""20"" basetext=""%%SERIAL%%"" labeltext="""" symbology=""7"" forecolor=""-16777216"" backcolor=""-1"" textforecolor=""-16777216"" textbackcolor=""-1"" textlocation=""0"" barheight=""60"" unitsize=""2"" fontsize=""8"" fontfamily=""Arial"" fontstyle=""0"" rotation=""0"" checkdigit=""true"" />" &
        "<SHAPE x=""0"" y=""0"" height=""195"" width=""395"" shapetype=""2"" lineweight=""4"" bordercolor=""-16776961"" color=""0"" />" &
        "<VARIABLE name=""SERIAL"" sampletext=""SN0001"" /></LAYOUT></LAYOUTS>"

    ''' <summary>
    ''' Builds a new layout on every call, so a test that sets variables never changes what another
    ''' test sees. ReadXml infers the nested TEXT, BARCODE, SHAPE and VARIABLE elements as child
    ''' tables of LAYOUT, and the layout is built from that parent row.
    ''' </summary>
    Friend Shared Function Layout() As BeltadorPrintLayout
        Dim ds As New DataSet
        ds.ReadXml(New StringReader(LayoutXml))
        Return New BeltadorPrintLayout(ds.Tables("LAYOUT").Rows(0))
    End Function

    <Fact>
    Public Sub LayoutRendersItsItemsWithTheVariables()
        Dim lay As BeltadorPrintLayout = Layout()
        ' Setting this one value feeds both the barcode and the "S/N %%SERIAL%%" text.
        lay.Variables("SERIAL").Value = "SN123"
        Dim bmp As Bitmap = lay.Render()
        Assert.Equal(New Size(400, 200), bmp.Size)
        ' Reading the Code 128 symbol back from the bitmap shows that the variable reached the
        ' barcode item.
        Assert.Equal("SN123", BarcodeTests.Decode(bmp, ZXing.BarcodeFormat.CODE_128))
        ' The SHAPE starts at 0,0 with a line weight of 4, and the test expects its border colour
        ' at x=1, halfway down the label.
        Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(1, 100).ToArgb)
        ' An unknown variable name gives Nothing rather than an exception.
        Assert.Null(lay.Variables("NOSUCH"))
    End Sub

    <Fact>
    Public Sub PrintedItemReprintsAfterSerialization()
        Dim dsLink As New DataSet
        ' The link sets copies, resolution, margins, paper, rotation, fit and colour attributes,
        ' so the round trip below carries all of them.
        dsLink.ReadXml(New StringReader("<PRINTLINKS><PRINTLINK NAME=""L"" LAYOUT=""Unit"" MAPPING=""M"" PRINTER=""PDF"" COPIES=""2"" RESOLUTION=""300,300"" MARGINS=""Hardware"" PAPERNAME=""Letter"" ROTATION=""90"" PAPERFIT=""6"" LANDSCAPE=""false"" COLOR=""true"" /></PRINTLINKS>"))
        Dim dsMap As New DataSet
        dsMap.ReadXml(New StringReader("<PRINTMAPPINGS><PRINTMAPPING name=""M""><FIELD source=""TAG::Serial"" variable=""SERIAL"" /></PRINTMAPPING></PRINTMAPPINGS>"))
        Dim lay As BeltadorPrintLayout = Layout()
        ' Gives SERIAL its sample text SN0001, so the rendered label has content for the
        ' comparison after the round trip.
        lay.Variables.ApplySampleText()
        Dim item As New DatabasePrintedItem(New BeltadorPrintLink(dsLink.Tables(0).Rows(0)), lay, New BeltadorPrintMapping(dsMap.Tables("PRINTMAPPING").Rows(0)))

        ' Serializing to base 64 and back yields a separate object graph, which is then compared
        ' with the original.
        Dim back As DatabasePrintedItem = AlveZa.Global.Functions.DeserializeFromBase64(AlveZa.Global.Functions.SerializeToBase64(item))
        ' The copy's layout must render pixel for pixel the same as the original's.
        Assert.True(GraphicsGlobal.CompareMemCmp(lay.Render(), back.Layout.Render()))
        Assert.Equal(GraphicsGlobal.PrintAlignmentStyles.Middle_Center, back.Link.PaperFit)
        ' Fields is keyed by variable name and gives back the mapped source.
        Assert.Equal("TAG::Serial", back.Mapping.Fields("SERIAL"))
    End Sub
End Class
