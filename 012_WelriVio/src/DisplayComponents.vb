' Models key components for display. A DisplayKeyComponent pairs a model number with a collection
' of DisplayComponent items, and each DisplayComponent lists its part numbers as ValidComponent
' key and flag pairs. The row-based DisplayComponent constructor sets a pair's flag to True when a
' VALIDVALUE row with the selected row's KEYCOMPONENT_Id names that part. ModelNumber, Key and
' Value raise change notifications only when the new value differs from the old one.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports AlveZa
Imports AlveZa.Global

Public Class DisplayKeyComponent
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Uses the type's default equality comparer, so assigning an equal value returns False and
    ''' raises no event.
    ''' </summary>
    Protected Overloads Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function

    ''' <summary>
    ''' The field is assigned directly, so construction raises no PropertyChanged.
    ''' </summary>
    Public Sub New(sModel As String)
        sModelNumber = sModel
    End Sub

    Private sModelNumber As String

    Public Property ModelNumber As String
        Get
            Return sModelNumber
        End Get
        Set(ByVal value As String)
            SetField(sModelNumber, value, "ModelNumber")
        End Set
    End Property
    Private ocComponents As New ObservableCollection(Of DisplayComponent)

    ''' <summary>
    ''' Replacing the collection raises no notification, unlike ModelNumber. Only changes made
    ''' inside the collection can be observed.
    ''' </summary>
    Public Property Components As ObservableCollection(Of DisplayComponent)
        Get
            Return ocComponents
        End Get
        Set(value As ObservableCollection(Of DisplayComponent))
            ocComponents = value
        End Set
    End Property

End Class
<Serializable>
Public Class DisplayComponent
    Inherits ValleTro.Component

    Private ValidPartNumbers As New ObservableCollection(Of ValidComponent)

    Public Sub New()
        MyBase.New()
        ' A parameterless instance starts with one entry whose key is the current tick count and
        ' whose flag is False.
        ValidPartNumbers.Add(New ValidComponent)
    End Sub
    Public Sub New(dr As DataRow, drSelected As DataRow())
        MyBase.New(dr)
        ' Every part number from the base starts out unselected. The loop below sets the flags of
        ' parts that have VALIDVALUE rows.
        For Each sPart In PartNumbers
            ValidPartNumbers.Add(New ValidComponent(sPart, False))
        Next
        If Not drSelected Is Nothing Then
            For Each drSelect In drSelected
                'figure out how many there are
                Dim drs() As DataRow = drSelect.Table.DataSet.Tables("VALIDVALUE").Select("KEYCOMPONENT_Id=" & drSelect("KEYCOMPONENT_Id").ToString)
                For x As Integer = 0 To drs.Count - 1
                    For Each vcValids In ValidPartNumbers
                        ' Exit For stops at the first entry with a matching key, so when part
                        ' numbers repeat only the first is marked. A PARTNUMBER with no matching
                        ' entry is ignored.
                        If vcValids.Key = drs(x)("PARTNUMBER").ToString Then
                            vcValids.Value = True
                            Exit For
                        End If
                    Next
                Next
            Next
        End If
    End Sub

    Public Property ValidNumbers As ObservableCollection(Of ValidComponent)
        Get
            Return ValidPartNumbers
        End Get
        Set(value As ObservableCollection(Of ValidComponent))
            ValidPartNumbers = value
        End Set
    End Property

End Class
<Serializable>
Public Class ValidComponent
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event PropertyChanged_WithValues(ByVal sender As Object, ByVal e As PropertyChangedWithValuesEventArgs)

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Protected Overloads Sub OnKeyChanged(OldValue As Object, NewValue As Object)
        RaiseEvent PropertyChanged_WithValues(Me, New PropertyChangedWithValuesEventArgs(OldValue, NewValue))
    End Sub
    Protected Overloads Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        ' The key event fires before the field is assigned, so the old value it reports is still
        ' the previous key. The name test ignores case.
        If propertyName.ToUpper = "KEY" Then OnKeyChanged(sKey, value)
        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function

    Public Sub New()
        sKey = Now.Ticks.ToString
    End Sub
    Public Sub New(Key As String, Value As Boolean)
        bValue = Value
        sKey = Key
    End Sub

    Private bValue As Boolean

    Private sKey As String

    Public Property Key As String
        Get
            Return sKey
        End Get
        Set(ByVal value As String)
            SetField(sKey, value, "Key")
        End Set
    End Property

    Public Property Value As Boolean
        Get
            Return bValue
        End Get
        Set(ByVal value As Boolean)
            SetField(bValue, value, "Value")
        End Set
    End Property

End Class
