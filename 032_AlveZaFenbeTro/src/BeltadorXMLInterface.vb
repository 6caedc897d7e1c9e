' Keeps tables in an XML file and reads and edits them through an ADO.NET DataSet, with the
' connection string holding the file's path. Reads go through OpenXML, which keeps one cached
' DataSet per instance and rereads the file once the cache is more than five seconds old or when a
' caller forces it. Writes force a fresh read, change that same DataSet in place, and then persist
' it through SaveToConnectionString. Most public members hold objSyncLock around this
' read-change-save sequence, and criteria reach DataTable.Select as filter text built by
' BuildWhereClause.
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Text
Imports System.IO
Imports System.ComponentModel
Imports AlveZa.Global

<Serializable()> _
Public Class BeltadorXMLInterface
    Inherits FenbeTrobase

    ''' <summary>
    ''' Path of the external XSD file; OpenXML reads it before the data, and SaveToConnectionString
    ''' rewrites it when the table uses an external schema.
    ''' </summary>
    Private sSchemaLocation As String = ""
    ''' <summary>
    ''' Decides whether OpenXML reads the schema inline from the data file, from sSchemaLocation
    ''' first, or infers it from the data.
    ''' </summary>
    Private stSchemaType As Table.SchemaStyle = Table.SchemaStyle.Inline

#Region "Constructor"

    ''' <summary>
    ''' NewConnectionString is the XML file path; the schema settings stored here drive every later
    ''' read.
    ''' </summary>
    Public Sub New(ByVal NewConnectionString As String, ByVal NewSchemaLocation As String, ByVal NewSchemaType As Table.SchemaStyle)
        MyBase.new(NewConnectionString)
        sSchemaLocation = NewSchemaLocation
        stSchemaType = NewSchemaType
    End Sub
#End Region

#Region "Public"

    ''' <summary>
    ''' Returns every row of the table as detached copies, sorted when a sort field is given, or
    ''' Nothing after showing a message box when the file has no such table.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As DataTable
        Dim dtXML As DataTable = Nothing
        SyncLock objSyncLock
            Dim dsRead As DataSet = OpenXML(False)

            If dsRead.Tables.Contains(dtTable.DatabaseName) = False Then
                MsgBox(dtTable.DatabaseName & " Does Not Exist In dsRead." & vbNewLine & dsRead.GetXml)
                Return Nothing
            End If

            ' Clone copies only the columns, so the rows imported below are copies and changing
            ' them leaves the cached DataSet untouched.
            dtXML = dsRead.Tables(dtTable.DatabaseName).Clone
            ' Builds a DataTable sort expression, for example field "Name" with Descending gives
            ' "Name DESC"; an empty field gives no sort.
            Dim sSortClause As String = If(sOrderField = "", "", sOrderField & If(lSortDirection = ListSortDirection.Ascending, " ASC", " DESC"))
            Dim AllRows() As DataRow
            AllRows = dsRead.Tables(dtTable.DatabaseName).Select("", sSortClause)
            For i As Integer = 0 To AllRows.Length - 1
                dtXML.ImportRow(AllRows(i))
            Next
        End SyncLock

        Return dtXML
    End Function
    ''' <summary>
    ''' Same as the unfiltered overload, except the criteria become a Select filter built for this
    ''' store type.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, _
                                      ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As DataTable
        Dim dtXML As DataTable = Nothing
        SyncLock objSyncLock
            Dim dsRead As DataSet = OpenXML(False)

            dtXML = dsRead.Tables(dtTable.DatabaseName).Clone
            Dim sSortClause As String = If(sOrderField = "", "", sOrderField & If(lSortDirection = ListSortDirection.Ascending, " ASC", " DESC"))
            Dim sWhereClause As String = BuildWhereClause(colCriteria, stStorageType)
            Dim AllRows() As DataRow
            AllRows = dsRead.Tables(dtTable.DatabaseName).Select(sWhereClause, sSortClause)
            For i As Integer = 0 To AllRows.Length - 1
                dtXML.ImportRow(AllRows(i))
            Next
        End SyncLock

        Return dtXML
    End Function

    ''' <summary>
    ''' Sorts the whole table first and then cuts one page out of the result, so every page costs a
    ''' full read of the table.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, _
                                      ByVal iRowsPerPage As Integer, ByVal iPage As Integer, _
                                      ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As DataTable
        Dim dtUnpaged As DataTable = GetData(dtTable, sOrderField, lSortDirection)
        Return GetPagedRows(dtUnpaged, iRowsPerPage, iPage)
    End Function
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, _
                                      ByVal iRowsPerPage As Integer, ByVal iPage As Integer, _
                                      ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As DataTable
        Dim dtUnpaged As DataTable = GetData(dtTable, colCriteria, sOrderField, lSortDirection)
        Return GetPagedRows(dtUnpaged, iRowsPerPage, iPage)
    End Function
    ''' <summary>
    ''' Pages are numbered from 1: the start index works out to iRowsPerPage*(iPage-1) and the end
    ''' to iRowsPerPage*iPage-1, so 10 rows per page on page 3 gives rows 20 to 29.
    ''' </summary>
    Private Function GetPagedRows(ByVal dtUnpaged As DataTable, ByVal iRowsPerPage As Integer, ByVal iPage As Integer) As DataTable
        Dim dtPaged As DataTable = dtUnpaged.Clone
        Dim iStart As Integer = (iRowsPerPage * iPage) + 1 - iRowsPerPage - 1
        Dim iEnd As Integer = (iRowsPerPage * (iPage + 1)) - iRowsPerPage - 1
        For n As Integer = iStart To iEnd
            ' The last page may be short; the loop stops at the end of the source rows and does
            ' not index past them.
            If n >= dtUnpaged.Rows.Count Then Exit For
            dtPaged.ImportRow(dtUnpaged.Rows(n))
        Next
        Return dtPaged
    End Function

    ''' <summary>
    ''' Forces a reread of the file. OpenXML reports its own failures and returns Nothing, so a read
    ''' failure usually shows up as a Nothing result rather than in the Catch.
    ''' </summary>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
        Dim bResult As Boolean = False

        Try
            SyncLock objSyncLock
                Dim dsRead As DataSet = OpenXML(True)
                If dsRead Is Nothing Then
                    bResult = False
                Else
                    bResult = True
                End If
            End SyncLock
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            sMessage = ex.Message
            bResult = False
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Looks for rows that match every value in dr and succeeds for zero or one match, so a row
    ''' that is not present also counts as unique.
    ''' </summary>
    Public Overrides Function CanFindUniqueRow(ByVal dr As DataRow, ByVal t As Table, ByRef sMessage As String) As Boolean
        Dim colCriteria As CriterionCollection = BuildCriterionCollection(dr, t, Nothing)

        Dim dt As DataTable = GetData(t, colCriteria, "", ListSortDirection.Ascending)
        Return If(dt.Rows.Count <= 1, True, False)
    End Function

    ''' <summary>
    ''' Counts the rows in the cached DataSet, which may be up to five seconds older than the file.
    ''' </summary>
    Public Overrides Function RowsInTable(ByVal dtTable As Table) As Long
        Dim lTotalRows As Long = Long.MinValue

        SyncLock objSyncLock
            lTotalRows = OpenXML(False).Tables(dtTable.DatabaseName).Rows.Count
        End SyncLock

        Return lTotalRows
    End Function
    Public Overrides Function RowsInTable(ByVal sTableName As String) As Long
        Dim lTotalRows As Long = Long.MinValue

        SyncLock objSyncLock
            lTotalRows = OpenXML(False).Tables(sTableName).Rows.Count
        End SyncLock

        Return lTotalRows
    End Function
    Public Overrides Function TableExists(ByVal dtTable As Table) As Boolean
        Return TableExists(dtTable.DatabaseName)
    End Function
    ''' <summary>
    ''' Returns False when the file is missing or when reading it throws; a read that fails inside
    ''' OpenXML returns Nothing, and the resulting exception lands in the empty Catch.
    ''' </summary>
    Public Overrides Function TableExists(ByVal sTableName As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            SyncLock objSyncLock
                If IO.File.Exists(sConnectionString) Then
                    bReturn = OpenXML(False).Tables.Contains(sTableName)
                End If
            End SyncLock
        Catch ex As Exception

        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Delegates to the filtered GetData, so it builds a full copy of the matching rows just to
    ''' count them.
    ''' </summary>
    Public Overrides Function RowsInTable(ByVal dtTable As Table, colCriteria As CriterionCollection) As Long
        Return GetData(dtTable, colCriteria, "", ListSortDirection.Ascending).Rows.Count
    End Function
    ''' <summary>
    ''' Counts matches directly on the cached table without copying rows.
    ''' </summary>
    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Dim lReturn As Long = Long.MinValue
        SyncLock objSyncLock
            lReturn = OpenXML(False).Tables(sTableName).Select(BuildWhereClause(colCriteria, stStorageType)).Count
        End SyncLock
        Return lReturn
    End Function

    ''' <summary>
    ''' With no drOld it inserts drNew; otherwise it finds the one row matching drOld's values and
    ''' overwrites it. In both cases the identity column is never written. It returns True only if
    ''' the save also succeeds.
    ''' </summary>
    Public Overrides Function SetData(ByVal dtTable As Table, ByVal drOld As DataRow, ByVal drNew As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Dim bResult As Boolean = True

        SyncLock objSyncLock
            ' A forced read makes the edit start from the current file, and because this is the
            ' cached DataSet itself, later cached reads see the change.
            Dim dsWrite As DataSet = OpenXML(True)
            If drOld Is Nothing Then
                Dim drInsert As DataRow = dsWrite.Tables(dtTable.DatabaseName).NewRow
                For i As Integer = 0 To dtTable.Fields.Count - 1
                    If dtTable.Fields(i).Name <> dtTable.IdentityColumn Then
                        drInsert.Item(dtTable.Fields(i).Name) = drNew.Item(dtTable.Fields(i).Name)
                    End If
                Next
                dsWrite.Tables(dtTable.DatabaseName).Rows.Add(drInsert)
                bResult = True
            Else
                Dim sWhereClause As String = BuildWhereClause(BuildCriterionCollection(drOld, dtTable, IgnoreSearchColumns), stStorageType)
                Dim rwAr() As DataRow = dsWrite.Tables(dtTable.DatabaseName).Select(sWhereClause)
                ' Zero or several matches both count as failure, so an ambiguous drOld never
                ' updates more than one row.
                If rwAr.Length = 1 Then
                    For i As Integer = 0 To dtTable.Fields.Count - 1
                        If dtTable.Fields(i).Name <> dtTable.IdentityColumn Then
                            rwAr(0).Item(dtTable.Fields(i).Name) = drNew.Item(dtTable.Fields(i).Name)
                        End If
                    Next
                    bResult = True
                Else
                    RaiseDatabaseError(Me, "No row found for update criteria '" & sWhereClause & "'", "")
                    bResult = False
                End If
            End If

            If bResult = True Then
                ' The result is reset so that a save which throws turns an otherwise successful
                ' edit into False.
                bResult = False
                Try
                    SaveToConnectionString(dtTable, dsWrite)
                    bResult = True
                Catch ex As Exception
                    RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                End Try
            End If
        End SyncLock

        Return bResult
    End Function
    Public Overrides Function SetData(dtTable As Table, drNew() As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException("Batch Data Insert Not Implemented for XML Yet.")
    End Function
    ''' <summary>
    ''' Returns the one matching row or Nothing, and throws when several rows match. The row
    ''' returned belongs to the cached DataSet and is not a copy.
    ''' </summary>
    Public Overrides Function GetSingleRow(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iCommandType As CommandType) As DataRow
        Dim sWhereClause As String = BuildWhereClause(colCriteria, stStorageType)
        Dim drResults() As DataRow = GetData_Local(dtTable.DatabaseName, sWhereClause, "")
        If drResults.Length = 1 Then
            Return drResults(0)
        ElseIf drResults.Length > 1 Then
            Throw New Exception("More than one row returned.")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' dsInsert must carry the row at position 0 of a table named "Table1" and a target path in the
    ''' ConnectionString column of a "DESTINATION" table. The table's append method picks between a
    ''' new file and an append to the existing one.
    ''' </summary>
    Public Overrides Function InsertOutputRow(dsInsert As DataSet, dtTable As Table, ByRef sMessage As String) As Boolean
        sMessage = "SetDataCompletedSuccessfully"
        Dim bResult As Boolean = True

        Dim drInsert As DataRow = dsInsert.Tables("Table1").Rows(0)
        Dim sDestinationConnectionString As String = CStr(dsInsert.Tables("DESTINATION").Rows(0).Item("ConnectionString"))

        Dim dsNew As DataSet = Nothing
        'If a new file is required, create the new file in the destination and return...
        If dtTable.AppendMethod = Table.AppendMethods.NewOnly Then
            Try
                'This is the first of many or a new table that only keeps the last inserted row...
                dsNew = MakeNewDataset(drInsert, dtTable)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                bResult = False
                sMessage = "Failed to create new dataset for 'NewOnly' XML File: " & ex.Message & vbNewLine & ex.StackTrace
            End Try
            If bResult = True Then
                dsNew.WriteXml(sDestinationConnectionString, XmlWriteMode.WriteSchema)
            End If

        ElseIf File.Exists(sConnectionString) Then
            dsNew = New DataSet
            Try
                dsNew.ReadXml(sConnectionString, XmlReadMode.ReadSchema)
                dsNew.Tables(dtTable.DatabaseName).ImportRow(drInsert)
                dsNew.WriteXml(sConnectionString, XmlWriteMode.WriteSchema)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                bResult = False
                sMessage = "Failed to insert row into new record of file '" & sConnectionString & "': " & ex.Message & vbNewLine & ex.StackTrace
            End Try
        ElseIf dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
            'The file doesn't exist, create a new one containing the inserted row...
            Try
                dsNew = MakeNewDataset(drInsert, dtTable)
                dsNew.WriteXml(sConnectionString, XmlWriteMode.WriteSchema)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                bResult = False
                sMessage = "Failed to create dataset or create new file '" & sConnectionString & "': " & ex.Message & vbNewLine & ex.StackTrace
            End Try
        Else
            bResult = False
            sMessage = "The file '" & sConnectionString & "' does not exist."
        End If

        Return bResult
    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' Static locals here belong to each instance, so each interface keeps its own cached DataSet
    ''' and last-read time.
    ''' </summary>
    Private Function OpenXML(bForceRead As Boolean) As DataSet
        Static dsRead As DataSet = Nothing
        ' A fixed past time makes the first call always read the file.
        Static dTime As DateTime = DateTime.Parse("1/1/1980")
        ' DateDiff takes the later time as its second argument, so Abs makes the age positive;
        ' after more than 5 seconds, or when forced or not yet loaded, the file is read again.
        If Math.Abs(DateDiff(DateInterval.Second, Now, dTime)) > 5 OrElse bForceRead OrElse dsRead Is Nothing Then
            dsRead = New DataSet
            Try
                ' For an external schema the XSD is loaded first, so the data read that follows
                ' infers only what the schema does not already define.
                If stSchemaType = Table.SchemaStyle.External Then
                    dsRead.ReadXmlSchema(sSchemaLocation)
                End If
                If stSchemaType = Table.SchemaStyle.Inline Then
                    dsRead.ReadXml(sConnectionString, XmlReadMode.ReadSchema)
                Else
                    dsRead.ReadXml(sConnectionString, XmlReadMode.InferSchema)
                End If
                ' The time is only stamped after a successful read, so after a failure the next
                ' call tries again.
                dTime = Now
            Catch ex As Exception
                Dim sMessage As String = String.Format("Message: {0}{1}{2}", ex.Message, vbNewLine, GetErrorsFromDataset(dsRead))
                RaiseDatabaseError(Me, sMessage, ex.StackTrace)
                ' On failure the cache is cleared and callers get Nothing, so code that indexes
                ' into the result straight away throws instead.
                dsRead = Nothing
            End Try
        End If

        Return dsRead
    End Function
    ''' <summary>
    ''' Joins the RowError text of every errored row across all tables, one per line, or returns an
    ''' empty string when there are none.
    ''' </summary>
    Private Function GetErrorsFromDataset(ByRef ds As DataSet) As String
        Dim ErrorResults As New StringBuilder
        If Not ds Is Nothing AndAlso ds.HasErrors Then
            Dim lCount As Long = 0
            For Each dt As DataTable In ds.Tables
                For Each dr As DataRow In dt.GetErrors
                    lCount += 1
                    ErrorResults.Append(dr.RowError)
                    ErrorResults.Append(vbNewLine)
                Next
            Next
        End If
        Return ErrorResults.ToString
    End Function
    ''' <summary>
    ''' Returns rows that live in the cached tables rather than copies, and throws when the table is
    ''' absent.
    ''' </summary>
    Private Function GetData_Local(ByVal sTable As String, ByVal sWhereClause As String, ByVal sSortClause As String) As DataRow()
        Dim drResults() As DataRow = Nothing
        SyncLock objSyncLock
            Dim dsRead As DataSet = OpenXML(False)

            If Not dsRead.Tables.Contains(sTable) Then Throw New NullReferenceException("'" & sTable & "' is not a table in the referenced dataset.")
            drResults = dsRead.Tables(sTable).Select(sWhereClause, sSortClause)
        End SyncLock
        Return drResults
    End Function
    ''' <summary>
    ''' Builds a one-table DataSet from the Table's field list. Each field's DataType must hold a
    ''' System.Type for the cast to succeed.
    ''' </summary>
    Private Function MakeNewDataset(drInsert As DataRow, dtTable As Table) As DataSet
        Dim dsRead As New DataSet
        dsRead.Tables.Add(dtTable.DatabaseName)
        For Each fld As Field In dtTable.Fields
            dsRead.Tables(dtTable.DatabaseName).Columns.Add(fld.Name).DataType = CType(fld.DataType, Type)
        Next
        dsRead.Tables(dtTable.DatabaseName).ImportRow(drInsert)
        Return dsRead
    End Function
#End Region

#Region "Other extended functions"
    ''' <summary>
    ''' Adds the table definition to the file, creating the file if needed, and throws on reserved
    ''' files, an unreadable file, a duplicate table name or a missing schema style.
    ''' </summary>
    Public Overrides Function CreateTable(dtTable As Table) As Boolean
        Dim bReturn As Boolean = False

        For iReserved As Integer = 0 To Constants.RESERVED_FILES.Length - 1
            ' The comparison is case-insensitive because both sides are uppercased, so any casing
            ' of a reserved file path is refused.
            If sConnectionString.ToUpper = Configuration.ConfigurationDataPath.ToUpper & Constants.RESERVED_FILES(iReserved) Then Throw New InvalidOperationException("Tables cannot be created within BeltaDor default files.")
        Next


        SyncLock objSyncLock

            'Validate that there is a dataset to add on to and that the table doesn't exist...
            Dim dsLocal As DataSet
            ' A missing file starts from an empty DataSet, and the save below creates it.
            If Not File.Exists(sConnectionString) Then
                dsLocal = New DataSet
            Else
                Try
                    dsLocal = OpenXML(True)
                Catch ex As Exception
                    Throw New NullReferenceException("Failed to open file: '" & sConnectionString & "'", ex)
                End Try
                If dsLocal Is Nothing Then
                    Throw New NullReferenceException("Failed to open file: '" & sConnectionString & "'")
                End If
            End If
            If dsLocal.Tables.Contains(dtTable.DatabaseName) Then
                Throw New DuplicateNameException("The table '" & dtTable.DatabaseName & "' already belongs to this dataset.")
            End If
            ' None and NotApplicable are refused because a created table must write a schema to
            ' keep its column types.
            If stSchemaType = Table.SchemaStyle.None Or stSchemaType = Table.SchemaStyle.NotApplicable Then
                Throw New InvalidOperationException("Auto-Created Tables MUST have a schema.")
            End If

            dsLocal.Tables.Add(dtTable.ToDataTable)


            SaveToConnectionString(dtTable, dsLocal)
            bReturn = True

        End SyncLock


        Return bReturn
    End Function

    ''' <summary>
    ''' Deletes only when exactly one row matches; otherwise it returns False and the file is not
    ''' rewritten.
    ''' </summary>
    Public Overrides Function DeleteData(ByVal dtTable As Table, ByVal drDelete As DataRow, Optional ByVal IgnoreColumns As List(Of String) = Nothing) As Boolean
        Dim bResult As Boolean = False

        SyncLock objSyncLock
            Dim dsWrite As DataSet = OpenXML(True)
            Dim sWhereClause As String = BuildWhereClause(BuildCriterionCollection(drDelete, dtTable, IgnoreColumns), stStorageType)
            Dim rwAr() As DataRow = dsWrite.Tables(dtTable.DatabaseName).Select(sWhereClause)
            If rwAr.Length = 1 Then
                dsWrite.Tables(dtTable.DatabaseName).Rows.Remove(rwAr(0))
                SaveToConnectionString(dtTable, dsWrite)
                bResult = True
            End If
        End SyncLock

        Return bResult
    End Function
    Public Overrides Function DropTable(dtTable As Table) As Integer

        Throw New NotImplementedException()
    End Function
    Public Overrides Sub QuickNonQuery(ByVal sQuery As String)
        Throw New NotSupportedException("The method 'QuickNonQuery' is not supported on XML data sources")
    End Sub
    Public Overrides Function QuickQuery(ByVal sQuery As String) As DataSet

    End Function
    ''' <summary>
    ''' Swaps a column's type by adding a sibling named with "_new", converting each value into it,
    ''' then dropping the old column and renaming the new one. DBNull values take the new column's
    ''' default, and if indexName is absent the added column keeps its suffixed name.
    ''' </summary>
    Private Sub ChangeColumnType(ByVal dt As DataTable, ByVal indexName As String, ByVal newType As Object)
        Dim appendToColName As String = "_new"
        dt.Columns.Add(indexName & appendToColName, CType(newType, Type))
        If dt.Columns.Contains(indexName) Then
            For Each aRow As DataRow In dt.Rows
                If IsDBNull(aRow(indexName)) Then
                    aRow(indexName & appendToColName) = dt.Columns(indexName & appendToColName).DefaultValue
                Else
                    aRow(indexName & appendToColName) = Convert.ChangeType(aRow(indexName), newType)
                End If
            Next
            dt.Columns.Remove(indexName)
            dt.Columns(indexName & appendToColName).ColumnName = indexName
        End If
    End Sub
    ''' <summary>
    ''' The literal value "++" adds one to the field in every row; any other value is assigned as
    ''' is.
    ''' </summary>
    Public Overrides Sub UpdateAllRows(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)
        SyncLock objSyncLock
            Dim dsUpdate As DataSet = OpenXML(True)

            For Each rw As DataRow In dsUpdate.Tables(dtTable.DatabaseName).Rows
                If sValue.ToString = "++" Then
                    rw(sFieldName) += 1
                Else
                    rw(sFieldName) = sValue
                End If
            Next
            SaveToConnectionString(dtTable, dsUpdate)
        End SyncLock
    End Sub
    ''' <summary>
    ''' sValue is compared with and cast to Type, so it must be a System.Type.
    ''' </summary>
    Public Overrides Sub ChangeRowTypes(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)
        SyncLock objSyncLock
            Dim dsUpdate As DataSet = OpenXML(True)

            Try
                If dsUpdate.Tables.Contains(dtTable.DatabaseName) AndAlso dsUpdate.Tables(dtTable.DatabaseName).Columns.Contains(sFieldName) Then
                    If dsUpdate.Tables(dtTable.DatabaseName).Columns.Item(sFieldName).DataType <> sValue Then
                        ' Setting DataType is allowed on the empty clone, and ImportRow then
                        ' converts each value to the new type.
                        Dim dtNewTypes As DataTable = dsUpdate.Tables(dtTable.DatabaseName).Clone
                        dtNewTypes.Columns(sFieldName).DataType = CType(sValue, Type)
                        For Each rw As DataRow In dsUpdate.Tables(dtTable.DatabaseName).Rows
                            dtNewTypes.ImportRow(rw)
                        Next
                        dsUpdate.Tables.Remove(dtTable.DatabaseName)
                        dsUpdate.Tables.Add(dtNewTypes)
                        ' AcceptChanges marks the imported rows unchanged, so the rebuilt table
                        ' does not look like a set of edits.
                        dsUpdate.AcceptChanges()
                    End If
                End If
            Catch ex As Exception
                ' Failures are only logged as a warning; the save below still runs with whatever
                ' the DataSet holds.
                Log.GetInstance.AddLogItem("Could not change XML datatable column type.", LogItem.BeltadorEvents.XMLSaveFailure, ex.Message, ex.StackTrace, LogLevel.Warning)
            End Try

            SaveToConnectionString(dtTable, dsUpdate)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Each key/value pair is applied to every matching row, and values are converted from strings
    ''' to the column's type.
    ''' </summary>
    Public Overrides Sub UpdateManyRows(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal kv() As KeyValuePair(Of String, String))
        SyncLock objSyncLock
            Dim dsUpdate As DataSet = OpenXML(True)
            For Each rw As DataRow In dsUpdate.Tables(dtTable.DatabaseName).Select( _
                                BuildWhereClause(colCriteria, Table.DataStoreType.XML))
                For Each kvPair As KeyValuePair(Of String, String) In kv
                    ' Spaces are removed first, so " + + " also counts as an increment.
                    If Replace(kvPair.Value.ToString, " ", "") = "++" Then
                        rw.Item(kvPair.Key) += 1
                    Else
                        rw.Item(kvPair.Key) = Convert.ChangeType(kvPair.Value, rw.Table.Columns(kvPair.Key).DataType)
                    End If
                Next
            Next
            SaveToConnectionString(dtTable, dsUpdate)
        End SyncLock
    End Sub
    ''' <summary>
    ''' oDefaultValue is passed to the DataColumn constructor as the column's type, so it has to be
    ''' a System.Type at run time. Any failure is swallowed and the file is left unsaved.
    ''' </summary>
    Public Overrides Sub AddField(dtTable As Table, Name As String, dtDataType As Integer, oDefaultValue As Object)
        SyncLock objSyncLock
            Try
                Dim dsTable As DataSet = OpenXML(True)
                dsTable.Tables(dtTable.DatabaseName).Columns.Add(New DataColumn(Name, oDefaultValue))
                SaveToConnectionString(dtTable, dsTable)
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub
    Public Overrides Sub RemoveField(dtTable As Table, Name As String)
        SyncLock objSyncLock
            Try
                Dim dsTable As DataSet = OpenXML(True)
                dsTable.Tables(dtTable.DatabaseName).Columns.Remove(Name)
                SaveToConnectionString(dtTable, dsTable)
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Each name is looked up as a column of the table, and the resulting columns become the key in
    ''' list order. Errors are swallowed, so a failure leaves the file as it was.
    ''' </summary>
    Public Overrides Sub SetPrimaryKey(dtTable As Table, lstFields As List(Of String))
        SyncLock objSyncLock
            Try
                Dim lstDataColumns As List(Of DataColumn)
                Dim dsTable As DataSet = OpenXML(True)
                Dim dt As DataTable = dsTable.Tables(dtTable.DatabaseName)
                lstDataColumns = (From sFieldName As String In lstFields Select dt.Columns(sFieldName)).ToList

                dt.PrimaryKey = lstDataColumns.ToArray
                SaveToConnectionString(dtTable, dsTable)
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub
    Public Overrides Sub PerformLocalCache(dtParentTable As Table, dtCacheTable As Table)
        Throw New NotImplementedException()
    End Sub
    ''' <summary>
    ''' The table's own SchemaType decides the layout: external tables write the XSD to
    ''' sSchemaLocation and the data without a schema, while others embed the schema in the data
    ''' file.
    ''' </summary>
    Private Sub SaveToConnectionString(BeltadorTable As Table, ds As DataSet)
        If BeltadorTable.SchemaType = Table.SchemaStyle.External Then
            ' Each document is built in memory first, so WriteFileWithBackup receives the whole
            ' byte array at once.
            Using msOut As New MemoryStream
                ds.WriteXmlSchema(msOut)
                Functions.WriteFileWithBackup(Path.GetDirectoryName(sSchemaLocation), Path.GetFileName(sSchemaLocation), msOut.ToArray)
            End Using
        End If
        Using msOut As New MemoryStream
            If BeltadorTable.SchemaType = Table.SchemaStyle.External Then
                ds.WriteXml(msOut, XmlWriteMode.IgnoreSchema)
            Else
                ds.WriteXml(msOut, XmlWriteMode.WriteSchema)
            End If
            Functions.WriteFileWithBackup(Path.GetDirectoryName(sConnectionString), Path.GetFileName(sConnectionString), msOut.ToArray)
        End Using
    End Sub
    ''' <summary>
    ''' Replaces tables in the file with copies of the same-named tables from dsData, ignores tables
    ''' the file lacks, and returns False after reporting any error.
    ''' </summary>
    Public Overrides Function SyncData(dtTable As Table, dsData As DataSet) As Boolean
        Dim bResult As Boolean = True
        Try
            Dim dsFile As DataSet = OpenXML(True)
            For Each dt As DataTable In dsData.Tables
                If dsFile.Tables.Contains(dt.TableName) Then
                    dsFile.Tables.Remove(dt.TableName)
                    ' Copy is needed because a DataTable can belong to only one DataSet at a time.
                    dsFile.Tables.Add(dt.Copy)
                End If
            Next

            SaveToConnectionString(dtTable, dsFile)
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            bResult = False
        End Try

        Return bResult
    End Function
#End Region

End Class
