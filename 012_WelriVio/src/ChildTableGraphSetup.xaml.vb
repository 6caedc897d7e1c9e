' Edits graph settings held in a DataSet that has a GraphOptions table and a nested Series table,
' using a modal WPF window. DisplayDialog fills the column pickers from a table's fields and
' builds a default dataset from an inline schema when none is given. It then copies the first
' options row into text boxes and shows the first series row. Selecting a grid row loads that
' series into the controls through SetSeriesOptions, which also records it as the current series.
' Save writes the options row and the current series row back and closes the window with a true
' result, after which GraphSetup returns the edited dataset.
Imports System.IO
Imports System.Windows

Public Class ChildTableGraphSetup


    ''' <summary>
    ''' The dataset being edited; it is the same object passed to DisplayDialog, so edits land in
    ''' the caller's dataset as well as in GraphSetup.
    ''' </summary>
    Private dsGraphSetup As DataSet
    Private currentSeries As List(Of DataRow)
    ''' <summary>
    ''' The Series row that the controls show and that Save and SetFont write to; it stays Nothing
    ''' until SetSeriesOptions runs, which happens only when the Series table has a row or one is
    ''' selected.
    ''' </summary>
    Private drCurrentSeries As DataRow
    ''' <summary>
    ''' Read after the dialog returns; it holds whatever DisplayDialog stored, including a newly
    ''' built default dataset.
    ''' </summary>
    Public ReadOnly Property GraphSetup As DataSet
        Get
            Return dsGraphSetup
        End Get
    End Property
    ''' <summary>
    ''' Display's the dialog to allow the user to modify the graph options.
    ''' </summary>
    ''' <param name="dsOptions">This should be the dataset containg the GraphOptions and Series tables for the Graph Setup
    ''' </param>
    Public Sub DisplayDialog(dsOptions As DataSet, tbl As AlveZa.FenbeTro.Table)
        ' All three pickers list the same Field objects, which SetSeriesOptions matches by Name
        ' and Save reads back by Name.
        cboXColumn.ItemsSource = tbl.Fields
        cboYColumn.ItemsSource = tbl.Fields
        cboSortColumn.ItemsSource = tbl.Fields

        If dsOptions Is Nothing Then
            dsOptions = New DataSet
            ' Because Series is nested inside GraphOptions, reading this schema makes ADO.NET add
            ' a GraphOptions_Id key column and a relation linking the two tables, which
            ' ApplyDefaultSettings relies on.
            dsOptions.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""GraphOptionsDataset"">    <xs:complexType>      <xs:sequence>        <xs:element name=""GraphOptions"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Height"" type=""xs:int"" />              <xs:element name=""Width"" type=""xs:int"" />              <xs:element name=""GraphLabel"" type=""xs:string"" />              <xs:element name=""ScalePrecision"" type=""xs:unsignedByte"" />              <xs:element name=""ParentSerialColumn"" type=""xs:string"" default="""" />              <xs:element name=""ParentModelColumn"" type=""xs:string"" default="""" />              <xs:element name=""Series"">                <xs:complexType>                  <xs:sequence>                    <xs:element minOccurs=""0"" name=""SeriesName"" type=""xs:string"" />                    <xs:element name=""AutoScaleX"" type=""xs:boolean"" />                    <xs:element name=""AutoScaleY"" type=""xs:boolean"" />                    <xs:element name=""Color"" type=""xs:int"" />                    <xs:element name=""PointSize"" type=""xs:int"" />                    <xs:element name=""LineSize"" type=""xs:unsignedByte"" />                    <xs:element name=""ConnectPoints"" type=""xs:boolean"" />                    <xs:element name=""YScaleMax"" type=""xs:int"" />                    <xs:element name=""YScaleMin"" type=""xs:int"" />                    <xs:element name=""XScaleMax"" type=""xs:int"" />                    <xs:element name=""XScaleMin"" type=""xs:int"" />                    <xs:element name=""PlotYAxis"" type=""xs:boolean"" />                    <xs:element name=""YAxisAlignment"" type=""xs:unsignedByte"" />                    <xs:element name=""XScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""YScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""FontFamily"" type=""xs:string"" />                    <xs:element name=""FontSize"" type=""xs:unsignedByte"" />                    <xs:element name=""FontStyle"" type=""xs:unsignedByte"" />                    <xs:element name=""XCol"" type=""xs:string"" />                    <xs:element name=""YCol"" type=""xs:string"" />                    <xs:element name=""SortCol"" type=""xs:string"" />                    <xs:element name=""SortDir"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""YLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""XLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""DisableYScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""DisableXScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""YScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""YLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XLabelPosition"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' The new dataset has no rows, so a default options row and one default series row are
            ' added before row 0 is read below.
            ApplyDefaultSettings(dsOptions)
        End If
        Me.dsGraphSetup = dsOptions

        ' Only the first GraphOptions row is used; an empty table here would throw.
        With dsOptions.Tables("GraphOptions").Rows(0)
            txtGraph.Text = .Item("GraphLabel")
            txtHeight.Text = .Item("Height")
            txtWidth.Text = .Item("Width")
            txtPrecision.Text = .Item("ScalePrecision")

            If currentSeries Is Nothing Then
                currentSeries = New List(Of DataRow)
            End If

            ' The grid is bound to the live view, so edits made in grid cells go straight into the
            ' Series rows.
            dataGrid.ItemsSource = dsGraphSetup.Tables("Series").DefaultView

            If dsGraphSetup.Tables("Series").Rows.Count > 0 Then
                SetSeriesOptions(dsGraphSetup.Tables("Series").Rows(0))

            End If
        End With

        ' Modal: returns only when the window closes, and by then Save has written to dsGraphSetup
        ' if it succeeded.
        ShowDialog()

    End Sub
    Private Sub HandleSeriesSelection(sender As Object, e As RoutedEventArgs)
        ' Only a single selected DataRowView is loaded; a multi-selection or any other item type
        ' leaves the controls showing the previous series.
        If dataGrid.SelectedItems.Count = 1 AndAlso
            dataGrid.SelectedItems(0).GetType Is GetType(DataRowView) Then
            With CType(dataGrid.SelectedItems(0), DataRowView)
                SetSeriesOptions(.Row)
            End With

        End If
    End Sub
    ''' <summary>
    ''' Copies each series value into its control and makes dr the row that Save later writes.
    ''' </summary>
    Private Sub SetSeriesOptions(dr As DataRow)
        drCurrentSeries = dr
        With dr


            ' Finds the field whose Name equals the stored column name; if none matches,
            ' SelectedIndex is left as it was.
            For i = 0 To cboXColumn.Items.Count - 1
                If CType(cboXColumn.Items(i), AlveZa.FenbeTro.Field).Name = .Item("XCol") Then
                    cboXColumn.SelectedIndex = i
                    Exit For
                End If
            Next

            cboYAxisAlignment.SelectedIndex = CInt(.Item("YAxisAlignment"))
            chkPlotYAxis.IsChecked = .Item("PlotYAxis")

            For i = 0 To cboYColumn.Items.Count - 1
                ' "yCol" finds the YCol column because DataRow lookup by name falls back to a
                ' case-insensitive match; the same holds for "Linesize" in Save.
                If CType(cboYColumn.Items(i), AlveZa.FenbeTro.Field).Name = .Item("yCol") Then
                    cboYColumn.SelectedIndex = i
                    Exit For
                End If
            Next


            For i = 0 To cboSortColumn.Items.Count - 1
                If CType(cboSortColumn.Items(i), AlveZa.FenbeTro.Field).Name = .Item("SortCol") Then
                    cboSortColumn.SelectedIndex = i
                    Exit For
                End If
            Next
            ' Any SortDir other than "ASC" selects the second entry; Save writes back the selected
            ' item's Tag, so the round trip depends on the first item's Tag being "ASC".
            cboSortDirection.SelectedIndex = If(.Item("SortDir") = "ASC", 0, 1)

            ' Index 1 means logarithmic, matching Save, which stores SelectedIndex = 1 as the
            ' flag.
            cboYAxisScaleType.SelectedIndex = If(CBool(.Item("YScaleLogarithmic")), 1, 0)
            cboXAxisScaleType.SelectedIndex = If(CBool(.Item("XScaleLogarithmic")), 1, 0)


            chkAutoScaleX.IsChecked = .Item("AutoScaleX")
            chkAutoScaleY.IsChecked = .Item("AutoScaleY")

            txtLineSize.Text = .Item("LineSize")
            txtPointSize.Text = .Item("PointSize")
            chkConnectPoints.IsChecked = .Item("ConnectPoints")

            txtYMax.Text = .Item("YScaleMax")
            txtYMin.Text = .Item("YScaleMin")
            txtXMax.Text = .Item("XScaleMax")
            txtXMin.Text = .Item("XScaleMin")

            ' Color is an ARGB integer; on a little-endian machine its bytes come out as B, G, R,
            ' A, so index 3 is alpha. For example, opaque black, -16777216 (&HFF000000), gives
            ' bytes 0, 0, 0, 255 and thus A=255, R=G=B=0.
            Dim color As Byte() = BitConverter.GetBytes(.Item("Color"))
            rectColor.Fill = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(color(3), color(2), color(1), color(0)))


            ' Rebuilds a GDI+ font from the stored family, size and style to draw the preview; the
            ' stored style number is cast straight to Drawing.FontStyle flags.
            SetFontImage(New Drawing.Font(.Item("FontFamily").ToString, CSng(.Item("FontSize")), CType(.Item("FontStyle"), Drawing.FontStyle)))
        End With
    End Sub

    ''' <summary>
    ''' Draws "Sample" in the given font on a bitmap sized to the image control and shows it there;
    ''' only the preview changes, not the row.
    ''' </summary>
    Private Sub SetFontImage(fnt As Drawing.Font)
        ' The WPF sizes are doubles, so CInt rounds them to whole pixels.
        Dim objBitmap As _
              New Drawing.Bitmap(CInt(imgFont.Width), CInt(imgFont.Height))
        Dim objGraphics As Drawing.Graphics =
                Drawing.Graphics.FromImage(objBitmap)

        objGraphics.Clear(Drawing.Color.White)
        ' The border is drawn at width-1 and height-1 so its right and bottom edges stay inside
        ' the bitmap.
        objGraphics.DrawRectangle(Drawing.Pens.Black, 0, 0,
                                  CInt(imgFont.Width - 1),
                                  CInt(imgFont.Height - 1))
        objGraphics.DrawString("Sample", fnt, Drawing.Brushes.Black,
                               New Drawing.Point(5, 5))
        imgFont.Source = ConvertBitmapToBitmapSource(objBitmap)
    End Sub
    ''' <summary>
    ''' Lets the user pick a colour and shows it in rectColor; the row's Color column is only
    ''' updated when Save reads rectColor back.
    ''' </summary>
    Private Sub SetColor()
        Dim selColor As Windows.Media.Color = CType(rectColor.Fill, Windows.Media.SolidColorBrush).Color

        Dim colorDialog As Windows.Forms.ColorDialog = AlveZa.Global.Functions.GetColorDialog()


        If colorDialog.ShowDialog() = Forms.DialogResult.OK Then
            ' Same byte split as in SetSeriesOptions, turning the dialog's ARGB integer into a WPF
            ' colour.
            Dim color As Byte() = BitConverter.GetBytes(colorDialog.Color.ToArgb)
            rectColor.Fill = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(color(3), color(2), color(1), color(0)))

        End If
    End Sub
    ''' <summary>
    ''' This reads and writes the series row shown in the controls, and it writes straight to the
    ''' dataset without waiting for Save.
    ''' </summary>
    Private Sub SetFont()
        Dim fntdialog As New Forms.FontDialog

        With drCurrentSeries
            ' The dialog opens on the current row's font, so the user starts from the stored
            ' settings.
            fntdialog.Font = New Drawing.Font(.Item("FontFamily").ToString, CSng(.Item("FontSize")), CType(.Item("FontStyle"), Drawing.FontStyle))

            ' Cancel leaves both the preview and the row unchanged.
            If fntdialog.ShowDialog = Forms.DialogResult.OK Then
                SetFontImage(fntdialog.Font)
                .Item("FontFamily") = fntdialog.Font.FontFamily.Name
                .Item("FontSize") = fntdialog.Font.Size
                .Item("FontStyle") = fntdialog.Font.Style
            End If

        End With
    End Sub
    ''' <summary>
    ''' Adds one GraphOptions row and one linked Series row with starting values; it expects the
    ''' empty tables built from the schema in DisplayDialog.
    ''' </summary>
    Private Sub ApplyDefaultSettings(dsSettings As DataSet)
        Dim drDefaultOptions As DataRow = dsSettings.Tables("GraphOptions").NewRow()
        Dim drDefaultSeries As DataRow = dsSettings.Tables("Series").NewRow()

        drDefaultOptions.Item("Width") = 500
        drDefaultOptions.Item("Height") = 200
        drDefaultOptions.Item("ScalePrecision") = 0
        drDefaultOptions.Item("GraphLabel") = "This is a Graph"

        ' NewRow already assigns the auto-increment GraphOptions_Id, so the series can be linked
        ' before either row is added.
        drDefaultSeries.Item("GraphOptions_Id") = drDefaultOptions.Item("GraphOptions_Id")
        drDefaultSeries.Item("AutoScaleX") = True
        drDefaultSeries.Item("AutoScaleY") = True

        With drDefaultSeries
            .Item("Color") = Drawing.Color.Black.ToArgb()
            .Item("PointSize") = 0
            .Item("LineSize") = 2
            .Item("ConnectPoints") = True
            ' The defaults pair a logarithmic Y scale from 0 to 1000000 with a linear X scale from
            ' 0 to 1, and both autoscale flags are set.
            .Item("YScaleMax") = 1000000
            .Item("YScaleMin") = 0
            .Item("XScaleMax") = 1
            .Item("XScaleMin") = 0
            .Item("PlotYAxis") = True
            .Item("YAxisAlignment") = 1
            .Item("XScaleLogarithmic") = False
            .Item("YScaleLogarithmic") = True
            .Item("FontFamily") = Drawing.SystemFonts.DefaultFont.FontFamily.Name
            .Item("FontSize") = Drawing.SystemFonts.DefaultFont.Size
            .Item("FontStyle") = Drawing.SystemFonts.DefaultFont.Style
            ' Unless the table has fields named XCol, YCol and SortCol, the pickers find no match
            ' for these values.
            .Item("XCol") = "XCol"
            .Item("YCol") = "YCol"
            .Item("SortCol") = "SortCol"
            .Item("SortDir") = "ASC"

        End With
        ' The options row is added first, so the series row's GraphOptions_Id refers to a row
        ' already in the table.
        dsSettings.Tables("GraphOptions").Rows.Add(drDefaultOptions)
        dsSettings.Tables("Series").Rows.Add(drDefaultSeries)

    End Sub

    ''' <summary>
    ''' Returning early keeps the window open so the user can pick the missing column.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As RoutedEventArgs) Handles cmdSave.Click
        ' A column name that matches no field leaves its combo unselected, so each must be picked.
        If cboXColumn.SelectedItem Is Nothing OrElse cboYColumn.SelectedItem Is Nothing OrElse cboSortColumn.SelectedItem Is Nothing Then
            MsgBox("Please select the X, Y and Sort columns.", MsgBoxStyle.Exclamation, "Column Required")
            Return
        End If
        ' Text is assigned to typed integer columns, so ADO.NET converts it; text that is not a
        ' number makes the assignment throw.
        With dsGraphSetup.Tables("GraphOptions").Rows(0)
            .Item("GraphLabel") = txtGraph.Text
            .Item("Width") = txtWidth.Text
            .Item("Height") = txtHeight.Text
            .Item("ScalePrecision") = txtPrecision.Text
        End With

        ' The series row shown in the controls is written.
        With drCurrentSeries
            .Item("XCol") = CType(cboXColumn.SelectedItem, AlveZa.FenbeTro.Field).Name
            .Item("YCol") = CType(cboYColumn.SelectedItem, AlveZa.FenbeTro.Field).Name
            .Item("SortCol") = CType(cboSortColumn.SelectedItem, AlveZa.FenbeTro.Field).Name
            .Item("SortDir") = CType(cboSortDirection.SelectedItem, Controls.ComboBoxItem).Tag
            .Item("YScaleLogarithmic") = cboYAxisScaleType.SelectedIndex = 1
            .Item("XScaleLogarithmic") = cboXAxisScaleType.SelectedIndex = 1
            .Item("YAxisAlignment") = cboYAxisAlignment.SelectedIndex
            .Item("PlotYAxis") = chkPlotYAxis.IsChecked
            ' CInt raises an exception on text that is not a number, so DialogResult is then never
            ' set.
            .Item("Linesize") = CInt(txtLineSize.Text)
            .Item("PointSize") = CInt(txtPointSize.Text)
            .Item("ConnectPoints") = chkConnectPoints.IsChecked
            .Item("AutoScaleX") = chkAutoScaleX.IsChecked
            .Item("AutoScaleY") = chkAutoScaleY.IsChecked
            .Item("YScaleMax") = txtYMax.Text
            .Item("YScaleMin") = txtYMin.Text
            .Item("XScaleMax") = txtXMax.Text
            .Item("XScaleMin") = txtXMin.Text
            Dim clr As Windows.Media.Color = CType(rectColor.Fill, Windows.Media.SolidColorBrush).Color
            ' Packs the WPF colour back into the ARGB integer that SetSeriesOptions reads; opaque
            ' red gives &HFFFF0000, which is -65536.
            .Item("Color") = Drawing.Color.FromArgb(CInt(clr.A), CInt(clr.R), CInt(clr.G), CInt(clr.B)).ToArgb()


        End With
        ' Setting DialogResult closes the window and makes ShowDialog in DisplayDialog return
        ' True.
        DialogResult = True

    End Sub
End Class
