''' <summary>
''' Holds typed, lock-guarded lists of Sequence and SpawnOperation objects, plus those two classes,
''' which are filled either from DataRows or from plain values. A Sequence built from a row also
''' loads its child Operation rows from the same DataSet and stamps each one with the sequence's
''' name. Lookups by name are linear scans that return the first match. The Sequence collection
''' compares names case-insensitively under the current culture. The SpawnOperation collection
''' compares names with the = operator.
''' </summary>
<Serializable()>
Public Class SequenceCollection
    Inherits CollectionBase

    ''' <summary>
    ''' One private lock object per collection instance, created in New. It guards every List access
    ''' in the indexers, Add and Remove.
    ''' </summary>
    Private objSyncLock As Object
    Default Public Overridable Overloads Property Item(ByVal index As Integer) As Sequence
        Get
            SyncLock objSyncLock
                Return CType(Me.List(index), Sequence)
            End SyncLock
        End Get
        Set(ByVal Value As Sequence)
            SyncLock objSyncLock
                List(index) = Value
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Inside the lock, this calls the integer indexer, which takes the same lock again. SyncLock
    ''' is re-entrant on the same thread, so this does not deadlock. When no name matches, the
    ''' getter returns Nothing.
    ''' </summary>
    Default Public Overridable Overloads Property Item(ByVal name As String) As Sequence
        Get
            Dim colSequences As SequenceCollection = Me
            Dim ii As Integer
            SyncLock objSyncLock
                For ii = 0 To colSequences.Count - 1
                    If String.Equals(colSequences.Item(ii).Name, name, StringComparison.CurrentCultureIgnoreCase) Then
                        Return colSequences.Item(ii)
                    End If
                Next
            End SyncLock
            Return Nothing
        End Get
        Set(ByVal Value As Sequence)
            Dim colSequences As SequenceCollection = Me
            Dim ii As Integer
            ' The setter replaces every entry whose name matches, not just the first. When nothing
            ' matches, the collection is left unchanged and nothing is added.
            SyncLock objSyncLock
                For ii = 0 To colSequences.Count - 1
                    If String.Equals(colSequences.Item(ii).Name, name, StringComparison.CurrentCultureIgnoreCase) Then
                        List(ii) = Value
                    End If
                Next
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Returns the zero-based position that List.Add assigns to the new item, which is the old
    ''' Count.
    ''' </summary>
    Public Overridable Overloads Function Add(ByVal value As Sequence) As Integer
        SyncLock objSyncLock
            Return (List.Add(value))
        End SyncLock
    End Function
    Public Sub New()
        MyBase.New()
        objSyncLock = New Object
    End Sub
    Public Overridable Overloads Sub Remove(ByVal value As Sequence)
        SyncLock objSyncLock
            List.Remove(value)
        End SyncLock
    End Sub
End Class

<Serializable()>
Public Class Sequence
    ''' <summary>
    ''' Values read from DataRows go through ToString, so a DBNull column becomes an empty string
    ''' rather than Nothing.
    ''' </summary>
    Private sName As String
    Private sEntryPoint As String
    Private colOperations As New OperationCollection


    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(Value As String)
            sName = Value
        End Set
    End Property

    Public Property EntryPoint() As String
        Get
            Return sEntryPoint
        End Get
        Set(Value As String)
            sEntryPoint = Value
        End Set
    End Property
    Public Property Operations() As OperationCollection
        Get
            Return colOperations
        End Get
        Set(Value As OperationCollection)
            colOperations = Value
        End Set
    End Property

    ''' <summary>
    ''' The row's table must belong to a DataSet that also has an OPERATION table with a SEQUENCE_Id
    ''' column.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        Dim ii As Integer
        sName = dr.Item("Name").ToString
        sEntryPoint = dr.Item("EntryPoint").ToString
        ' The id is concatenated into the filter without quotes, so the filter suits numeric ids.
        ' For example, an id of 7 gives the filter "SEQUENCE_Id=7".
        Dim drOperations() As DataRow = dr.Table.DataSet.Tables("OPERATION").Select("SEQUENCE_Id=" & dr.Item("SEQUENCE_Id").ToString)
        Dim iAdded As Integer = -1
        For ii = 0 To drOperations.Length - 1
            ' The index returned by Add locates the Operation just added, so the owning sequence's
            ' name can be written into it.
            iAdded = colOperations.Add(New Operation(drOperations(ii)))
            colOperations.Item(iAdded).Sequence = sName
        Next
    End Sub

    ''' <summary>
    ''' EntryPoint stays Nothing here, and Operations is the empty collection from the field
    ''' initializer.
    ''' </summary>
    Public Sub New(ByVal sName As String)
        Me.sName = sName
    End Sub
End Class

<Serializable()>
Public Class SpawnOperationCollection
    Inherits CollectionBase

    Private objSyncLock As Object

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As SpawnOperation
        Get
            SyncLock objSyncLock
                Return CType(Me.List(index), SpawnOperation)
            End SyncLock
        End Get
        Set(ByVal Value As SpawnOperation)
            SyncLock objSyncLock
                List(index) = Value
            End SyncLock
        End Set
    End Property
    Public Overridable Overloads Function Add(ByVal value As SpawnOperation) As Integer
        SyncLock objSyncLock
            Return (List.Add(value))
        End SyncLock
    End Function
    Public Sub New()
        objSyncLock = New Object

    End Sub

    Default Public Overridable Overloads ReadOnly Property Item(ByVal key As String) As SpawnOperation
        Get
            Dim ii As Integer
            ' This scan runs without taking objSyncLock, unlike the other members. It returns the
            ' first SpawnOperation whose Name equals the key, or Nothing if none does.
            For ii = 0 To List.Count - 1
                If CType(List(ii), SpawnOperation).Name = key Then
                    Return DirectCast(List(ii), SpawnOperation)
                End If
            Next ii
            Return Nothing
        End Get
    End Property

End Class

<Serializable()>
Public Class SpawnOperation
    Private sName As String
    Private sTriggerType As String
    Private sTrigger As String
    Private sTriggerValue As String

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(Value As String)
            sName = Value
        End Set
    End Property
    Public Property Trigger() As String
        Get
            Return sTrigger
        End Get
        Set(Value As String)
            sTrigger = Value
        End Set
    End Property
    Public Property TriggerType() As String
        Get
            Return sTriggerType
        End Get
        Set(Value As String)
            sTriggerType = Value
        End Set
    End Property
    Public Property TriggerValue() As String
        Get
            Return sTriggerValue
        End Get
        Set(Value As String)
            sTriggerValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Each of the four columns must exist in the row. A DBNull value becomes an empty string.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        sName = dr.Item("Name").ToString
        sTriggerType = dr.Item("TriggerType").ToString
        sTrigger = dr.Item("Trigger").ToString
        sTriggerValue = dr.Item("TriggerValue").ToString
    End Sub

    Public Sub New(ByVal sName As String, ByVal sTriggerType As String, ByVal sTrigger As String, ByVal sTriggerValue As String)
        Me.sName = sName
        Me.sTriggerType = sTriggerType
        Me.sTrigger = sTrigger
        Me.sTriggerValue = sTriggerValue
    End Sub
End Class
