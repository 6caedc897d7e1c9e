' Resolves a badge scan to a user when a customization is enabled. Its pipe-separated data gives a
' connection string and a query, and the returned rows are filtered for one whose username and
' password both equal the scan. The first match becomes a user with a fresh salt, a salted hash
' and its group's permissions; every other outcome returns Nothing.
Imports TelraNix

Public Module modSecurityCustomizations
    Public Async Function SytanixCustomizationGetUser(badgescan As String) As Task(Of BeltadorUser)
        If Not CustomizationHandler.GetInstance().IsEnabled("SytanixSecurityCustomization") Then
            Return Nothing
        End If

        ' parse customization
        Dim additional_data() As String = CustomizationHandler.GetInstance().GetCustomization("SytanixSecurityCustomization").CustomData.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
        ' Exactly four non-empty fields are required; only the second and fourth are used, as
        ' connection string and query.
        If Not additional_data.Count = 4 Then Return Nothing

        Dim cxnstring As String = additional_data(1)
        Dim command As String = additional_data(3)

        Dim ds As New DataSet()

        Using sqlconnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(cxnstring)
            Try
                ' A failed open returns Nothing.
                sqlconnection.Open()
            Catch ex As Exception
                Return Nothing
            End Try
            Dim sqlcmd = New SqlClient.SqlCommand(command, sqlconnection)
            Dim db = New SqlClient.SqlDataAdapter(sqlcmd)
            db.Fill(ds)
        End Using

        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' should be only one result, but check for username / password matching
            ' necessary since connection string might not properly handle the case checking
            Dim escapedScan As String = If(badgescan, "").Replace("'", "''")
            Dim results() As DataRow = ds.Tables(0).Select("Username = '" & escapedScan & "' AND Password = '" & escapedScan & "'")

            If results.Length > 0 Then
                Dim userRow As DataRow = results(0)

                Dim salt As String = GetFreshSalt()
                Dim passhash As String = HashAndSalt(CStr(userRow("Password")), salt)
                Dim gperms As PermissionLevels = Await SecurityManager.getInstance().GetGroupPermissions(CStr(userRow("GroupName")))
                ' isAdmin is true only when its text is "1".
                Return New BeltadorUser(CStr(userRow("Username")), passhash, salt, CBool(IIf(userRow("isAdmin").ToString().Equals("1", StringComparison.CurrentCultureIgnoreCase), True, False)), gperms)
            End If
        End If

        Return Nothing
    End Function

End Module
