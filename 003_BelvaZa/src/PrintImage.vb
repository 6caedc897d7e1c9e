' Lays out a single image on a printed page and shows it in a print preview. DisplayForm stores
' the image, fills the option lists and shows the form. Choosing a printer refills the paper and
' resolution lists from that printer's settings. The preview button builds a new PrintDocument
' from the chosen options, makes a rotated copy of the image and opens a print preview dialog.
' That document's BeginPrint handler records the print action and sets the margin origin; its
' PrintPage handler then reads these to size, place and draw the image copy.
Imports AlveZa
Imports AlveZa.Graphics
Imports AlveZa.Global
Imports TorveTro.GraphicsGlobal
Imports System.Drawing.Printing

Public Class PrintImage

    Private bFormChanging As Boolean = False
    ''' <summary>
    ''' Set in PrePrint at BeginPrint and read in ShowPrintPreview, so page drawing knows whether it
    ''' is rendering a preview.
    ''' </summary>
    Private myPrintAction As PrintAction
    ''' <summary>
    ''' Because the field is WithEvents, each new PrintDocument assigned in cmdPreview_Click is
    ''' hooked to PrePrint and ShowPrintPreview through their Handles clauses.
    ''' </summary>
    Private WithEvents myPrintPreviewDocument As PrintDocument = Nothing
    ''' <summary>
    ''' Holds the image passed to DisplayForm until the first preview, then the rotated copy that
    ''' ShowPrintPreview draws.
    ''' </summary>
    Private myPrintPreviewImage As Image = Nothing
    Private xPos_PrintPreview As Integer = 0
    Private yPos_PrintPreview As Integer = 0

    Public Sub DisplayForm(ByVal img As Image)
        myPrintPreviewImage = img

        pbPrint.Image = myPrintPreviewImage

        Functions.FillEnumCombo(cboAlignment, CType(0, PrintAlignmentStyles), 0)

        Dim myPrinterSettings As New PrinterSettings
        cboPrinter.DisplayMember = "Display"
        cboPrinter.ValueMember = "Value"
        For iIndex As Integer = 0 To (PrinterSettings.InstalledPrinters.Count - 1)
            Dim objItem As New ObjectComboItem(PrinterSettings.InstalledPrinters(iIndex), PrinterSettings.InstalledPrinters(iIndex))
            Dim iNewIndex = cboPrinter.Items.Add(objItem)
            ' Selecting the default printer raises cboPrinter_SelectedIndexChanged, which fills
            ' cboPaper and cboResolution. The SelectedIndex = 0 lines below apply only when those
            ' lists are filled; if no installed printer matches, they stay empty.
            If (myPrinterSettings.PrinterName = PrinterSettings.InstalledPrinters(iIndex)) Then cboPrinter.SelectedIndex = iNewIndex
        Next

        If cboResolution.Items.Count > 0 Then cboResolution.SelectedIndex = 0
        If cboPaper.Items.Count > 0 Then cboPaper.SelectedIndex = 0
        ' Default choices: cboColor index 1 turns color off in cmdPreview_Click, and cboMargins
        ' index 1 puts the origin at the margins and uses MarginBounds as the layout area.
        cboOrientation.SelectedIndex = 0
        cboColor.SelectedIndex = 1
        cboLandscape.SelectedIndex = 1
        udCopies.Value = 1
        cboMargins.SelectedIndex = 1
        cboAlignment.SelectedIndex = 0

        Show()
    End Sub

    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPrinter.SelectedIndexChanged

        cboPaper.DisplayMember = "PaperName"
        cboPaper.ValueMember = "PaperName"
        cboPaper.Items.Clear()

        Dim myPrintDocument As New PrintDocument()
        myPrintDocument.PrinterSettings.PrinterName = DirectCast(cboPrinter.SelectedItem, ObjectComboItem).Value

        ' The PaperSize objects themselves are the items, so cmdPreview_Click can cast
        ' SelectedItem back to PaperSize and match on PaperName.
        For Index As Integer = 0 To (myPrintDocument.PrinterSettings.PaperSizes.Count - 1)
            cboPaper.Items.Add(myPrintDocument.PrinterSettings.PaperSizes(Index))
        Next

        bFormChanging = True

        cboResolution.Items.Clear()
        cboResolution.DisplayMember = "Display"
        cboResolution.ValueMember = "Value"
        For Index As Integer = 0 To (myPrintDocument.PrinterSettings.PrinterResolutions.Count - 1)
            With myPrintDocument.PrinterSettings.PrinterResolutions(Index)
                ' Each value here must be built the same way as the search string in
                ' cmdPreview_Click. A custom 600 by 300 resolution shows as "600 Horizontal, 300
                ' Vertical" with the value "600,300"; other kinds use their Kind name for both.
                If .Kind = PrinterResolutionKind.Custom Then
                    cboResolution.Items.Add(New ObjectComboItem(.X & " Horizontal, " & .Y & " Vertical", .X & "," & .Y))
                Else
                    cboResolution.Items.Add(New ObjectComboItem(.Kind.ToString, .Kind.ToString))
                End If
            End With
        Next

        bFormChanging = False

    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        myPrintPreviewDocument = New PrintDocument()
        myPrintPreviewDocument.PrinterSettings.PrinterName = DirectCast(cboPrinter.SelectedItem, ObjectComboItem).Value

        ' Takes the first paper whose name matches the selection; if none matches, the document
        ' keeps its default paper size.
        For Each pdPaper As PaperSize In myPrintPreviewDocument.PrinterSettings.PaperSizes
            If pdPaper.PaperName = DirectCast(cboPaper.SelectedItem, System.Drawing.Printing.PaperSize).PaperName Then
                myPrintPreviewDocument.DefaultPageSettings.PaperSize = pdPaper
                Exit For
            End If
        Next

        Dim sSearchResolution As String = ""
        ' Rebuilds each resolution's key in the format used by cboPrinter_SelectedIndexChanged and
        ' stops at the first one equal to the selected value.
        For Each prResolution As System.Drawing.Printing.PrinterResolution In myPrintPreviewDocument.PrinterSettings.PrinterResolutions
            If prResolution.Kind = Printing.PrinterResolutionKind.Custom Then
                sSearchResolution = prResolution.X & "," & prResolution.Y
            Else
                sSearchResolution = prResolution.Kind.ToString
            End If

            If (sSearchResolution = DirectCast(cboResolution.SelectedItem, ObjectComboItem).Value) Then
                myPrintPreviewDocument.DefaultPageSettings.PrinterResolution = prResolution
                Exit For
            End If
        Next

        ' CBool parses the item text, so cboLandscape items must be text such as "True" or
        ' "False".
        myPrintPreviewDocument.DefaultPageSettings.Landscape = CBool(cboLandscape.SelectedItem.ToString)
        myPrintPreviewDocument.DefaultPageSettings.Color = (cboColor.SelectedIndex = 0)

        ' RotateFlip changes the image object itself, so a copy of the image passed to DisplayForm
        ' and shown in pbPrint is rotated.
        If myPrintPreviewImage IsNot pbPrint.Image Then myPrintPreviewImage.Dispose()
        ' Clones the displayed image each time, so rotations never build up across repeated
        ' previews.
        myPrintPreviewImage = DirectCast(pbPrint.Image.Clone(), Image)
        ' Only 90, 180 and 270 rotate the copy; any other selection leaves it unrotated.
        Select Case cboOrientation.SelectedItem
            Case 90
                myPrintPreviewImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                myPrintPreviewImage.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                myPrintPreviewImage.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select

        Using Preview As New PrintPreviewDialog()
            Preview.WindowState = FormWindowState.Normal
            Preview.StartPosition = FormStartPosition.CenterScreen
            Preview.Document = myPrintPreviewDocument
            ' ShowDialog renders the document, which raises BeginPrint (PrePrint) and then
            ' PrintPage (ShowPrintPreview).
            Preview.ShowDialog()
        End Using
    End Sub

    Private Sub PrePrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles myPrintPreviewDocument.BeginPrint
        myPrintAction = e.PrintAction

        ' When margins are used, drawing coordinates start at the margin corner instead of the
        ' page corner.
        If (cboMargins.SelectedIndex = 0) Then
            DirectCast(sender, PrintDocument).OriginAtMargins = False
        Else
            DirectCast(sender, PrintDocument).OriginAtMargins = True
        End If

    End Sub

    Private Sub ShowPrintPreview(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles myPrintPreviewDocument.PrintPage
        Dim xRelativePos As Integer = 0
        Dim yRelativePos As Integer = 0

        ' Converts image pixels to hundredths of an inch, the default printing unit. For example,
        ' a 600-pixel-wide image at 300 dpi gives 100/300 × 600, rounded up to 200, which is 2
        ' inches. The horizontal resolution scales both width and height.
        Dim myConversion As Decimal = CDec(100 / myPrintPreviewImage.HorizontalResolution)
        Dim myNewImageHeight As Integer = System.Convert.ToInt32(Math.Ceiling(myPrintPreviewImage.Height * myConversion))
        Dim myNewImageWidth As Integer = System.Convert.ToInt32(Math.Ceiling(myPrintPreviewImage.Width * myConversion))

        Dim myRectangle As Rectangle
        If (cboMargins.SelectedIndex = 0) Then
            myRectangle = Rectangle.Truncate(e.PageSettings.PrintableArea)
        Else
            myRectangle = e.MarginBounds
        End If

        ' These offsets are computed only for a preview; for a real print they stay 0. In
        ' landscape, x is paper height minus area height minus area top. With a 1100-high paper
        ' and an area of height 800 at top 25, that gives 1100 − 800 − 25 = 275.
        If (myPrintAction = PrintAction.PrintToPreview) Then
            xRelativePos = If(e.PageSettings.Landscape, e.PageSettings.PaperSize.Height - myRectangle.Height - myRectangle.Top, myRectangle.X)
            yRelativePos = If(e.PageSettings.Landscape, myRectangle.Left, myRectangle.Y)
        End If

        Dim myWidth As Integer = If(e.PageSettings.Landscape, myRectangle.Width, myRectangle.Height)
        Dim myHeight As Integer = If(e.PageSettings.Landscape, myRectangle.Height, myRectangle.Width)

        ' Not in landscape, the clip rectangle keeps the layout area's width and height. In
        ' landscape, its width and height are swapped.
        Dim myClipRectangle As New Rectangle(xRelativePos, yRelativePos, myHeight, myWidth)
        Dim myNewImageRectangle As New Rectangle

        Select Case CType(DirectCast(cboAlignment.SelectedItem, AlveZa.ComboItem).Value, PrintAlignmentStyles)
            Case PrintAlignmentStyles.Bottom_Center
                ' "/" returns a Double, which is rounded when stored in an Integer. With a clip
                ' width of 800 and an image width of 200, x is 300. An image larger than the clip
                ' gives negative positions.
                xPos_PrintPreview = (myClipRectangle.Width - myNewImageWidth) / 2
                yPos_PrintPreview = myClipRectangle.Height - myNewImageHeight
            Case PrintAlignmentStyles.Bottom_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = myClipRectangle.Height - myNewImageHeight
            Case PrintAlignmentStyles.Bottom_Right
                xPos_PrintPreview = myClipRectangle.Width - myNewImageWidth
                yPos_PrintPreview = myClipRectangle.Height - myNewImageHeight
            Case PrintAlignmentStyles.Middle_Center
                xPos_PrintPreview = (myClipRectangle.Width - myNewImageWidth) / 2
                yPos_PrintPreview = (myClipRectangle.Height - myNewImageHeight) / 2
            Case PrintAlignmentStyles.Middle_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = (myClipRectangle.Height - myNewImageHeight) / 2
            Case PrintAlignmentStyles.Middle_Right
                xPos_PrintPreview = myClipRectangle.Width - myNewImageWidth
                yPos_PrintPreview = (myClipRectangle.Height - myNewImageHeight) / 2
            Case PrintAlignmentStyles.Top_Center
                xPos_PrintPreview = (myClipRectangle.Width - myNewImageWidth) / 2
                yPos_PrintPreview = 0
            Case PrintAlignmentStyles.Top_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = 0
            Case PrintAlignmentStyles.Top_Right
                xPos_PrintPreview = myClipRectangle.Width - myNewImageWidth
                yPos_PrintPreview = 0
            Case PrintAlignmentStyles.Absolute
                ' The absolute inputs are multiplied by 100, so a value of 1.5 places the image
                ' 150 units, or 1.5 inches, from the clip origin.
                xPos_PrintPreview = CInt(udAbsoluteXPos.Value * 100)
                yPos_PrintPreview = CInt(udAbsoluteYPos.Value * 100)
        End Select

        ' DrawImage scales the image to this rectangle's size. The preview offsets are added so
        ' the image lines up with the red outline.
        myNewImageRectangle = New Rectangle(xPos_PrintPreview + xRelativePos, yPos_PrintPreview + yRelativePos, myNewImageWidth, myNewImageHeight)

        If (myPrintAction = PrintAction.PrintToPreview) Then
            ' The red outline of the layout area is drawn only in the preview, never on paper.
            e.Graphics.DrawRectangle(Pens.Red, myClipRectangle)
        End If
        e.Graphics.DrawImage(myPrintPreviewImage, myNewImageRectangle)
    End Sub

End Class
