' Checks the two Excel writers by reopening the files they return with ClosedXML. The first writes
' a single-sheet dump of a DataSet. The second writes an output document whose Report sheet comes
' ahead of the raw rows. The Part table from the shared helper supplies the field captions used as
' column headers, such as Serial Number.
Imports ClosedXML.Excel
Imports Xunit

Public Class ExcelReportTests
    <Fact>
    Public Sub SingleSheetDocument_WritesTheDataAsATableUnderTheFieldNames()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim dt As DataTable = PartRow(t, "S1", "M1", 1.5, 7, #2024-01-02#).Table
        ' The null Model in row S2 must come out as an empty cell, not as text.
        dt.Rows.Add(Nothing, "S2", DBNull.Value, 2.5, 8, #2024-01-03#)
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        Dim file As String = SingleSheetExcelDocument(ds, t).Result
        Using stream As IO.Stream = IO.File.OpenRead(file), book As New XLWorkbook(stream)
            Dim sheet As IXLWorksheet = book.Worksheet("Data")
            Assert.Equal("Serial Number", sheet.Cell(1, 2).GetString())
            Assert.Equal("S2", sheet.Cell(3, 2).GetString())
            Assert.True(sheet.Cell(3, 3).IsEmpty())
            Dim table As IXLTable = sheet.Table("DataDumpTable")
            ' A header row plus two data rows over six columns gives A1:F3.
            Assert.Equal("A1:F3", table.RangeAddress.ToStringRelative())
            Assert.Equal("TableStyleMedium1", table.Theme.Name)
        End Using
    End Sub

    <Fact>
    Public Sub OutputDocument_PutsTheReportSheetBeforeTheData()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim dt As DataTable = PartRow(t, "S1", "M1", 1.5, 7, #2024-01-02#).Table
        dt.Rows.Add(Nothing, "S2", "M1", 2.5, 7, #2024-01-03#)
        dt.Rows.Add(Nothing, "S3", "M1", 2.5, 1, #2024-01-04#)
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        Using caller As New Form
            ' Reading Handle creates the window before the form is passed in as the caller.
            Dim handle As IntPtr = caller.Handle
            Dim file As String = GenerateOutputExcelDocument("Line 2", "January", ds, Nothing, "Code", "Serial", "Model", "Made", caller, t)
            Using stream As IO.Stream = IO.File.OpenRead(file), book As New XLWorkbook(stream)
                Assert.Equal({"Report", "Raw Data"}, book.Worksheets.Select(Function(w) w.Name))
                Dim report As IXLWorksheet = book.Worksheet("Report")
                Assert.Equal({"Production Report", "Line 2", "January"}, {1, 2, 3}.Select(Function(r) report.Cell(r, 1).GetString()))
                ' Raw Data keeps its header in row 1, so the third row, S3, lands in row 4.
                Assert.Equal("S3", book.Worksheet("Raw Data").Cell(4, 2).GetString())
            End Using
        End Using
    End Sub
End Class
