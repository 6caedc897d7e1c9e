' Wraps SQL Server access: opening connections, reading table schema and data into DataTables,
' finding identity columns, listing foreign keys, and checking, renaming or dropping tables. Most
' methods take an already opened SqlConnection from GetConnection, which the caller must close.
' Names that become part of SQL text are bracket-quoted through QuoteIdentifier, while values go
' in as parameters. Errors surface as a status string, an Err.Raise with its own number, or a
' plain exception, depending on the method.
Imports Microsoft.Data.SqlClient

Public Class SQLUtilities
#Region "Get Data"

    Public Shared Function QuickQuery(ByVal sConnectionString As String, ByVal sQuery As String) As DataSet

    End Function

    ''' <summary>
    ''' Opens before returning, so a bad connection string or an unreachable server throws here.
    ''' </summary>
    Public Shared Function GetConnection(ByVal sConnectionString As String) As SqlConnection
        Dim sqlCN As New SqlConnection
        sqlCN.ConnectionString = sConnectionString
        sqlCN.Open()
        Return sqlCN
    End Function

    ''' <summary>
    ''' Returns a column name, "[NONE]" when the query gives zero or several rows, or "ERROR: " plus
    ''' the message, so callers must test the text rather than catch.
    ''' </summary>
    Public Shared Function GetIdentityColumn(ByVal sDatabase As String, ByVal sTable As String, ByVal cn As SqlConnection) As String

        ' Declare
        Dim sCurrentColumn As String = ""

        ' Begin Try
        Try

            ' get the identity column for this table if there is one
            Dim cmd As New SqlCommand
            cmd.CommandType = CommandType.Text
            ' USE changes the database for the rest of the session on cn, not only for this
            ' command. An empty name searches the current database. Only dbo tables are searched.
            cmd.CommandText = If(sDatabase = "", "", "USE " & QuoteIdentifier(sDatabase) & " ") & "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = 'dbo' AND COLUMNPROPERTY(object_id(TABLE_NAME), COLUMN_NAME, 'IsIdentity') = 1 AND TABLE_NAME = @TableName"
            cmd.Parameters.AddWithValue("@TableName", If(sTable, ""))
            cmd.Connection = cn
            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds)

            ' if there is an identity column, then process it
            If ds.Tables(0).Rows.Count = 1 Then
                sCurrentColumn = ds.Tables(0).Rows(0)("COLUMN_NAME")
            Else
                sCurrentColumn = "[NONE]"
            End If

        Catch ex As Exception

            ' add to error string
            sCurrentColumn = "ERROR: " & ex.Message

        End Try

        Return sCurrentColumn

    End Function

    Public Shared Function CopySQLTable(ByVal cn As SqlConnection, ByVal sDatabase As String, ByVal sTable As String) As DataTable

        Dim ds As New DataSet
        ' The schema clone gives the columns their database types and keys before any data
        ' arrives.
        Dim dt As DataTable = CloneSQLTable(cn, sDatabase, sTable)

        ds.Tables.Add(dt)

        ' fill the cloned table
        Dim cmd As New SqlCommand(" SELECT * FROM " & If(sDatabase = "", "", QuoteIdentifier(sDatabase) & "..") & QuoteIdentifier(sTable), cn)
        cmd.Connection = cn
        Dim da As New SqlDataAdapter(cmd)
        ' Filling by the name sTable targets the clone already in ds, because FillSchema gave it
        ' that same name.
        da.Fill(ds, sTable)

        ' cleanup on exit
        Return dt.Copy

    End Function

    Public Shared Function CloneSQLTable(ByVal cn As SqlConnection, ByVal sDatabase As String, ByVal sTable As String) As DataTable
        Dim ds As New DataSet
        ' Any failure, such as a missing table, is re-raised as error 13005 naming the table and
        ' database.
        Try

            Dim sNewTable As String = ""
            If sDatabase = "" Then
                sNewTable = QuoteIdentifier(sTable)
            Else
                sNewTable = QuoteIdentifier(sDatabase) & ".." & QuoteIdentifier(sTable)
            End If

            ' Build new data adapter for schema
            Dim da As New SqlDataAdapter(" SELECT * FROM " & sNewTable, cn)

            'fill dataset with columns info
            da.FillSchema(ds, SchemaType.Source, sTable)
            ' Clone copies structure and constraints but no rows.
            Return ds.Tables.Item(sTable).Clone

        Catch ex As Exception

            ' raise error back to caller
            Err.Raise(13005, , "Something went wrong cloning the table " & sTable & " from " & sDatabase & ".  " & ex.Message)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Gives one row per foreign key column pair, so a two-column key yields two rows sharing
    ''' FKeyName; rows are sorted by child table, then parent table.
    ''' </summary>
    Public Shared Function GetAllForeignKeys(ByVal cn As SqlConnection, Optional ByVal sDatabase As String = "") As DataSet

        Dim sQuery As String = "Select object_name(rkeyid) ParentTable, object_name(fkeyid) ChildTable, object_name(constid) FKeyName, " &
                                    "c2.name ParentCol, c1.name ChildCol " &
                                    "From sys.sysforeignkeys s " &
                                    "Inner join sys.syscolumns c1 on ( s.fkeyid = c1.id And s.fkey = c1.colid ) " &
                                    "Inner join syscolumns c2 on ( s.rkeyid = c2.id And s.rkey = c2.colid ) " &
                                    "Order by  ChildTable, ParentTable"

        If Not sDatabase = "" Then
            ' As in GetIdentityColumn, USE switches the database for the rest of the session on
            ' cn.
            sQuery = "USE " & QuoteIdentifier(sDatabase) & vbCrLf & sQuery
        End If

        Dim cmd As New SqlCommand(sQuery, cn)
        Dim da As New SqlDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds)
        Return ds
    End Function

    Private Sub DropSQLTable(ByVal cn As SqlConnection, ByVal sTableName As String)
        Dim Cmd As New SqlCommand
        Cmd.Connection = cn
        Cmd.CommandType = CommandType.Text
        Cmd.CommandText = "DROP TABLE " & QuoteIdentifier(sTableName)
        Cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Strips one pair of outer brackets and undoes their doubled closing brackets, then escapes
    ''' every ] and wraps again, so "Orders" and "[Orders]" both give "[Orders]", "[a]]b]" stays
    ''' "[a]]b]", and Nothing becomes "[]".
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal sName As String) As String
        Dim sBare As String = If(sName, "")
        If sBare.Length >= 2 AndAlso sBare.StartsWith("[") AndAlso sBare.EndsWith("]") Then
            sBare = sBare.Substring(1, sBare.Length - 2).Replace("]]", "]")
        End If
        Return "[" & sBare.Replace("]", "]]") & "]"
    End Function

    Public Shared Function SqlTableExists(ByVal cn As SqlConnection, ByVal sTableName As String) As Boolean
        Dim cmd As New SqlCommand
        Dim adapter As New SqlDataAdapter
        Dim sqlRecs As New DataSet

        cmd.Connection = cn
        cmd.CommandText = "select count(*) as NUMBER from sysobjects where xtype= 'U' and name=@TableName"
        ' All brackets are removed because sysobjects stores bare names; only user tables (xtype
        ' 'U') count, and True needs a count of exactly one.
        cmd.Parameters.AddWithValue("@TableName", If(Replace(Replace(sTableName, "[", ""), "]", ""), ""))
        adapter.SelectCommand = cmd
        adapter.Fill(sqlRecs)
        ' Fill sits outside the Try, so query failures reach the caller directly; only reading the
        ' count raises error 13001.
        Try
            If sqlRecs.Tables(0).Rows(0).Item("NUMBER") = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Err.Raise(13001, , "Could Not Find Table " & sTableName & ".  " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub RenameSQLTable(ByVal cn As SqlConnection, ByVal sTableName As String, ByVal sNewTableName As String)
        Dim Cmd As New SqlCommand
        Cmd.Connection = cn
        Cmd.CommandType = CommandType.Text
        ' Names go to sp_rename as parameters; a Nothing name is sent as an empty string.
        Cmd.CommandText = "Exec sp_rename @OldName, @NewName"
        Cmd.Parameters.AddWithValue("@OldName", If(sTableName, ""))
        Cmd.Parameters.AddWithValue("@NewName", If(sNewTableName, ""))
        Cmd.ExecuteNonQuery()
    End Sub

#End Region
End Class
