' Renders line, bar and point charts into GDI+ bitmaps from series backed by DataSets, and saves
' or restores the chart's settings through a DataSet built from an embedded XML schema.
' CalculateLayout measures the title and X axis text, renders one Y axis strip per series that has
' PlotYAxis set, fixes the rectangles for the title, axes and graph area, and paints a background
' bitmap. BackgroundImage rebuilds that bitmap on first read or after the size changes. Plot
' clones it and draws X labels, grid lines, series and horizontal reference lines according to
' XAxisType. The layout rectangles are shared fields, so GetYPos, the X axis generators and
' PlotHorizontalLines place things correctly only after a layout pass.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports TorveTro.mGlobals_Graphing

Public Class FlexGraph
    ''' <summary>
    ''' Schema for the saved configuration: a ROOT dataset holding FLEXGRAPH rows, with SERIES
    ''' nested in FLEXGRAPH and HORIZONTALLINE nested in SERIES. When read by ReadXmlSchema, the
    ''' nesting produces generated FLEXGRAPH_Id and SERIES_Id key columns that link the tables. The
    ''' attribute names are the column names that ConfigDataset writes and the dataset constructor
    ''' reads.
    ''' </summary>
    Private sXSD As String = "<?xml version=""1.0"" ?>" & _
                "<xs:schema id=""ROOT"" targetNamespace=""http://tempuri.org/GraphSample.xsd"" xmlns:mstns=""http://tempuri.org/GraphSample.xsd"" xmlns=""http://tempuri.org/GraphSample.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" attributeFormDefault=""qualified"" elementFormDefault=""qualified"">" & _
                "	<xs:element name=""ROOT"" msdata:IsDataSet=""true"" msdata:EnforceConstraints=""False"">" & _
                "		<xs:complexType>" & _
                "			<xs:choice maxOccurs=""unbounded"">" & _
                "				<xs:element name=""FLEXGRAPH"">" & _
                "					<xs:complexType>" & _
                "						<xs:sequence>" & _
                "							<xs:element name=""SERIES"" minOccurs=""0"" maxOccurs=""unbounded"">" & _
                "								<xs:complexType>" & _
                "									<xs:sequence>" & _
                "										<xs:element name=""HORIZONTALLINE"" minOccurs=""0"" maxOccurs=""unbounded"">" & _
                "											<xs:complexType>" & _
                "												<xs:attribute name=""color"" form=""unqualified"" type=""xs:int"" />" & _
                "												<xs:attribute name=""labelfontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "												<xs:attribute name=""labelfontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "												<xs:attribute name=""labelfontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "												<xs:attribute name=""label"" form=""unqualified"" type=""xs:string"" />" & _
                "												<xs:attribute name=""yvalue"" form=""unqualified"" type=""xs:decimal"" />" & _
                "												<xs:attribute name=""linetype"" form=""unqualified"" type=""xs:int"" />" & _
                "												<xs:attribute name=""horizontalalignment"" form=""unqualified"" type=""xs:int"" />" & _
                "											</xs:complexType>" & _
                "										</xs:element>" & _
                "									</xs:sequence>" & _
                "									<xs:attribute name=""drawpoints"" form=""unqualified"" type=""xs:boolean"" />" & _
                "									<xs:attribute name=""plotyaxis"" form=""unqualified"" type=""xs:boolean"" />" & _
                "									<xs:attribute name=""yaxislabelfontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""yaxislabelfontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yaxislabelfontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yaxislegendfontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""yaxislegendfontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yaxislegendfontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yaxislegend"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""yaxislegendcolor"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yaxislabelcolor"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""gridcolor"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""linecolor"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""ylabelstep"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""ylogbase"" form=""unqualified"" type=""xs:int"" />" & _
                "									<xs:attribute name=""yminvalue"" form=""unqualified"" type=""xs:decimal"" />" & _
                "									<xs:attribute name=""ymaxvalue"" form=""unqualified"" type=""xs:decimal"" />" & _
                "									<xs:attribute name=""tablename"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""xcolumn"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""ycolumn"" form=""unqualified"" type=""xs:string"" />" & _
                "									<xs:attribute name=""yaxistype"" form=""unqualified"" type=""xs:int"" />" & _
                "                                   <xs:attribute name=""yaxisalignment"" form=""unqualified"" type=""xs:int"" />" & _
                "                                   <xs:attribute name=""xaxistype"" form=""unqualified"" type=""xs:int"" />" & _
                "                                   <xs:attribute name=""linewidth"" form=""unqualified"" type=""xs:int"" />" & _
                "								</xs:complexType>" & _
                "							</xs:element>" & _
                "						</xs:sequence>" & _
                "						<xs:attribute name=""timebase"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""gridcolor"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""xaxislabelcolor"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""xaxisfontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "						<xs:attribute name=""xaxisfontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""xaxisfontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""height"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""width"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""title"" form=""unqualified"" type=""xs:string"" />" & _
                "						<xs:attribute name=""titlefontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "						<xs:attribute name=""titlefontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""titlefontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "                       <xs:attribute name=""xaxistype"" form=""unqualified"" type=""xs:int"" />" & _
                "                       <xs:attribute name=""xaxislegend"" form=""unqualified"" type=""xs:string"" />" & _
                "						<xs:attribute name=""xaxislegendfontfamily"" form=""unqualified"" type=""xs:string"" />" & _
                "						<xs:attribute name=""xaxislegendfontsize"" form=""unqualified"" type=""xs:int"" />" & _
                "						<xs:attribute name=""xaxislegendfontstyle"" form=""unqualified"" type=""xs:int"" />" & _
                "					</xs:complexType>" & _
                "				</xs:element>" & _
                "			</xs:choice>" & _
                "		</xs:complexType>" & _
                "	</xs:element>" & _
                "</xs:schema>"
    ''' <summary>
    ''' Builds a fresh DataSet on every read. The schema supplies the three tables, one FLEXGRAPH
    ''' row takes the graph-wide settings, and each series and its horizontal lines are appended
    ''' beneath it. Colours are stored as ARGB integers and fonts as family name, style and size,
    ''' which is the form GetFont reads back. Sizes pass through CInt, so a 10.5 point font is saved
    ''' as 10 under banker's rounding.
    ''' </summary>
    Public ReadOnly Property ConfigDataset() As DataSet
        Get
            Dim ds As New DataSet
            Dim sr As New StringReader(sXSD)
            ds.ReadXmlSchema(sr)
            Dim dr As DataRow
            dr = ds.Tables("FLEXGRAPH").NewRow
            dr("timebase") = TimeBase
            dr("gridcolor") = GridColor.ToArgb
            dr("xaxislabelcolor") = XAxisLabelColor.ToArgb
            dr("xaxisfontfamily") = XAxisFont.FontFamily.Name
            dr("xaxisfontsize") = CInt(XAxisFont.Size)
            dr("xaxisfontstyle") = CInt(XAxisFont.Style)
            dr("height") = Height
            dr("width") = Width
            dr("title") = Title
            dr("titlefontfamily") = TitleFont.FontFamily.Name
            dr("titlefontsize") = CInt(TitleFont.Size)
            dr("titlefontstyle") = CInt(TitleFont.Style)
            dr("xaxislegend") = XAxisLegend
            dr("xaxislegendfontfamily") = XAxisLegendFont.FontFamily.Name
            dr("xaxislegendfontsize") = CInt(XAxisLegendFont.Size)
            dr("xaxislegendfontstyle") = CInt(XAxisLegendFont.Style)
            dr("xaxistype") = xaXAxisType
            ' The FLEXGRAPH row is added before any series, so it exists for the SERIES rows that
            ' point at it through FLEXGRAPH_Id.
            ds.Tables("FLEXGRAPH").Rows.Add(dr)
            For Each ser As GraphSeries In colSeries
                AddSeriesToDataset(ds, ser)
            Next
            Return ds
        End Get
    End Property
    ''' <summary>
    ''' Serialises a newly built ConfigDataset on each call, so the text follows the current
    ''' property values and not any DataSet returned earlier.
    ''' </summary>
    Public ReadOnly Property GetXML() As String
        Get
            Return ConfigDataset.GetXml
        End Get
    End Property
    ''' <summary>
    ''' Appends one SERIES row for a series, then one HORIZONTALLINE row per reference line.
    ''' ConfigDataset calls it in collection order, so saved series keep their order.
    ''' </summary>
    Private Sub AddSeriesToDataset(ByVal ds As DataSet, ByVal ser As GraphSeries)
        Dim drSeries As DataRow = ds.Tables("SERIES").NewRow

        ' The only FLEXGRAPH row is the first one added, whose generated key is 0, so every series
        ' is tied to it.
        drSeries("FLEXGRAPH_Id") = 0
        With ser
            drSeries("drawpoints") = .DrawPoints
            drSeries("plotyaxis") = .PlotYAxis
            drSeries("yaxislabelfontfamily") = .YAxisLabelFont.FontFamily.Name
            drSeries("yaxislabelfontsize") = CInt(.YAxisLabelFont.Size)
            drSeries("yaxislabelfontstyle") = CInt(.YAxisLabelFont.Style)
            drSeries("yaxislegendfontfamily") = .YAxisLegendFont.FontFamily.Name
            drSeries("yaxislegendfontsize") = CInt(.YAxisLegendFont.Size)
            drSeries("yaxislegendfontstyle") = CInt(.YAxisLegendFont.Style)
            drSeries("yaxislegend") = .YAxisLegend
            drSeries("yaxislegendcolor") = .YAxisLegendColor.ToArgb
            drSeries("yaxislabelcolor") = .YAxisLabelColor.ToArgb
            drSeries("gridcolor") = .GridColor.ToArgb
            drSeries("linecolor") = .LineColor.ToArgb
            drSeries("ylabelstep") = .YLabelStep
            drSeries("ylogbase") = .YLogBase
            drSeries("yminvalue") = .YMinValue
            drSeries("ymaxvalue") = .YMaxValue
            drSeries("tablename") = .TableName
            drSeries("xcolumn") = .XColumn
            drSeries("ycolumn") = .YColumn
            drSeries("yaxistype") = .YAxisType
            drSeries("yaxisalignment") = .YAxisAlignment
            drSeries("linewidth") = .LineWidth
        End With

        ' The series row is added before its horizontal lines because each line row copies its
        ' SERIES_Id.
        ds.Tables("SERIES").Rows.Add(drSeries)
        For Each line As HorizontalLine In ser.HorizontalLines
            AddHorizontalLineToDataSet(ds, drSeries, line)
        Next
    End Sub
    ''' <summary>
    ''' Each line row carries the SERIES_Id of its parent series row. The dataset constructor
    ''' selects lines by that same value to rebuild each series' HorizontalLines.
    ''' </summary>
    Private Sub AddHorizontalLineToDataSet(ByVal ds As DataSet, ByVal dr As DataRow, ByVal hr As HorizontalLine)
        Dim iSeriesId As Integer = dr("SERIES_Id")
        Dim drHorizontalLine As DataRow = ds.Tables("HORIZONTALLINE").NewRow
        drHorizontalLine("SERIES_Id") = iSeriesId

        With hr
            drHorizontalLine("color") = .Color.ToArgb
            drHorizontalLine("labelfontfamily") = .LabelFont.FontFamily.Name
            drHorizontalLine("labelfontsize") = CInt(.LabelFont.Size)
            drHorizontalLine("labelfontstyle") = CInt(.LabelFont.Style)
            drHorizontalLine("label") = .Label
            drHorizontalLine("yvalue") = .YValue
            drHorizontalLine("linetype") = .LineType
            ' The alignment enum is stored as its integer value to fit the xs:int attribute.
            drHorizontalLine("horizontalalignment") = CInt(.HorizontalAlignment)
        End With
        ds.Tables("HORIZONTALLINE").Rows.Add(drHorizontalLine)
    End Sub
    ''' <summary>
    ''' Diameter in pixels of the dots drawn on ordinal plots; numeric plots draw a fixed 8 pixel
    ''' dot instead.
    ''' </summary>
    Private iPointSize As Integer = 8
    Public Property PointSize() As Integer
        Get
            Return iPointSize
        End Get
        Set(ByVal value As Integer)
            iPointSize = value
        End Set
    End Property
    ''' <summary>
    ''' When set, ordinal X values are written under the graph and the side inset is sized from the
    ''' first and last label; otherwise the inset is a flat 10 pixels.
    ''' </summary>
    Private bPlotOrdinalXLabels As Boolean = True
    Public Property PlotOrdinalXLabels() As Boolean
        Get
            Return bPlotOrdinalXLabels
        End Get
        Set(ByVal value As Boolean)
            bPlotOrdinalXLabels = value
        End Set
    End Property
    ''' <summary>
    ''' Controls the vertical grid line drawn at each ordinal X slot in PlotOrdinalValues.
    ''' </summary>
    Private bPlotVerticalLines As Boolean = True
    Public Property PlotVerticalLines() As Boolean
        Get
            Return bPlotVerticalLines
        End Get
        Set(ByVal value As Boolean)
            bPlotVerticalLines = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the drawing of rectangles to outline all of the objects in the graph
    ''' </summary>
    Private bDrawRectangles As Boolean = False
    Public Property DrawRectangles() As Boolean
        Get
            Return bDrawRectangles
        End Get
        Set(ByVal value As Boolean)
            bDrawRectangles = value
        End Set
    End Property
    ''' <summary>
    ''' Built from Width and Height. The setter changes both fields, and the next read of
    ''' BackgroundImage sees the new size and lays the graph out again.
    ''' </summary>
    Public Property Size() As System.Drawing.Size
        Get
            Return New System.Drawing.Size(Width, Height)
        End Get
        Set(ByVal value As System.Drawing.Size)
            Height = value.Height
            Width = value.Width
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the timebase mode for time based values
    ''' </summary>
    Private tbTimeBase As TimeBase = TimeBase.Second
    Public Property TimeBase() As TimeBase
        Get
            Return tbTimeBase
        End Get
        Set(ByVal value As TimeBase)
            tbTimeBase = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the type of X axis to be displayed 
    ''' </summary>
    Private xaXAxisType As XAxisType = XAxisType.Arithmatic
    Public Property XAxisType() As XAxisType
        Get
            Return xaXAxisType
        End Get
        Set(ByVal value As XAxisType)
            xaXAxisType = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the font of the axis legend
    ''' </summary>
    Private fntXAxisLegendFont As Font = New Font("Arial", 10)
    Public Property XAxisLegendFont() As Font
        Get
            Return fntXAxisLegendFont
        End Get
        Set(ByVal value As Font)
            fntXAxisLegendFont = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get text to be displayed below the X Axis of the graph
    ''' </summary>
    Private sXAxisLegend As String = "Generic X Axis Legend"
    Public Property XAxisLegend() As String
        Get
            Return sXAxisLegend
        End Get
        Set(ByVal value As String)
            sXAxisLegend = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the color used to draw the background grid
    ''' </summary>
    Private clrBackgroundColor As Color = Color.White
    Private clrGridColor As Color = Color.Gray
    Public Property GridColor() As Color
        Get
            Return clrGridColor
        End Get
        Set(ByVal value As Color)
            clrGridColor = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the font color used to draw the X Axis labels
    ''' </summary>
    Private clrXAxisLabelColor As Color = Color.Black
    Public Property XAxisLabelColor() As Color
        Get
            Return clrXAxisLabelColor
        End Get
        Set(ByVal value As Color)
            clrXAxisLabelColor = value
        End Set
    End Property
    ''' <summary>
    ''' Set/Get the Font used to draw the X Axis values
    ''' </summary>
    Private fntXAxisFont As Font = New Font("Arial", 12)
    Public Property XAxisFont() As Font
        Get
            Return fntXAxisFont
        End Get
        Set(ByVal value As Font)
            fntXAxisFont = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the laid-out chart without data. The plot methods clone it rather than draw on it, so
    ''' repeated plots start from the same clean background.
    ''' </summary>
    Private bmpBackgroundImage As Bitmap
    Public Property BackgroundImage() As Bitmap
        Get
            ' A Static local keeps its value between calls for this instance, so the layout is
            ' rebuilt only when the image is missing or the size differs from the last read.
            Static szLastSize As System.Drawing.Size
            If bmpBackgroundImage Is Nothing Or szLastSize <> Size Then
                ' If no series plots a Y axis, CalculateLayout paints nothing and the image stays
                ' as it was (Nothing on first use), which makes both plot methods return Nothing.
                CalculateLayout()
            End If
            szLastSize = Size
            Return bmpBackgroundImage
        End Get
        Set(ByVal value As Bitmap)
            bmpBackgroundImage = value
        End Set
    End Property
    ''' <summary>
    ''' Until a constructor or Size sets them, the graph is 150 pixels wide and 400 high.
    ''' </summary>
    Private iHeight As Integer = 400

    Public Property Height() As Integer
        Get
            Return iHeight
        End Get
        Set(ByVal value As Integer)
            iHeight = value
        End Set
    End Property
    Private iWidth As Integer = 150
    Public Property Width() As Integer
        Get
            Return iWidth
        End Get
        Set(ByVal value As Integer)
            iWidth = value
        End Set
    End Property
    Private sTitle As String = "Default Title"
    Public Property Title() As String
        Get
            Return sTitle
        End Get
        Set(ByVal value As String)
            sTitle = value
        End Set
    End Property
    Private colSeries As New GraphSeriesCollection
    Public Property Series() As GraphSeriesCollection
        Get
            ' If Nothing was assigned through the setter, it is replaced by an empty collection on
            ' the next read through this property.
            If IsNothing(colSeries) Then
                colSeries = New GraphSeriesCollection
            End If
            Return colSeries
        End Get
        Set(ByVal value As GraphSeriesCollection)
            colSeries = value
        End Set
    End Property

    Private fntTitle As Font = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point)
    Public Property TitleFont() As Font
        Get
            Return fntTitle
        End Get
        Set(ByVal value As Font)
            fntTitle = value
        End Set
    End Property
    ''' <summary>
    ''' The title colours have no property; the title is drawn with clrTitleForeground.
    ''' </summary>
    Private clrTitleForeground As Color = Color.Black
    Private clrTitleBackground As Color = Color.White
    ''' <summary>
    ''' Keeps every field initialiser default. No layout is made until BackgroundImage is first
    ''' read.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field initialisers have already set the defaults. Only row 0 of FLEXGRAPH is read, and every
    ''' SERIES row is added regardless of its FLEXGRAPH_Id. Apart from linewidth, yaxislabelcolor and
    ''' the horizontal lines, a missing or null column raises out of the constructor. No layout is calculated here;
    ''' BackgroundImage does that on first use.
    ''' </summary>
    Public Sub New(ByVal dsGraph As DataSet)
        'Any stroed values are given defaults as per the other constuctor
        'Values read from the datset provided then overwrite these values.
        Me.Width = dsGraph.Tables("FLEXGRAPH").Rows(0).Item("width")
        Me.Height = dsGraph.Tables(0).Rows(0).Item("height")
        Dim dr As DataRow
        dr = dsGraph.Tables("FLEXGRAPH").Rows(0)
        ' Enumerated settings are stored as integers and converted back by CInt before assignment.
        Me.TimeBase = CInt(dr.Item("timebase"))
        Me.GridColor = Color.FromArgb(dr.Item("gridcolor"))
        Me.XAxisLabelColor = Color.FromArgb(dr.Item("xaxislabelcolor"))
        Me.XAxisFont = GetFont(dr.Item("xaxisfontfamily"), CInt(dr.Item("xaxisfontstyle")), CInt(dr.Item("xaxisfontsize")))
        Me.Title = dr.Item("title")

        Me.TitleFont = GetFont(dr.Item("titlefontfamily"), CInt(dr.Item("titlefontstyle")), CInt(dr.Item("titlefontsize")))
        Me.XAxisLegend = dr.Item("xaxislegend")

        Me.XAxisLegendFont = GetFont(dr.Item("xaxislegendfontfamily"), CInt(dr.Item("xaxislegendfontstyle")), CInt(dr.Item("xaxislegendfontsize")))
        Me.XAxisType = CInt(dr.Item("xaxistype"))
        'Get the Series data
        For Each drSeries As DataRow In dsGraph.Tables("SERIES").Rows
            ' Each SERIES row becomes a GraphSeries. Row values are assigned through implicit
            ' late-bound conversions, so a value of the wrong type raises an exception here.
            Dim ser As New GraphSeries
            With drSeries
                ser.DrawPoints = .Item("drawpoints")
                ser.PlotYAxis = .Item("plotyaxis")
                ser.YAxisLabelFont = GetFont(.Item("yaxislabelfontfamily"), CInt(.Item("yaxislabelfontstyle")), CInt(.Item("yaxislabelfontsize")))
                ser.YAxisLegendFont = GetFont(.Item("yaxislegendfontfamily"), CInt(.Item("yaxislegendfontstyle")), CInt(.Item("yaxislegendfontsize")))
                ser.YAxisLegend = .Item("yaxislegend")
                ser.YAxisLegendColor = Color.FromArgb(CInt(.Item("yaxislegendcolor")))
                ' A null or missing yaxislabelcolor keeps the series' default color.
                Try
                    ser.YAxisLabelColor = Color.FromArgb(CInt(.Item("yaxislabelcolor")))
                Catch ex As Exception

                End Try
                ser.GridColor = Color.FromArgb(.Item("gridcolor"))
                ser.LineColor = Color.FromArgb(.Item("linecolor"))
                ser.YLabelStep = .Item("ylabelstep")
                ser.YLogBase = .Item("ylogbase")
                ser.YMinValue = .Item("yminvalue")
                ser.YMaxValue = .Item("ymaxvalue")
                ser.TableName = .Item("tablename")
                ser.XColumn = .Item("xcolumn")
                ser.YColumn = .Item("ycolumn")
                ser.YAxisType = CInt(.Item("yaxistype"))
                ser.YAxisAlignment = CInt(.Item("yaxisalignment"))
                Try
                    ser.LineWidth = CInt(.Item("linewidth"))
                Catch ex As Exception

                End Try
                Try
                    ' Lines are found by the generated SERIES_Id of this series row. The whole
                    ' loop sits in one Try, so a bad line row stops loading the rest of that
                    ' series' lines, but the series itself is still added.
                    Dim iSeriesId As Integer = CInt(drSeries("SERIES_Id"))
                    For Each line As DataRow In dsGraph.Tables("HORIZONTALLINE").Select("SERIES_Id=" & CStr(iSeriesId))
                        ' yvalue and label go to the HorizontalLine constructor; the remaining
                        ' attributes then overwrite its defaults.
                        Dim hr As New HorizontalLine(line.Item("yvalue"), line.Item("label"))
                        hr.Color = Color.FromArgb(line.Item("color"))
                        hr.LabelFont = GetFont(CStr(line.Item("labelfontfamily")), CInt(line.Item("labelfontstyle")), CInt(line.Item("labelfontsize")))
                        hr.LineType = CInt(line.Item("linetype"))
                        hr.HorizontalAlignment = CInt(line.Item("horizontalalignment"))
                        ser.HorizontalLines.Add(hr)
                    Next line
                Catch ex As Exception

                End Try

            End With

            ' Adding through the Series property ensures the collection exists.
            Series.Add(ser)

        Next drSeries
    End Sub
    ''' <summary>
    ''' Sets only the size; every other setting keeps its field default.
    ''' </summary>
    Public Sub New(ByVal iiWidth As Integer, ByVal iiHeight As Integer)
        iHeight = iiHeight
        iWidth = iiWidth
    End Sub

    ''' <summary>
    ''' Layout rectangles in background-bitmap pixels. CalculateLayout fills them and every plotting
    ''' method reads them; they stay empty until the first layout.
    ''' </summary>
    Private rectYAxisLeft As Rectangle
    Private rectYAxisRight As Rectangle
    Private rectXAxisLabels As Rectangle
    Private rectXAxisLegend As Rectangle
    Private rectTitle As Rectangle
    Private rectDisplayArea As Rectangle
    Private rectGraphArea As Rectangle
    Private rectXAxis As Rectangle
    ''' <summary>
    ''' Fixed outer margins, plus the one-pixel gap placed between neighbouring layout blocks.
    ''' </summary>
    Private iMarginTop As Integer = 2
    Private iMarginLeft As Integer = 2
    Private iMarginRight As Integer = 2
    Private iMarginBottom As Integer = 2
    Private iObjectSpacing As Integer = 1
    ''' <summary>
    ''' Works from the top down. It first takes the vertical budget, then renders the Y axis strips
    ''' whose widths fix the horizontal split, then derives every rectangle and paints the static
    ''' background. The grid height must be known before the strips are generated, because each
    ''' strip spaces its labels from it.
    ''' </summary>
    Private Sub CalculateLayout()
        'Determine the size of the Title vertically then horizontal
        'Purpose
        ' Draw the Y Axis labels and legend vertically in a bitmap object
        ' Determine the vertical sections of the graph
        'Determine the gaps between objects
        Dim bmp As Bitmap


        ' "Ay" measures a line with both an ascender and a descender, so the height suits any
        ' title text; the X axis rows are measured with "99y" for the same reason.
        Dim iTitleHeight As Integer = CheckStringSize("Ay", fntTitle).Height
        Dim iObjectSpacingHeight As Integer = (iObjectSpacing * 2) + iMarginTop + iMarginBottom
        Dim iGraphAxisHeight As Integer = CheckStringSize("99y", fntXAxisFont).Height
        Dim iGraphAxisLegendHeight As Integer = CheckStringSize("99y", fntXAxisLegendFont).Height
        Dim iGraphAreaVerticalHeight As Integer = iGraphAxisHeight + iGraphAxisLegendHeight + iObjectSpacing
        Dim iGraphGridHeight As Integer
        ' Example: a 25 px title, 6 px of margins and spacing, 18 px X labels and a 16 px X legend
        ' (18 + 16 + 1 = 35) leave 400 - 25 - 6 - 35 = 334 px of grid in a 400 px graph.
        iGraphGridHeight = Me.Height - iTitleHeight - iObjectSpacingHeight - iGraphAreaVerticalHeight

        Dim bmpYAxisLabelsAndLegend() As Bitmap = Nothing
        Dim iYAxisLabelWidth As Integer = 0
        Dim iLeftAxisLabelWidth As Integer = 0
        Dim iRightAxisLabelWidth As Integer = 0
        ' Only series with PlotYAxis get a strip. The array grows by one per such series, so its
        ' order follows colSeries. A series aligned neither Left nor Right adds to the total width
        ' but to neither side.
        For Each ser As GraphSeries In colSeries
            If ser.PlotYAxis Then
                If bmpYAxisLabelsAndLegend Is Nothing Then
                    ReDim bmpYAxisLabelsAndLegend(0)
                Else
                    ReDim Preserve bmpYAxisLabelsAndLegend(bmpYAxisLabelsAndLegend.Length)
                End If
                bmpYAxisLabelsAndLegend(bmpYAxisLabelsAndLegend.Length - 1) = GenerateSeriesLabels(ser, iGraphGridHeight)
                iYAxisLabelWidth += bmpYAxisLabelsAndLegend(bmpYAxisLabelsAndLegend.Length - 1).Width
                If ser.YAxisAlignment = HorizontalAlignment.Left Then
                    iLeftAxisLabelWidth += bmpYAxisLabelsAndLegend(bmpYAxisLabelsAndLegend.Length - 1).Width
                ElseIf ser.YAxisAlignment = HorizontalAlignment.Right Then
                    iRightAxisLabelWidth += bmpYAxisLabelsAndLegend(bmpYAxisLabelsAndLegend.Length - 1).Width
                End If
            End If
        Next


        ' Everything that follows is skipped when no series plots a Y axis.
        If Not (bmpYAxisLabelsAndLegend Is Nothing) Then
            Dim iLabelOffset As Integer
            ' Each strip is the grid height plus one legend line tall, so this offset is half the
            ' first series' legend height. Raising the strips by it centres them on the grid; a 19
            ' px legend gives 9.5, stored as 10.
            iLabelOffset = (bmpYAxisLabelsAndLegend(0).Height - iGraphGridHeight) / 2

            'The bitmap width is the maximum label Top an left
            'The height is the height of the graph area
            Dim bmpLeftAxisLabels As Bitmap = Nothing
            Dim bmpRightAxisLabels As Bitmap = Nothing
            If iLeftAxisLabelWidth > 0 Then
                ' Each side bitmap is as wide as the sum of its strips and as tall as the first
                ' strip. A side with no strips gets no bitmap and no Graphics.
                bmpLeftAxisLabels = New Bitmap(iLeftAxisLabelWidth, bmpYAxisLabelsAndLegend(0).Height)
            End If
            If iRightAxisLabelWidth > 0 Then
                bmpRightAxisLabels = New Bitmap(iRightAxisLabelWidth, bmpYAxisLabelsAndLegend(0).Height)
            End If

            Dim grLeft As Graphics = Nothing
            Dim grRight As Graphics = Nothing

            If Not bmpLeftAxisLabels Is Nothing Then
                grLeft = Graphics.FromImage(bmpLeftAxisLabels)
            End If
            If Not bmpRightAxisLabels Is Nothing Then
                grRight = Graphics.FromImage(bmpRightAxisLabels)
            End If

            'Iterate through the bmpyaxislabelsandlegend array and paste the bitmaps into the correct Y Axis bitmap 
            Dim iLeftOffset As Integer = 0
            Dim iRightOffset As Integer = 0
            Dim iBitmapIndex As Integer = 0
            ' The strip index advances only when a strip is pasted, following the order in which
            ' the strips were generated. Strips on each side are laid next to each other from x =
            ' 0.
            For i As Integer = 0 To Series.Count - 1
                If colSeries(i).YAxisAlignment = HorizontalAlignment.Left And colSeries(i).PlotYAxis Then
                    grLeft.DrawImage(bmpYAxisLabelsAndLegend(iBitmapIndex), iLeftOffset, 0)
                    iLeftOffset += bmpYAxisLabelsAndLegend(iBitmapIndex).Width
                    iBitmapIndex += 1
                ElseIf (colSeries(i).YAxisAlignment = HorizontalAlignment.Right And colSeries(i).PlotYAxis) Then
                    grRight.DrawImage(bmpYAxisLabelsAndLegend(iBitmapIndex), iRightOffset, 0)
                    iRightOffset += bmpYAxisLabelsAndLegend(iBitmapIndex).Width
                    iBitmapIndex += 1
                End If
            Next i
            ' Both axis rectangles start one spacing below the title and are raised by
            ' iLabelOffset.
            rectYAxisLeft = New Rectangle(iMarginLeft, iMarginTop - iLabelOffset + iTitleHeight + iObjectSpacing, iLeftAxisLabelWidth, bmpYAxisLabelsAndLegend(0).Height)
            rectTitle = New Rectangle(iMarginLeft + iLeftAxisLabelWidth + iObjectSpacing, iMarginTop, Width - iMarginLeft - iMarginRight - iObjectSpacing - rectYAxisLeft.Width - iRightAxisLabelWidth, iTitleHeight)
            ' The graph area sits between the two strips. With Width 600, a 60 px left strip and
            ' no right strip, it starts at x = 2 + 60 + 1 = 63 and is 600 - 2 - 2 - 1 - 1 - 60 =
            ' 534 px wide.
            rectGraphArea = New Rectangle(iMarginLeft + iLeftAxisLabelWidth + iObjectSpacing, iMarginTop + iTitleHeight + iObjectSpacing, Width - iMarginLeft - iMarginRight - iObjectSpacing - iObjectSpacing - rectYAxisLeft.Width - iRightAxisLabelWidth, iGraphGridHeight)
            rectYAxisRight = New Rectangle(rectGraphArea.Right + iObjectSpacing, iMarginTop - iLabelOffset + iTitleHeight + iObjectSpacing, iRightAxisLabelWidth, bmpYAxisLabelsAndLegend(0).Height)
            ' The X labels sit one spacing below the grid and the X legend one spacing below them.
            ' rectXAxis spans both rows and gives the numeric plot its vertical anchor.
            rectXAxisLabels = New Rectangle(rectGraphArea.X, rectGraphArea.Bottom + iObjectSpacing, rectGraphArea.Width, iGraphAxisHeight)
            rectXAxisLegend = New Rectangle(rectGraphArea.X, rectXAxisLabels.Bottom + iObjectSpacing, rectGraphArea.Width, iGraphAxisLegendHeight)
            rectXAxis = New Rectangle(rectXAxisLabels.Left, rectXAxisLabels.Top, rectXAxisLabels.Width, rectXAxisLabels.Height + iObjectSpacing + rectXAxisLegend.Height)

            ' The background covers the whole Width by Height and is cleared to white before
            ' anything is drawn.
            bmp = New Bitmap(iWidth, iHeight)
            Dim gr As Graphics
            gr = Graphics.FromImage(bmp)
            gr.Clear(clrBackgroundColor)

            ' Each side bitmap has the same size as its rectangle, so the strips are copied
            ' unscaled; the side bitmaps are disposed once copied.
            If Not grLeft Is Nothing Then
                grLeft.Dispose()
                gr.DrawImage(bmpLeftAxisLabels, rectYAxisLeft)
                bmpLeftAxisLabels.Dispose()
            End If
            If Not grRight Is Nothing Then
                grRight.Dispose()
                gr.DrawImage(bmpRightAxisLabels, rectYAxisRight)
                bmpRightAxisLabels.Dispose()
            End If
            Dim sr As Size
            sr = CheckStringSize(sTitle, fntTitle)
            Using brTitle As New SolidBrush(clrTitleForeground)
                ' Centres the title by halving the difference between the title rectangle and the
                ' measured text on each axis.
                gr.DrawString(sTitle, fntTitle, brTitle, ((rectTitle.Width - sr.Width) / 2) + rectTitle.Left, ((rectTitle.Height - sr.Height) / 2) + rectTitle.Top)
            End Using
            'Draw the background horizontal grid
            For Each serGrid As GraphSeries In colSeries
                ' Each series draws its own grid lines over the same area, so with several series
                ' their grids overlay.
                Dim bmpHGridLines As Bitmap = GenerateHorizontalGridLines(serGrid, rectGraphArea.Height)
                gr.DrawImage(bmpHGridLines, rectGraphArea)
                bmpHGridLines.Dispose()
            Next serGrid
            Dim srAxisLegend As Size
            srAxisLegend = CheckStringSize(sXAxisLegend, fntXAxisLegendFont)
            ' The X legend is centred horizontally, in black, at the top of its row.
            gr.DrawString(sXAxisLegend, fntXAxisLegendFont, Brushes.Black, (rectXAxisLegend.Width - srAxisLegend.Width) / 2 + rectXAxisLegend.Left, rectXAxisLegend.Top)

            Using penBorder As New Pen(clrGridColor)
                gr.DrawRectangle(penBorder, rectGraphArea)
            End Using
            gr.Dispose()
            For Each bmpLabels As Bitmap In bmpYAxisLabelsAndLegend
                bmpLabels.Dispose()
            Next
            ' Stores the result through the property setter, where both plot methods pick it up.
            Me.BackgroundImage = bmp
        End If
    End Sub
    ''' <summary>
    ''' Returns a transparent bitmap the size of the graph area, with one line per tick drawn from
    ''' the bottom up, counted in the same way as the Y labels. YMinValue and YMaxValue are rounded
    ''' to whole numbers first.
    ''' </summary>
    Private Function GenerateHorizontalGridLines(ByVal ser As GraphSeries, ByVal iHeight As Integer) As Bitmap
        Dim iMinimumValue As Integer = Convert.ToInt32(ser.YMinValue)
        Dim iMaximumValue As Integer = Convert.ToInt32(ser.YMaxValue)

        Dim penGrid As New Pen(ser.GridColor)
        Dim iNoOfLabels As Integer

        If ser.YAxisType = YAxisType.Arithmatic Then
            Try
                ' Example: minimum 0, maximum 100 and YLabelStep 20 give 100 / 20 + 1 = 6 lines
                ' and 5 gaps. A zero step makes the division or the conversion throw, and the
                ' catch falls back to 5.
                iNoOfLabels = Convert.ToInt32(((iMaximumValue - iMinimumValue) / ser.YLabelStep) + 1)
            Catch ex As Exception
                iNoOfLabels = 5
            End Try
            'Store this value in GraphInfo
            If iNoOfLabels = 1 Then
                ' Equal minimum and maximum give a single tick, which would divide by zero below,
                ' so the count is widened to 5.
                iNoOfLabels = 5
            End If
        Else
            Dim i As Integer = 0
            Dim iValue As Integer = 0
            ' Finds the smallest power of YLogBase that reaches YMaxValue. With base 10 and a
            ' maximum of 1000 the loop stops at i = 3, giving 4 decade lines and 3 decades.
            While iValue < ser.YMaxValue
                i += 1
                iValue = Math.Pow(ser.YLogBase, i)
            End While
            iNoOfLabels = i + 1
        End If
        ' Pixels between ticks: 334 px over 5 gaps is 66.8.
        Dim sngStepSize As Single = iHeight / (iNoOfLabels - 1)
        Dim bmp As New Bitmap(rectGraphArea.Width, rectGraphArea.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim y As Integer
        If ser.YAxisType = YAxisType.Arithmatic Then
            For i As Integer = 0 To iNoOfLabels - 1
                ' Tick i sits i steps above the bottom edge. With 66.8 px steps the lines fall at
                ' 334, 267, 200, 133, 66 and 0 after rounding.
                y = iHeight - (sngStepSize * i)
                gr.DrawLine(penGrid, 0, y, rectGraphArea.Width, y)
            Next
        Else
            ' Inside each decade, lines are drawn at log(x) of the decade height above its lower
            ' edge, for x from 1 to base - 1. In base 10 with 111.3 px decades, x = 1 is the
            ' decade line itself and x = 2 lies about 34 px above it. The extra pass at i =
            ' iNoOfLabels draws nothing because of the check.
            For i As Integer = 0 To iNoOfLabels
                y = iHeight - (i * sngStepSize)
                If i < iNoOfLabels Then
                    For x As Integer = 1 To (ser.YLogBase - 1)
                        Dim z As Integer = Convert.ToInt32(Math.Log(x, ser.YLogBase) * sngStepSize)
                        gr.DrawLine(penGrid, 0, y - z, rectGraphArea.Width, y - z)
                    Next x
                End If
            Next i
        End If
        Return bmp
    End Function
    ''' <summary>
    ''' Produces one Y axis strip, as tall as the grid plus one legend line. It holds a band of tick
    ''' labels and a band for the rotated legend. The legend band is on the outer side: left of the
    ''' labels for a Left-aligned axis, right of them otherwise.
    ''' </summary>
    Private Function GenerateSeriesLabels(ByVal ser As GraphSeries, ByVal iHeight As Integer) As Bitmap
        'Generate the GraphInfo objects
        Dim iTicks As Integer
        Dim sngMinValue As Single = Convert.ToSingle(ser.YMinValue)
        Dim sngMaxValue As Single = Convert.ToSingle(ser.YMaxValue)

        Dim iLegendHeight As Integer = CheckStringSize("Ay", ser.YAxisLegendFont).Height

        Dim szLegend As Size = CheckStringSize(ser.YAxisLegend, ser.YAxisLegendFont)
        ' The legend is laid out flat and rotated later. Its width is therefore the length of the
        ' vertical strip (iHeight + iLegendHeight), and the text is centred along it.
        ' An empty legend measures 0 high; the band is kept 1 px wide, as a Bitmap needs a height.
        Dim bmpLegend As New Bitmap(iHeight + iLegendHeight, Math.Max(szLegend.Height, 1))
        Dim grLegend As Graphics
        grLegend = Graphics.FromImage(bmpLegend)
        grLegend.Clear(Color.White)
        grLegend.DrawString(ser.YAxisLegend, ser.YAxisLegendFont, New SolidBrush(ser.YAxisLegendColor), (iHeight + iLegendHeight - szLegend.Width) / 2, 0)

        If ser.YAxisType = YAxisType.Arithmatic Then
            Try
                ' Counted as in GenerateHorizontalGridLines, but in Single, so a fractional
                ' minimum or maximum is not rounded first. A zero step gives infinity, CInt
                ' throws, and the catch falls back to 5.
                iTicks = CInt(((sngMaxValue - sngMinValue) / Convert.ToSingle(ser.YLabelStep)) + 1)
            Catch ex As Exception
                iTicks = 5
            End Try
        Else
            Dim i As Integer = 0
            Dim iValue As Integer = 0
            While iValue < ser.YMaxValue
                i += 1
                iValue = Math.Pow(ser.YLogBase, i)
            End While
            iTicks = i + 1
        End If
        ' Also covers a maximum equal to the minimum, where the count works out to 1 and the
        ' spacing below would divide by zero.
        If iTicks <= 1 Then
            iTicks = 5
        End If
        Dim iLabelStepHeight As Integer
        ' The spacing is floored. With a 334 px grid and 6 ticks, 66.8 becomes 66, and label tops
        ' fall at 334, 268, 202, 136, 70 and 4.
        iLabelStepHeight = Math.Floor(iHeight / (iTicks - 1))
        Dim iWidth As Integer = 0


        'First calculate and draw the max values and find out the maximim label width
        Dim bmpLabel() As Bitmap
        bmpLabel = New Bitmap(iTicks - 1) {}
        For y As Integer = 0 To bmpLabel.Length - 1
            Dim sLabel As String
            If ser.YAxisType = YAxisType.Arithmatic Then
                ' Arithmetic labels count up from YMinValue by YLabelStep. Logarithmic labels are
                ' powers of YLogBase starting from base^0 = 1, whatever YMinValue is. The number
                ' becomes text by implicit conversion.
                sLabel = sngMinValue + (y * ser.YLabelStep)
            Else
                sLabel = (ser.YLogBase ^ y)
            End If
            Dim szLabel As Size
            szLabel = CheckStringSize(sLabel, ser.YAxisLabelFont)
            ' Each label is rendered to its own bitmap first, so the widest one is known before
            ' the strip is sized.
            bmpLabel(y) = New Bitmap(szLabel.Width, szLabel.Height)
            Dim grAxisLabelGraphics As Graphics
            grAxisLabelGraphics = Graphics.FromImage(bmpLabel(y))
            grAxisLabelGraphics.Clear(Color.White)
            grAxisLabelGraphics.DrawString(sLabel, ser.YAxisLabelFont, New SolidBrush(ser.YAxisLabelColor), 0, 0)
            If szLabel.Width > iWidth Then
                iWidth = szLabel.Width
            End If
        Next y
        'Once all the labels have been generated then create a bitmap for the labels and output the labels
        Dim bmpYAxis As Bitmap
        ' Strip width is the widest label plus the legend band, which is the flat legend's height.
        ' The extra legend-height rows below iHeight leave room for the bottom label, whose top is
        ' at iHeight.
        bmpYAxis = New Bitmap(iWidth + bmpLegend.Height, iHeight + iLegendHeight)
        Dim gr As Graphics
        gr = Graphics.FromImage(bmpYAxis)


        For y As Integer = 0 To bmpLabel.Length - 1
            Dim x As Single
            ' Left-aligned axes right-justify their labels against the graph side, past the legend
            ' band; right-aligned axes start their labels at x = 0, next to the graph.
            If ser.YAxisAlignment = HorizontalAlignment.Left Then
                x = iWidth - bmpLabel(y).Width + bmpLegend.Height
            Else
                x = 0
            End If

            Dim yy As Single = iHeight - (iLabelStepHeight * y)
            Dim rect As New RectangleF(x, yy, bmpLabel(y).Width, bmpLabel(y).Height)


            gr.DrawImage(bmpLabel(y), rect)

        Next y
        ' Rotating by -90 maps (x, y) to (y, -x), so drawing the flat legend at x = -height fills
        ' the left band with text reading bottom to top. Rotating by +90 maps (x, y) to (-y, x),
        ' so drawing at y = -width fills the right band with text reading top to bottom.
        If ser.YAxisAlignment = HorizontalAlignment.Left Then
            gr.RotateTransform(-90)
            gr.DrawImage(bmpLegend, 0 - bmpYAxis.Height, 0)
        Else
            gr.RotateTransform(90)
            gr.DrawImage(bmpLegend, 0, 0 - bmpYAxis.Width)
        End If
        Return bmpYAxis
    End Function
    Private Function GetFont(ByVal sFamily As String, ByVal iStyle As Integer, ByVal iSize As Integer) As Font
        ' Files saved before the name was stored hold the family's debug text, such as
        ' "[FontFamily: Name=Arial]". The name is taken from it.
        If sFamily.StartsWith("[FontFamily: Name=") Then sFamily = sFamily.Substring(18).TrimEnd("]"c)
        Dim fnt As New Font(sFamily, CSng(iSize), CType(iStyle, FontStyle))
        Return fnt
    End Function
    ''' <summary>
    ''' Measures text on a throwaway 1 x 1 bitmap, because MeasureString needs a Graphics. The size
    ''' is rounded to whole pixels so the layout arithmetic stays in integers.
    ''' </summary>
    Private Function CheckStringSize(ByVal sString As String, ByVal fntFont As Font) As Size
        Dim bmp As New Bitmap(1, 1)
        Dim gr As Graphics
        Dim sz As SizeF
        gr = Graphics.FromImage(bmp)
        sz = gr.MeasureString(sString, fntFont)
        gr.Dispose()
        bmp.Dispose()
        Return New Size(CInt(sz.Width), CInt(sz.Height))
    End Function
    Public Sub BestFit(ByVal ser As GraphSeries, ByVal pts() As System.Drawing.Point)
        Dim Count As Integer = ser.DataSource.Tables(0).Rows.Count
    End Sub
    ''' <summary>
    ''' Any XAxisType other than the five handled returns Nothing.
    ''' </summary>
    Public Function Plot() As Bitmap
        ' Arithmatic and Logarithmic X axes place points by value; Text, Ordinal and Pareto place
        ' them in evenly spaced slots.
        If xaXAxisType = XAxisType.Arithmatic Or xaXAxisType = XAxisType.Logarithmic Then
            Return PlotNumericValues()
        ElseIf xaXAxisType = XAxisType.Text Or xaXAxisType = XAxisType.Ordinal Or xaXAxisType = XAxisType.Pareto Then
            Return PlotOrdinalValues()
        End If
    End Function
    ''' <summary>
    ''' Collects the distinct X values across all series in first-seen order, using a late-bound =
    ''' comparison. Series A with Jan, Feb and series B with Feb, Mar give Jan, Feb, Mar. Returns
    ''' Nothing when no series has rows, and each new value is compared with every value found so
    ''' far.
    ''' </summary>
    Private Function GetUniqueOrdinalValues() As Object()
        Dim objReturn() As Object = Nothing
        For Each ser As GraphSeries In colSeries
            For Each dr As DataRow In ser.DataSource.Tables(0).Rows
                If objReturn Is Nothing Then
                    ReDim objReturn(0)
                    objReturn(0) = dr.Item(ser.XColumn)
                Else
                    Dim bUnique As Boolean = True
                    For i As Integer = 0 To objReturn.Length - 1
                        If dr.Item(ser.XColumn) = objReturn(i) Then
                            bUnique = False
                            Exit For
                        End If
                    Next i
                    If bUnique Then
                        'Put this into the list
                        ReDim Preserve objReturn(objReturn.Length)
                        objReturn(objReturn.Length - 1) = dr.Item(ser.XColumn)
                    End If
                End If
            Next dr
        Next ser

        Return objReturn
    End Function
    ''' <summary>
    ''' Draws on a clone of the background, so repeated calls start clean. Each distinct X value
    ''' gets an evenly spaced slot. Each series then draws lines, bars and dots at the slot of each
    ''' row's X value and at GetYPos of its Y value, with its horizontal lines on top.
    ''' </summary>
    Private Function PlotOrdinalValues() As Bitmap
        If Me.BackgroundImage Is Nothing Then
            Return Nothing
        End If
        Dim bmp As Bitmap = CType(Me.BackgroundImage.Clone, Bitmap)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim ObjectValues() As Object = GetUniqueOrdinalValues()
        If ObjectValues Is Nothing Then
            Return bmp
        End If
        Dim iOrdinalPositions() As Integer
        ReDim iOrdinalPositions(ObjectValues.Length - 1)
        Dim sizFirstValue As Size = CheckStringSize(ObjectValues(0).ToString, fntXAxisFont)
        Dim sizLastValue As Size = CheckStringSize(ObjectValues(ObjectValues.Length - 1).ToString, fntXAxisFont)
        Dim iLeftOffset As Integer = 0
        If bPlotOrdinalXLabels Then
            ' The inset is half the wider of the first and last labels plus 5 px, so end labels
            ' centred on their slots are not cut off.
            If sizFirstValue.Width > sizLastValue.Width Then
                iLeftOffset = CInt((sizFirstValue.Width / 2) + 5)
            Else
                iLeftOffset = CInt((sizLastValue.Width / 2) + 5)
            End If
        Else
            iLeftOffset = 10
        End If
        Dim iGraphWidth As Integer = rectGraphArea.Width - (iLeftOffset * 2)
        Dim bmpXLabels As New Bitmap(rectXAxisLabels.Width, rectXAxisLabels.Height)
        Dim grXAxisLabels As Graphics
        grXAxisLabels = Graphics.FromImage(bmpXLabels)
        Dim iIntervalCount As Integer
        ' n values split the inner width into n + 1 gaps, leaving a gap at each end. With a 534 px
        ' area, a 20 px inset and 3 values, 494 / 4 = 123.5, and the rounded slots come to 144,
        ' 268 and 392 from the graph's left edge.
        iIntervalCount = iOrdinalPositions.Length + 1
        Dim iIntervalWidth As Double
        iIntervalWidth = iGraphWidth / iIntervalCount
        Dim iCurrentXPos As Integer = iLeftOffset + iIntervalWidth
        For i As Integer = 0 To iOrdinalPositions.Length - 1
            iOrdinalPositions(i) = iCurrentXPos
            iCurrentXPos += iIntervalWidth
            If bPlotOrdinalXLabels Then
                ' Labels are centred on their slots in a label-row bitmap, which is then copied to
                ' rectXAxisLabels, whose left edge matches the graph's.
                grXAxisLabels.DrawString(ObjectValues(i).ToString, fntXAxisFont, New SolidBrush(XAxisLabelColor), iOrdinalPositions(i) - (CheckStringSize(ObjectValues(i).ToString, fntXAxisFont).Width / 2), 0)
            End If
            If bPlotVerticalLines Then
                ' Slot positions are relative to the graph, so the graph's left edge is added for
                ' the background's coordinates.
                gr.DrawLine(New Pen(GridColor), iOrdinalPositions(i) + rectGraphArea.Left, rectGraphArea.Top, iOrdinalPositions(i) + rectGraphArea.Left, rectGraphArea.Bottom)
            End If

        Next i

        gr.DrawImage(bmpXLabels, rectXAxisLabels)
        'Draw the series on the graph
        For Each ser As GraphSeries In colSeries
            Dim pts() As System.Drawing.Point
            ReDim pts(ser.DataSource.Tables(0).Rows.Count - 1)
            For i As Integer = 0 To ser.DataSource.Tables(0).Rows.Count - 1
                Dim sngValue As Double = ser.DataSource.Tables(0).Rows(i).Item(ser.YColumn)
                pts(i).Y = GetYPos(ser, sngValue)
                For j As Integer = 0 To ObjectValues.Length - 1
                    ' X values are matched as text against the distinct list. A row whose X finds
                    ' no match keeps X = 0. Points are joined in row order, not slot order.
                    If ser.DataSource.Tables(0).Rows(i).Item(ser.XColumn).ToString = ObjectValues(j).ToString Then
                        pts(i).X = iOrdinalPositions(j) + rectGraphArea.Left
                        Exit For
                    End If
                Next j

            Next i
            'Draw the lines then the points
            For j As Integer = 0 To pts.Length - 1
                If j > 0 Then
                    If ser.DrawLines Then
                        gr.DrawLine(New Pen(ser.LineColor), pts(j - 1), pts(j))
                    End If
                End If
                If ser.DrawBars Then
                    Dim iBarWidth As Integer = 0
                    Dim iBarOffset As Integer = 0
                    If ser.BarWidth < 1 Then
                        ' Without a set BarWidth, bars take the full spacing between the first two
                        ' slots, centred on the point, so at least two distinct X values are
                        ' needed.
                        iBarOffset = (iOrdinalPositions(1) - iOrdinalPositions(0)) / 2
                        iBarWidth = iOrdinalPositions(1) - iOrdinalPositions(0)
                    Else
                        iBarOffset = Math.Floor(ser.BarWidth / 2)
                        iBarWidth = ser.BarWidth
                    End If
                    Dim r As Rectangle
                    ' Bars run from the point down to the graph bottom, filled with BarColor and
                    ' outlined in black.
                    r = New Rectangle(pts(j).X - iBarOffset, pts(j).Y, iBarWidth, rectGraphArea.Bottom - pts(j).Y)
                    gr.FillRectangle(New SolidBrush(ser.BarColor), r)
                    gr.DrawRectangle(Pens.Black, r)
                End If
                If ser.DrawPoints Then
                    ' The dot is PointSize across and centred on the point: a size of 8 gives a 4
                    ' px offset.
                    Dim dPtSize As Decimal = iPointSize / 2
                    gr.FillEllipse(New SolidBrush(ser.LineColor), Convert.ToSingle(pts(j).X - dPtSize), Convert.ToSingle(pts(j).Y - dPtSize), iPointSize, iPointSize)
                End If
            Next j
            ' Reference lines are drawn after the series, so they lie on top of it.
            PlotHorizontalLines(ser, gr)
        Next ser

        Return bmp
    End Function
    ''' <summary>
    ''' Draws each reference line of a series at GetYPos of its YValue, with its label vertically
    ''' centred on the line. Right-aligned labels sit at the right edge and the line stops 10 px
    ''' short of them; otherwise the label sits at the left and the line starts 10 px past it.
    ''' Dashed lines are 15 px strokes every 30 px, and labels are drawn in black.
    ''' </summary>
    Private Sub PlotHorizontalLines(ByVal CurrentSeries As GraphSeries, ByVal gr As Graphics)
        For Each line As HorizontalLine In CurrentSeries.HorizontalLines
            Dim iPosition As Integer
            iPosition = GetYPos(CurrentSeries, line.YValue)
            Dim szLabel As Size = CheckStringSize(line.Label, line.LabelFont)
            Dim iYAxisLabelPosition As Integer = GetYPos(CurrentSeries, line.YValue) - (szLabel.Height / 2)
            If line.LineType = HorizontalLine.HorizontalLineType.Dashed Then
                Dim xPosition As Integer = 0
                If line.HorizontalAlignment = HorizontalAlignment.Right Then
                    xPosition = rectGraphArea.Left
                    ' A dash may start just before the stop point and then run up to 15 px past
                    ' it.
                    While xPosition < rectGraphArea.Right - szLabel.Width - 10
                        gr.DrawLine(New Pen(line.Color), xPosition, iPosition, xPosition + 15, iPosition)
                        xPosition = xPosition + 30
                    End While
                Else
                    xPosition = rectGraphArea.Left + szLabel.Width + 10
                    While xPosition < rectGraphArea.Right - szLabel.Width - 10
                        gr.DrawLine(New Pen(line.Color), xPosition, iPosition, xPosition + 15, iPosition)
                        xPosition = xPosition + 30
                    End While
                End If

            Else
                If line.HorizontalAlignment = HorizontalAlignment.Right Then
                    gr.DrawLine(New Pen(line.Color), rectGraphArea.Left, iPosition, rectGraphArea.Right - szLabel.Width - 10, iPosition)
                Else
                    gr.DrawLine(New Pen(line.Color), rectGraphArea.Left + szLabel.Width + 10, iPosition, rectGraphArea.Right, iPosition)
                End If
            End If

            If line.HorizontalAlignment = HorizontalAlignment.Right Then
                gr.DrawString(line.Label, line.LabelFont, Brushes.Black, rectGraphArea.Right - szLabel.Width, iYAxisLabelPosition)
            Else
                gr.DrawString(line.Label, line.LabelFont, Brushes.Black, rectGraphArea.Left, iYAxisLabelPosition)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Places each row by value on both axes. For each series it draws the reference lines first.
    ''' It then takes the X scale from that series' own minimum and maximum X and draws an X axis
    ''' and vertical grid lines for it. Last, it joins, bars and dots the points. With several
    ''' series, each one draws its own X axis in the same place.
    ''' </summary>
    Private Function PlotNumericValues() As Bitmap
        If BackgroundImage Is Nothing Then
            Return Nothing
        End If
        Dim bmp As Bitmap = CType(BackgroundImage.Clone, Bitmap)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        For Each ser As GraphSeries In colSeries


            Dim iWidth As Integer = rectGraphArea.Width
            Dim dWidthStep As Double

            PlotHorizontalLines(ser, gr)

            Dim dMaxValue As Double
            Dim dMinValue As Double
            Dim dRange As Double
            Select Case xaXAxisType
                Case XAxisType.Arithmatic
                    ' Compute returns the column's maximum and minimum over all rows. A zero range
                    ' is widened to one unit so the scale stays finite. Example: X from 0 to 50
                    ' over 534 px gives 10.68 px per unit.
                    dMaxValue = Convert.ToDouble(CDec(ser.DataSource.Tables(0).Compute("Max(" & ser.XColumn & ")", "")))
                    dMinValue = Convert.ToDouble(CDec(ser.DataSource.Tables(0).Compute("Min(" & ser.XColumn & ")", "")))
                    dRange = Math.Abs(dMaxValue - dMinValue)
                    If dRange = 0 Then
                        dMaxValue = dMinValue + 1
                        dRange = dMaxValue - dMinValue
                    End If
                    dWidthStep = rectGraphArea.Width / (dRange)
                Case XAxisType.Logarithmic

            End Select
            Dim VertLines() As Integer
            VertLines = Nothing
            'The range must be divided by a custom value...
            Dim bmpXAxis As Bitmap = GenerateNumericXAxis(dMaxValue, dMinValue, dWidthStep, VertLines)
            If Not IsNothing(bmpXAxis) Then
                ' The axis bitmap is full width and drawn from x = 0, because GenerateNumericXAxis
                ' already adds the left strip and spacing to each label position.
                gr.DrawImage(bmpXAxis, 0, rectXAxis.Y)
            End If
            If Not VertLines Is Nothing Then
                For i As Integer = 0 To VertLines.Length - 1
                    ' Tick offsets are relative to the graph's left edge; ticks past its width are
                    ' not drawn.
                    If rectGraphArea.Left + VertLines(i) <= rectGraphArea.Left + rectGraphArea.Width Then
                        gr.DrawLine(New Pen(GridColor), VertLines(i) + rectGraphArea.Left, rectGraphArea.Top, VertLines(i) + rectGraphArea.Left, rectGraphArea.Bottom)
                    End If
                Next
            End If
            Dim pts() As System.Drawing.Point
            ReDim pts(ser.DataSource.Tables(0).Rows.Count - 1)
            For i As Integer = 0 To ser.DataSource.Tables(0).Rows.Count - 1
                Dim dXValue As Decimal = ser.DataSource.Tables(0).DefaultView.Table.Rows(i).Item(ser.XColumn)
                Dim dYValue As Decimal = ser.DataSource.Tables(0).DefaultView.Table.Rows(i).Item(ser.YColumn)
                Dim iXPos As Integer
                Dim iYPos As Integer
                ' In the 0 to 50 example, X = 25 lands at 63 + 25 x 10.68 = 330, where 63 is the
                ' graph's left edge.
                iXPos = rectGraphArea.Left + ((Convert.ToDouble(dXValue) - dMinValue) * dWidthStep)

                iYPos = GetYPos(ser, dYValue)
                pts(i) = New Point(iXPos, iYPos)

            Next i
            For i As Integer = 0 To pts.Length - 1
                If ser.DrawLines Then
                    If i > 0 Then
                        ' Lines use the series' LineWidth; dots are fixed 8 px circles, not
                        ' PointSize as on ordinal plots.
                        gr.DrawLine(New Pen(ser.LineColor, CSng(ser.LineWidth)), pts(i - 1), pts(i))
                    End If
                End If

                If ser.DrawBars Then
                    Dim iBarWidth As Integer = 0
                    Dim iBarOffset As Integer = 0
                    If ser.BarWidth < 1 Then
                        ' Without a set BarWidth, bars take the spacing between the first two X
                        ' ticks, centred on the point.
                        iBarOffset = (VertLines(1) - VertLines(0)) / 2
                        iBarWidth = VertLines(1) - VertLines(0)
                    Else
                        iBarOffset = Math.Floor(ser.BarWidth / 2)
                        iBarWidth = ser.BarWidth
                    End If
                    Dim r As Rectangle
                    r = New Rectangle(pts(i).X - iBarOffset, pts(i).Y, iBarWidth, rectGraphArea.Bottom - pts(i).Y)
                    gr.FillRectangle(New SolidBrush(ser.BarColor), r)
                    gr.DrawRectangle(Pens.Black, r)
                End If
                If ser.DrawPoints Then
                    gr.FillEllipse(New SolidBrush(ser.LineColor), pts(i).X - 4, pts(i).Y - 4, 8, 8)
                End If
            Next i
        Next ser
        Return bmp
    End Function
    ''' <summary>
    ''' Chooses a round tick step and draws the tick values into a strip as wide as the whole graph.
    ''' Their pixel offsets from the graph's left edge are returned through VertLines. The number of
    ''' ticks that fit is estimated from the width of the maximum value's text plus 15 px of
    ''' padding.
    ''' </summary>
    Private Function GenerateNumericXAxis(ByVal dMaxValue As Double, ByVal dMinValue As Double, ByVal dWidthStep As Double, ByRef VertLines() As Integer) As Bitmap
        'Calculate how many trends the maximum value of the xaxis would need
        Dim iTextWidth As Integer = CheckStringSize(dMaxValue.ToString, fntXAxisFont).Width + 15
        Dim iLineCount As Integer = Math.Floor(rectGraphArea.Width / iTextWidth)
        ' Example: a 534 px area and a 32 px label allow 16 ticks. GetStepSize(50, 16) gives 5,
        ' and the count becomes ceil(50 / 5) + 1 = 11 ticks at 0, 5, ..., 50.
        Dim dStepSize As Decimal = GetStepSize(dMaxValue - dMinValue, iLineCount)
        ' GetStepSize returns 0 when it cannot work out a step. The caller then draws no axis, and
        ' with VertLines left Nothing it draws no vertical lines.
        If dStepSize = 0 Then
            'Can't calculate any of this. the range returned must be 0
            Return Nothing
        End If

        iLineCount = Math.Ceiling((dMaxValue - dMinValue) / Convert.ToDouble(dStepSize)) + 1
        Dim bmp As New Bitmap(Width, rectXAxisLabels.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)

        ' sValue holds the current tick as text. It starts at the minimum and is advanced
        ' numerically by the step on each pass, and it serves both as the label and, through
        ' implicit conversion, for the pixel offset.
        Dim sValue As String = dMinValue
        ReDim VertLines(iLineCount - 1)
        For i As Integer = 1 To iLineCount
            'Create the text elements and store the current offset
            Dim sz As Size = CheckStringSize(sValue, fntXAxisFont)
            Dim x As Integer = ((sValue - dMinValue) * dWidthStep)
            VertLines(i - 1) = x
            If x <= rectGraphArea.Right Then
                ' The label is centred on its tick; rectYAxisLeft.Right plus the spacing is the
                ' graph's left edge in bitmap coordinates.
                gr.DrawString(sValue, fntXAxisFont, New SolidBrush(clrXAxisLabelColor), x + rectYAxisLeft.Right + iObjectSpacing - sz.Width / 2, 0)
            End If
            sValue = sValue + CDec(dStepSize)
        Next i
        Return bmp
    End Function
    ''' <summary>
    ''' Rounds range / targetSteps up to a multiple of a power of ten by 1, 2, 5 or 10. Range 1234
    ''' over 10 steps is 123.4: the power is 100, 1.234 + 0.5 rounds to 2, which stays 2, giving
    ''' 200. Range 50 over 16 steps is 3.125: 3.625 rounds to 4 and is promoted to 5, giving 5.
    ''' </summary>
    Public Shared Function GetStepSize(ByVal range As Double, ByVal targetSteps As Double) As Double
        ' A zero or negative range, or a zero target, drives the scaled digit to NaN, so CInt
        ' throws. The empty catch then lets the function end with Double's default of 0.
        Try
            ' Calculate an initial guess at step size 
            Dim tempStep As Double = range / targetSteps

            ' Get the magnitude of the step size 
            Dim mag As Double = Math.Floor(Math.Log10(tempStep))
            Dim magPow As Double = Math.Pow(10, mag)

            ' Calculate most significant digit of the new step size 
            Dim magMsd As Double = CInt((tempStep / magPow) + 0.5)

            ' Promote the MSD to either 1, 2, or 5 
            If magMsd > 5.0 Then
                magMsd = 10.0
            ElseIf magMsd > 2.0 Then
                magMsd = 5.0
            ElseIf magMsd > 1.0 Then
                magMsd = 2.0
            End If

            Return magMsd * magPow
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Calculates the vertial position for the value specified
    ''' </summary>
    ''' <param name="CurrentSeries">The series to plot the data on</param>
    ''' <param name="dValue">THe value to be plotted</param>
    Private Function GetYPos(ByVal CurrentSeries As GraphSeries, ByVal dValue As Decimal) As Integer
        Dim iYPos As Integer = 0
        If CurrentSeries.YAxisType = YAxisType.Arithmatic Then
            ' Linear scale: the height over the value range, times the value's distance from
            ' YMinValue, measured up from the bottom. With a 334 px area, a range of 0 to 100 and
            ' a value of 25, 83.5 rounds to 84, so y = Bottom - 84.
            iYPos = rectGraphArea.Height / (CurrentSeries.YMaxValue - CurrentSeries.YMinValue) * (dValue - CurrentSeries.YMinValue)
        Else
            ' Zero has no logarithm, so it is drawn at YMinValue, the bottom edge.
            If dValue = 0 Then
                dValue = CurrentSeries.YMinValue
            End If
            ' The same scaling applied to logarithms: base 10, minimum 1, maximum 1000 and value
            ' 100 give 334 / 3 x 2, about 223 px above the bottom.
            iYPos = CDec(rectGraphArea.Height / (Math.Log(CurrentSeries.YMaxValue, CurrentSeries.YLogBase) - Math.Log(CurrentSeries.YMinValue, CurrentSeries.YLogBase))) * (Math.Log(dValue, CurrentSeries.YLogBase) - Math.Log(CurrentSeries.YMinValue, CurrentSeries.YLogBase))
        End If
        ' Converts the height above the bottom into a bitmap y, which grows downward; values
        ' outside the Y range land outside the graph area.
        iYPos = rectGraphArea.Bottom - iYPos
        Return iYPos
    End Function
    ''' <summary>
    ''' Rebuilds the layout and background at once, whether or not the size has changed.
    ''' </summary>
    Public Sub Refresh()
        'Regenerate the background image
        'Check to see if the current size of the background image has changed. If it has then take this into account and perform all the steps
        CalculateLayout()
    End Sub
    Private bLayoutSuspended As Boolean = False
    Public Sub SuspendLayout()
        bLayoutSuspended = True
    End Sub
    ''' <summary>
    ''' Clears the suspended flag and rebuilds the layout at once.
    ''' </summary>
    Public Sub ResumeLayout()
        bLayoutSuspended = False
        CalculateLayout()
    End Sub
End Class
