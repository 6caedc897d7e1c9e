' Prints a rendered layout image on a chosen printer. The constructor copies the printer, paper,
' resolution, copy, orientation, colour, margin and placement settings from the link. It renders
' the layout once to an image, rotates it, and wires the BeginPrint and PrintPage handlers. Print
' starts the job: BeginPrint records whether the job is a preview and picks the origin mode, and
' PrintPage sizes the image from its DPI, places it in the printable area or margin bounds by the
' alignment style, and draws it. The handlers share the image and the print action, and
' PrintDocument raises BeginPrint before PrintPage.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Math

Public Class BeltadorPrintManager

#Region " Variables "

    '-------------------
    'Position variables
    '-------------------

    Private xPos_PrintPreview As Integer
    ''' <summary>
    ''' These offsets of the content within the adjusted printer area are recomputed on each
    ''' PrintPage call; VB names are case-insensitive, so XPos_PrintPreview in HandlePrint refers to
    ''' these fields.
    ''' </summary>
    Private yPos_PrintPreview As Integer

    Dim dPixelRatio As Decimal = 0
    ''' <summary>
    ''' The constructor replaces this with the layout's DPI, and HandlePrint divides 100 by it to
    ''' convert image pixels to hundredths of an inch.
    ''' </summary>
    Dim iDPI As Integer = 100

#End Region

#Region "Declarations"

    ''' <summary>
    ''' The image is rendered once in the constructor and rotated in place, so every page draws the
    ''' same bitmap.
    ''' </summary>
    Private imgPrint As Image = Nothing
    ''' <summary>
    ''' HandlePrePrint writes this and HandlePrint reads it, so the preview offsets are added only
    ''' when the job goes to a preview.
    ''' </summary>
    Private paPrintAction As PrintAction
    ''' <summary>
    ''' This is compared case-insensitively with HARDWARE; any other value selects margin-relative
    ''' printing.
    ''' </summary>
    Private sMargins As String
    Private pfPaperFit As GraphicsGlobal.PrintAlignmentStyles = GraphicsGlobal.PrintAlignmentStyles.Absolute
    ''' <summary>
    ''' This absolute position is used only with the Absolute alignment and is multiplied by 100 in
    ''' HandlePrint.
    ''' </summary>
    Private XPOS As Integer
    Private YPOS As Integer


    ''' <summary>
    ''' The link is kept for the ScaleHorizontal and ScaleVertical flags, which are read at draw
    ''' time.
    ''' </summary>
    Private PrintLinkObject As BeltadorPrintLink

#End Region

#Region " Objects Printing "

    Private myPrintDocument As Printing.PrintDocument

#End Region

#Region " Print Code "

    Public Sub New(ByVal plLink As BeltadorPrintLink, ByVal plLayout As BeltadorPrintLayout, ByVal pmPrintMapping As BeltadorPrintMapping)

        Me.PrintLinkObject = plLink

#Region " Takes settings from the link (plLink) "

        'get the layout information
        iDPI = plLayout.DPI
        Me.sMargins = plLink.Margins
        Me.pfPaperFit = plLink.PaperFit
        Me.XPOS = plLink.XPOS
        Me.YPOS = plLink.YPOS

#End Region

        ' The layout is rendered before the rotation below, so a 90 or 270 rotation swaps the
        ' width and height that HandlePrint later measures.
        Me.imgPrint = plLayout.Render()

#Region " Sets Printing Behavior "

        myPrintDocument = New Printing.PrintDocument

        'sets the printer name
        myPrintDocument.PrinterSettings.PrinterName = plLink.Printer

        Dim psPaperDimension As Printing.PaperSize

        ' The first paper size whose name matches exactly is taken; with no match the printer's
        ' default paper stays.
        For Each psPaperDimension In myPrintDocument.PrinterSettings.PaperSizes
            If psPaperDimension.PaperName = plLink.PaperName Then
                myPrintDocument.DefaultPageSettings.PaperSize = psPaperDimension
                Exit For
            End If
        Next

        Dim sResolution As String = ""

        Dim prResolution As PrinterResolution
        ' Each resolution becomes a comparable string, "X,Y" for custom ones such as "600,600" and
        ' otherwise the kind name such as "High"; the first match wins, and with no match the
        ' default resolution is kept.
        For Each prResolution In myPrintDocument.PrinterSettings.PrinterResolutions

            'X and Y
            If prResolution.Kind = PrinterResolutionKind.Custom Then
                sResolution = prResolution.X & "," & prResolution.Y
            Else 'High , Medium, Low, Draft
                sResolution = prResolution.Kind.ToString()
            End If

            If sResolution = plLink.Resolution Then
                myPrintDocument.DefaultPageSettings.PrinterResolution = prResolution
                Exit For
            End If
        Next

        'Sets the number of copies 
        Try
            ' If the conversion to Short or the assignment fails, the exception is swallowed and
            ' the printer's default copy count is kept.
            myPrintDocument.PrinterSettings.Copies = CType(plLink.Copies, Short)
        Catch ex As Exception
        End Try

        'Sets the choice to landscape
        myPrintDocument.DefaultPageSettings.Landscape = plLink.Landscape

        'Sets the printing style (color Blac/Color)
        myPrintDocument.DefaultPageSettings.Color = plLink.Color

        'rotation
        'rotates the image
        Select Case plLink.Rotation
            ' Only 90, 180 and 270 rotate the image; any other value leaves it as rendered.
            Case 90
                Me.imgPrint.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                Me.imgPrint.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                Me.imgPrint.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select

        ' BeginPrint fires once before the first PrintPage, so the print action and origin mode
        ' are set before drawing.
        AddHandler Me.myPrintDocument.BeginPrint, AddressOf Me.HandlePrePrint
        AddHandler Me.myPrintDocument.PrintPage, AddressOf Me.HandlePrint
#End Region

    End Sub

    Public Sub Print()
        ' This raises BeginPrint and then PrintPage; since HasMorePages is never set, the job ends
        ' after one page.
        Me.myPrintDocument.Print()
    End Sub

    Private Sub HandlePrePrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        Me.paPrintAction = e.PrintAction

        ' With HARDWARE the graphics origin stays at the printable area corner; otherwise it moves
        ' to the margin corner.
        If Me.sMargins.ToUpper = "HARDWARE" Then
            CType(sender, PrintDocument).OriginAtMargins = False
        Else
            CType(sender, PrintDocument).OriginAtMargins = True
        End If
    End Sub

    Sub HandlePrint(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim sSetZero_Left As Integer = 0
        Dim sSetZero_Top As Integer = 0

        Dim LayoutHeight As Integer = 0
        Dim LayoutWidth As Integer = 0

        ' Image pixels are converted to hundredths of an inch: a 600 px wide image at 300 DPI
        ' gives 600 * 100 / 300 = 200, and Ceiling rounds any fraction up.
        Dim dRatio As Decimal = CDec(100 / iDPI)

        LayoutHeight = CInt(Ceiling(imgPrint.Height * dRatio))
        LayoutWidth = CInt(Ceiling(imgPrint.Width * dRatio))

        Dim rPrinterDimensions As Rectangle

        ' HARDWARE uses the printable area truncated to whole units; any other setting uses the
        ' margin bounds.
        If Me.sMargins.ToUpper = "HARDWARE" Then
            rPrinterDimensions = Rectangle.Truncate(e.PageSettings.PrintableArea)
        Else
            rPrinterDimensions = e.MarginBounds
        End If

        'Determine the setzero if doing a print review

        If paPrintAction = PrintAction.PrintToPreview Then
            If e.PageSettings.Landscape Then
                ' In a landscape preview the left offset is the paper height minus the area's
                ' height and top, for example 1100 - 650 - 100 = 350.
                sSetZero_Left = e.PageSettings.PaperSize.Height - rPrinterDimensions.Height - rPrinterDimensions.Top
            Else
                sSetZero_Left = rPrinterDimensions.X
            End If

            If e.PageSettings.Landscape Then
                sSetZero_Top = rPrinterDimensions.Left
            Else
                sSetZero_Top = rPrinterDimensions.Y
            End If
        End If

        'Apply the setzero to the printer dimensions
        'Margin Top Left modification affect the printable Area. We need 
        'To fix the printing drawing on the part margins.
        '******************************************************************

        sSetZero_Left = sSetZero_Left + rPrinterDimensions.Left
        ' The area's own left and top are added in every case, so a portrait preview with margins
        ' at 100,100 ends with offsets 200,200, while a real print gets 100,100.
        sSetZero_Top = sSetZero_Top + rPrinterDimensions.Top

        'Apply the set zero
        Dim iWidth = If(e.PageSettings.Landscape, rPrinterDimensions.Width, rPrinterDimensions.Height)
        Dim iHeight = If(e.PageSettings.Landscape, rPrinterDimensions.Height, rPrinterDimensions.Width)

        ' Width and height are swapped in landscape and kept in portrait: a portrait 650 by 900
        ' area stays 650 by 900, and a landscape 900 by 650 area becomes 650 by 900.
        Dim rNewPrinterDimensions As New Rectangle(sSetZero_Left, sSetZero_Top, iHeight, iWidth)

        'Calculate the relative position of the content on the page
        'the xpos and the ypos are relative to the printer dimension not in absolute,
        'Meaning that you can not use the landscape mode with absolute position.
        Dim rContent As New Rectangle
        ' Alignment offsets are relative to the adjusted area, so centring 300 wide content in 650
        ' gives (650 - 300) / 2 = 175; content larger than the area gives negative offsets.
        Select Case Me.pfPaperFit
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Center
                XPos_PrintPreview = CInt((rNewPrinterDimensions.Width - LayoutWidth) / 2)
                YPos_PrintPreview = CInt(rNewPrinterDimensions.Height - LayoutHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Left
                XPos_PrintPreview = 0
                YPos_PrintPreview = CInt(rNewPrinterDimensions.Height - LayoutHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Bottom_Right
                XPos_PrintPreview = CInt(rNewPrinterDimensions.Width - LayoutWidth)
                YPos_PrintPreview = CInt(rNewPrinterDimensions.Height - LayoutHeight)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Center
                XPos_PrintPreview = CInt((rNewPrinterDimensions.Width - LayoutWidth) / 2)
                YPos_PrintPreview = CInt((rNewPrinterDimensions.Height - LayoutHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Left
                XPos_PrintPreview = 0
                YPos_PrintPreview = CInt((rNewPrinterDimensions.Height - LayoutHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Middle_Right
                XPos_PrintPreview = CInt(rNewPrinterDimensions.Width - LayoutWidth)
                YPos_PrintPreview = CInt((rNewPrinterDimensions.Height - LayoutHeight) / 2)
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Center
                XPos_PrintPreview = CInt((rNewPrinterDimensions.Width - LayoutWidth) / 2)
                YPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Left
                XPos_PrintPreview = 0
                YPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Top_Right
                XPos_PrintPreview = CInt(rNewPrinterDimensions.Width - LayoutWidth)
                YPos_PrintPreview = 0
            Case GraphicsGlobal.PrintAlignmentStyles.Absolute
                ' Absolute positions are multiplied by 100 to match the hundredths-of-an-inch
                ' units of the other offsets.
                xPos_PrintPreview = Me.XPOS * 100
                yPos_PrintPreview = Me.YPOS * 100
        End Select

        ' The corner offset from the preview and margin step is added to the alignment offset to
        ' give the final drawing rectangle.
        rContent = New Rectangle(Me.xPos_PrintPreview + sSetZero_Left, Me.yPos_PrintPreview + sSetZero_Top, LayoutWidth, LayoutHeight)

        'Stretches the content area to the printer dimensions when scaling is requested
        If PrintLinkObject.ScaleHorizontal Then rContent.Width = rNewPrinterDimensions.Width
        If PrintLinkObject.ScaleVertical Then rContent.Height = rNewPrinterDimensions.Height

        'Print the page content following the margin preferences

        Dim PrintingArea As New RectangleF( _
        CType(rPrinterDimensions.Left, System.Single), _
        CType(rPrinterDimensions.Top, System.Single), _
        CType(rPrinterDimensions.Width, System.Single), _
        CType(rPrinterDimensions.Height, System.Single))

        ' DrawImage stretches or shrinks the image to fill rContent, so the scaling flags distort
        ' the image rather than crop it.
        e.Graphics.DrawImage(Me.imgPrint, rContent)
    End Sub
#End Region

End Class
