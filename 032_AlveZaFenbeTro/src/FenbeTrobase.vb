Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports MySql.Data.MySqlClient
Imports Oracle.ManagedDataAccess.Client
Imports System.Xml.Serialization

''' <summary>
''' SerializableAttribute is not inherited, so each derived engine class needs its own attribute
''' to be serializable.
''' </summary>
<Serializable()>
Public MustInherit Class FenbeTrobase
    ''' <summary>
    ''' The stack trace is passed as text, so listeners get no Exception object to rethrow or
    ''' inspect.
    ''' </summary>
    Public Delegate Sub FenbeTrobaseErrorEventHandler(ByVal sender As Object, ByVal sMessage As String, ByVal sStackTrace As String)

    Public Event FenbeTrobaseError As FenbeTrobaseErrorEventHandler

    Protected Sub RaiseDatabaseError(ByVal sender As Object, ByVal sMessage As String, ByVal sStackTrace As String)
        ' RaiseEvent does nothing when no handler is attached, so a derived class reporting
        ' through here reaches no one unless a listener subscribed first.
        RaiseEvent FenbeTrobaseError(sender, sMessage, sStackTrace)
    End Sub

    Public Property ConnectionString() As String
        Get
            ' Reads the same field that Friend code in the assembly may set directly.
            Return sConnectionString
        End Get
        Set(ByVal Value As String)
            ' No validation is done here, so Nothing or an empty string is accepted as is.
            sConnectionString = Value
        End Set
    End Property

    Friend sConnectionString As String
    ''' <summary>
    ''' Created once per instance in the constructor and never reassigned in this class, so code
    ''' locking on it shares one lock per instance.
    ''' </summary>
    Friend objSyncLock As Object
    ''' <summary>
    ''' The constructor does not set this, so it holds the enum's zero value until StorageType
    ''' is assigned.
    ''' </summary>
    Friend stStorageType As Table.DataStoreType
    ''' <summary>
    ''' Friend constants are compiled into each caller, so changing this text needs those
    ''' callers rebuilt.
    ''' </summary>
    Friend Const sGoodReadMessage As String = "Data Read Successfully"
    Friend Const sGoodWriteMessage As String = "Data Written Successfully"

    Public Property StorageType() As Table.DataStoreType
        Get
            Return stStorageType
        End Get
        Set(ByVal Value As Table.DataStoreType)
            stStorageType = Value
        End Set
    End Property

    ''' <summary>
    ''' CompareTables
    ''' -    Compares two tables for consistency, meant for developer use only.  Can be used to update versions between
    ''' - client and server versions of the platform
    ''' </summary>
    Public Shared Function CompareTables(ByVal dtMaster As DataTable, ByVal dtComp As DataTable, ByRef fldErrors As List(Of FenbeTroMismatch)) As Boolean
        ' Always returns False and never adds to fldErrors.
        Return False
    End Function

#Region "Abstract Methods"

    ''' <summary>
    ''' InsertOutputRow
    ''' -   Writes the desired output row to the database
    ''' </summary>
    ''' <param name="dsInsert">The single output row in the form of a dataset</param>
    ''' <param name="dtTable">The target datatable</param>
    ''' <param name="sMessage">Any message to return</param>
    Public MustOverride Function InsertOutputRow(ByVal dsInsert As DataSet, ByVal dtTable As Table, ByRef sMessage As String) As Boolean

    ''' <summary>
    ''' GetSingleRow
    ''' - finds and returns the desired model row
    ''' </summary>
    ''' <param name="dtTable">The desired table (usually a model table)</param>
    ''' <param name="colCriteria">The criteria necessary for the model</param>
    ''' <param name="iCommandType">The type of query to send to the database</param>
    ''' <returns>The model if found, else Nothing</returns>
    Public MustOverride Function GetSingleRow(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iCommandType As CommandType) As DataRow

    ''' <summary>
    ''' Unlike most members here, this reports failure through sMessage as well as the return
    ''' value.
    ''' </summary>
    Public MustOverride Function CanFindUniqueRow(
        ByVal dr As DataRow, ByVal t As Table, ByRef sMessage As String) As Boolean

    ''' <summary>
    ''' CanConnect
    ''' - checks a connection string to see if it is usable
    ''' </summary>
    ''' <returns>true if connection succeeds, else false</returns>
    Public MustOverride Function CanConnect(ByRef sMessage As String) As Boolean

    ''' <summary>
    ''' TableExists
    ''' - Checks if the specified table exists
    ''' </summary>
    Public MustOverride Function TableExists(ByVal sTableName As String) As Boolean

    ''' <summary>
    ''' TableExists
    ''' - Checks if the specified table exists
    ''' </summary>
    Public MustOverride Function TableExists(ByVal dtTable As Table) As Boolean

    ''' <summary>
    ''' CreateTable
    ''' - creates a table with the name and schema from dtTable
    ''' </summary>
    ''' <param name="dtTable">The name and structure of the table to create</param>
    ''' <returns>True if creation succeeded, else false</returns>
    Public MustOverride Function CreateTable(ByVal dtTable As Table) As Boolean

    ''' <summary>
    ''' RowsInTable
    ''' -   Returns the number of rows in a given table
    ''' </summary>
    ''' <param name="sTableName">Name of the table to search (unqualified)</param>
    ''' <returns>Number of returned rows, or -1 on error</returns>
    Public MustOverride Function RowsInTable(ByVal sTableName As String) As Long

    ''' <summary>
    ''' RowsInTable
    ''' -   returns the number of rows in a given table
    ''' </summary>
    ''' <param name="dtTable">the table to search</param>
    ''' <returns>Returns the number of rows in a given table, or -1 on error</returns>
    Public MustOverride Function RowsInTable(ByVal dtTable As Table) As Long

    ''' <summary>
    ''' RowsInTable
    ''' -   returns the number of rows in a given table
    ''' </summary>
    ''' <param name="sTableName">the name of the table to search (unqualified)</param>
    ''' <param name="colCriteria">Column criteria for outer join</param>
    ''' <returns>Returns the number of rows in a given table, or -1 on error</returns>
    Public MustOverride Function RowsInTable(ByVal sTableName As String, ByVal colCriteria As CriterionCollection) As Long

    ''' <summary>
    ''' RowsInTable
    ''' -   returns the number of rows in a given table
    ''' </summary>
    ''' <param name="dtTable">the table to search</param>
    ''' <param name="colCriteria">Column criteria for outer join</param>
    ''' <returns>Returns the number of rows in a given table, or -1 on error</returns>
    Public MustOverride Function RowsInTable(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection) As Long

    ''' <summary>
    ''' drOld and drNew are both passed so an implementation can find the stored row by its old
    ''' values and write the new ones.
    ''' </summary>
    Public MustOverride Function SetData(ByVal dtTable As Table, ByVal drOld As DataRow, ByVal drNew As DataRow, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing) As Boolean

    Public MustOverride Function SetData(ByVal dtTable As Table, ByVal drNew() As DataRow, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing) As Boolean

    Public MustOverride Function SyncData(ByVal dtTable As Table, ByVal dsData As DataSet) As Boolean

    Public MustOverride Function DeleteData(ByVal dtTable As Table, ByVal drDelete As DataRow, Optional ByVal IgnoreColumns As List(Of String) = Nothing) As Boolean

    Public MustOverride Function QuickQuery(ByVal sQuery As String) As DataSet

    Public MustOverride Sub QuickNonQuery(ByVal sQuery As String)

    ''' <summary>
    ''' sValue is typed Object despite its prefix, so any value type can be passed.
    ''' </summary>
    Public MustOverride Sub UpdateAllRows(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)

    Public MustOverride Sub UpdateManyRows(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal kv() As KeyValuePair(Of String, String))

    ''' <summary>
    ''' The data type is a plain Integer, so nothing here limits it to a known set of values.
    ''' </summary>
    Public MustOverride Sub AddField(
        ByVal dtTable As Table, ByVal sFieldName As String, ByVal dtDataType As Integer, ByVal oDefaultValue As Object)

    Public MustOverride Sub RemoveField(ByVal dtTable As Table, ByVal sFieldName As String)

    Public MustOverride Sub SetPrimaryKey(ByVal dtTable As Table, ByVal lstFields As List(Of String))

    Public MustOverride Sub PerformLocalCache(ByVal dtParentTable As Table, ByVal dtCacheTable As Table)

    Public MustOverride Function GetData(
                                        ByVal dtTable As Table,
                                        ByVal sOrderField As String,
                                        ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable

    Public MustOverride Function GetData(
                                         ByVal dtTable As Table,
                                         ByVal colCriteria As CriterionCollection,
                                         ByVal sOrderField As String,
                                         ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable

    Public MustOverride Function GetData(
                                        ByVal dtTable As Table,
                                        ByVal iRowsPerPage As Integer,
                                        ByVal iPage As Integer,
                                        ByVal sOrderField As String,
                                        ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable

    Public MustOverride Function GetData(
                                         ByVal dtTable As Table,
                                         ByVal colCriteria As CriterionCollection,
                                         ByVal iRowsPerPage As Integer,
                                         ByVal iPage As Integer,
                                         ByVal sOrderField As String,
                                         ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable

    Public MustOverride Sub ChangeRowTypes(
                                           ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)

#End Region

    ''' <summary>
    ''' Returns an Integer count or code rather than the Boolean used by CreateTable.
    ''' </summary>
    Public MustOverride Function DropTable(ByVal dtTable As Table) As Integer

    ''' <summary>
    ''' This is Overridable, not MustOverride, so derived classes need not provide it, and
    ''' callers on those classes get NotImplementedException.
    ''' </summary>
    Public Overridable Function GetCloneData(ByVal dtTable As Table) As DataTable
        Throw New NotImplementedException
    End Function

    Public Sub New(ByVal NewConnectionString As String)
        ' The lock object is set up before anything else, so it exists before any derived
        ' constructor body runs.
        objSyncLock = New Object
        ' Assigns the field directly, with the same effect as the ConnectionString property.
        sConnectionString = NewConnectionString
    End Sub
End Class

''' <summary>
''' Describes one schema or data difference found when comparing a master database with a child.
''' </summary>
Public Class FenbeTroMismatch
    ''' <summary>
    ''' MismatchType
    ''' - the type of mismatch
    ''' </summary>
    Public Property MismatchType() As FenbeTroMismatchType
        Get
            Return mtMismatchType
        End Get
        Set(ByVal value As FenbeTroMismatchType)
            mtMismatchType = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as NotSet so an unassigned mismatch can be told apart from a real one.
    ''' </summary>
    Private mtMismatchType As FenbeTroMismatchType = FenbeTroMismatchType.NotSet

    ''' <summary>
    ''' FieldName
    ''' - the name of the mismatched field
    ''' </summary>
    Public Property FieldName() As String
        Get
            Return sFieldName
        End Get
        Set(ByVal value As String)
            sFieldName = value
        End Set
    End Property

    Private sFieldName As String

    ''' <summary>
    ''' Each member has an explicit number so adding or reordering members does not change
    ''' existing values.
    ''' </summary>
    Public Enum FenbeTroMismatchType
        NotSet = 0
        ModelExistsInMasterNotChild = 1
        ModelExistsInChildNotMaster = 2
        FieldExistsInMasterNotChild = 3
        FieldExistsInChildNotMaster = 4
        DataTypeMismatch = 5
        ValueMismatch = 6
    End Enum

    ''' <summary>
    ''' The only constructor, so every instance starts with a name and a type, though neither is
    ''' checked for Nothing or NotSet.
    ''' </summary>
    Public Sub New(ByVal sName As String, ByVal mtType As FenbeTroMismatchType)
        sFieldName = sName
        mtMismatchType = mtType
    End Sub
End Class
