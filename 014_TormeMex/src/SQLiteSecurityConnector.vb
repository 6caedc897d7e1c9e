' Keeps user accounts, groups and permission grants in a SQLite database and turns them into
' BeltadorUser login objects with combined PermissionLevels. A shared instance comes from
' getInstance. Its constructor resolves the database file from a machine environment variable,
' opens it, creates or upgrades the three tables, and seeds default users, groups and the
' permission catalogue. Every public operation opens a fresh connection through TryConnection,
' which first refreshes a local copy of a non-default database, then runs its SQL and closes
' through CloseConnection. masterpermissions is a snapshot of the whole Permissions table, rebuilt
' after grants are added and merged into every user and group permission lookup.
Imports AlveZa.Global

Imports System.Data.SQLite
Imports System.IO

Public Class SQLiteSecurityConnector

    ''' <summary>
    ''' File name used both as the fallback database and, when another path is configured, as the
    ''' local copy refreshed by LocalCache; being relative, it resolves against the process's
    ''' current directory.
    ''' </summary>
    Private Const DEFAULT_DB_File_Name = "DSE_DB.db3"
    ''' <summary>
    ''' Database location chosen by CheckForRemoteSQLite before anything opens; it stays empty until
    ''' then, so the constructor must call that method first.
    ''' </summary>
    Private DB_File_Name As String = ""
    Private Const REGKEY_FOR_SECURITY_FILE As String = "SOFTWARE\CYRETOR\DATASERV\SECURITY"
    Private Const MACHINE_ENV_SECURITY_PATH_VARIABLE As String = "Dataserv_SecurityPath"
    ''' <summary>
    ''' Set once the environment variable names some path, even if the code later falls back to the
    ''' default file; UsingCachedVersion reads it.
    ''' </summary>
    Private bUsingNonDefault As Boolean = False
    ''' <summary>
    ''' Snapshot of every row in the Permissions table, rebuilt by UpdateMasterPermissions; added
    ''' into each user and group lookup, and also used for BlankUser and for unknown users.
    ''' </summary>
    Private masterpermissions As PermissionLevels
    ''' <summary>
    ''' Permission catalogue passed to NewPermission at every startup; strings already in the table,
    ''' including the repeated OpenSecurityForm, add no second row.
    ''' </summary>
    Private Default_Permissions As String() = {"OpenSecurityForm", "CreateNewUser", "MakeUserAdmin", "CanStartRemoteSecuritySession", "RestartAndUpdate", "AdministerPrintMapping", "AdministerPrintLink", "AdministerRecipe", "AdministerWatchdog", "OpenSecurityForm", "AdministerIDLookups", "AdministerCircuit", "AdministerCycle", "AdministerOutputMapping", "AdministerEnvironment", "AdministerPLC", "AdministerTags", "AdministerTable", "AdministerWorkOrders", "AdministerScanItem", "AdministerManualOperation", "AdministerStreamSampling", "AdministerPrintLayout", "EditRecipe", "EditEnvironment", "EnterServiceMode", "CanRunThisModel", "AdministerKeyComponent", "CanTakeControl", "CanOpenCommandPrompt", "CanOpenRemoteFileBrowser", "CanAcceptPasswordPrompts"}
    ''' <summary>
    ''' Grants added to every login built by CreateLoginObject on top of user and group grants;
    ''' filled near the end of the constructor.
    ''' </summary>
    Private alwaysPermissions As PermissionLevels
    ''' <summary>
    ''' Full path of the database that TryConnection opens; set in the constructor after a bare file
    ''' name has been resolved.
    ''' </summary>
    Public DatabasePath As String

#Region "Singleton"

    Private Shared chInstance As SQLiteSecurityConnector = Nothing

    ''' <summary>
    ''' Created lazily on the first call and then shared; the constructor is Protected, so outside
    ''' callers reach the connector only through here.
    ''' </summary>
    Public Shared Function getInstance() As SQLiteSecurityConnector
        If chInstance Is Nothing Then
            chInstance = New SQLiteSecurityConnector
        End If
        Return chInstance
    End Function

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Placeholder returned for unknown users; a new BeltadorUser named NotAUser is built on each
    ''' read, carrying the current masterpermissions.
    ''' </summary>
    Public ReadOnly Property BlankUser
        Get
            Return New BeltadorUser("NotAUser", "", "", False, masterpermissions)
        End Get
    End Property

    ''' <summary>
    ''' True only when a non-default path was configured but resolution fell back to the default
    ''' file, e.g. a UNC path whose directory is missing, or an exception after the path was
    ''' accepted; the name comparison ignores case.
    ''' </summary>
    Public ReadOnly Property UsingCachedVersion
        Get
            Return bUsingNonDefault AndAlso DEFAULT_DB_File_Name.Equals(DB_File_Name, StringComparison.CurrentCultureIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Order matters: the path must be resolved before DatabasePath is set, and the tables must
    ''' exist before the permission catalogue is seeded and masterpermissions is built.
    ''' </summary>
    Protected Sub New()
        'Going to try connecting, if the DB is not there we are going to create it.

        CheckForRemoteSQLite()

        Dim DB_Path As String = DB_File_Name
        ' Only a bare file name is resolved against the current directory; a path containing a
        ' backslash, local or UNC, is used as given.
        If Not DB_File_Name.Contains("\") Then
            DB_Path = Path.GetFullPath(DB_File_Name)
        End If
        DatabasePath = DB_Path
        Dim DBIsHere As Boolean = File.Exists(DB_Path)

        Dim conn As SQLiteConnection
        ' Journal Mode=Off disables SQLite's rollback journal for this connection; if the file
        ' does not exist, opening creates an empty database that the table checks below then fill.
        conn = New SQLiteConnection(String.Format("Data Source={0};Journal Mode=Off;", DB_Path), True)
        Try
            conn.Open()
        Catch ex As AccessViolationException
            MsgBox("SQLite DLL in Release Directory is Not Up-to-date." & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Exit Sub
        Catch se As SQLiteException
            Try
                DB_Path = "\\" & DB_Path
                conn = New SQLiteConnection(String.Format("Data Source={0};Journal Mode=Off;", DB_Path), True)
                conn.Open()
            Catch ex As Exception
                MsgBox("SQLite Open Issue." & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & String.Format("{0} After: {1}", vbCrLf, se.Message))
                Exit Sub
            End Try
        End Try
        ' Refreshes the default-named local copy from the configured database before the schema
        ' work starts.
        LocalCache()
        ' cmd stays bound to the connection opened above: the later conn = TryConnection()
        ' assignments do not change cmd.Connection, so each CREATE and ALTER below runs on this
        ' first connection, which is closed only after all table checks.
        Dim cmd As New SQLiteCommand(conn)

        Dim dst As New DataSet("Results") With {.EnforceConstraints = False}

        ' The schema list is read once, and all three table checks below test this same snapshot.
        Dim tables = conn.GetSchema("Tables")

        'Check to see if the User table exists.
        If tables.Select("TABLE_NAME = 'Security_Users'").Count = 0 Then
            ' A missing user table means a new database: the table is created and two default
            ' accounts are added, with the first made admin.
            cmd.CommandText = "CREATE TABLE Security_Users (id INTEGER PRIMARY KEY, username TEXT, hash TEXT, salt TEXT, isadmin INTEGER, descriptor TEXT)"
            conn = TryConnection()
            cmd.ExecuteNonQuery()
            CloseConnection(conn)

            'Create a new User to sign in as.
            NewUser("cyretor", "dataserv")
            UpdateUserAdmin("cyretor", True)
            NewUser("operator", "dataserv")
        Else
            conn = TryConnection()
            cmd.CommandText = "select count(*) as count from (select * from pragma_table_info('Security_Users')) where name = 'descriptor'"
            Dim dtDescriptor As New DataTable
            dtDescriptor.Load(cmd.ExecuteReader())
            CloseConnection(conn)
            ' Example: a table with only id, username, hash, salt and isadmin returns count 0, so
            ' the column is added, and existing rows get NULL descriptors.
            If dtDescriptor.Rows.Count > 0 AndAlso dtDescriptor(0).Item("count") = 0 Then
                cmd.CommandText = "ALTER TABLE Security_Users ADD COLUMN descriptor TEXT"
                conn = TryConnection()
                cmd.ExecuteNonQuery()
                CloseConnection(conn)
            End If
        End If

        'Check to see the Groups table exists.
        If tables.Select("TABLE_NAME = 'Security_Groups'").Count = 0 Then
            ' A group is a set of rows sharing groupname: CreateNewGroup adds one row with no
            ' userid, so the group is listed even when empty, and each membership adds a row with
            ' the member's id.
            cmd.CommandText = "CREATE TABLE Security_Groups (id INTEGER PRIMARY KEY, groupname TEXT, userid INTEGER)"
            conn = TryConnection()
            cmd.ExecuteNonQuery()
            CloseConnection(conn)

            'Create some groups.
            CreateNewGroup("administrators")
            CreateNewGroup("root")
            CreateNewGroup("operators")

            ' Default memberships are only added when the groups table is new; an existing groups
            ' table is left as it is, even if the user table was just created.
            AddUserToGroup("cyretor", "administrators")
            AddUserToGroup("cyretor", "root")
            AddUserToGroup("operator", "operators")

        End If

        'Check to see the Permissions table exists.
        If tables.Select("TABLE_NAME='Permissions'").Count = 0 Then
            ' This one table holds three kinds of rows: catalogue entries with only
            ' permissions_string, user grants with a userid, and group grants with a groupname.
            cmd.CommandText = "CREATE TABLE Permissions (perm_id INTEGER PRIMARY KEY, permissions_string TEXT, userid INTEGER, groupname TEXT)"
            conn = TryConnection()
            cmd.ExecuteNonQuery()
            CloseConnection(conn)
        End If

        ' Closes the connection cmd was built on at the top of the constructor.
        CloseConnection(cmd.Connection)

        'Create Master copy of Permissions table.
        For Each Permission As String In Default_Permissions
            ' Each call also rebuilds masterpermissions, so catalogue seeding rereads the whole
            ' table once per entry.
            NewPermission(Permission)
        Next

        alwaysPermissions = New PermissionLevels()
        alwaysPermissions.UpdatePermission("CanStartRemoteSecuritySession", True)
        alwaysPermissions.UpdatePermission("JustLogin", True)
        ' Built last so the snapshot includes every catalogue row just inserted.
        UpdateMasterPermissions()
    End Sub

#End Region

#Region "TormeMex Core"

    ''' <summary>
    ''' Builds the login object: the user's grants plus masterpermissions, then each group's grants
    ''' plus masterpermissions again, then alwaysPermissions, all combined with the PermissionLevels
    ''' + operator.
    ''' </summary>
    Public Function CreateLoginObject(ByVal user As String) As BeltadorUser
        'First, get the user's permissions.
        Dim ur = GetUserRow(user)
        ' For an unknown user these lookups still run: GetUserPermissions returns
        ' masterpermissions and GetUsersGroups an empty list, and the Nothing check below then
        ' returns BlankUser instead.
        Dim perms = GetUserPermissions(user)

        Dim list As List(Of String) = GetUsersGroups(user)
        For Each GroupName As String In list
            ' Group grants are read through the shared instance rather than Me; for an object
            ' obtained from getInstance, these are the same.
            perms += getInstance().GetGroupPermissions(GroupName)
        Next

        If ur Is Nothing Then
            Return BlankUser
        End If
        perms += alwaysPermissions
        Dim attymptuser = New BeltadorUser(ur, perms)
        Return attymptuser

    End Function

    ''' <summary>
    ''' Returns every user with that user's own grants plus masterpermissions; group grants and
    ''' alwaysPermissions are not included, unlike CreateLoginObject. Each row costs further reads,
    ''' because GetUserPermissions looks the user up again by name.
    ''' </summary>
    Public Function GetUserList() As List(Of BeltadorUser)
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim rVal As New List(Of BeltadorUser)

        Dim cmd As New SQLiteCommand(conn)

        Dim qTable As New DataTable

        cmd.CommandText = "SELECT * FROM main.Security_Users;"

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        For Each row As DataRow In qTable.Rows
            rVal.Add(New BeltadorUser(row, GetUserPermissions(row.Item("username"))))
        Next

        Return rVal
    End Function

    ''' <summary>
    ''' Distinct group names in table order; empty groups keep a row with no userid, so they appear
    ''' too. Contains compares exactly, so 'Admins' and 'admins' are listed separately.
    ''' </summary>
    Public Function GetGroupList() As List(Of String)
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim rVal As New List(Of String)

        Dim cmd As New SQLiteCommand(conn)

        Dim qTable As New DataTable

        cmd.CommandText = "SELECT * FROM main.Security_Groups;"

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        For Each row As DataRow In qTable.Rows
            If Not rVal.Contains(row.Item("groupname")) Then
                rVal.Add(row.Item("groupname"))
            End If
        Next

        Return rVal
    End Function

    ''' <summary>
    ''' COLLATE NOCASE makes the lookup case-insensitive, e.g. 'OPERATOR' finds 'operator'; the
    ''' first matching row is returned, or Nothing when none matches.
    ''' </summary>
    Public Function GetUserRow(ByVal user As String) As DataRow
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)
        Dim qTable As New DataTable

        cmd.CommandText = "SELECT * FROM main.Security_Users WHERE username = @username COLLATE NOCASE;"
        cmd.Parameters.Add(New SQLiteParameter("@username", user))

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        If qTable.Rows.Count = 0 Then
            Return Nothing
        End If

        Return qTable(0)
    End Function

    ''' <summary>
    ''' Returns the user's own grants (rows whose userid matches) merged with masterpermissions;
    ''' group grants are not read here. An unknown user gets masterpermissions itself.
    ''' </summary>
    Public Function GetUserPermissions(ByVal user As String) As PermissionLevels
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)
        Dim qTable As New DataTable

        ' GetUserRow opens and closes its own connection while conn stays open.
        Dim row = GetUserRow(user)
        If row Is Nothing Then
            CloseConnection(conn)
            Return masterpermissions
        End If

        Dim userid As Integer = row.Item("id")

        cmd.CommandText = "SELECT * From main.Permissions WHERE userid = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", userid))

        qTable.Load(cmd.ExecuteReader())
        Dim retpermissions = New PermissionLevels(qTable) + masterpermissions
        If row.Item("isadmin") Then
            For Each perm In retpermissions.Permissions.Keys
            Next
        End If

        CloseConnection(conn)
        Return retpermissions
    End Function

    ''' <summary>
    ''' Group grants are the Permissions rows whose groupname matches, merged with
    ''' masterpermissions; an unknown group yields masterpermissions alone, since the query finds no
    ''' rows.
    ''' </summary>
    Public Function GetGroupPermissions(ByVal groupname As String) As PermissionLevels
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)
        Dim qTable As New DataTable

        cmd.CommandText = "SELECT * From main.Permissions WHERE groupname = @groupname"
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        Return New PermissionLevels(qTable) + masterpermissions
    End Function

    ''' <summary>
    ''' Adds a catalogue row only when no row at all carries that string, so an existing user or
    ''' group grant with the same string also counts as present. The method always returns
    ''' 'Success.' when it completes.
    ''' </summary>
    Public Function NewPermission(ByVal permission As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        'First, lets check if the Permission exists.
        cmd.CommandText = "SELECT * FROM main.Permissions WHERE permissions_string = @permission"
        cmd.Parameters.Add(New SQLiteParameter("@permission", permission))

        Dim seltable As New DataTable

        seltable.Load(cmd.ExecuteReader())
        If seltable.Rows.Count = 0 Then
            'Insert the new permission into the table.
            cmd.CommandText = "INSERT INTO main.Permissions (permissions_string) VALUES (@permission)"
            cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
            cmd.ExecuteNonQuery()
        End If

        CloseConnection(conn)
        ' masterpermissions is built from the whole table, so it is rebuilt after every insert.
        UpdateMasterPermissions()

        Return "Success."
    End Function

    ''' <summary>
    ''' Inserts a user grant keyed by the user's id, unless that id already has the same string; an
    ''' unknown user is refused before the permission query runs.
    ''' </summary>
    Public Function GiveUserPermission(ByVal username As String, ByVal permission As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)
        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If

        Dim userid As Integer = row.Item("id")

        'First, lets check if the Permission exists.
        cmd.CommandText = "SELECT * FROM main.Permissions WHERE permissions_string = @permission AND userid = @userid"
        cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
        cmd.Parameters.Add(New SQLiteParameter("@userid", userid))

        Dim seltable As New DataTable
        seltable.Load(cmd.ExecuteReader())
        If seltable.Rows.Count = 0 Then
            'Insert the new permission into the table.
            cmd.CommandText = "INSERT INTO main.Permissions (permissions_string, userid) VALUES (@permission, @userid)"
            cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
            cmd.Parameters.Add(New SQLiteParameter("@userid", userid))
            cmd.ExecuteNonQuery()
        End If

        CloseConnection(conn)
        UpdateMasterPermissions()

        Return "Success."
    End Function

    ''' <summary>
    ''' Same flow as GiveUserPermission but keyed by group name; the name is not checked against
    ''' GetGroupList, so a grant can be stored for a name that has no group rows.
    ''' </summary>
    Public Function GiveGroupPermission(ByVal groupname As String, ByVal permission As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        'First, lets check if the Permission exists.
        cmd.CommandText = "SELECT * FROM main.Permissions WHERE permissions_string = @permission AND groupname = @groupname"
        cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))

        Dim seltable As New DataTable
        seltable.Load(cmd.ExecuteReader())
        If seltable.Rows.Count = 0 Then
            'Insert the new permission into the table.
            cmd.CommandText = "INSERT INTO main.Permissions (permissions_string, groupname) VALUES (@permission, @groupname)"
            cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
            cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))
            cmd.ExecuteNonQuery()
        End If

        CloseConnection(conn)
        UpdateMasterPermissions()

        Return "Success."
    End Function

    ''' <summary>
    ''' Usernames are unique case-insensitively, so 'Operator' is refused when 'operator' exists.
    ''' New users start non-admin with no descriptor and no group, and the password is stored only
    ''' as the HashAndSalt result plus its fresh salt.
    ''' </summary>
    Public Function NewUser(ByVal username As String, ByVal password As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        'First, lets check if the User exists.
        cmd.CommandText = "SELECT * FROM main.Security_Users WHERE username = @username COLLATE NOCASE;"
        cmd.Parameters.Add(New SQLiteParameter("@username", username))

        Dim seltable As New DataTable

        seltable.Load(cmd.ExecuteReader())
        If seltable.Rows.Count > 0 Then
            CloseConnection(conn)
            Return "User with that Username already exists."
        End If

        Dim salt As String = GetFreshSalt()
        Dim hash As String = HashAndSalt(password, salt)

        cmd.CommandText = "INSERT INTO main.Security_Users (username, hash, salt, isadmin) VALUES (@username, @hash, @salt, @isadmin);"

        cmd.Parameters.Add(New SQLiteParameter("@username", username))
        cmd.Parameters.Add(New SQLiteParameter("@hash", hash))
        cmd.Parameters.Add(New SQLiteParameter("@salt", salt))
        cmd.Parameters.Add(New SQLiteParameter("@isadmin", 0))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        ' Only a -1 from ExecuteNonQuery counts as failure; any other count, including 0, returns
        ' 'Success.', and the later methods follow the same rule.
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Creating new User: " & username & " failed."
        End If
    End Function

    ''' <summary>
    ''' Deletes the user's grants, then memberships, then the user row, all by the id found through
    ''' GetUserRow; the result string joins one message per step.
    ''' </summary>
    Public Function RemoveUser(ByVal username As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)
        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim userid As Integer = row.Item("id")

        cmd.CommandText = "DELETE FROM main.Permissions WHERE userid = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", userid))
        Dim tmp1 = cmd.ExecuteNonQuery()

        cmd.CommandText = "DELETE FROM main.Security_Groups WHERE userid = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", userid))
        Dim tmp2 = cmd.ExecuteNonQuery()


        cmd.CommandText = "DELETE FROM main.Security_Users WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", userid))
        Dim rowsAffected = cmd.ExecuteNonQuery()


        CloseConnection(conn)
        Dim retstr As String = ""
        '-1 if something went wrong.
        If tmp1 = -1 Then
            retstr &= "Failed to remove from Permissions Table." & vbCrLf
        Else
            retstr &= "Successfully removed user from Permissions."
        End If
        If tmp2 = -1 Then
            retstr &= "Failed to remove from Groups Table." & vbCrLf
        Else
            retstr &= "Successfully removed user from Groups."
        End If
        If rowsAffected = -1 Then
            retstr &= "Failed to remove from Users Table." & vbCrLf
        Else
            retstr &= "Successfully removed user from Users."
        End If

        Return retstr
    End Function

    ''' <summary>
    ''' Replaces name, password hash, salt and admin flag in one update. The name check runs first
    ''' and rejects any match, so passing the user's current name (in any case) as newusername
    ''' returns 'User with that Username already exists.'
    ''' </summary>
    Public Function UpdateUser(ByVal oldusername As String, ByVal newusername As String, ByVal newpassword As String, ByVal newadmin As Boolean) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        cmd.CommandText = "SELECT * FROM main.Security_Users WHERE username = @newusername COLLATE NOCASE;"
        cmd.Parameters.Add(New SQLiteParameter("@newusername", newusername))

        Dim seltab As New DataTable

        seltab.Load(cmd.ExecuteReader())
        If seltab.Rows.Count > 0 Then
            CloseConnection(conn)
            Return "User with that Username already exists."
        End If

        Dim row = GetUserRow(oldusername)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If

        Dim oldid As Integer = row.Item("id")

        ' A new salt is drawn on every update, so the stored hash changes even when the password
        ' stays the same.
        Dim salt As String = GetFreshSalt()
        Dim hash As String = HashAndSalt(newpassword, salt)

        Dim adminint As Integer
        If newadmin Then
            adminint = 1
        Else
            adminint = 0
        End If

        cmd.CommandText = "UPDATE main.Security_Users SET username = @newusername, hash = @newhash, salt = @newsalt, isadmin = @newadmin WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@newusername", newusername))
        cmd.Parameters.Add(New SQLiteParameter("@newhash", hash))
        cmd.Parameters.Add(New SQLiteParameter("@newsalt", salt))
        cmd.Parameters.Add(New SQLiteParameter("@newadmin", adminint))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Updating " & oldusername & " failed."
        End If
    End Function

    ''' <summary>
    ''' Renames only. The connection is closed before GetUserRow and reopened for the update, so
    ''' just one connection is open at a time; the duplicate-name rule is the same as in UpdateUser.
    ''' </summary>
    Public Function UpdateUserName(ByVal oldusername As String, ByVal newusername As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        cmd.CommandText = "SELECT * FROM main.Security_Users WHERE username = @newusername COLLATE NOCASE;"
        cmd.Parameters.Add(New SQLiteParameter("@newusername", newusername))

        Dim seltab As New DataTable

        seltab.Load(cmd.ExecuteReader())
        CloseConnection(conn)
        If seltab.Rows.Count > 0 Then
            Return "User with that Username already exists."
        End If

        Dim row = GetUserRow(oldusername)

        If row Is Nothing Then
            Return "User does not exist."
        End If

        Dim oldid As Integer = row.Item("id")

        conn = TryConnection()
        cmd.Connection = conn
        cmd.CommandText = "UPDATE main.Security_Users SET username = @newusername WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@newusername", newusername))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Updating " & oldusername & " failed."
        End If
    End Function

    ''' <summary>
    ''' Draws a fresh salt and stores the new hash; the name and admin flag are unchanged.
    ''' </summary>
    Public Function UpdateUserPassword(ByVal oldusername As String, ByVal newpassword As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(oldusername)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If

        Dim oldid As Integer = row.Item("id")

        Dim salt As String = GetFreshSalt()
        Dim hash As String = HashAndSalt(newpassword, salt)

        cmd.CommandText = "UPDATE main.Security_Users SET hash = @hash, salt = @salt WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@hash", hash))
        cmd.Parameters.Add(New SQLiteParameter("@salt", salt))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)

        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Updating " & oldusername & " failed."
        End If
    End Function

    ''' <summary>
    ''' Membership is checked by exact-case group name via GetUsersGroups; an unknown user gives an
    ''' empty list there and is then refused by the GetUserRow check. The group need not exist yet,
    ''' because the insert creates a row for that name.
    ''' </summary>
    Public Function AddUserToGroup(ByVal username As String, ByVal groupname As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim userGroups As List(Of String) = GetUsersGroups(username)
        If userGroups.Contains(groupname) Then
            CloseConnection(conn)
            Return "User already belongs to that group"
        End If

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim oldid As Integer = row.Item("id")

        cmd.CommandText = "INSERT INTO main.Security_Groups (groupname, userid) VALUES (@groupname, @userid)"
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Successfully added User: " & username & " to Group: " & groupname & "."
        Else
            Return "Could not add User: " & username & " to Group: " & groupname & "."
        End If
    End Function

    ''' <summary>
    ''' Returns one group name per membership row of the user, in table order; an unknown user gives
    ''' an empty list.
    ''' </summary>
    Public Function GetUsersGroups(ByVal username As String) As List(Of String)
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim retlist As New List(Of String)

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return retlist
        End If
        Dim oldid As Integer = row.Item("id")
        ' The id is an Integer, so only digits go into the SQL text; the userid column has INTEGER
        ' affinity, so a quoted '5' compares equal to a stored 5.
        cmd.CommandText = "SELECT * FROM main.Security_Groups WHERE userid='" & oldid & "';"

        Dim qTable As New DataTable

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        For Each groupRow As DataRow In qTable.Rows
            retlist.Add(groupRow.Item("groupname"))
        Next

        Return retlist

    End Function

    ''' <summary>
    ''' Deletes only this user's membership rows for the group; the group's own row without a userid
    ''' stays, so the group remains in GetGroupList.
    ''' </summary>
    Public Function RemoveUserFromGroup(ByVal username As String, ByVal groupname As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim userGroups As List(Of String) = GetUsersGroups(username)
        If Not userGroups.Contains(groupname) Then
            CloseConnection(conn)
            Return "User: " & username & " does not belong to Group: " & groupname & "."
        End If

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim oldid As Integer = row.Item("id")

        cmd.CommandText = "DELETE FROM main.Security_Groups WHERE groupname = @groupname AND userid = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Removing User: " & username & " from Group: " & groupname & " failed."
        End If
    End Function

    ''' <summary>
    ''' Deletes every row with that name, both the group's own row and all memberships; grants in
    ''' Permissions that name the group are left in place, and an unknown name still returns
    ''' 'Success.'
    ''' </summary>
    Public Function RemoveGroup(ByVal groupname As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        cmd.CommandText = "DELETE FROM main.Security_Groups WHERE groupname = @groupname;"
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))

        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Removing Group: " & groupname & " failed."
        End If
    End Function

    ''' <summary>
    ''' Refused when GetGroupList already has the exact name; otherwise adds a row with a NULL
    ''' userid that stands for the empty group.
    ''' </summary>
    Public Function CreateNewGroup(ByVal groupname As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        If GetGroupList().Contains(groupname) Then
            CloseConnection(conn)
            Return "Group: " & groupname & " already exists."
        End If

        Dim cmd As New SQLiteCommand(conn)

        cmd.CommandText = "INSERT INTO main.Security_Groups (groupname) VALUES (@groupname);"
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))

        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Adding Group: " & groupname & " failed."
        End If
    End Function

    ''' <summary>
    ''' Deletes this user's grant rows for the string. masterpermissions is not rebuilt here, so it
    ''' keeps the old snapshot until NewPermission, GiveUserPermission or GiveGroupPermission runs
    ''' again.
    ''' </summary>
    Public Function RemoveUserPermission(ByVal username As String, ByVal permission As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim oldid As Integer = row.Item("id")

        cmd.CommandText = "DELETE FROM main.Permissions WHERE permissions_string = @permission AND userid = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Removing Permission: " & permission & " from User: " & username & " failed."
        End If
    End Function

    ''' <summary>
    ''' Group counterpart of RemoveUserPermission: no existence check on the group, and
    ''' masterpermissions is likewise not rebuilt.
    ''' </summary>
    Public Function RemoveGroupPermission(ByVal groupname As String, ByVal permission As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        cmd.CommandText = "DELETE FROM main.Permissions WHERE permissions_string = @permission AND groupname = @groupname;"
        cmd.Parameters.Add(New SQLiteParameter("@permission", permission))
        cmd.Parameters.Add(New SQLiteParameter("@groupname", groupname))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Removing Permission: " & permission & " from Group: " & groupname & " failed."
        End If
    End Function

    ''' <summary>
    ''' Stores the flag as 1 or 0 in isadmin, the column GetUserPermissions reads back.
    ''' </summary>
    Public Function UpdateUserAdmin(ByVal username As String, ByVal isadmin As Boolean) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim oldid As Integer = row.Item("id")

        Dim adminint As Integer
        If isadmin Then
            adminint = 1
        Else
            adminint = 0
        End If

        cmd.CommandText = "UPDATE main.Security_Users SET isadmin = @isadmin WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        cmd.Parameters.Add(New SQLiteParameter("@isadmin", adminint))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Updating admin status for User: " & username & " failed."
        End If
    End Function

    ''' <summary>
    ''' Sets the free-text descriptor column, which the constructor adds to tables that lack it.
    ''' </summary>
    Public Function UpdateUserDescriptor(ByVal username As String, ByVal descriptor As String) As String
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)

        Dim row = GetUserRow(username)

        If row Is Nothing Then
            CloseConnection(conn)
            Return "User does not exist."
        End If
        Dim oldid As Integer = row.Item("id")

        cmd.CommandText = "UPDATE main.Security_Users SET descriptor = @descriptor WHERE id = @userid;"
        cmd.Parameters.Add(New SQLiteParameter("@userid", oldid))
        cmd.Parameters.Add(New SQLiteParameter("@descriptor", descriptor))
        Dim rowsAffected = cmd.ExecuteNonQuery()
        CloseConnection(conn)
        If Not rowsAffected = -1 Then
            Return "Success."
        Else
            Return "Updating admin status for User: " & username & " failed."
        End If
    End Function

    ''' <summary>
    ''' Reads every Permissions row (catalogue entries, user grants and group grants alike) into the
    ''' snapshot merged by the lookups above; called after each grant insert and at the end of the
    ''' constructor.
    ''' </summary>
    Private Sub UpdateMasterPermissions()
        Dim conn As SQLiteConnection
        conn = TryConnection()

        Dim cmd As New SQLiteCommand(conn)
        Dim qTable As New DataTable

        cmd.CommandText = "SELECT * FROM main.Permissions"

        qTable.Load(cmd.ExecuteReader())
        CloseConnection(conn)

        masterpermissions = New PermissionLevels(qTable, True)
    End Sub

    ''' <summary>
    ''' Closes the connection if open, then clears all connection pools, disposes it and forces a
    ''' garbage collection. ClearAllPools affects every pooled SQLite connection in the process, and
    ''' each call pays for a full collection.
    ''' </summary>
    Public Sub CloseConnection(ByVal OpenConnection As SQLiteConnection)
        If OpenConnection IsNot Nothing AndAlso OpenConnection.State <> ConnectionState.Closed Then
            OpenConnection.Close()
        End If
        SQLiteConnection.ClearAllPools()

        OpenConnection.Dispose()
        GC.Collect()
    End Sub

    Public Sub PrepForBackup()
    End Sub

    ''' <summary>
    ''' Every operation gets a new connection here. LocalCache runs first, so the local
    ''' default-named copy is refreshed from the configured file before each open, and OpenAndReturn
    ''' opens the connection and returns it.
    ''' </summary>
    Private Function TryConnection() As SQLiteConnection
        Dim conn = New SQLiteConnection(String.Format("Data Source={0};Journal Mode=Off;", DatabasePath), True)
        LocalCache()
        Return conn.OpenAndReturn()
    End Function

    ''' <summary>
    ''' When a non-default database is configured, overwrites the local DSE_DB.db3 with it; the
    ''' comparison is case-sensitive. Example: any configured full path differs from the bare name,
    ''' so the copy happens on every connection.
    ''' </summary>
    Private Sub LocalCache()
        If DB_File_Name <> DEFAULT_DB_File_Name Then
            File.Copy(DB_File_Name, DEFAULT_DB_File_Name, True)
        End If
    End Sub

    ''' <summary>
    ''' Resolves DB_File_Name from the machine-level environment variable; an unset or blank
    ''' variable, or any exception, leaves the default file name.
    ''' </summary>
    Private Sub CheckForRemoteSQLite()
        Try
            Dim SQLitePath As String = Environment.GetEnvironmentVariable(MACHINE_ENV_SECURITY_PATH_VARIABLE, EnvironmentVariableTarget.Machine)
            If String.IsNullOrEmpty(SQLitePath) OrElse SQLitePath.Trim().Equals(String.Empty) Then
                DB_File_Name = DEFAULT_DB_File_Name
                Exit Sub
            End If

            Dim fInfo As New FileInfo(SQLitePath)
            ' An empty Name means the path ends in a separator, so the default file name is
            ' appended, e.g. 'D:\Sec\' becomes 'D:\Sec\DSE_DB.db3'.
            If String.IsNullOrEmpty(fInfo.Name) Then
                SQLitePath = Path.Combine(SQLitePath, DEFAULT_DB_File_Name)
            ElseIf Not String.IsNullOrEmpty(fInfo.Name) AndAlso String.IsNullOrEmpty(fInfo.Extension) Then
                'This may or may not be a directory. Check it now.
                Dim dInfo As New FileInfo(SQLitePath & Path.DirectorySeparatorChar)
                ' Adding a separator makes Directory the path itself, so this tests whether the
                ' extension-less path is a directory: 'D:\Sec\Store' becomes
                ' 'D:\Sec\Store\DSE_DB.db3' if so, else 'D:\Sec\Store.db3'. Paths with an
                ' extension are used as given.
                If Functions.UNCDirectoryExists(dInfo.Directory.FullName) Then
                    SQLitePath = Path.Combine(SQLitePath, DEFAULT_DB_File_Name)
                Else
                    'Still consider it a file.
                    SQLitePath = Path.ChangeExtension(SQLitePath, ".db3")
                End If
            End If
            ' Set before the existence checks, so later fallbacks to the default name leave it
            ' True for UsingCachedVersion.
            bUsingNonDefault = True
            If SQLitePath.StartsWith("\\") Then
                'Check to see if the FILE Exists first.
                'Then if not check if the direcotry exists.
                'If it does copy the file over. And select that file.
                'Else just log that it doesn't exist and use the default path.
                Dim fi As New FileInfo(SQLitePath)
                Dim tmpSQLitePath = SQLitePath
                ' An existing remote file is used as is. If only its directory exists, the local
                ' default file, when present, is copied there first so the remote starts from
                ' local data. Without the directory, the default is used and the problem logged.
                If Functions.UNCFileExists(fi.FullName) Then
                    DB_File_Name = tmpSQLitePath
                ElseIf Functions.UNCDirectoryExists(fi.Directory.FullName) Then
                    If File.Exists(DEFAULT_DB_File_Name) Then
                        File.Copy(DEFAULT_DB_File_Name, SQLitePath, True)
                    End If
                    DB_File_Name = tmpSQLitePath
                Else
                    'Directory doesn't exist! This is Bad!
                    AlveZa.Log.GetInstance().AddLogItem("The Supplied UNC Path's Directory Does Not Exist 'Dataserv_SecurityPath'. Using Default SQLite Path.", AlveZa.LogItem.BeltadorEvents.Security, AlveZa.LogLevel.NORMAL)
                    DB_File_Name = DEFAULT_DB_File_Name
                End If
            Else
                ' Local paths are made absolute. A missing file gets its directory created and is
                ' seeded from the local default file if one exists; otherwise the constructor's
                ' open creates it empty.
                Dim localSQLitePath = Path.GetFullPath(SQLitePath)
                If File.Exists(localSQLitePath) Then
                    DB_File_Name = localSQLitePath
                Else
                    If Not Directory.Exists(Path.GetDirectoryName(localSQLitePath)) Then
                        Directory.CreateDirectory(Path.GetDirectoryName(localSQLitePath))
                    End If
                    If File.Exists(DEFAULT_DB_File_Name) Then
                        File.Copy(DEFAULT_DB_File_Name, localSQLitePath, True)
                    End If
                    DB_File_Name = localSQLitePath
                End If
            End If
        Catch ex As Exception
            ' Any exception falls back to the default name, and bUsingNonDefault may already be
            ' True at this point.
            AlveZa.Log.GetInstance().AddLogItem("Failed to use Machine Variable 'Dataserv_SecurityPath'. Using Default SQLite Path.", AlveZa.LogItem.BeltadorEvents.Security, ex.Message, ex.StackTrace, AlveZa.LogLevel.NORMAL)
            DB_File_Name = DEFAULT_DB_File_Name
        End Try
    End Sub

#End Region

End Class
