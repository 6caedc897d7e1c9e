' Keeps a typed list of PostItem objects on top of CollectionBase. Add, Remove and the indexer
' each take one private lock object, but inherited members such as Count and Clear do not take it.
Option Explicit On
Option Strict On


Public Class PostItemCollection
    Inherits CollectionBase

    Private objSyncLock As New Object


    Public Overridable Overloads Function Add(ByVal value As PostItem) As Integer
        SyncLock objSyncLock
            Return List.Add(value)
        End SyncLock
    End Function

    ''' <summary>
    ''' Items are matched by reference identity, so only the first matching entry is removed, and
    ''' nothing happens when the item is absent.
    ''' </summary>
    Public Overridable Overloads Sub Remove(ByVal value As PostItem)
        Dim iCount As Integer

        SyncLock objSyncLock
            For iCount = 0 To List.Count - 1
                If CType(Me.List.Item(iCount), PostItem) Is value Then
                    Me.List.RemoveAt(iCount)
                    Exit Sub
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' An index out of range raises the underlying list's exception.
    ''' </summary>
    Default Public Overridable Property Item(ByVal index As Integer) As PostItem
        Get
            SyncLock objSyncLock
                Return (CType(Me.List.Item(index), PostItem))
            End SyncLock
        End Get
        Set(ByVal Value As PostItem)
            SyncLock objSyncLock
                Me.List.Item(index) = Value
            End SyncLock
        End Set
    End Property
End Class
