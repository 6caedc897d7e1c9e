' Wraps a private Dictionary and forwards every read to it. Each write path (the indexer's setter,
' Add, Remove, Clear and the pair-based ICollection members that call them) changes the inner
' dictionary first and then calls OnChanged, so listeners always see the updated contents.
' OnChanged raises the property notifications a binding engine watches and then the collection
' event. Nothing is raised when a change is rejected: a failing Add throws before OnChanged, and a
' Remove of a missing key returns first.
Imports System.Collections.Specialized
Imports System.ComponentModel

''' <summary>
''' A dictionary that tells bound views when entries are added, replaced or removed.
''' </summary>
Public Class ObservableDictionary(Of TKey, TValue)
    Implements IDictionary(Of TKey, TValue), INotifyCollectionChanged, INotifyPropertyChanged

    Private ReadOnly dict As New Dictionary(Of TKey, TValue)

    Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises four property changes before the collection change; "Item[]" is the name bindings use
    ''' for the indexer, so indexed bindings refresh as well as Count, Keys and Values.
    ''' </summary>
    Private Sub OnChanged(e As NotifyCollectionChangedEventArgs)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Count"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Item[]"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Keys"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Values"))
        RaiseEvent CollectionChanged(Me, e)
    End Sub

    Default Public Property Item(key As TKey) As TValue Implements IDictionary(Of TKey, TValue).Item
        Get
            Return dict(key)
        End Get
        Set(value As TValue)
            Dim oldValue As TValue = Nothing
            ' An existing key is replaced in place and reported as Replace with the new and old
            ' pairs; for example, setting key 5 from "A" to "B" reports (5, "B") replacing (5,
            ' "A"). A new key goes through Add and is reported as Add.
            If dict.TryGetValue(key, oldValue) Then
                dict(key) = value
                OnChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace,
                          New KeyValuePair(Of TKey, TValue)(key, value), New KeyValuePair(Of TKey, TValue)(key, oldValue)))
            Else
                Add(key, value)
            End If
        End Set
    End Property

    Public Sub Add(key As TKey, value As TValue) Implements IDictionary(Of TKey, TValue).Add
        ' Dictionary.Add throws on a duplicate or null key, so a rejected entry raises no event.
        dict.Add(key, value)
        OnChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, New KeyValuePair(Of TKey, TValue)(key, value)))
    End Sub

    Public Function Remove(key As TKey) As Boolean Implements IDictionary(Of TKey, TValue).Remove
        If Not dict.Remove(key) Then Return False
        ' The removal is reported as Reset, with no removed item, so listeners re-read the whole
        ' collection.
        OnChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        Return True
    End Function

    Public Sub Clear() Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Clear
        dict.Clear()
        ' Reset is raised even when the dictionary was already empty.
        OnChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

    Public ReadOnly Property Keys As ICollection(Of TKey) Implements IDictionary(Of TKey, TValue).Keys
        Get
            ' Returns the inner dictionary's live key view, which follows later changes.
            Return dict.Keys
        End Get
    End Property

    Public ReadOnly Property Values As ICollection(Of TValue) Implements IDictionary(Of TKey, TValue).Values
        Get
            Return dict.Values
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Count
        Get
            Return dict.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function ContainsKey(key As TKey) As Boolean Implements IDictionary(Of TKey, TValue).ContainsKey
        Return dict.ContainsKey(key)
    End Function

    Public Function TryGetValue(key As TKey, ByRef value As TValue) As Boolean Implements IDictionary(Of TKey, TValue).TryGetValue
        Return dict.TryGetValue(key, value)
    End Function

    Private Sub AddPair(item As KeyValuePair(Of TKey, TValue)) Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Add
        Add(item.Key, item.Value)
    End Sub

    Private Function ContainsPair(item As KeyValuePair(Of TKey, TValue)) As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Contains
        Return CType(dict, ICollection(Of KeyValuePair(Of TKey, TValue))).Contains(item)
    End Function

    Private Sub CopyTo(array() As KeyValuePair(Of TKey, TValue), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of TKey, TValue)).CopyTo
        CType(dict, ICollection(Of KeyValuePair(Of TKey, TValue))).CopyTo(array, arrayIndex)
    End Sub

    Private Function RemovePair(item As KeyValuePair(Of TKey, TValue)) As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Remove
        ' A pair is removed only when both key and value match; the removal then goes through
        ' Remove and raises its Reset.
        Return ContainsPair(item) AndAlso Remove(item.Key)
    End Function

    Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of TKey, TValue)) Implements IEnumerable(Of KeyValuePair(Of TKey, TValue)).GetEnumerator
        ' Enumerates the inner dictionary directly, so changing the dictionary during enumeration
        ' makes the enumerator throw.
        Return dict.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return dict.GetEnumerator()
    End Function
End Class
