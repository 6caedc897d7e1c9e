' A form for choosing a SQL Server instance, one of its databases and then a table or stored
' procedure. The chosen object's schema is handed to whoever listens to TableSelected. On load, a
' background thread fills a context menu with the instances it finds, and picking one fills the
' server box. Scanning lists the databases. Selecting a database lists its tables, with their
' identity columns, or its procedures, depending on the radio buttons. Every query builds its
' connection string from the server, password and user boxes.
Imports system.IO
Imports system.data
Imports Microsoft.Data.SqlClient

Public Class SQLDiscovery

    ''' <summary>
    ''' Carries the cloned table, the identity column text taken from the list's second column
    ''' ("N/A" for procedures), the connection string including the database, the store type and the
    ''' command type chosen by the radio buttons.
    ''' </summary>
    Public Event TableSelected(ByVal dt As DataTable, sIDCol As String, ByVal sConnectionString As String, ByVal iStoreType As Table.DataStoreType, iCommandType As CommandType)
    Private Sub SQLDiscovery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Enumerating instances across the network can take a while, so it runs on a thread-pool
        ' thread to keep the form responsive.
        Threading.ThreadPool.QueueUserWorkItem(AddressOf EnumerateInstances)
    End Sub

    ' Populates the server list in the context menu.
    Private Sub EnumerateInstances()
        ' The result has one row per instance found, and the text shown comes from its ServerName
        ' column.
        Dim oDatatable = Microsoft.Data.Sql.SqlDataSourceEnumerator.Instance.GetDataSources
        For iCT = 0 To oDatatable.Rows.Count - 1
            Dim oMNU As System.Windows.Forms.ToolStripMenuItem
            oMNU = New ToolStripMenuItem(oDatatable.Rows(iCT)("ServerName").ToString)
            AddHandler oMNU.Click, AddressOf SetServerName
            Try
                ' Items must be added on the UI thread. If the form closes during enumeration,
                ' Invoke throws one of the caught exceptions and the loop simply stops.
                If Me.InvokeRequired Then
                    Me.Invoke(Sub() mnuServers.Items.Add(oMNU))
                ElseIf Not Me.IsDisposed Then
                    mnuServers.Items.Add(oMNU)
                End If
            Catch ex As ObjectDisposedException
                Exit Sub
            Catch ex As InvalidOperationException
                Exit Sub
            End Try
        Next
    End Sub

    Private Sub SetServerName(ByVal sender As Object, ByVal e As EventArgs)
        Dim oMenuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        txtServer.Text = oMenuItem.Text
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Shows the server menu at the point clicked, relative to the picture box.
        mnuServers.Show(PictureBox1, e.X, e.Y)
    End Sub

    Private Sub cmdScanDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScanDB.Click
        Dim oCN As New SqlConnection
        ' No database is named, so the login's default is used, which is why the query below
        ' qualifies master explicitly.
        oCN.ConnectionString = "server=" & txtServer.Text & ";Pwd=" & txtPassword.Text & ";User ID=" & txtUser.Text
        Dim oCMD As SqlCommand
        Dim oDA As SqlDataAdapter
        Dim oDS As DataSet

        Try

            oCN.Open()
            oCMD = New SqlCommand
            oCMD.CommandType = CommandType.Text
            ' System databases and the listed sample databases are filtered out by name.
            oCMD.CommandText = "SELECT name FROM master..sysdatabases WHERE name NOT IN ('tempdb', 'master', 'model', 'msdb', 'pubs', 'Northwind', 'sample')"
            oCMD.Connection = oCN

            oDA = New SqlDataAdapter(oCMD)
            oDS = New DataSet
            oDA.Fill(oDS)
            ' The list is cleared only after Fill succeeds, so a failed scan leaves the previous
            ' list showing.
            lvDatabases.Items.Clear()
            For iCT = 0 To oDS.Tables(0).Rows.Count - 1
                lvDatabases.Items.Add(oDS.Tables(0).Rows(iCT)("name"))
            Next
            oCN.Close()

        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
            Try
                oCN.Close()
            Catch
            End Try
        End Try

    End Sub

    Private Sub lvDatabases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvDatabases.SelectedIndexChanged
        ' With no single selection the object list is cleared, so objects from an earlier database
        ' are not left showing.
        If lvDatabases.SelectedItems.Count = 1 Then
            If radProc.Checked Then
                showprocs()
            Else
                ShowTables()
            End If
        Else
            lvTable.Items.Clear()
        End If
    End Sub


    'Builds a hash table of tables/views and their based identity columns
    Private Sub ShowTables()

        Dim oCN As SqlConnection = Nothing
        Try
            oCN = SQLUtilities.GetConnection("server=" & txtServer.Text & ";Pwd=" & txtPassword.Text & ";User ID=" & txtUser.Text)
        Catch ex As Exception
            MsgBox("Failure Retrieving Tables: " & ex.Message, vbExclamation)
            Exit Sub
        End Try
        Try

            Dim oCMD As New SqlCommand
            oCMD.CommandType = CommandType.Text
            ' USE switches this connection to the selected database, so the identity lookups below
            ' run there too. Doubling "]" keeps the name quoted, for example a]b becomes [a]]b].
            oCMD.CommandText = "USE [" & lvDatabases.SelectedItems(0).Text.Replace("]", "]]") & "] SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES"
            oCMD.Connection = oCN

            Dim oDA As New SqlDataAdapter(oCMD)
            Dim oDS As New DataSet
            oDA.Fill(oDS)
            lvTable.Items.Clear()
            For iCT = 0 To oDS.Tables(0).Rows.Count - 1
                Dim lvi As ListViewItem = lvTable.Items.Add(oDS.Tables(0).Rows(iCT)("TABLE_NAME"))
                ' The identity column goes into the second column, which cmdSelect_Click later
                ' reads as the event's sIDCol. There is one lookup per table over the same
                ' connection.
                lvi.SubItems.Add(SQLUtilities.GetIdentityColumn(lvDatabases.SelectedItems(0).Text, CStr(oDS.Tables(0).Rows(iCT)("TABLE_NAME")), oCN))
            Next
            oCN.Close()

        Catch ex As Exception
            MsgBox("Failure Retrieving Tables: " & ex.Message, vbExclamation)
            Try
                oCN.Close()
            Catch
            End Try
        End Try
    End Sub

    Private Sub ShowProcs()

        Dim oCN As New SqlConnection
        oCN.ConnectionString = "server=" & txtServer.Text & ";Pwd=" & txtPassword.Text & ";User ID=" & txtUser.Text
        Dim oCMD As SqlCommand
        Dim oDA As SqlDataAdapter
        Dim oDS As DataSet

        Try

            oCN.Open()
            oCMD = New SqlCommand
            oCMD.CommandType = CommandType.Text
            oCMD.CommandText = "USE [" & lvDatabases.SelectedItems(0).Text.Replace("]", "]]") & "] SELECT SPECIFIC_NAME FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_TYPE = 'PROCEDURE'"
            oCMD.Connection = oCN

            oDA = New SqlDataAdapter(oCMD)
            oDS = New DataSet
            oDA.Fill(oDS)
            lvTable.Items.Clear()
            For iCT = 0 To oDS.Tables(0).Rows.Count - 1
                Dim lvi As ListViewItem = lvTable.Items.Add(oDS.Tables(0).Rows(iCT)("SPECIFIC_NAME"))
                ' Procedures have no identity column, but filling the second column keeps
                ' SubItems(1) present for cmdSelect_Click.
                lvi.SubItems.Add("N/A")
            Next
            oCN.Close()

        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
            Try
                oCN.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' PopulateFields
    ''' </summary>
    ''' <remarks>Remedy Tickets: 3417116 </remarks>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click

        Dim sConnection As String
        Dim oCN As SqlConnection = Nothing

        If lvDatabases.SelectedItems.Count <> 1 Then Exit Sub
        ' Unlike the listing queries, this string names the database, and it is the one passed out
        ' with the event.
        sConnection = "server=" & txtServer.Text & ";database=" & lvDatabases.SelectedItems(0).Text & ";Pwd=" & txtPassword.Text & ";User ID=" & txtUser.Text


        Try
            oCN = SQLUtilities.GetConnection(sConnection)
        Catch ex As Exception
            MsgBox("Failed to Obtain Connection: " & ex.Message, vbExclamation, "Selecting Table")
        End Try

        ' A failed connection leaves oCN as Nothing, so the method returns before the Finally
        ' block can use it.
        If oCN Is Nothing Then Exit Sub

        Try
            If lvTable.SelectedItems.Count = 1 Then

                Dim dt As DataTable = SQLUtilities.CloneSQLTable(oCN, lvDatabases.SelectedItems(0).Text, lvTable.SelectedItems(0).Text)
                oCN.Close()

                ' IIf picks StoredProcedure when the procedure list is showing, so listeners know
                ' how to run the selected name.
                RaiseEvent TableSelected(dt, lvTable.SelectedItems(0).SubItems(1).Text, sConnection, Table.DataStoreType.SQL, IIf(radProc.Checked, CommandType.StoredProcedure, CommandType.Text))
            End If
        Finally
            oCN.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so switching modes reloads the current database's
    ''' list as tables or procedures.
    ''' </summary>
    Private Sub radTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radTable.CheckedChanged, radProc.CheckedChanged
        If lvDatabases.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        If radProc.Checked Then
            showprocs()
        Else
            ShowTables()
        End If
    End Sub
End Class
