''' <summary>
''' Keeps a lock-guarded list of sessions, each given a new GUID string as its key when constructed,
''' and finds them by position or by key. Two sessions are equal only when their keys match, so
''' List.Remove and the = and &lt;&gt; operators treat objects with the same key as one session.
''' Lookup by key scans the list and returns Nothing when no key matches.
''' </summary>
Public Class SecuritySessionCollection
    Inherits CollectionBase
    ''' <summary>
    ''' Guards all access to the inner list. SyncLock is re-entrant on one thread, so Remove(key)
    ''' can call Item while already holding it.
    ''' </summary>
    Dim collectionLock As String = "collectionLock"

    Public Sub Add(value As SecuritySession)
        SyncLock collectionLock
            MyBase.List.Add(value)
        End SyncLock
    End Sub

    Public Sub Remove(value As SecuritySession)
        SyncLock collectionLock
            MyBase.List.Remove(value)
        End SyncLock
    End Sub
    Public Sub Remove(SessionKey As String)
        SyncLock collectionLock
            ' Finding and removing happen under one hold of the lock, so no other Add or Remove
            ' can change the list between the two steps.
            Dim tmpSession As SecuritySession = Item(SessionKey)
            If tmpSession IsNot Nothing Then Remove(tmpSession)
        End SyncLock
    End Sub

    ''' <summary>
    ''' An index outside 0 to Count - 1 throws from the underlying list rather than returning
    ''' Nothing.
    ''' </summary>
    Public Function Item(index As Integer) As SecuritySession
        Dim tmpSession As SecuritySession = Nothing
        SyncLock collectionLock
            tmpSession = DirectCast(MyBase.List.Item(index), SecuritySession)
        End SyncLock
        Return tmpSession
    End Function

    Public Function Item(SessionKey As String) As SecuritySession
        Dim tmpSession As SecuritySession = Nothing
        SyncLock collectionLock
            For lLoop As Integer = 0 To MyBase.List.Count - 1
                ' The first session with a matching key wins, and later duplicates are never
                ' reached.
                If Item(lLoop).SessionKey = SessionKey Then
                    tmpSession = Item(lLoop)
                    Exit For
                End If
            Next
        End SyncLock
        Return tmpSession
    End Function
End Class
Public Class SecuritySession
    Implements IEquatable(Of SecuritySession)
    Private sSessionKey As String
    Private sUsername As String
    Private sAddress As String
    Private dLastUsed As Date
    ReadOnly Property SessionKey As String
        Get
            Return sSessionKey
        End Get
    End Property
    ReadOnly Property Username As String
        Get
            Return sUsername
        End Get
    End Property
    ReadOnly Property Address As String
        Get
            Return sAddress
        End Get
    End Property
    ReadOnly Property LastUsed As DateTime
        Get
            Return dLastUsed
        End Get
    End Property
    Public Sub New(creator As String, fromaddress As String)
        ' LastUsed keeps its default Date value until InUse is first called.
        sSessionKey = System.Guid.NewGuid.ToString
        sUsername = creator
        sAddress = fromaddress
    End Sub
    Public Overloads Function Equals(other As SecuritySession) As Boolean Implements IEquatable(Of SecuritySession).Equals
        If other Is Nothing Then Return False
        ' Username and address play no part in equality.
        If Me.SessionKey = other.SessionKey Then Return True Else Return False
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        Dim objAsSession = TryCast(obj, SecuritySession)
        If objAsSession Is Nothing Then
            Return False
        Else
            Return Equals(objAsSession)
        End If
    End Function

    Public Shared Operator =(ByVal session1 As SecuritySession, ByVal session2 As SecuritySession) As Boolean
        ' Object.Equals gives True only when both are Nothing, which avoids calling Equals on a
        ' null reference.
        If session1 Is Nothing OrElse session2 Is Nothing Then
            Return Object.Equals(session1, session2)
        End If

        Return session1.Equals(session2)
    End Operator

    Public Shared Operator <>(ByVal session1 As SecuritySession, ByVal session2 As SecuritySession) As Boolean
        If session1 Is Nothing OrElse session2 Is Nothing Then
            Return Not Object.Equals(session1, session2)
        End If

        Return Not session1.Equals(session2)
    End Operator

    Public Sub InUse()
        dLastUsed = Now
    End Sub
End Class
