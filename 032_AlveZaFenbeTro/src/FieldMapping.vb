' Describes data fields and how source paths map onto them. A Field is built either empty or from
' a DataRow with Display, Name and DataType columns and optional DefaultValue, MinimumValue and
' MaximumValue columns. FieldCollection holds Fields, finds them by position or by Name, and
' compares two collections field by field. FieldMappingCollection holds FieldMapping objects, each
' pairing a source path string with a destination Field. Adds and indexed reads and writes share
' one lock object per collection, but the lookup by name does not take it.
Imports System.Data
Imports System.Collections

<Serializable()> Public Class FieldCollection
    Inherits System.Collections.CollectionBase
    Implements IEquatable(Of FieldCollection)
    ''' <summary>
    ''' Guards Add and the integer indexer. Each collection has its own lock, so two collections
    ''' never block each other.
    ''' </summary>
    Private objSyncLock As New Object

    ''' <summary>
    ''' Hands out the live inner list rather than a copy, so callers see later adds, and their
    ''' changes alter this collection.
    ''' </summary>
    Public Function Data() As ArrayList
        Return InnerList
    End Function

    Public Overridable Overloads Function Add(ByVal value As Field) As Integer
        SyncLock objSyncLock
            Return (List.Add(value))
        End SyncLock
    End Function

    ''' <summary>
    ''' Two collections are equal when they hold the same number of fields and each field here has
    ''' an equal field of the same Name in the other, in any order. For example {A,B} against {B,A}
    ''' gives True, while {A,B} against {A,C} gives False because the lookup of B returns Nothing.
    ''' Only the first match by name in the other collection is compared.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As FieldCollection) As Boolean Implements IEquatable(Of FieldCollection).Equals
        Dim result As Boolean = True

        If Not other Is Nothing Then
            If other Is Me Then
                result = True
            ElseIf List.Count = other.List.Count Then
                For Each fld As Field In Me
                    If Not other.Item(fld.Name) Is Nothing Then
                        ' Uses Field's = operator, which calls Field.Equals.
                        If fld = other.Item(fld.Name) Then
                            'Keep Going
                        Else
                            'No need to continue
                            result = False
                            Exit For
                        End If
                    Else
                        'No need to continue
                        result = False
                        Exit For
                    End If
                Next
            Else
                result = False
            End If
        Else
            'Compared object was nothing
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Any object that is not a FieldCollection, including Nothing, gives False.
    ''' </summary>
    Public Overrides Overloads Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = False

        Dim objectOfType As FieldCollection = TryCast(obj, FieldCollection)
        If Not objectOfType Is Nothing Then
            result = Me.Equals(objectOfType)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Delegates to Equals on the left operand.
    ''' </summary>
    Public Shared Operator =(ByVal t1 As FieldCollection, ByVal t2 As FieldCollection) As Boolean
        Return t1.Equals(t2)
    End Operator

    Public Shared Operator <>(ByVal t1 As FieldCollection, ByVal t2 As FieldCollection) As Boolean
        Return Not t1.Equals(t2)
    End Operator

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As Field
        Get
            SyncLock objSyncLock
                Return CType(List.Item(index), Field)
            End SyncLock
        End Get
        Set(ByVal Value As Field)
            SyncLock objSyncLock
                List.Item(index) = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Scans in insertion order and returns the first field whose Name equals the key. Returns
    ''' Nothing when no field matches or the collection is empty.
    ''' </summary>
    Default Public Overridable Overloads ReadOnly Property Item(ByVal key As String) As Field
        Get
            For iIndex As Integer = 0 To List.Count - 1
                If CType(List.Item(iIndex), Field).Name = key Then
                    Return CType(List.Item(iIndex), Field)
                End If
            Next
            Return Nothing
        End Get
    End Property
End Class

<Serializable()> Public Class Field
    Implements IEquatable(Of Field)
    Private sDisplay As String
    Private sName As String
    ''' <summary>
    ''' A Field made with the parameterless constructor is typed Decimal until DataType is set.
    ''' </summary>
    Private dtDataType As Type = GetType(Decimal)
    Private sDefaultValue As String

    Public Property Display() As String
        Get
            Return sDisplay
        End Get
        Set(ByVal Value As String)
            sDisplay = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property
    Public Property DataType() As Object
        Get
            Return dtDataType
        End Get
        Set(ByVal Value As Object)
            dtDataType = Value
        End Set
    End Property
    Public Property DefaultValue() As String
        Get
            Return sDefaultValue
        End Get
        Set(ByVal Value As String)
            sDefaultValue = Value
        End Set
    End Property

    ''' <summary>Optional limits of a numeric field (its MinimumValue/MaximumValue columns); Nothing when not set.</summary>
    Public Property MinimumValue() As String
    Public Property MaximumValue() As String

    ''' <summary>
    ''' The row must have Display, Name and DataType columns. DataType holds a type name that is
    ''' resolved with Type.GetType, which yields Nothing for a name it cannot resolve. The optional
    ''' columns are read only when the table has them and the value is not DBNull; otherwise those
    ''' properties stay Nothing.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        Me.sDisplay = dr("Display")
        Me.sName = dr("Name")
        Me.dtDataType = Type.GetType(dr("DataType").ToString())
        If dr.Table.Columns.Contains("DefaultValue") Then
            If Not IsDBNull(dr("DefaultValue")) Then
                Me.sDefaultValue = dr("DefaultValue")
            End If
        End If
        If dr.Table.Columns.Contains("MinimumValue") AndAlso Not IsDBNull(dr("MinimumValue")) Then MinimumValue = dr("MinimumValue")
        If dr.Table.Columns.Contains("MaximumValue") AndAlso Not IsDBNull(dr("MaximumValue")) Then MaximumValue = dr("MaximumValue")
    End Sub
    Public Sub New()
        'Default Constructor
    End Sub

    ''' <summary>
    ''' Compares Name, Display, DataType and DefaultValue only; MinimumValue and MaximumValue are
    ''' not part of equality.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As Field) As Boolean Implements IEquatable(Of Field).Equals
        Dim result As Boolean = True

        If Not other Is Nothing Then
            If other Is Me Then
                result = True
            Else
                'Compare The necessary properties
                result = Me.Name = other.Name AndAlso Me.Display = other.Display AndAlso Me.DataType = other.DataType AndAlso Me.DefaultValue = other.DefaultValue
            End If
        Else
            'Compared object was nothing
            result = False
        End If
        Return result
    End Function

    Public Overrides Overloads Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = False

        Dim objectOfType As Field = TryCast(obj, Field)
        If Not objectOfType Is Nothing Then
            result = Me.Equals(objectOfType)
        End If

        Return result
    End Function

    Public Shared Operator =(ByVal t1 As Field, ByVal t2 As Field) As Boolean
        Return t1.Equals(t2)
    End Operator

    Public Shared Operator <>(ByVal t1 As Field, ByVal t2 As Field) As Boolean
        Return Not t1.Equals(t2)
    End Operator
End Class

''' <summary>
''' Typed list of FieldMapping with the same locking as FieldCollection, but with no lookup by name
''' and no equality of its own.
''' </summary>
<Serializable()> Public Class FieldMappingCollection
    Inherits System.Collections.CollectionBase
    Private objSyncLock As New Object

    Public Overridable Overloads Function Add(ByVal value As FieldMapping) As Integer
        SyncLock objSyncLock
            Return (List.Add(value))
        End SyncLock
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As FieldMapping
        Get
            SyncLock objSyncLock
                Return CType(List.Item(index), FieldMapping)
            End SyncLock
        End Get
        Set(ByVal Value As FieldMapping)
            SyncLock objSyncLock
                List.Item(index) = Value
            End SyncLock
        End Set
    End Property
End Class
''' <summary>
''' Pairs a source path string with the Field it fills. Either side can be replaced later through
''' the properties.
''' </summary>
<Serializable()> Public Class FieldMapping
    Private sSource As String
    Private fldDestination As Field

    Public Property Source() As String
        Get
            Return sSource
        End Get
        Set(ByVal Value As String)
            sSource = Value
        End Set
    End Property
    Public Property Destination() As Field
        Get
            Return fldDestination
        End Get
        Set(ByVal Value As Field)
            fldDestination = Value
        End Set
    End Property

    Public Sub New(ByVal sSourcePath As String, ByVal fldDestinationField As Field)
        Me.sSource = sSourcePath
        Me.fldDestination = fldDestinationField
    End Sub
End Class
