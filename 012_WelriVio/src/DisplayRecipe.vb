' Holds recipe data prepared for display. Two CollectionBase wrappers store RecipeDisplayModel and
' DisplayRecipe items through typed Add and indexer members. A DisplayRecipe pairs a DataRow and a
' recipe number with a collection of DisplayRecipeField entries. Each field keeps the value it was
' created with so that edits can be detected, and it can carry a LookupList whose states are
' matched against that original value.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports AlveZa

Public Class RecipeDisplayModelCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Returns the index at which the underlying list stored the item.
    ''' </summary>
    Public Overridable Function Add(ByVal value As RecipeDisplayModel) As Integer
        Return List.Add(value)
    End Function

    Public Overridable Default Property Item(ByVal index As Integer) As RecipeDisplayModel
        Get
            Return CType(List(index), RecipeDisplayModel)
        End Get
        Set(ByVal value As RecipeDisplayModel)
            List(index) = value
        End Set
    End Property

End Class

Public Class RecipeDisplayModel

    ''' <summary>
    ''' Both fields are set only by the constructor and are exposed read-only.
    ''' </summary>
    Private drDataRow As DataRow
    Private sModelNumber As String

    Public ReadOnly Property DataRow As DataRow
        Get
            Return drDataRow
        End Get
    End Property

    Public ReadOnly Property ModelNumber As String
        Get
            Return sModelNumber
        End Get
    End Property

    Public Sub New(dr As DataRow, sModel As String)
        drDataRow = dr
        sModelNumber = sModel
    End Sub

End Class

Public Class DisplayRecipeCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As DisplayRecipe) As Integer
        Return List.Add(value)
    End Function

    Public Overridable Default Property Item(ByVal index As Integer) As DisplayRecipe
        Get
            Return CType(List(index), DisplayRecipe)
        End Get
        Set(ByVal value As DisplayRecipe)
            List(index) = value
        End Set
    End Property

End Class
Public Class DisplayRecipe
    Private drDataRow As DataRow
    Private sRecipeNumber As String
    Public ReadOnly Property DataRow As DataRow
        Get
            Return drDataRow
        End Get
    End Property
    Public ReadOnly Property RecipeNumber As String
        Get
            Return sRecipeNumber
        End Get
    End Property

    Private drfRecipeFields As New ObservableCollection(Of DisplayRecipeField)

    Public Property RecipeFields As ObservableCollection(Of DisplayRecipeField)
        Get
            Return drfRecipeFields
        End Get
        Set(value As ObservableCollection(Of DisplayRecipeField))
            drfRecipeFields = value
        End Set
    End Property

    Public Sub New(dr As DataRow, sRecipe As String)
        drDataRow = dr
        sRecipeNumber = sRecipe
    End Sub

End Class
Public Class DisplayRecipeField
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private sDisplay, sOriginalValue, sValue As String

    Private bIsLookup As Boolean = False
    Private lulLookups As LookupList = Nothing

    Public Property Lookups As LookupList
        Get
            Return lulLookups
        End Get
        Set(value As LookupList)
            lulLookups = value
        End Set
    End Property
    Public Property IsLookup As Boolean
        Get
            Return bIsLookup
        End Get
        Set(value As Boolean)
            bIsLookup = value
        End Set
    End Property

    ''' <summary>
    ''' The result is a Boolean converted to text. Callers receive "True" while the current value
    ''' equals the value given at construction and "False" otherwise.
    ''' </summary>
    Public ReadOnly Property HasOriginalValue As String
        Get
            If sOriginalValue = sValue Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Property OriginalLookup As LookupState
        Get
            Dim lsRetVal As LookupState = Nothing
            If Not lulLookups Is Nothing Then
                ' Returns the first state whose value, as text, equals the original value. With no
                ' lookup list or no match, the result is Nothing.
                For Each lsState As LookupState In lulLookups.LookupStates
                    If lsState.Value.ToString = sOriginalValue Then
                        lsRetVal = lsState
                        Exit For
                    End If
                Next
            End If
            Return lsRetVal
        End Get
        Set(value As LookupState)

        End Set
    End Property
    Public ReadOnly Property OriginalValue As String
        Get
            Return sOriginalValue
        End Get
    End Property
    Public ReadOnly Property Display As String
        Get
            Return sDisplay
        End Get
    End Property

    Public Property Value As String
        Get
            Return sValue
        End Get
        Set(ByVal value As String)
            ' The match with the original is recorded before the assignment, so the comparison
            ' afterwards can tell whether that status changed.
            Dim bWasOriginal As Boolean = (sOriginalValue = sValue)
            sValue = value

            ' Value is raised on every assignment, even when the same text is set again.
            OnPropertyChanged("Value")
            ' HasOriginalValue is raised when the value moves away from or back to the original.
            If bWasOriginal <> (sOriginalValue = sValue) Then
                ' With an original of "10": setting "12" raises both events, setting "15" next
                ' raises only Value, and setting "10" again raises both.
                OnPropertyChanged("HasOriginalValue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without an explicit name the caller's member name is used. Every call in this class passes a
    ''' name.
    ''' </summary>
    Private Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = "none passed")
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Sub New(sDisplay As String, sValue As String)
        Me.sDisplay = sDisplay
        Me.sValue = sValue
        ' The original value is assigned only here, so it stays fixed for the life of the field.
        ' Construction raises no events.
        Me.sOriginalValue = sValue
    End Sub
End Class
