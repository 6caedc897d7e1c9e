''' <summary>
''' Maps each column of a standard table to the differently named column holding the same data in
''' another table.
''' </summary>
Public Class TableCrossReference
    Private _parentTable As String
    Private _parentGUID As String
    Private _destinationTable As String
    Private _destinationGUID As String
    Private _mappedFields As ObservableDictionary(Of String, String)
    Dim Identy As String

    ''' <summary>
    ''' Members start at 1, so an unset value of 0 matches none of them.
    ''' </summary>
    Public Enum TableCrossRefType As Integer
        <ComponentModel.Description("Pre-Defined Table")> PreDefinedTable = 1
        <ComponentModel.Description("Comma Seperated Flat File")> CSV = 2
        <ComponentModel.Description("Excel File")> Excel = 3
        <ComponentModel.Description("XML File")> XML = 4
        <ComponentModel.Description("SQL Table Query")> SQL = 5
    End Enum

    Public Property ParentGUID() As String
        Get
            Return _parentGUID
        End Get
        Set(ByVal value As String)
            _parentGUID = value
        End Set
    End Property

    Public Property DestinationGUID() As String
        Get
            Return _destinationGUID
        End Get
        Set(ByVal value As String)
            _destinationGUID = value
        End Set
    End Property


    Public Property ParentTable As String
        Get
            Return _parentTable
        End Get
        Set(value As String)
            _parentTable = value
        End Set
    End Property

    Public Property DestinationTable As String
        Get
            Return _destinationTable
        End Get
        Set(value As String)
            _destinationTable = value
        End Set
    End Property

    ''' <summary>
    ''' Keys are standard column names, values the matching rogue names. Nothing until set, and
    ''' Normalize needs it set.
    ''' </summary>
    Public Property MappedFields As ObservableDictionary(Of String, String)
        Get
            Return _mappedFields
        End Get
        Set(value As ObservableDictionary(Of String, String))
            _mappedFields = value
        End Set
    End Property


    ''' <summary>
    ''' Convert from the ideal "Standard" format for this table, to the rogue table we cross reference from.
    ''' The fact is that two systems won't have the same column headers. We find one compliant one and then the other is a copy
    ''' of the Standard with strange names. So this is the pathway to build this relationship so we can
    ''' translate the other silly GOOFED names into the Standards for our display purposes.
    ''' </summary>
    ''' <param name="Standard">The Ideal that will be expected to be produced for the user.</param>
    ''' <param name="Rogue">The weird way that DB conceived the same data.</param>
    ''' <returns>Standard format as DataTable</returns>
    Public Function Normalize(ByVal Standard As DataTable, ByVal Rogue As DataTable) As DataTable
        Dim Output As DataTable
        ' Copies schema and rows so the caller's Rogue table keeps its column names.
        Output = Rogue.Copy()

        For Each s_column As DataColumn In Standard.Columns
            Dim standard_column_name = s_column.ColumnName
            ' Every standard column needs a mapping; otherwise this throws and the partly renamed
            ' copy is never returned.
            If Not MappedFields.ContainsKey(standard_column_name) Then Throw New KeyNotFoundException("Column could not be located.")

            Dim rogue_column_name = MappedFields(standard_column_name)
            ' Matching ignores case: "CustomerId" mapped to "cust_no" renames a column "CUST_NO".
            ' Unmapped rogue columns keep their names, a mapped name absent from Rogue is skipped,
            ' and renaming onto a name another column already has raises DuplicateNameException.
            For Each rogue_column As DataColumn In Output.Columns
                If rogue_column.ColumnName.Equals(rogue_column_name, StringComparison.CurrentCultureIgnoreCase) Then
                    rogue_column.ColumnName = standard_column_name
                End If
            Next
        Next

        Return Output
    End Function

    Public Overrides Function ToString() As String
        Return $"{ParentTable} -> {DestinationTable} {MappedFields}"
    End Function
End Class
