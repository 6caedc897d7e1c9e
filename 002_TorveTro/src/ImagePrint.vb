' Shows a print-setup form for one bitmap and opens a print preview that places the image on the
' page. Load fills the printer list, and choosing a printer fills the paper and resolution lists
' from that printer's settings. The preview button copies the choices into a shared PrintDocument
' and rotates a copy of the original bitmap. During preview, the BeginPrint handler records where
' output goes and sets the page origin. The PrintPage handler then sizes the bitmap by its DPI,
' aligns it inside the page's box and draws it with a red outline of that box. DisplayForm has to
' be called before previewing so both bitmap fields are set.
Imports System.Drawing.Printing
Imports AlveZa
Imports AlveZa.[Global]

Public Class ImagePrint
    ''' <summary>
    ''' Offset of the image inside the page box, set by the alignment choice in ShowPrintPreview.
    ''' These are fields and are never reset, so an alignment that sets neither value reuses the
    ''' last offsets, which start at 0.
    ''' </summary>
    Private xPos_PrintPreview As Integer = 0, _
                        yPos_PrintPreview As Integer = 0
    ''' <summary>
    ''' Kept for the life of the form and reused by every preview. WithEvents is what lets PrePrint
    ''' and ShowPrintPreview handle its events.
    ''' </summary>
    Private WithEvents myPrintPreviewDocument As New PrintDocument
    ''' <summary>
    ''' Either the caller's bitmap itself or a rotated clone that this form owns and disposes.
    ''' </summary>
    Private myPrintPreviewBitmap As Bitmap
    Private myOriginalBitmap As Bitmap
    ''' <summary>
    ''' Written in BeginPrint and read in PrintPage, so it describes the print run currently in
    ''' progress.
    ''' </summary>
    Private myPrintAction As PrintAction
    ''' <summary>
    ''' The bitmap is kept as given; cmdPreview_Click rotates a copy of it, so rotations neither add
    ''' up nor change the caller's image.
    ''' </summary>
    Public Sub DisplayForm(ByVal bmp As Bitmap)
        ' Mono gives a bitmap made in memory no resolution, where .NET gives it the screen's 96 DPI;
        ' the preview scales by it.
        If bmp.HorizontalResolution = 0 Then bmp.SetResolution(96, 96)
        myPrintPreviewBitmap = bmp
        myOriginalBitmap = bmp
        MyBase.Show()
    End Sub
    Private Sub AdministrationPrintLink_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Functions.FillEnumCombo(cboAlignment, CType(0, GraphicsGlobal.PrintAlignmentStyles), 0)
        cboAlignment.SelectedIndex = 1
        cboPrinter.DisplayMember = "Display"
        cboPrinter.ValueMember = "Value"
        Dim prtSettings As New Printing.PrinterSettings()
        ' Each installed printer name is used as both the display text and the value. Selecting
        ' the one that matches the default PrinterSettings name raises
        ' cboPrinter_SelectedIndexChanged.
        For i = 0 To Printing.PrinterSettings.InstalledPrinters.Count - 1
            Dim item As New ObjectComboItem(Printing.PrinterSettings.InstalledPrinters.Item(i), Printing.PrinterSettings.InstalledPrinters.Item(i))
            cboPrinter.Items.Add(item)
            If Printing.PrinterSettings.InstalledPrinters.Item(i) = prtSettings.PrinterName Then
                cboPrinter.SelectedIndex = i
            End If
        Next
        ' Selecting a printer above raised cboPrinter_SelectedIndexChanged, which fills cboPaper
        ' and cboResolution; with no printer they stay empty.
        With cboPaper
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
        With cboColor
            .SelectedIndex = 0
        End With
        With cboResolution
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
        With cboOrientation
            .SelectedIndex = 0
        End With
        With cboPrinter
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With

        With cboOrientation
            .SelectedIndex = 0
        End With
        cboLandscape.SelectedIndex = 0
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPrinter.SelectedIndexChanged
        cboPaper.DisplayMember = "PaperName"
        cboPaper.ValueMember = "PaperName"
        cboPaper.Items.Clear()

        ' This document is used only to read the chosen printer's paper sizes and resolutions.
        ' Printing goes through myPrintPreviewDocument.
        Dim prtDoc As New PrintDocument()
        prtDoc.PrinterSettings.PrinterName = CStr(CType(cboPrinter.SelectedItem, ObjectComboItem).Value)
        With prtDoc.PrinterSettings.PaperSizes
            For i = 0 To .Count - 1
                ' The combo holds the PaperSize objects themselves and shows their PaperName.
                cboPaper.Items.Add(prtDoc.PrinterSettings.PaperSizes.Item(i))
            Next
        End With
        cboResolution.Items.Clear()
        cboResolution.DisplayMember = "Display"
        cboResolution.ValueMember = "Value"
        ' add the available PrinterResolutions 
        With prtDoc.PrinterSettings.PrinterResolutions
            For i = 0 To .Count - 1
                Dim prtRes As PrinterResolution = .Item(i)
                ' A custom resolution gets a value of "X,Y", for example "600,600". Any other kind
                ' gets its enum name. cmdPreview_Click rebuilds the same string to find the
                ' resolution again, so both places must keep the same format.
                If prtRes.Kind = PrinterResolutionKind.Custom Then
                    cboResolution.Items.Add(New ObjectComboItem(prtRes.X & " Horizontal, " & prtRes.Y & " Vertical", prtRes.X & "," & prtRes.Y))
                Else
                    cboResolution.Items.Add(New ObjectComboItem(prtRes.Kind.ToString(), prtRes.Kind.ToString()))
                End If
                prtRes = Nothing
            Next
        End With
    End Sub

    Private Sub cmdPreview_Click(sender As System.Object, e As System.EventArgs) Handles cmdPreview.Click
        With myPrintPreviewDocument
            .PrinterSettings.PrinterName = CStr(CType(cboPrinter.SelectedItem, ObjectComboItem).Value)
            ' Paper is matched by name because the combo's PaperSize objects come from a different
            ' PrintDocument. With no match or no selection, the page keeps its previous paper
            ' size.
            For Each p As PaperSize In .PrinterSettings.PaperSizes
                If cboPaper.SelectedItem IsNot Nothing AndAlso p.PaperName = CType(cboPaper.SelectedItem, PaperSize).PaperName Then
                    .DefaultPageSettings.PaperSize = p
                    Exit For
                End If
            Next
            Dim res As String = ""
            For Each r As PrinterResolution In .PrinterSettings.PrinterResolutions
                If r.Kind = PrinterResolutionKind.Custom Then
                    res = r.X & "," & r.Y
                Else
                    res = r.Kind.ToString()
                End If
                ' The key is built exactly as in cboPrinter_SelectedIndexChanged, so the combo
                ' value can be compared as a string.
                If res = CType(cboResolution.SelectedItem, ObjectComboItem).Value Then
                    .DefaultPageSettings.PrinterResolution = r
                    Exit For
                End If
            Next
            ' Index 0 of cboLandscape means landscape, and index 0 of cboColor means color.
            .DefaultPageSettings.Landscape = If(cboLandscape.SelectedIndex = 0, True, False)
            .DefaultPageSettings.Color = If(cboColor.SelectedIndex = 0, True, False)
            ' Disposes the rotated copy from the previous preview but never the caller's bitmap.
            ' Each preview then starts again from the original, so rotations do not add up.
            If myPrintPreviewBitmap IsNot myOriginalBitmap Then myPrintPreviewBitmap.Dispose()
            myPrintPreviewBitmap = CType(myOriginalBitmap.Clone(), Bitmap)
            ' Index 0 leaves the copy unrotated.
            Select Case cboOrientation.SelectedIndex
                Case 1 ' 90
                    myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 2 ' 180
                    myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 3 ' 270
                    myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            Using prtView As New PrintPreviewDialog
                prtView.WindowState = FormWindowState.Normal
                prtView.StartPosition = FormStartPosition.CenterScreen
                prtView.Document = myPrintPreviewDocument
                Try
                    prtView.ShowDialog()
                Catch ex As Exception
                    MsgBox(ex.Message & ", " & ex.StackTrace)
                End Try
            End Using
        End With
    End Sub
    Private Sub PrePrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles myPrintPreviewDocument.BeginPrint
        myPrintAction = e.PrintAction
        ' Index 0 of cboMargins draws from the page corner. Any other index moves the graphics
        ' origin to the margins.
        CType(sender, PrintDocument).OriginAtMargins = If(cboMargins.SelectedIndex = 0, False, True)
    End Sub

    Private Sub ShowPrintPreview(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles myPrintPreviewDocument.PrintPage
        Dim printPosX As Integer = 0
        Dim printPointY As Integer = 0
        ' Page graphics use hundredths of an inch, so pixels divided by DPI and multiplied by 100
        ' gives the printed size. For example, 960 pixels at 96 DPI scales to 1000, which is ten
        ' inches. The horizontal DPI is used for both dimensions.
        Dim scale As Decimal = 100 / myPrintPreviewBitmap.HorizontalResolution
        Dim imageHeight As Integer = Math.Ceiling(myPrintPreviewBitmap.Height * scale)
        Dim imageWidth As Integer = Math.Ceiling(myPrintPreviewBitmap.Width * scale)
        Dim MarginBounds As Rectangle
        ' Index 0 uses the printable area as the box, and other indexes use the margin rectangle.
        If cboMargins.SelectedIndex = 0 Then
            MarginBounds = Rectangle.Truncate(e.PageSettings.PrintableArea)
        Else
            MarginBounds = e.MarginBounds
        End If
        ' Work around for not being able to set landscape = true in the software preview due to the margin order 
        If myPrintAction = PrintAction.PrintToPreview Then
            ' Only the preview moves the box to the margin position. In landscape, the x and y
            ' values are taken from the swapped page dimensions. When printing, the box starts at
            ' the graphics origin, which PrePrint has already placed.
            printPosX = If(e.PageSettings.Landscape, e.PageSettings.PaperSize.Height - MarginBounds.Height - MarginBounds.Top, MarginBounds.X)
            printPointY = If(e.PageSettings.Landscape, MarginBounds.Left, MarginBounds.Y)
        End If

        ' In landscape, the box width and height are swapped to match the turned page.
        Dim bh As Integer = If(e.PageSettings.Landscape, MarginBounds.Width, MarginBounds.Height)
        Dim bw As Integer = If(e.PageSettings.Landscape, MarginBounds.Height, MarginBounds.Width)

        ' Create a rectangle for strategizing the printable space
        Dim pBounds As New Rectangle(printPosX, printPointY, bw, bh)
        Dim imageBounds As New Rectangle()

        ' Each case offsets the image inside the box. For example, Middle_Center with a box 800
        ' wide and an image 600 wide gives x = 100. An image larger than the box gives a negative
        ' offset and overhangs the box edge.
        Select Case CType(CType(cboAlignment.SelectedItem, ComboItem).Value, GraphicsGlobal.PrintAlignmentStyles)
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Center
                Me.xPos_PrintPreview = ((pBounds.Width - imageWidth) / 2)
                Me.yPos_PrintPreview = (pBounds.Height - imageHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Left
                Me.xPos_PrintPreview = 0
                Me.yPos_PrintPreview = (pBounds.Height - imageHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Right
                Me.xPos_PrintPreview = (pBounds.Width - imageWidth)
                Me.yPos_PrintPreview = (pBounds.Height - imageHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Center
                Me.xPos_PrintPreview = ((pBounds.Width - imageWidth) / 2)
                Me.yPos_PrintPreview = ((pBounds.Height - imageHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Left
                Me.xPos_PrintPreview = 0
                Me.yPos_PrintPreview = ((pBounds.Height - imageHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Right
                Me.xPos_PrintPreview = (pBounds.Width - imageWidth)
                Me.yPos_PrintPreview = ((pBounds.Height - imageHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Center
                Me.xPos_PrintPreview = ((pBounds.Width - imageWidth) / 2)
                Me.yPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Left
                Me.xPos_PrintPreview = 0
                Me.yPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Right
                Me.xPos_PrintPreview = (pBounds.Width - imageWidth)
                Me.yPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Absolute
                ' Absolute only shows a message, so the offsets left from the previous page are
                ' used.
                MsgBox("Absolute paper sizes not supported.", MsgBoxStyle.Information, "Invalid Orientation Supplied")
        End Select
        ' The offsets are relative to the box, so the box corner is added to them.
        imageBounds = New Rectangle(Me.xPos_PrintPreview + printPosX, Me.yPos_PrintPreview + printPointY, imageWidth, imageHeight)
        ' Draw a rectangle on the print shape in red
        e.Graphics.DrawRectangle(Pens.Red, pBounds)
        ' The outline is drawn first, so the image is painted over it wherever they overlap.
        e.Graphics.DrawImage(myPrintPreviewBitmap, imageBounds)

    End Sub
End Class
