Imports BeltadorMessaging

Public Class OracleDiscovery

    Private connectionString As Object = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Function GetAllTables(ByVal connectionString As String) As List(Of String)
        Dim oTableNames As New List(Of String)


        Dim oOracle As New BeltadorOracleInterface(connectionString)


        Dim sSQL As String = "SELECT table_name FROM user_tables"
        Dim dsList As DataSet = oOracle.QuickQuery(sSQL)


        ' On a read failure the error goes only to the console, and the caller gets the names
        ' added before it.
        Try
            For i = 0 To dsList.Tables(0).Rows.Count - 1
                oTableNames.Add(CStr(dsList.Tables(0).Rows(i)(0)))
            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try


        Return oTableNames
    End Function

    Private Sub cmdLoadTables_Click(sender As Object, e As EventArgs) Handles cmdLoadTables.Click
        ' Load Fields and Import reuse the string built here, so they run with the credentials
        ' from the last Load Tables click, not the current text boxes.
        connectionString = String.Format("Provider=OraOLEDB.Oracle;Data Source={0};User Id={1};Password={2};", txtServer.Text, txtUser.Text, txtPassword.Text)
        Dim tableNames As List(Of String) = GetAllTables(CStr(connectionString))
        Tables.DataSource = tableNames
    End Sub

    Private Sub cmdLoadFields_Click(sender As Object, e As EventArgs) Handles cmdLoadFields.Click
        ' Cleared before the query so a failed read leaves an empty list, not the previous table's
        ' columns.
        Me.Fields.Items.Clear()
        Try
            Dim sTable As String = CStr(Tables.SelectedItem)
            Dim oOracle As New BeltadorOracleInterface(CStr(connectionString))

            ' If the query runs successfully...
            Dim dt As DataTable = oOracle.ParameterizedQuery("select column_name,data_type from user_tab_columns where table_name = ?",
                        {sTable})

            ' ...iterate through the results and add them to the list
            For iRow = 0 To dt.Rows.Count - 1
                Me.Fields.Items.Add(New ListViewItem({CStr(dt.Rows(iRow)(0)), CStr(dt.Rows(iRow)(1))}))
            Next
        Catch ex As Exception
            Dim dMsg As New MessageDisplay("Could not read", "Error reading: " & ex.Message,
                                           Theme.Themes.Caution, ButtonType.Okay, Nothing)
        End Try
    End Sub

    ' Event fired when table is selected
    Public Event TableSelected(name As String, dtFields As DataTable, sConnectionString As String)

    Private Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
        Try
        Dim sTable As String = CStr(Tables.SelectedItem)
        Dim oOracle As New BeltadorOracleInterface(CStr(connectionString))

        ' Columns are queried again rather than read from the Fields list, so Import works without
        ' Load Fields. A failed query (Nothing) is reported below and TableSelected is not raised.
        Dim dt As DataTable = oOracle.ParameterizedQuery("select column_name,data_type from user_tab_columns where table_name = ?",
                        {sTable})
        If dt Is Nothing Then Throw New Exception("no columns could be read for '" & sTable & "'")

        ' Handlers receive the full connection string, including the password typed into txtPassword.
        RaiseEvent TableSelected(sTable, dt, CStr(connectionString))
        Catch ex As Exception
            Dim dMsg As New MessageDisplay("Could not read", "Error reading: " & ex.Message,
                                           Theme.Themes.Caution, ButtonType.Okay, Nothing)
        End Try
    End Sub

End Class
