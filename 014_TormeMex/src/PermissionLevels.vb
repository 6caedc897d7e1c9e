''' <summary>
''' A set of named permissions, each allowed or not. Rows of the Permissions table build it: a user's or a
''' group's grant rows are allowed, the master list (every permissions_string) is known but not allowed.
''' Serializable: the engine sends it in its replies.
''' </summary>
<Serializable()>
Public Class PermissionLevels

    Private dPermissions As New Dictionary(Of String, Boolean)

    Public Property IsAdmin As Boolean = False

    Public ReadOnly Property Permissions As Dictionary(Of String, Boolean)
        Get
            Return dPermissions
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(permissionsTable As DataTable, Optional master As Boolean = False)
        For Each row As DataRow In permissionsTable.Rows
            If Not IsDBNull(row.Item("permissions_string")) Then
                UpdatePermission(CStr(row.Item("permissions_string")), Not master)
            End If
        Next
    End Sub

    Public Sub UpdatePermission(permission As String, allowed As Boolean)
        dPermissions(permission) = allowed
    End Sub

    ''' <summary>Both sets in one: a permission is allowed when either side allows it.</summary>
    Public Shared Operator +(a As PermissionLevels, b As PermissionLevels) As PermissionLevels
        Dim sum As New PermissionLevels
        For Each pl As PermissionLevels In {a, b}
            If pl Is Nothing Then Continue For
            sum.IsAdmin = sum.IsAdmin OrElse pl.IsAdmin
            For Each pair As KeyValuePair(Of String, Boolean) In pl.Permissions
                Dim allowed As Boolean = False
                sum.Permissions.TryGetValue(pair.Key, allowed)
                sum.UpdatePermission(pair.Key, allowed OrElse pair.Value)
            Next
        Next
        Return sum
    End Operator

End Class
