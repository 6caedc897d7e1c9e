' Builds a barcode image from the form's inputs and shows it in PictureBox1. Button1_Click picks a
' generator from the start of the symbology text. Some symbologies come from GetBarcode classes
' that draw their own caption, while Zen.Barcode output gets its caption added by LabelAndRelease.
' The shared font field is set on load and replaced through the font dialog. The menu handlers
' copy, save or open whatever image is currently shown.
Imports System.Drawing
Imports System.IO
Imports Zen.Barcode
Imports TorveTro
Imports DataservAnalytics


Public Class AdministrationBarCode

    Private font As System.Drawing.Font
    ''' <summary>
    ''' Created once with the form. The ISO5434 button shows this same instance on every click.
    ''' </summary>
    Private detailIso = New DetailISO(Me)

    ''' <summary>
    ''' A non-numeric height or unit size makes Integer.Parse throw, which the Catch reports in a
    ''' message box. If no prefix matches, barcodeImage stays Nothing, so the picture is cleared and
    ''' the old image is disposed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Try
            Dim barcodeImage As Object = Nothing
            Dim sym As String = SymBox.Text
            Dim txt As String = Data.Text
            Dim height As Integer = Integer.Parse(HeightBox.Text)
            Dim unitSizeValue As Integer = Integer.Parse(UnitSize.Text)
            ' Matching uses StartsWith, so a list entry with trailing text, such as "Code39
            ' Extended", still takes the Code39 branch.
            If sym.StartsWith("Dmtx") Then
                Dim dataMatrix As New BeltadorBarcode_DataMatrix
                Dim symbol As BeltadorBarcodeFactory.BarcodeSymbology
                ' The symbology comes from the list position, not the text. If TryParse fails,
                ' symbol is left at the enum's default value.
                System.Enum.TryParse(Of BeltadorBarcodeFactory.BarcodeSymbology)(SymBox.SelectedIndex, symbol)


                barcodeImage = dataMatrix.GetBarcode(symbol, txt, txt, height, unitSizeValue, font, Color.Black, Color.White, Color.Black, Color.White, GraphicsGlobal.TextLocations.TextLocation_BottomCenter, Checksum.Checked)

            ElseIf sym.StartsWith("Code11") Then
                Dim drawer As BarcodeDraw
                ' Zen.Barcode draws only the bars. LabelAndRelease adds the caption under them and
                ' disposes the raw bar image.
                If Checksum.Checked Then drawer = BarcodeDrawFactory.Code11WithChecksum Else drawer = BarcodeDrawFactory.Code11WithoutChecksum
                barcodeImage = LabelAndRelease(drawer.Draw(txt, height, unitSizeValue), txt)
            ElseIf sym.StartsWith("Code25") Then
                Dim drawer As BarcodeDraw
                If Checksum.Checked Then drawer = BarcodeDrawFactory.Code25StandardWithChecksum Else drawer = BarcodeDrawFactory.Code25StandardWithoutChecksum
                barcodeImage = LabelAndRelease(drawer.Draw(txt, height, unitSizeValue), txt)
            ElseIf sym.StartsWith("Code39") Then
                barcodeImage = New Beltador_Code39().GetBarcode(txt, txt, height, unitSizeValue, font, Color.Black, Color.White, Color.Black, Color.White, Checksum.Checked, GraphicsGlobal.TextLocations.TextLocation_BottomCenter, -1)
            ElseIf sym.StartsWith("Code93") Then
                ' Code93, EAN13, EAN8 and QR ignore the Checksum box. Each uses one fixed drawer.
                barcodeImage = LabelAndRelease(BarcodeDrawFactory.Code93WithChecksum.Draw(txt, height, unitSizeValue), txt)
            ElseIf sym.StartsWith("Code128") Then
                barcodeImage = New Beltador_Code128().GetBarcode(txt, txt, height, unitSizeValue, font, Color.Black, Color.White, Color.Black, Color.White, GraphicsGlobal.TextLocations.TextLocation_BottomCenter)
            ElseIf sym.StartsWith("UPC") Then
                barcodeImage = New BeltadorBarcode_UPCa().GetBarcode(BeltadorBarcodeFactory.BarcodeSymbology.BeltadorBarcodeStyle_UPC, txt, txt, height, unitSizeValue, font, Color.Black, Color.White, Color.Black, Color.White, GraphicsGlobal.TextLocations.TextLocation_BottomCenter, Checksum.Checked)
            ElseIf sym.StartsWith("CodeEAN13") Then
                barcodeImage = LabelAndRelease(BarcodeDrawFactory.CodeEan13WithChecksum.Draw(txt, height, unitSizeValue), txt)
            ElseIf sym.StartsWith("CodeEAN8") Then
                barcodeImage = LabelAndRelease(BarcodeDrawFactory.CodeEan8WithChecksum.Draw(txt, height, unitSizeValue), txt)
            ElseIf sym.StartsWith("CodeQR") Then
                barcodeImage = LabelAndRelease(BarcodeDrawFactory.CodeQr.Draw(txt, height, unitSizeValue), txt)


            End If
            ' The new image is assigned before the old one is disposed, so the PictureBox never
            ' points at a disposed image.
            Dim oldImage As Image = PictureBox1.Image
            PictureBox1.Image = barcodeImage
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
            MsgBox($"Invalid Base Text For Specified Type ({ex.Message})")
        End Try

    End Sub

    ''' <summary>
    ''' Disposing bars when the Using block ends is harmless, because DrawCenteredLabel returns the
    ''' new bitmap made by ResizeImage rather than bars itself.
    ''' </summary>
    Private Function LabelAndRelease(bars As Image, text As String) As Image
        Using bars
            Return DrawCenteredLabel(bars, font, text)
        End Using
    End Function

    ''' <summary>
    ''' Adds a 20-pixel strip under the image, so a 200x80 barcode becomes 200x100. The text is
    ''' centred horizontally and aligned to the bottom of the whole bounds, which places it in the
    ''' new strip. The passed-in image is not disposed here; the caller still owns it.
    ''' </summary>
    Public Shared Function DrawCenteredLabel(i As Image, font As Font, text As String)
        i = ResizeImage(i, New Size(i.Width, i.Height + 20))
        Using g As Graphics = Graphics.FromImage(i)
            Dim stringFormat As StringFormat = New StringFormat()
            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Far
            g.DrawString(text, font, Brushes.Black, i.GetBounds(GraphicsUnit.Pixel), stringFormat)
        End Using
        Return i
    End Function

    ''' <summary>
    ''' Does not scale. The source is copied at its own size to the top-left of a white canvas, so a
    ''' larger size leaves white margins and a smaller one crops.
    ''' </summary>
    Public Shared Function ResizeImage(imgToResize As Image, size As Size) As Image
        Dim resized As New Bitmap(size.Width, size.Height)
        Using g As Graphics = Graphics.FromImage(resized)

            g.Clear(Color.White)

            g.DrawImageUnscaled(imgToResize, 0, 0, imgToResize.Width, imgToResize.Height)
        End Using

        Return resized

    End Function

    Private Sub AdministrationBarCode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)
        ' Gives the generators a usable font before the font dialog has ever been used.
        font = Button1.Font
        SymBox.SelectedIndex = 0
    End Sub

    Private Sub BtnFont_Click(sender As Object, e As EventArgs) Handles BtnFont.Click
        Dim fontd = New System.Windows.Forms.FontDialog
        If fontd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only the family, size and style are copied into a new Font. The dialog's own Font
            ' object is not kept.
            font = New Drawing.Font(fontd.Font.FontFamily, fontd.Font.Size, fontd.Font.Style)
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If PictureBox1.Image Is Nothing Then Return
        Clipboard.SetImage(PictureBox1.Image)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        If PictureBox1.Image Is Nothing Then Return
        Dim dsave = New SaveFileDialog
        dsave.CreatePrompt = True
        dsave.DefaultExt = "png"
        dsave.Filter = "File Images (*.jpg;*.jpeg;) | *.jpg;*.jpeg; |PNG Images | *.png |GIF Images | *.GIF"
        dsave.InitialDirectory = Application.ExecutablePath
        If dsave.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fmt As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
            ' Any extension other than .jpg, .jpeg or .gif falls through to PNG.
            Select Case IO.Path.GetExtension(dsave.FileName).ToLowerInvariant()
                Case ".jpg", ".jpeg" : fmt = System.Drawing.Imaging.ImageFormat.Jpeg
                Case ".gif" : fmt = System.Drawing.Imaging.ImageFormat.Gif
            End Select
            PictureBox1.Image.Save(dsave.FileName, fmt)
        End If

    End Sub

    ''' <summary>
    ''' Handles edits to both the unit size and the height boxes. It regenerates only once an image
    ''' exists, so typing a non-numeric value then brings up the error message box.
    ''' </summary>
    Private Sub UnitSize_TextChanged(sender As Object, e As EventArgs) Handles UnitSize.TextChanged, HeightBox.TextChanged
        If PictureBox1.Image IsNot Nothing Then
            Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ISO5434_Click(sender As Object, e As EventArgs) Handles ISO5434.Click
        detailIso.Show()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        If PictureBox1.Image Is Nothing Then Return
        ' GetTempFileName creates an empty .tmp file. The PNG is written to the renamed path
        ' beside it, and that path is then handed to Process.Start.
        Dim path As String = IO.Path.GetTempFileName.Replace(".tmp", ".png")
        PictureBox1.Image.Save(path, System.Drawing.Imaging.ImageFormat.Png)
        Process.Start(path)
    End Sub
End Class
