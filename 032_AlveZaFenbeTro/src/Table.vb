' Describes one data table that the program stores, and checks and builds the store-side table to
' match that description. A Table is created from one row of a "Table" DataTable plus the matching
' "Field" and "KeyField" rows. That row supplies the name, the storage type, the connection
' string, the key fields and the optional cache and field-mapping settings. The shared
' Add…Definition methods each write or rewrite the rows for one required table into such a
' DataSet, then pass the table row to ValidateTable. ValidateTable builds a store interface for
' the row's StorageType, creates the table when it is absent, and then aligns its columns and
' primary key with the definition. Equality compares identity and schema members rather than
' references, so two Tables read from identical rows compare equal.
Imports AlveZa.Global
Imports BeltadorMessaging
Imports System.Xml.Serialization
Imports System.ComponentModel
''' <summary>
''' Binary serialization covers every instance field, including the field and relation collections,
''' the cached Table reference and the FenbeTrobase reference, so each of those types must itself be
''' serializable for a Table to serialize.
''' </summary>
<Serializable()> Public Class Table
    Implements IEquatable(Of Table)
    ''' <summary>
    ''' Selects how a local cache copy of this table is used. The constructor reads it from the
    ''' LocalCacheStyle column by DirectCast, so stored values are the enum numbers: None is 0 and
    ''' OnDemand_AllRows is 1. The Description text is the display label.
    ''' </summary>
    Public Enum TableCacheType
        <Description("None")> None
        <Description("On-Demand All Rows")> OnDemand_AllRows
    End Enum
    ''' <summary>
    ''' Read from the LocalCacheFailoverStyle column in the same way as TableCacheType, with None
    ''' (0) used when the column holds DBNull and Silent_Automatic stored as 1.
    ''' </summary>
    Public Enum TableCacheFailoverType
        <Description("None")> None
        <Description("Silent Automatic")> Silent_Automatic
    End Enum

    ''' <summary>
    ''' Backed by ctCacheType, which the constructor fills from LocalCacheStyle or sets to None when
    ''' that column is DBNull.
    ''' </summary>
    Public Property CacheType() As TableCacheType
        Get
            Return ctCacheType
        End Get
        Set(ByVal value As TableCacheType)
            ctCacheType = value
        End Set
    End Property
    Public Property FailoverType() As TableCacheFailoverType
        Get
            Return ctFailoverType
        End Get
        Set(ByVal value As TableCacheFailoverType)
            ctFailoverType = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the cache table's name only; it comes from the LocalCacheTable column and is an empty
    ''' string when that column is DBNull.
    ''' </summary>
    Public Property LocalCacheTableName() As String
        Get
            Return sLocalCacheTable
        End Get
        Set(ByVal value As String)
            sLocalCacheTable = value
        End Set
    End Property
    ''' <summary>
    ''' The cache Table object is kept apart from its name. The constructor never sets it, so it
    ''' stays Nothing until a caller assigns it, even when LocalCacheTableName is filled.
    ''' </summary>
    Public Property CacheTable() As Table
        Get
            Return tLocalCacheTable
        End Get
        Set(ByVal value As Table)
            tLocalCacheTable = value
        End Set
    End Property
    ''' <summary>
    ''' These three auto-properties are set by the constructor from optional columns. LoadRange
    ''' becomes 30 when its column is missing or DBNull, but stays at the 0 set first if the guarded
    ''' block throws before reaching it.
    ''' </summary>
    Public Property IsSnifferTable As Boolean
    Public Property AutoLoad As Boolean
    Public Property LoadRange As Integer
    ''' <summary>
    ''' File to generate visual representation of this table.
    ''' </summary>
    Public Property TemplateFile() As String
        Get
            Return sTemplateFile
        End Get
        Set(ByVal value As String)
            sTemplateFile = value
        End Set
    End Property
    ''' <summary>
    ''' Name of field that drive's the LastReading on RDM
    ''' </summary>
    Public Property DateField() As String
        Get
            Return sDateField
        End Get
        Set(ByVal value As String)
            sDateField = value
        End Set
    End Property
    ''' <summary>
    ''' ModelField, SerialField and CodeField each hold a column name taken from the same-named row
    ''' column, and stay an empty string when that column is DBNull.
    ''' </summary>
    Public Property ModelField() As String
        Get
            Return sModelField
        End Get
        Set(ByVal value As String)
            sModelField = value
        End Set
    End Property
    Public Property SerialField() As String
        Get
            Return sSerialField
        End Get
        Set(ByVal value As String)
            sSerialField = value
        End Set
    End Property
    Public Property CodeField() As String
        Get
            Return sCodeField
        End Get
        Set(ByVal value As String)
            sCodeField = value
        End Set
    End Property

    ''' <summary>
    ''' Both relation collections start out empty from their field initializers. The constructor
    ''' does not add to them, so any parent or child relations come from callers through these
    ''' setters or the collections themselves.
    ''' </summary>
    Public Property ParentRelations() As RelationCollection
        Get
            Return colParentRelations
        End Get
        Set(ByVal value As RelationCollection)
            colParentRelations = value
        End Set
    End Property
    Public Property ChildRelations() As RelationCollection
        Get
            Return colChildRelations
        End Get
        Set(ByVal value As RelationCollection)
            colChildRelations = value
        End Set
    End Property

    ''' <summary>
    ''' Read straight from the ShownInOutputView column. Among the system definitions below, only
    ''' Calibration and AnalogCalibrationRecord are written with True.
    ''' </summary>
    Public Property ShownInOutputView() As Boolean
        Get
            Return bShownInOutputView
        End Get
        Set(ByVal Value As Boolean)
            bShownInOutputView = Value
        End Set
    End Property
    ''' <summary>
    ''' For XML storage the stored text can contain the configuration-path placeholder.
    ''' ValidateTable substitutes the placeholder before use, but this property returns the raw
    ''' stored text.
    ''' </summary>
    Public Property SchemaLocation() As String
        Get
            Return sSchemaLocation
        End Get
        Set(ByVal Value As String)
            sSchemaLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' Rows store this as its number, and the constructor casts it back: Oracle is 0, SQL 1, XML 2,
    ''' Access 3, CSV 4, OracleManaged 5, SQLite 6, ODBC 7 and MySQL 8. Reordering or inserting
    ''' members would change the meaning of every stored row.
    ''' </summary>
    Public Enum DataStoreType
        Oracle
        SQL
        XML
        Access
        CSV
        OracleManaged
        SQLite
        ODBC
        MySQL
    End Enum

    ''' <summary>
    ''' NotApplicable is pinned to -1, so the following members count on from it: None is 0, Inline
    ''' 1, External 2. Every system definition in this class writes NotApplicable.
    ''' </summary>
    Public Enum SchemaStyle
        NotApplicable = -1
        None
        Inline
        External
    End Enum

    ''' <summary>
    ''' Stored as numbers 0, 1 and 2 in the AppendMethod column. The system definitions choose
    ''' InsertOnly or InsertCreateNew per table, and a new instance field starts as InsertCreateNew.
    ''' </summary>
    Public Enum AppendMethods
        InsertOnly
        NewOnly
        InsertCreateNew
    End Enum
    Public Property SchemaType() As SchemaStyle
        Get
            Return eSchemaStyle
        End Get
        Set(ByVal Value As SchemaStyle)
            eSchemaStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not set this interface reference, so it is Nothing until a caller
    ''' assigns one. ValidateTable builds its own interface instead of using it.
    ''' </summary>
    Public Property Database() As FenbeTrobase
        Get
            Return ddiDatabase
        End Get
        Set(ByVal value As FenbeTrobase)
            ddiDatabase = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Text, and the constructor then overwrites it from the CommandType column.
    ''' </summary>
    Public Property CommandType() As System.Data.CommandType
        Get
            Return iCommandType
        End Get
        Set(ByVal value As System.Data.CommandType)
            iCommandType = value
        End Set
    End Property
    Public Property AppendMethod() As AppendMethods
        Get
            Return eAppendMethod
        End Get
        Set(ByVal Value As AppendMethods)
            eAppendMethod = Value
        End Set
    End Property
    ''' <summary>
    ''' The store-side table name. ValidateTable uses it for the existence checks, for cloning, and
    ''' as the TableName that ToDataTable produces, while Name identifies the definition.
    ''' </summary>
    Public Property DatabaseName() As String
        Get
            Return sDatabaseName
        End Get
        Set(ByVal Value As String)
            sDatabaseName = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled in row order by the constructor. ToDataTable adds DataColumns in this order, and
    ''' Equals compares the whole collection through FieldCollection's = operator.
    ''' </summary>
    Public Property Fields() As FieldCollection
        Get
            Return colFields
        End Get

        Set(ByVal Value As FieldCollection)
            colFields = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property
    ''' <summary>
    ''' For SQL, ODBC and MySQL this string is handed to the interface unchanged. For XML and
    ''' SQLite, ValidateTable first replaces the configuration-path placeholder in it.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return sConnectionString
        End Get
        Set(ByVal Value As String)
            sConnectionString = Value
        End Set
    End Property
    Public Property StorageType() As DataStoreType
        Get
            Return eStorageType
        End Get
        Set(ByVal Value As DataStoreType)
            eStorageType = Value
        End Set
    End Property
    Public Property Display() As String
        Get
            Return sDisplay
        End Get
        Set(ByVal Value As String)
            sDisplay = Value
        End Set
    End Property

    Public Property IdentityColumn() As String
        Get
            Return sIdentityColumn
        End Get

        Set(ByVal Value As String)
            sIdentityColumn = Value
        End Set
    End Property
    ''' <summary>
    ''' Entries are looked up in Fields by name in the constructor rather than built anew, so every
    ''' key field must also be one of the table's fields.
    ''' </summary>
    Public Property PrimaryKeyFields() As FieldCollection
        Get
            Return colPrimaryKeyFields
        End Get

        Set(ByVal Value As FieldCollection)
            colPrimaryKeyFields = Value
        End Set
    End Property
    ''' <summary>
    ''' Class-level Dim declarations are Private in Visual Basic, the same as the Private fields
    ''' that follow.
    ''' </summary>
    Dim ctCacheType As TableCacheType
    Dim ctFailoverType As TableCacheFailoverType
    Dim sLocalCacheTable As String
    Dim tLocalCacheTable As Table
    Private sName As String
    Private sDatabaseName As String
    Private sDisplay As String
    Private eStorageType As DataStoreType
    Private sConnectionString As String
    ''' <summary>
    ''' Only a starting value. The constructor always replaces it from the AppendMethod column.
    ''' </summary>
    Private eAppendMethod As AppendMethods = AppendMethods.InsertCreateNew
    Private sIdentityColumn As String
    Private eSchemaStyle As SchemaStyle = SchemaStyle.NotApplicable
    Private sSchemaLocation As String = ""
    Private colFields As New FieldCollection ' Must have statement here or the collection will not be initialized here.
    Private colPrimaryKeyFields As New FieldCollection
    Private iCommandType As System.Data.CommandType = System.Data.CommandType.Text
    Dim ddiDatabase As FenbeTrobase = Nothing
    Dim bShownInOutputView As Boolean = False
    Dim sCodeField As String = ""
    Dim sSerialField As String = ""
    Dim sModelField As String = ""
    Dim sDateField As String = ""
    Dim sTemplateFile As String = ""
    ''' <summary>
    ''' Left False unless the row's table has a UseUTC column that holds a non-null value.
    ''' </summary>
    Private _useUTC As Boolean = False
    Dim colChildRelations As New RelationCollection
    Dim colParentRelations As New RelationCollection
    ''' <summary>
    ''' The only writer is the constructor, which sets this from an optional DisableProcessing
    ''' column and falls back to False.
    ''' </summary>
    Private _DisableProcessing As Boolean = False
    Public ReadOnly Property DisableProcessing() As Boolean
        Get
            Return _DisableProcessing
        End Get
    End Property

    ''' <summary>
    ''' Read-only like DisableProcessing; its value is fixed when the row is loaded.
    ''' </summary>
    Public ReadOnly Property UseUTC() As Boolean
        Get
            Return Me._useUTC
        End Get
    End Property

    ''' <summary>
    ''' Builds the definition from one Table row, its Field rows and its KeyField rows. Columns read
    ''' without a guard must exist and be non-null, otherwise the indexer or the conversion throws
    ''' out of the constructor. Optional columns are checked first and fall back to defaults.
    ''' </summary>
    Sub New(ByVal dr As System.Data.DataRow, ByVal drFields() As System.Data.DataRow, ByVal drPrimaryKeyFields() As DataRow)
        ' These defaults are set before the guarded block, so they still hold if that block throws
        ' partway through.
        Me.IsSnifferTable = False
        Me.AutoLoad = False
        Me.LoadRange = 0
        ' These columns are required. A missing column throws ArgumentException, and a DBNull in a
        ' string or Boolean column fails its implicit conversion, so a Table cannot be built from
        ' a partly filled row.
        sName = dr("Name")
        sDatabaseName = dr("DatabaseName")
        sDisplay = dr("Display")
        ' DirectCast unboxes without converting, so StorageType must hold an Integer (the enum's
        ' underlying type) or the enum itself. CommandType and SchemaStyle below follow the same
        ' rule.
        eStorageType = DirectCast(dr("StorageType"), DataStoreType)
        sConnectionString = dr("ConnectionString")

        ' Unlike the neighbouring enums, AppendMethod is converted implicitly rather than unboxed
        ' with DirectCast, so a numeric column of another width is still accepted.
        eAppendMethod = dr("AppendMethod")
        iCommandType = DirectCast(dr("CommandType"), System.Data.CommandType)
        sIdentityColumn = dr("IdentityColumn")
        eSchemaStyle = DirectCast(dr("SchemaStyle"), SchemaStyle)
        sSchemaLocation = dr("SchemaLocation")
        bShownInOutputView = dr("ShownInOutputView")
        ' Each optional column is used only when its DataTable has the column and the value is not
        ' DBNull. Any exception inside this block is caught and ignored, and the members not yet
        ' reached keep the defaults set above.
        Try
            If dr.Table.Columns.Contains("IsSnifferTable") AndAlso Not IsDBNull(dr("IsSnifferTable")) Then
                Me.IsSnifferTable = dr("IsSnifferTable")
            Else
                Me.IsSnifferTable = False
            End If

            If dr.Table.Columns.Contains("DisableProcessing") AndAlso Not IsDBNull(dr("DisableProcessing")) Then
                _DisableProcessing = dr("DisableProcessing")
            Else
                _DisableProcessing = False
            End If

            If dr.Table.Columns.Contains("AutoLoad") AndAlso Not IsDBNull(dr("AutoLoad")) Then
                Me.AutoLoad = dr("AutoLoad")
            Else
                Me.AutoLoad = False
            End If

            ' LoadRange falls back to 30 here, not to the 0 set at the top. For example, a row
            ' without a LoadRange column yields 30.
            If dr.Table.Columns.Contains("LoadRange") AndAlso Not IsDBNull(dr("LoadRange")) Then
                Me.LoadRange = dr("LoadRange")
            Else
                Me.LoadRange = 30
            End If
        Catch ex As Exception

        End Try
        ' These four columns must exist, since their presence is not checked, but a DBNull value
        ' is allowed and leaves the empty-string initializer in place.
        If dr("CodeField") IsNot DBNull.Value Then
            sCodeField = dr("CodeField")
        End If
        If dr("SerialField") IsNot DBNull.Value Then
            sSerialField = dr("SerialField")
        End If
        If dr("ModelField") IsNot DBNull.Value Then
            sModelField = dr("ModelField")
        End If
        If dr("DateField") IsNot DBNull.Value Then
            sDateField = dr("DateField")
        End If

        ' Every Field row becomes one Field in colFields, in array order. An empty drFields array
        ' leaves the collection empty, and ValidateTable treats that as a table with no fields
        ' defined.
        Dim i As Integer
        For i = 0 To drFields.Length - 1
            Me.colFields.Add(New Field(drFields(i)))
        Next
        ' Each KeyField row's Name selects an existing Field from colFields, so key rows must name
        ' fields created in the loop above.
        For i = 0 To drPrimaryKeyFields.Length - 1
            Me.colPrimaryKeyFields.Add(Me.colFields.Item(drPrimaryKeyFields(i).Item("Name")))
        Next

        ' LocalCacheTable, LocalCacheStyle and LocalCacheFailoverStyle must exist as columns, and
        ' DBNull maps to an empty name, TableCacheType.None and TableCacheFailoverType.None.
        If dr("LocalCacheTable") IsNot DBNull.Value Then
            sLocalCacheTable = dr("LocalCacheTable")
        Else
            sLocalCacheTable = ""
        End If
        If dr("LocalCacheStyle") IsNot DBNull.Value Then
            ctCacheType = DirectCast(dr("LocalCacheStyle"), TableCacheType)
        Else
            ctCacheType = TableCacheType.None
        End If
        If dr("LocalCacheFailoverStyle") IsNot DBNull.Value Then
            ctFailoverType = DirectCast(dr("LocalCacheFailoverStyle"), TableCacheFailoverType)
        Else
            ctFailoverType = TableCacheFailoverType.None
        End If
        ' UseUTC is optional. When the column is absent nothing is assigned and the False
        ' initializer stands; when it is DBNull the value is set to False explicitly.
        If dr.Table.Columns.Contains("UseUTC") Then
            If dr("UseUTC") IsNot DBNull.Value Then
                _useUTC = dr("UseUTC")
            Else
                _useUTC = False
            End If
        End If
    End Sub

#Region "Operators"
    ''' <summary>
    ''' Two different instances are equal when Name, StorageType, DatabaseName, SchemaType,
    ''' CommandType and Fields all match. Display, ConnectionString, AppendMethod and the key fields
    ''' are not compared, so two definitions of one table pointing at different servers still
    ''' compare equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As Table) As Boolean Implements IEquatable(Of Table).Equals
        Dim ok As Boolean = True

        ' A Nothing argument is never equal. The same instance is equal without comparing any
        ' members.
        If (other IsNot Nothing) Then
            If Object.ReferenceEquals(other, Me) Then
                ok = True
            Else
                ok = ((Me.Name = other.Name) AndAlso (Me.StorageType = other.StorageType) AndAlso
                      (Me.DatabaseName = other.DatabaseName) AndAlso (Me.SchemaType = other.SchemaType) AndAlso
                      (Me.CommandType = other.CommandType) AndAlso (Me.Fields = other.Fields))
            End If
        Else
            ok = False
        End If

        Return ok
    End Function
    ''' <summary>
    ''' Checks to see if two tables are the same.  Equals is used to deep check the column definitions.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Any object that is not a Table, including Nothing, gives False before the typed Equals
        ' is reached.
        Dim ok As Boolean = False
        Dim varTable As Table = TryCast(obj, Table)

        If (varTable IsNot Nothing) Then
            ok = Me.Equals(varTable)
        End If

        Return ok
    End Function

    ''' <summary>
    ''' A Nothing left operand is equal only to another Nothing. A non-null left operand defers to
    ''' Equals, which returns False for a Nothing right operand.
    ''' </summary>
    Public Shared Operator =(ByVal t1 As Table, ByVal t2 As Table) As Boolean
        If t1 Is Nothing Then
            Return (t2 Is Nothing)
        End If

        Return t1.Equals(t2)
    End Operator

    ''' <summary>
    ''' Defined as the exact negation of =, so Nothing &lt;&gt; Nothing is False.
    ''' </summary>
    Public Shared Operator <>(ByVal t1 As Table, ByVal t2 As Table) As Boolean
        Return Not (t1 = t2)
    End Operator
#End Region
    ''' <summary>
    ''' Builds an empty DataTable whose columns mirror Fields by name and DataType, in collection
    ''' order. ValidateTable calls it while comparing columns.
    ''' </summary>
    Public Function ToDataTable() As DataTable
        'Declare Variables
        Dim ciColumnsInfo As DataTable
        ciColumnsInfo = New DataTable

        ' The DataTable takes the store-side DatabaseName, not the definition Name. For example,
        ' the system definitions below set both to the same text, such as "Cycle".
        ciColumnsInfo.TableName = Me.DatabaseName
        'Grab the Column Info
        For Each f As Field In Fields
            ciColumnsInfo.Columns.Add(f.Name).DataType = f.DataType
        Next
        'Yes depending on the database schema, you can generally denote that a column is a primary key
        If Me.StorageType = Table.DataStoreType.XML Then

            ' The primary key is set only for XML storage. Each key field is matched to the new
            ' column of the same name, so for a table whose key field is Cycle_ID the key becomes
            ' that one column. The SQL branch leaves the key unset, and other stores never reach
            ' either branch.
            ciColumnsInfo.PrimaryKey = (From fThisField In colPrimaryKeyFields Select ciColumnsInfo.Columns(CType(fThisField, Field).Name)).ToList.ToArray

        ElseIf Me.StorageType = Table.DataStoreType.SQL Then

        End If

        Return ciColumnsInfo
    End Function
    ''' <summary>
    ''' Rewrites the "Cycle" definition in dsTable. An existing row keeps its table settings, but
    ''' all of its Field and KeyField rows are replaced. A missing row is created with fixed
    ''' settings. The fields and key are then added and the table is validated against its store.
    ''' Declared without As, so the result comes back as Object holding ValidateTable's Boolean.
    ''' </summary>
    Public Shared Function AddCycleDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        ' The lookup is by exact Name through a DataTable filter expression. The dataset must have
        ' tables named "Table", "Field" and "KeyField", or the indexer returns Nothing and the
        ' call throws.
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
        ' Only exactly one match counts as existing. With zero matches, or two or more, a new
        ' table row is added and the existing rows are left untouched.
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            ' The filter is built by concatenation. For example, a Table_Id of 7 gives
            ' "Table_Id=7", which selects every Field row belonging to this table.
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            ' Committing the removals before the new fields are added means every row added
            ' afterwards is the only version of this definition's fields.
            dsTable.AcceptChanges()

        Else
            ' A new Cycle row carries a built-in default connection string. The later definitions
            ' copy Cycle's string when a Cycle row exists, so validating Cycle first lets them
            ' share its store.
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "Cycle"
            drTable("DatabaseName") = "Cycle"
            drTable("Display") = "Required System Table 'Cycle'"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "Cycle_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly
            drTable("ConnectionString") = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        ' Each Field row needs the table's Table_Id to link it, a Name, a Display label and a
        ' DataType given as a full CLR type name, such as "System.Int64" for the identity column
        ' Cycle_ID.
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Cycle_ID"
        drNewField("Display") = "Cycle Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CycleName"
        drNewField("Display") = "Name of Cycle"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "InsertDate"
        drNewField("Display") = "Date Record Inserted"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "GUID"
        drNewField("Display") = "Record GUID (Ties to command GUID)"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "ScanItems"
        drNewField("Display") = "Serialized Scan Items"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CloseDate"
        drNewField("Display") = "Date Cycle Completed"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "IsRunThisModel"
        drNewField("Display") = "Is Run This Model"
        drNewField("DataType") = "System.Boolean"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CompletionStatus"
        drNewField("Display") = "Cycle Completion Status"
        drNewField("DataType") = "System.Int32"
        dsTable.Tables("Field").Rows.Add(drNewField)

        ' Cycle_ID is the only key field. It must match the Name of a Field row, because the Table
        ' constructor looks key fields up among the fields.
        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "Cycle_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        ' Validation runs against the configured data path, which matters only for XML and SQLite
        ' stores, and with messages shown. Any failure inside ValidateTable makes this method
        ' return False.
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)
    End Function

    ''' <summary>
    ''' Same rewrite-or-create procedure as the Cycle definition, for the "Circuit" table. Its
    ''' fields include a Cycle_ID column typed like Cycle's identity, and its key is Circuit_ID.
    ''' </summary>
    Public Shared Function AddCircuitDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='Circuit'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "Circuit"
            drTable("DatabaseName") = "Circuit"
            drTable("Display") = "Required System Table 'Circuit'"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "Circuit_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly

            ' Starts from the built-in default connection string and switches to the first Cycle
            ' row's string when one exists. For example, after the Cycle definition has been
            ' written with a different server, Circuit is created against that same server.
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False
            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        ' These rows are added only after the table row exists, because each one copies drTable's
        ' Table_Id.
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Circuit_ID"
        drNewField("Display") = "Circuit Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Cycle_ID"
        drNewField("Display") = "Cycle Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "InsertDate"
        drNewField("Display") = "Date Record Inserted"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CloseDate"
        drNewField("Display") = "Date Cycle Completed"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Recipe"
        drNewField("Display") = "Encapsulated Recipe Object"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CircuitName"
        drNewField("Display") = "Encapsulated Recipe Object"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "Circuit_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)
    End Function

    ''' <summary>
    ''' Rewrites or creates the "PrintedItem" definition: five fields keyed on PrintedItem_ID, using
    ''' the Cycle table's connection string when a Cycle row exists.
    ''' </summary>
    Public Shared Function AddPrintedItemDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='PrintedItem'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "PrintedItem"
            drTable("DatabaseName") = "PrintedItem"
            drTable("Display") = "Required System Table Historical Printed Item"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "PrintedItem_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly

            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "PrintedItem_ID"
        drNewField("Display") = "Printed Item Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "PrintedDate"
        drNewField("Display") = "Date of Original Print"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Source"
        drNewField("Display") = "Source Type of Print"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Source_ID"
        drNewField("Display") = "ID Number of Source"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "SourceData"
        drNewField("Display") = "Encapsulated Source Data"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "PrintedItem_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)
    End Function

    ''' <summary>
    ''' Rewrites or creates the "Calibration" definition. Unlike the other definitions here, it
    ''' clears only Field rows and adds no KeyField row, so the Table built during validation has no
    ''' primary key fields, and ValidateTable then leaves the store's key unchanged.
    ''' </summary>
    Public Shared Function AddMeterCalibrationRecordDefinitiontoTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing

        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='Calibration'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "Calibration"
            drTable("DatabaseName") = "Calibration"
            drTable("Display") = "Required System Table for Meter Calibration Records"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "Calib_ID"
            ' This table uses InsertCreateNew, while Cycle, Circuit and PrintedItem use
            ' InsertOnly.
            drTable("AppendMethod") = AppendMethods.InsertCreateNew

            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            ' One of the two system tables written with ShownInOutputView set to True.
            drTable("ShownInOutputView") = True
            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        ' Ten fields follow, with the four amount and K-factor columns typed System.Decimal and
        ' ToolNumber typed System.Int32.
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Calib_ID"
        drNewField("Display") = "Calibration Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "CalDate"
        drNewField("Display") = "Date of Calibration Run"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Operator"
        drNewField("Display") = "Operator"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Comment"
        drNewField("Display") = "Comment"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "ToolNumber"
        drNewField("Display") = "Calibration Meter"
        drNewField("DataType") = "System.Int32"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Desired"
        drNewField("Display") = "Desired Amount"
        drNewField("DataType") = "System.Decimal"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Actual"
        drNewField("Display") = "Actual Amount"
        drNewField("DataType") = "System.Decimal"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "OldKFactor"
        drNewField("Display") = "Pre-Calibration K-Factor"
        drNewField("DataType") = "System.Decimal"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "NewKFactor"
        drNewField("Display") = "Post-Calibration K-Factor"
        drNewField("DataType") = "System.Decimal"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "ResultStatus"
        drNewField("Display") = "Calibration Result"
        drNewField("DataType") = "System.Int32"
        dsTable.Tables("Field").Rows.Add(drNewField)

        ' After this commit, drTable and its Field rows are what ValidateTable reads to build the
        ' Table.
        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function
    ''' <summary>
    ''' Rewrites or creates the "AnalogCalibrationRecord" definition, keyed on
    ''' AnalogCalibrationRecord_ID. Its raw and scaled value fields are all stored as System.String,
    ''' and it is shown in the output view.
    ''' </summary>
    Public Shared Function AddAnalogCalibrationRecordDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='AnalogCalibrationRecord'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "AnalogCalibrationRecord"
            drTable("DatabaseName") = "AnalogCalibrationRecord"
            drTable("Display") = "Required System Table Analog Calibration Records"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "AnalogCalibrationRecord_ID"
            drTable("AppendMethod") = AppendMethods.InsertCreateNew
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = True

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "AnalogCalibrationRecord_ID"
        drNewField("Display") = "AnalogCalibrationRecord Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RunDate"
        drNewField("Display") = "Date of Calibration Run"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "AnalogName"
        drNewField("Display") = "Name of the Analog Device that was Calibrated"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "OldRawValue"
        drNewField("Display") = "Pre-Calibration Raw Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "OldScaledValue"
        drNewField("Display") = "Pre-Calibration Scaled Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "NewRawValue"
        drNewField("Display") = "Post-Calibration Raw Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "NewScaledValue"
        drNewField("Display") = "Post-Calibration Scaled Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "OPID"
        drNewField("Display") = "Calibration Operator"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Comment"
        drNewField("Display") = "Calibration Comment"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "AnalogCalibrationRecord_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function
    ''' <summary>
    ''' Rewrites or creates the "LeakLocations" definition. Its Circuit_ID field is typed
    ''' System.Int64, the same type the Circuit definition gives its identity column, and its key is
    ''' LeakLocations_ID.
    ''' </summary>
    Public Shared Function AddLeakLocationDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='LeakLocations'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "LeakLocations"
            drTable("DatabaseName") = "LeakLocations"
            drTable("Display") = "Required System Table Leak Location Records"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "LeakLocations_ID"
            drTable("AppendMethod") = AppendMethods.InsertCreateNew
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "LeakLocations_ID"
        drNewField("Display") = "Leak Locations Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Circuit_ID"
        drNewField("Display") = "Circuit Table Link"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "LeakLocation"
        drNewField("Display") = "Leak Location"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "LeakDescription"
        drNewField("Display") = "Leak description"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "LeakLocations_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function

    ''' <summary>
    ''' Rewrites or creates the "WatchdogResults" definition. It stores the cycle link three ways:
    ''' as Cycle_GUID (text), Cycle_Name (text) and Cycle_ID (Int64). Its key is WatchdogResults_ID.
    ''' </summary>
    Public Shared Function AddWatchdogResultDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='WatchdogResults'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "WatchdogResults"
            drTable("DatabaseName") = "WatchdogResults"
            drTable("Display") = "Required System Table Watchdog Result Records"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "WatchdogResults_ID"
            drTable("AppendMethod") = AppendMethods.InsertCreateNew
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "WatchdogResults_ID"
        drNewField("Display") = "Watchdog Results Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Cycle_GUID"
        drNewField("Display") = "Cycle GUID Link"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Cycle_Name"
        drNewField("Display") = "Cycle Name Link"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Cycle_ID"
        drNewField("Display") = "Cycle ID Table Link"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RunDate"
        drNewField("Display") = "Run Date"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)



        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RuleName"
        drNewField("Display") = "Rule Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RuleResult"
        drNewField("Display") = "Rule Result"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RuleMessage"
        drNewField("Display") = "Rule Message"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "BypassedBy"
        drNewField("Display") = "Bypassed By"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "WatchdogResults_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function

    ''' <summary>
    ''' Rewrites or creates the "FieldMappingSystemTable" definition: four data fields plus the
    ''' identity column, keyed on FieldMappingSystemTable_ID and appended with InsertOnly.
    ''' </summary>
    Public Shared Function AddFieldMappingDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='FieldMappingSystemTable'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "FieldMappingSystemTable"
            drTable("DatabaseName") = "FieldMappingSystemTable"
            drTable("Display") = "Required System Table Field Mappings"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "FieldMappingSystemTable_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False
            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "FieldMappingSystemTable_ID"
        drNewField("Display") = "Field Mappings Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "LookupIdentifier"
        drNewField("Display") = "Lookup Identifier"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "FieldName"
        drNewField("Display") = "Field Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "MappingValue"
        drNewField("Display") = "Mapping Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "InsertDate"
        drNewField("Display") = "Revision Date"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "FieldMappingSystemTable_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function

    ''' <summary>
    ''' Rewrites or creates the "DataservTableAnnotation" definition. Its filters use string
    ''' interpolation, which produces the same "Table_Id=n" expression as the concatenation used
    ''' elsewhere.
    ''' </summary>
    Public Shared Function AddDataservTableAnnotationToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='DataservTableAnnotation'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select($"Table_Id={drTable("Table_Id")}")
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select($"Table_Id={drTable("Table_Id")}")
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "DataservTableAnnotation"
            drTable("DatabaseName") = "DataservTableAnnotation"
            drTable("Display") = "Required System Table for Table Annotations"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "DataservTableAnnotation_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False
            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "DataservTableAnnotation_ID"
        drNewField("Display") = "Table Annotation Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RunDate"
        drNewField("Display") = "Comment Date"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "SourceIdentifier"
        drNewField("Display") = "Source Identifier"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "SourceTable"
        drNewField("Display") = "Source Table Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Note"
        drNewField("Display") = "Note"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "User"
        drNewField("Display") = "User"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "TableAnnotationName"
        drNewField("Display") = "Table Annotation Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "DataservTableAnnotation_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)
    End Function
    ''' <summary>
    ''' Rewrites or creates the "RecipeRevision" definition, keyed on RecipeRevision_ID, whose
    ''' RevNum and RevAction fields are System.Int32.
    ''' </summary>
    Public Shared Function AddRecipeRevisionDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing

        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='RecipeRevision'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "RecipeRevision"
            drTable("DatabaseName") = "RecipeRevision"
            drTable("Display") = "Required System Table Recipe Revision"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "RecipeRevision_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False

            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RecipeRevision_ID"
        drNewField("Display") = "Recipe Revision Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RecipeName"
        drNewField("Display") = "Recipe Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RevModel"
        drNewField("Display") = "Revision Model"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RevUser"
        drNewField("Display") = "Revision User"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RevDate"
        drNewField("Display") = "Revision Date"
        drNewField("DataType") = "System.DateTime"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RevNum"
        drNewField("Display") = "ID Number of Source"
        drNewField("DataType") = "System.Int32"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RevAction"
        drNewField("Display") = "Revision Action"
        drNewField("DataType") = "System.Int32"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "Comment"
        drNewField("Display") = "Revision Comment"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "RecipeRevision_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)

        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function

    ''' <summary>
    ''' Rewrites or creates the "RecipeRevisionFieldChange" definition. Its RecipeRevision_ID field
    ''' is System.Int64, matching the RecipeRevision identity column, and its key is
    ''' RecipeRevisionFieldChange_ID.
    ''' </summary>
    Public Shared Function AddRecipeRevisionFieldChangesDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing
        Dim drNewField As DataRow = Nothing
        Dim drNewKeyField As DataRow = Nothing
        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='RecipeRevisionFieldChange'")
        If aryrows.Count = 1 Then
            drTable = aryrows(0)
            aryrows = dsTable.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            For Each f As DataRow In aryrows
                dsTable.Tables("Field").Rows.Remove(f)
            Next
            aryrows = dsTable.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            For Each k As DataRow In aryrows
                dsTable.Tables("KeyField").Rows.Remove(k)
            Next
            dsTable.AcceptChanges()
        Else
            drTable = dsTable.Tables("Table").NewRow
            drTable("Name") = "RecipeRevisionFieldChange"
            drTable("DatabaseName") = "RecipeRevisionFieldChange"
            drTable("Display") = "Required System Table Recipe Revision Field Change"
            drTable("StorageType") = DataStoreType.SQL
            drTable("CommandType") = System.Data.CommandType.Text
            drTable("IdentityColumn") = "RecipeRevisionFieldChange_ID"
            drTable("AppendMethod") = AppendMethods.InsertOnly
            Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
            Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
            If drSnifferItem.Count > 0 Then
                sConPath = drSnifferItem(0)("ConnectionString")
            End If
            drTable("ConnectionString") = sConPath
            drTable("SchemaStyle") = SchemaStyle.NotApplicable
            drTable("SchemaLocation") = ""
            drTable("ShownInOutputView") = False
            dsTable.Tables("Table").Rows.Add(drTable)
            dsTable.AcceptChanges()
        End If
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RecipeRevisionFieldChange_ID"
        drNewField("Display") = "Recipe Revision Field Change Table Auto-Increment"
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)
        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "RecipeRevision_ID"
        drNewField("Display") = "Recipe Revision Table Link "
        drNewField("DataType") = "System.Int64"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "FieldName"
        drNewField("Display") = "Field Name"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)

        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "OldValue"
        drNewField("Display") = "Old Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewField = dsTable.Tables("Field").NewRow
        drNewField("Table_Id") = drTable("Table_Id")
        drNewField("Name") = "NewValue"
        drNewField("Display") = "New Value"
        drNewField("DataType") = "System.String"
        dsTable.Tables("Field").Rows.Add(drNewField)


        drNewKeyField = dsTable.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = drTable("Table_Id")
        drNewKeyField("Name") = "RecipeRevisionFieldChange_ID"
        dsTable.Tables("KeyField").Rows.Add(drNewKeyField)


        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)

    End Function

    ''' <summary>
    ''' Adds the "AdvancedFluidCalibration" definition only when it is absent. Unlike the other
    ''' definitions, an existing single row is neither rewritten nor validated: the method returns
    ''' True at once. It builds its fields from two parallel name and type lists through AddField
    ''' and AddKeyField.
    ''' </summary>
    Public Shared Function AddAdvancedFluidCalibrationDefinitionToTableDataset(ByVal dsTable As System.Data.DataSet)
        Dim drTable As DataRow = Nothing

        Dim aryrows() As DataRow = dsTable.Tables("Table").Select("Name='AdvancedFluidCalibration'")
        ' With exactly one existing row nothing is changed. With two or more matches, a further
        ' row is still added below.
        If aryrows.Count = 1 Then
            Return True
        End If

        ' This is the only definition that sets DateField, here pointing it at the Date column.
        drTable = dsTable.Tables("Table").NewRow
        drTable("Name") = "AdvancedFluidCalibration"
        drTable("Display") = "Advanced Fluid Calibration"
        Dim sConPath As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=dataserv_user"
        Dim drSnifferItem() As DataRow = dsTable.Tables("Table").Select("Name='Cycle'")
        If drSnifferItem.Count > 0 Then
            sConPath = drSnifferItem(0)("ConnectionString")
        End If
        drTable("ConnectionString") = sConPath
        drTable("Databasename") = "AdvancedFluidCalibration"
        drTable("AppendMethod") = AppendMethods.InsertCreateNew
        drTable("StorageType") = DataStoreType.SQL
        drTable("CommandType") = System.Data.CommandType.Text
        drTable("IdentityColumn") = "Id"
        drTable("SchemaStyle") = SchemaStyle.NotApplicable
        drTable("SchemaLocation") = ""
        drTable("ShownInOutputView") = False
        drTable("DateField") = "Date"
        dsTable.Tables("Table").Rows.Add(drTable)

        ' The key row is added before the Field rows. Order does not matter here, because both
        ' only copy Table_Id and nothing is validated until after AcceptChanges.
        AddKeyField("Id", drTable, dsTable)
        ' Spaces are stripped and the text is split on commas, so "Id, ToolNumber" becomes "Id"
        ' and "ToolNumber". Both lists have ten entries, and entry i of names is paired with entry
        ' i of types. For example, index 2 pairs Date with System.DateTime.
        Dim names() As String = "Id, ToolNumber, Date, Measured, Requested, Displayed, KFactorPrevious, KFactorNew, Operator, Comment".Replace(" ", "").Split(CType(",", Char))
        Dim types() As String = "System.Int64, System.Int32, System.DateTime, System.Decimal, System.Decimal, System.Decimal, System.Decimal, System.Decimal, System.String, System.String".Replace(" ", "").Split(CType(",", Char))

        ' The loop bound comes from names alone, so the two lists must stay the same length when
        ' either is edited, or the types lookup runs past its end.
        For i As Integer = 0 To (names.Length - 1)
            AddField(names(i), dsTable, drTable, types(i))
        Next
        dsTable.AcceptChanges()
        Return ValidateTable(drTable, Global.AlveZa.Global.Configuration.ConfigurationDataPath, dsTable, True)
    End Function

    ''' <summary>
    ''' Adds one Field row linked through row's Table_Id, using the field name as its Display label
    ''' as well. The caller must commit with AcceptChanges afterwards.
    ''' </summary>
    Private Shared Sub AddField(ByVal name As String, ByVal dsTableDataset As System.Data.DataSet, ByVal row As DataRow, ByVal type As String)
        Dim drNewField As DataRow = dsTableDataset.Tables("Field").NewRow
        drNewField("Table_Id") = row("Table_Id")
        drNewField("Display") = name
        drNewField("Name") = name
        drNewField("DataType") = type
        dsTableDataset.Tables("Field").Rows.Add(drNewField)
    End Sub

    ''' <summary>
    ''' Adds one KeyField row linking name to row's Table_Id. The name must also be added as a
    ''' field, or building the Table fails on the key lookup.
    ''' </summary>
    Private Shared Sub AddKeyField(ByVal name As String, ByVal row As DataRow, ByVal dsTableDataset As System.Data.DataSet)
        Dim drNewKeyField As DataRow = dsTableDataset.Tables("KeyField").NewRow
        drNewKeyField("Table_Id") = row("Table_Id")
        drNewKeyField("Name") = name
        dsTableDataset.Tables("KeyField").Rows.Add(drNewKeyField)
    End Sub

    ''' <summary>
    ''' Builds a store interface for the row's StorageType and the Table it describes, then makes
    ''' the store match. The table is created if missing; store columns absent from the definition
    ''' are removed; missing ones are added; mismatched types are changed; and the primary key is
    ''' reset when the key sets differ. Unreachable stores, unsupported types and any exception give
    ''' False, and otherwise True is returned as Object.
    ''' </summary>
    Public Shared Function ValidateTable(ByVal drThisTable As System.Data.DataRow, ByVal DataPath As String, ByVal TabelDS As System.Data.DataSet, Optional ByVal showMessages As Boolean = True)
        Try
            '############################################################
            'Create the database table from this table object.
            Dim ddi As FenbeTrobase = Nothing
            ' The boxed column value is compared with each enum member by number, so a StorageType
            ' of 1 selects the SQL case.
            Select Case drThisTable("StorageType")
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.SQL
                    ddi = New BeltadorSQLInterface(drThisTable("ConnectionString"))
                    ddi.StorageType = Global.AlveZa.FenbeTro.Table.DataStoreType.SQL
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.XML
                    ' The placeholder token is matched in any letter case; the file names keep theirs.
                    Dim sRealConnectionString As String = Replace(drThisTable("ConnectionString").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", DataPath, Compare:=CompareMethod.Text)
                    Dim sRealSchemaLocation As String = Replace(drThisTable("SchemaLocation").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", DataPath, Compare:=CompareMethod.Text)
                    ' The XML interface also receives the raw SchemaStyle value and the schema
                    ' location after placeholder substitution.
                    ddi = New BeltadorXMLInterface(sRealConnectionString, sRealSchemaLocation, drThisTable("SchemaStyle"))
                    ddi.StorageType = Global.AlveZa.FenbeTro.Table.DataStoreType.XML
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.SQLite
                    ' The SQLite connection string gets the same placeholder substitution as the
                    ' XML paths above.
                    ddi = New BeltadorSQLiteInterface(Replace(drThisTable("ConnectionString").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", DataPath, Compare:=CompareMethod.Text))
                    ddi.StorageType = Global.AlveZa.FenbeTro.Table.DataStoreType.SQLite

                ' OracleManaged validation is reported through a MessageDisplay and returns False
                ' at once, whatever showMessages says.
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.OracleManaged
                    Dim md As MessageDisplay = New MessageDisplay("Oracle Validation Has Not Been Implemented.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                    Return False
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.ODBC
                    ddi = New BeltadorODBCInterface(drThisTable("ConnectionString"))
                    ddi.StorageType = Global.AlveZa.FenbeTro.Table.DataStoreType.ODBC
                Case Global.AlveZa.FenbeTro.Table.DataStoreType.MySQL
                    ddi = New FenbeTrobase_MySQL(drThisTable("ConnectionString"))
                    ddi.StorageType = Global.AlveZa.FenbeTro.Table.DataStoreType.MySQL
                ' Reached for Oracle, Access and CSV, the three storage types with no case above.
                ' It also returns False after a message that showMessages does not suppress.
                Case Else
                    Dim md As MessageDisplay = New MessageDisplay("Unsupported Storage Type", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                    Return False
            End Select
            ' The handler logs every error the interface raises, and shows a MessageDisplay only
            ' when showMessages is True. Its captured showMessages is the value passed to this
            ' call.
            If ddi IsNot Nothing Then
                AddHandler ddi.FenbeTrobaseError,
                    Sub(sender As Object, subMessage As String, sStackTrace As String)
                        Try
                            ' When the sender is a FenbeTrobase, its connection string is included
                            ' in both the log entry and the message so the failing store can be
                            ' identified.
                            If TypeOf sender Is FenbeTrobase Then
                                Log.GetInstance.AddLogItem(String.Format("Database Error on '{0}'", CType(sender, FenbeTrobase).ConnectionString), Global.AlveZa.LogItem.BeltadorEvents.Database_Error, subMessage, sStackTrace, LogLevel.Error)
                                If showMessages Then
                                    Dim md As New MessageDisplay("Database Error", String.Format("Database Error on '{0}' - {1}", CType(sender, FenbeTrobase).ConnectionString, subMessage), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                            Else
                                Log.GetInstance.AddLogItem("Database Error", Global.AlveZa.LogItem.BeltadorEvents.Database_Error, subMessage, sStackTrace, LogLevel.Error)
                                If showMessages Then
                                    Dim md As New MessageDisplay("Database Error", String.Format("Database Error - {0}", subMessage), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                            End If
                        Catch ex As Exception
                            ' If building the detailed entry itself throws, the same error is
                            ' logged and shown without the connection string, so a failure still
                            ' leaves one log entry.
                            Log.GetInstance.AddLogItem("Database Error", Global.AlveZa.LogItem.BeltadorEvents.Database_Error, subMessage, sStackTrace, LogLevel.Error)
                            If showMessages Then
                                Dim md As New MessageDisplay("Database Error", String.Format("Database Error - {0}", subMessage), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                            End If
                        End Try
                    End Sub
            End If
            ' The Table is built from the row plus its Field and KeyField rows, selected by
            ' Table_Id. This rebuilds the definition from the dataset exactly as it was committed.
            Dim thisTable As New Table(drThisTable, TabelDS.Tables("Field").Select("Table_Id=" & drThisTable("Table_Id")), TabelDS.Tables("KeyField").Select("Table_Id=" & drThisTable("Table_Id")))
            Dim Fields As FieldCollection = thisTable.Fields
            Dim msg As String = ""
            Dim unreachableTables As New List(Of String)
            ' AndAlso binds tighter than OrElse, so this reads as (not XML and CanConnect) or XML.
            ' XML stores skip the connection test. For example, an SQL row whose server refuses
            ' connections falls to the Else branch and is recorded as unreachable.
            If ddi.StorageType <> DataStoreType.XML AndAlso ddi.CanConnect(msg) OrElse ddi.StorageType = Table.DataStoreType.XML Then
                ' Having at least one field leads to a full column comparison. A definition with
                ' no fields takes the Else branch, which only creates the table.
                If Fields.Count > 0 Then
                    Dim dtColumns As DataTable = Nothing
                    Select Case drThisTable("StorageType")
                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.SQL
                            ' The SQL path checks existence through SQLUtilities rather than the
                            ' interface. A False from CreateTable or an exception there stops
                            ' validation with False.
                            If SQLUtilities.SqlTableExists(SQLUtilities.GetConnection(ddi.ConnectionString), thisTable.DatabaseName) = False Then
                                If showMessages Then
                                    Dim sm As New MessageDisplay("The table '" & drThisTable("Display") & "' Does not exist, it will be created with the current schema.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                                Try
                                    If ddi.CreateTable(thisTable) = False Then
                                        Return False
                                    End If
                                Catch ex As Exception
                                    If showMessages Then
                                        Dim er As New MessageDisplay("Could Not Create Table '" & thisTable.Name & "' Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)

                                    End If
                                    Return False
                                End Try
                            End If
                            ' The store table's columns are read by cloning its structure, and the
                            ' cloned DataColumns are then compared with the definition.
                            dtColumns = SQLUtilities.CloneSQLTable(SQLUtilities.GetConnection(ddi.ConnectionString), "", thisTable.DatabaseName)

                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.XML
                            ' Here only an exception from CreateTable ends validation early; its
                            ' return value is not tested. The same holds for the SQLite, ODBC and
                            ' MySQL paths below.
                            If ddi.TableExists(thisTable.DatabaseName) = False Then
                                If showMessages Then
                                    Dim sm As New MessageDisplay("The table '" & drThisTable("Display") & "' Does not exist, it will be created with the current schema.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                                Try
                                    ddi.CreateTable(thisTable)
                                Catch ex As Exception
                                    If showMessages Then
                                        Dim er As New MessageDisplay("Could Not Create Table'" & drThisTable("Display") & "'Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                    End If
                                    Return False
                                End Try
                            End If
                            ' For the non-SQL stores, the columns to compare are those of the
                            ' DataTable that GetData returns for this table.
                            dtColumns = ddi.GetData(thisTable, "", ListSortDirection.Ascending)

                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.SQLite
                            If ddi.TableExists(thisTable.DatabaseName) = False Then
                                If showMessages Then
                                    Dim sm As New MessageDisplay("The table '" & drThisTable("Display") & "' Does not exist, it will be created with the current schema.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                                Try
                                    ddi.CreateTable(thisTable)
                                Catch ex As Exception
                                    If showMessages Then
                                        Dim er As New MessageDisplay("Could Not Create Table '" & thisTable.Name & "' Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                    End If
                                    Return False
                                End Try
                            End If
                            dtColumns = ddi.GetData(thisTable, "", ListSortDirection.Ascending)

                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.ODBC
                            If ddi.TableExists(thisTable.DatabaseName) = False Then
                                If showMessages Then
                                    Dim sm As New MessageDisplay("The table '" & drThisTable("Display") & "' Does not exist, it will be created with the current schema.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                                Try
                                    ddi.CreateTable(thisTable)
                                Catch ex As Exception
                                    If showMessages Then
                                        Dim er As New MessageDisplay("Could Not Create Table '" & thisTable.Name & "' Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                    End If
                                    Return False
                                End Try
                            End If
                            dtColumns = ddi.GetData(thisTable, "", ListSortDirection.Ascending)

                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.MySQL
                            If ddi.TableExists(thisTable.DatabaseName) = False Then
                                If showMessages Then
                                    Dim sm As New MessageDisplay("The table '" & drThisTable("Display") & "' Does not exist, it will be created with the current schema.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End If
                                Try
                                    ddi.CreateTable(thisTable)
                                Catch ex As Exception
                                    If showMessages Then
                                        Dim er As New MessageDisplay("Could Not Create Table '" & thisTable.Name & "' Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                    End If
                                    Return False
                                End Try
                            End If
                            dtColumns = ddi.GetData(thisTable, "", ListSortDirection.Ascending)
                    End Select
                    ' remotePrimaryKeys collects key column names found in the store and
                    ' localPrimaryKeys those in the definition. The comparison after the column
                    ' loop uses both.
                    Dim remotePrimaryKeys As New List(Of String)
                    Dim localPrimaryKeys As New List(Of String)
                    If dtColumns IsNot Nothing Then
                        'First remove any columns that no longer exist
                        For Each dcItem As DataColumn In dtColumns.Columns
                            ' A store column survives only if some local field has exactly the
                            ' same name. String.Equals is case-sensitive, so "cycle_id" in the
                            ' store and "Cycle_ID" locally count as different, and the store
                            ' column is removed.
                            Dim strExternalField As String = dcItem.ColumnName
                            Dim boFound As Boolean = False
                            Dim iNext As Integer = 0
                            For Each fThisLocal As Field In Fields
                                If fThisLocal.Name.Equals(strExternalField) Then
                                    boFound = True
                                End If
                                iNext += 1
                            Next
                            If boFound = False Then
                                Console.WriteLine(strExternalField & " Does NOT exist in Local")
                                Console.WriteLine(strExternalField & " was deleted, and we need to update External")
                                ' Errors while removing a column are ignored, so one column that
                                ' cannot be dropped does not stop the rest of the validation.
                                Try
                                    ddi.RemoveField(thisTable, strExternalField)
                                Catch ex As Exception

                                End Try
                            End If
                            ' For every store except MySQL, a column is recorded as a remote key
                            ' when it is one of dtColumns.PrimaryKey, compared by reference to the
                            ' same DataColumn object.
                            Select Case ddi.StorageType
                                Case Table.DataStoreType.MySQL
                                Case Else
                                    remotePrimaryKeys.AddRange(From pkc As DataColumn In dtColumns.PrimaryKey Where pkc Is dcItem Select dcItem.ColumnName)
                            End Select
                        Next
                        Select Case ddi.StorageType
                            Case Table.DataStoreType.MySQL
                                ' MySQL keys are read with a SHOW KEYS query instead. Only the
                                ' first returned row is used, so at most one remote key column is
                                ' recorded for MySQL.
                                Dim dsKeys As DataSet = ddi.QuickQuery($"SHOW KEYS FROM {thisTable.DatabaseName} WHERE Key_name = 'PRIMARY'")
                                If dsKeys.Tables.Count > 0 AndAlso dsKeys.Tables(0).Rows.Count > 0 Then
                                    remotePrimaryKeys.Add(dsKeys.Tables(0).Rows(0)("Column_name"))
                                End If
                        End Select

                        Dim dtLocalColumns As DataTable = thisTable.ToDataTable()
                        For Each fThisLocalField As Field In Fields
                            Dim strThisLocalFieldName As String = fThisLocalField.Name
                            Dim FoundIt As Boolean = False
                            Dim UpdateIt As Boolean = False
                            ' The match is again exact and case-sensitive. A found column is then
                            ' checked for a type difference in the way its store type defines.
                            For Each dcItem As DataColumn In dtColumns.Columns
                                Dim strExternalField As String = dcItem.ColumnName
                                If strExternalField.Equals(strThisLocalFieldName) Then
                                    FoundIt = True
                                    Select Case ddi.StorageType
                                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.XML
                                            ' XML compares the CLR types directly, so Int32
                                            ' against Int64 counts as a change.
                                            If Not fThisLocalField.DataType = dcItem.DataType Then
                                                UpdateIt = True
                                            End If
                                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.SQL
                                            ' SQL compares the mapped database types, so two CLR
                                            ' types that map to the same database type do not
                                            ' trigger a change. The MySQL case does the same with
                                            ' its own mapping.
                                            If Not BeltadorSQLInterface.GetDBType(fThisLocalField.DataType) = BeltadorSQLInterface.GetDBType(dcItem.DataType) Then
                                                UpdateIt = True
                                            End If
                                        Case Global.AlveZa.FenbeTro.Table.DataStoreType.MySQL
                                            If Not FenbeTrobase_MySQL.GetDBType(fThisLocalField.DataType) = FenbeTrobase_MySQL.GetDBType(dcItem.DataType) Then
                                                UpdateIt = True
                                            End If
                                        ' Only XML, SQL and MySQL have a type comparison. For any
                                        ' other store a matching column throws here, and the outer
                                        ' Catch logs it and returns False.
                                        Case Else
                                            Throw New NotImplementedException("Validate Field for Database Type is not Handled in Validate Table.")
                                    End Select
                                End If
                            Next
                            ' A local field with no store column is added with a size argument of
                            ' 0 and the field's CLR type.
                            If FoundIt = False Then
                                Console.WriteLine(strThisLocalFieldName & " Does NOT exist in External")
                                Console.WriteLine(strThisLocalFieldName & " was added, and we need to update externel")
                                ddi.AddField(thisTable, strThisLocalFieldName, 0, fThisLocalField.DataType)
                            Else
                                If UpdateIt Then
                                    Console.WriteLine(strThisLocalFieldName & " Does exist in External")
                                    Console.WriteLine(strThisLocalFieldName & " just need to update externel")
                                    ' SQL receives the mapped database type, while XML and MySQL
                                    ' receive the CLR type. Any other store throws, with the same
                                    ' logged False result.
                                    Select Case ddi.StorageType
                                        Case Table.DataStoreType.XML
                                            ddi.ChangeRowTypes(thisTable, strThisLocalFieldName, fThisLocalField.DataType)
                                        Case Table.DataStoreType.SQL
                                            ddi.ChangeRowTypes(thisTable, strThisLocalFieldName, BeltadorSQLInterface.GetDBType(fThisLocalField.DataType))
                                        Case Table.DataStoreType.MySQL
                                            ddi.ChangeRowTypes(thisTable, strThisLocalFieldName, fThisLocalField.DataType)
                                        Case Else
                                            Throw New NotImplementedException("Update Field for Database Type is not Handled in Validate Table.")
                                    End Select
                                End If
                            End If
                            ' A local field counts as a key when its name equals a key field's
                            ' name. Key fields are only recorded for fields that exist in the
                            ' definition, and they are gathered in field order.
                            For Each fThisPKF As Field In thisTable.PrimaryKeyFields
                                If fThisPKF.Name = strThisLocalFieldName Then
                                    localPrimaryKeys.Add(strThisLocalFieldName)
                                End If
                            Next
                        Next

                    End If
                    ' The key lists are compared as sets in both directions, so a name missing on
                    ' either side counts as a difference. For example, local {Cycle_ID} against
                    ' remote {} gives localOnlyKeys = {Cycle_ID}, and the key is set.
                    Dim localOnlyKeys As List(Of String) = localPrimaryKeys.Except(remotePrimaryKeys).ToList
                    Dim remoteOnlyKeys As List(Of String) = remotePrimaryKeys.Except(localPrimaryKeys).ToList
                    ' The key is written only when the definition has at least one key field.
                    ' Local {} against remote {Id} gives remoteOnlyKeys = {Id}, but with no local keys the
                    ' remote key is left as it is.
                    If (localOnlyKeys.Any OrElse remoteOnlyKeys.Any) AndAlso localPrimaryKeys.Count > 0 Then
                        ' The whole local key list is written, not just the differences. For
                        ' example, local {A, B} against remote {A} sets the key to A and B.
                        ddi.SetPrimaryKey(thisTable, localPrimaryKeys)
                    End If

                Else
                    ' With no fields there is nothing to compare: the table is created if it is
                    ' missing. This branch never returns False, even when creation throws.
                    Try
                        If ddi.TableExists(thisTable) = False Then
                            ddi.CreateTable(thisTable)
                        Else
                            ' This informative message is created whatever showMessages says.
                            Dim sm As New MessageDisplay($"Table '{thisTable.Name}' has no fields defined, but database table exists, import fields required.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                        End If
                    Catch ex As Exception
                        If showMessages Then
                            Dim er As New MessageDisplay("Could Not Create Table Because: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                        End If
                    End Try
                End If
            Else
                ' unreachableTables holds the names of tables whose store could not be reached. Any entry makes
                ' the result False.
                unreachableTables.Add(thisTable.Name)
            End If
            If unreachableTables.Count > 0 Then
                Return False
            End If
            '############################################################
        Catch ex As Exception
            ' Any exception not handled above, including a NotImplementedException from the
            ' comparison, is logged under Database_Validate and turns the result into False
            ' without showing a message.
            Log.GetInstance().AddLogItem("Failed to validate table.", Global.AlveZa.LogItem.BeltadorEvents.Database_Validate, ex.Message, ex.StackTrace, LogLevel.Error)
            Return False
        End Try
        ' Reached only when the store was reachable and no earlier step returned False or threw.
        Return True
    End Function
    ''' <summary>
    ''' Maps a CLR type to the SqlDbType used for it. Only the listed types have their own mapping.
    ''' </summary>
    Shared Function GetDBType(ByVal theType As System.Type) As SqlDbType
        Select Case theType
            ' A Guid is mapped to text rather than to a unique-identifier type, so GetType(Guid)
            ' gives NVarChar, the same as String.
            Case GetType(String), GetType(Guid)
                Return SqlDbType.NVarChar
            Case GetType(DateTime)
                Return SqlDbType.DateTime
            Case GetType(DateTimeOffset)
                Return SqlDbType.DateTimeOffset
            Case GetType(Int16)
                Return SqlDbType.SmallInt
            Case GetType(Int32)
                Return SqlDbType.Int
            Case GetType(Int64)
                Return SqlDbType.BigInt
            Case GetType(Single)
                Return SqlDbType.Real
            ' Single maps to Real and Double to Float, following the sizes of the SQL types.
            Case GetType(Double)
                Return SqlDbType.Float
            Case GetType(Decimal)
                Return SqlDbType.Decimal
            Case GetType(Boolean)
                Return SqlDbType.Bit
            Case Else
                ' An unlisted type, such as Byte, is reported through a MessageDisplay and still
                ' returns BigInt, so callers always receive a value.
                Dim md As MessageDisplay = New MessageDisplay("invalid type, '" & theType.ToString & "'", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Return SqlDbType.BigInt
        End Select
    End Function


End Class
