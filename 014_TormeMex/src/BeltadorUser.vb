''' <summary>
''' A user as the security store knows it: name, salted SHA1 password hash, admin flag, descriptor and the
''' permissions gathered for the user (own grants, groups' grants, the fixed ones). It keeps the time of its
''' last permission challenge, from which a session times out. Serializable: the engine sends it in its replies.
''' </summary>
<Serializable()>
Public Class BeltadorUser

    Private sUsername As String
    Private sHash As String
    Private sSalt As String
    Private bIsAdmin As Boolean
    Private sDescriptor As String = ""
    Private plPermissions As PermissionLevels
    Private dLastActivity As Date = Date.Now

    Public Sub New(username As String, hash As String, salt As String, isadmin As Boolean, permissions As PermissionLevels)
        sUsername = username
        sHash = hash
        sSalt = salt
        bIsAdmin = isadmin
        plPermissions = If(permissions, New PermissionLevels)
    End Sub

    ''' <summary>From a Security_Users row (id, username, hash, salt, isadmin, descriptor).</summary>
    Public Sub New(row As DataRow, permissions As PermissionLevels)
        Me.New(CStr(row.Item("username")), CStr(row.Item("hash")), CStr(row.Item("salt")), Not IsDBNull(row.Item("isadmin")) AndAlso CBool(row.Item("isadmin")), permissions)
        If row.Table.Columns.Contains("descriptor") AndAlso Not IsDBNull(row.Item("descriptor")) Then
            sDescriptor = CStr(row.Item("descriptor"))
        End If
    End Sub

    Public ReadOnly Property Username As String
        Get
            Return sUsername
        End Get
    End Property

    Public ReadOnly Property IsAdmin As Boolean
        Get
            Return bIsAdmin
        End Get
    End Property

    Public ReadOnly Property Descriptor As String
        Get
            Return sDescriptor
        End Get
    End Property

    Public Function IsValidLogin(username As String, password As String) As Boolean
        Return String.Equals(username, sUsername, StringComparison.OrdinalIgnoreCase) AndAlso HashAndSalt(password, sSalt) = sHash
    End Function

    ''' <summary>True when the named permission is known for this user, allowed or not.</summary>
    Public Function HasPermission(permission As String) As Boolean
        Return plPermissions.Permissions.ContainsKey(permission)
    End Function

    ''' <summary>
    ''' Whether the user may do it: an admin may do anything; others need the permission allowed. A permission
    ''' not known yet is registered with the security store.
    ''' </summary>
    Public Function ChallengePermissions(permission As String) As Boolean
        dLastActivity = Date.Now
        If Not HasPermission(permission) Then
            SecurityManager.getInstance().PermissionWasNotPresent(permission)
            Return bIsAdmin
        End If
        Return bIsAdmin OrElse plPermissions.Permissions(permission)
    End Function

    Public Function HasTimedOut(timeout_ms As Long) As Boolean
        Return (Date.Now - dLastActivity).TotalMilliseconds > timeout_ms
    End Function

End Class
