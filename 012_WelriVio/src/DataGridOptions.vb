Imports System.IO

''' <summary>
''' The output grid's saved layout per table: each column's header, display position and width,
''' kept in GridOptions_&lt;table&gt;.xml in the layout folder (which ends with a separator).
''' </summary>
Public Module DataGridOptions

    Private Function OptionsFile(ByVal sTable As String, ByVal sPath As String) As String
        Return sPath & "GridOptions_" & sTable & ".xml"
    End Function

    Private Function NewOptionsDataset() As DataSet
        Dim ds As New DataSet("GridOptions")
        Dim dt As DataTable = ds.Tables.Add("Column")
        dt.Columns.Add("Header", GetType(String))
        dt.Columns.Add("DisplayIndex", GetType(Integer))
        dt.Columns.Add("Width", GetType(Double))
        Return ds
    End Function

    ''' <summary>The grid's current layout.</summary>
    Public Function GenerateGridDataset(ByVal dg As DataGrid, ByVal sTable As String, ByVal sPath As String) As DataSet
        Dim ds As DataSet = NewOptionsDataset()
        For Each col As DataGridColumn In dg.Columns
            ds.Tables("Column").Rows.Add(Convert.ToString(col.Header), col.DisplayIndex, col.ActualWidth)
        Next
        Return ds
    End Function

    ''' <summary>The layout saved for the table; empty when none is saved.</summary>
    Public Function LoadGridOptionsDataset(ByVal dg As DataGrid, ByVal sTable As String, ByVal sPath As String) As DataSet
        Dim ds As DataSet = NewOptionsDataset()
        If File.Exists(OptionsFile(sTable, sPath)) Then ds.ReadXml(OptionsFile(sTable, sPath), XmlReadMode.IgnoreSchema)
        Return ds
    End Function

    Public Sub SaveGridOptions(ByVal dg As DataGrid, ByVal sTable As String, ByVal sPath As String)
        Directory.CreateDirectory(sPath)
        GenerateGridDataset(dg, sTable, sPath).WriteXml(OptionsFile(sTable, sPath))
    End Sub

    ''' <summary>Gives the grid's columns (matched by header) their saved position and width.</summary>
    Public Sub LoadGridOptions(ByVal dg As DataGrid, ByVal sTable As String, ByVal sPath As String)
        For Each dr As DataRow In LoadGridOptionsDataset(dg, sTable, sPath).Tables("Column").Select("", "DisplayIndex ASC")
            Dim col As DataGridColumn = dg.Columns.FirstOrDefault(Function(c) Convert.ToString(c.Header) = CStr(dr("Header")))
            If col Is Nothing Then Continue For
            col.DisplayIndex = Math.Min(CInt(dr("DisplayIndex")), dg.Columns.Count - 1)
            col.Width = New DataGridLength(CDbl(dr("Width")))
        Next
    End Sub

End Module
