' Keeps an ordered, typed list of TableAnnotation objects on top of CollectionBase and finds them
' by position, by name or by source table. Name and source-table matches ignore case by comparing
' upper-cased strings. Duplicates are not rejected, so a lookup by name returns the earliest one
' added.
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports AlveZa.FenbeTro.MappedField
Imports AlveZa.BeltadorLog.BeltaDorLog

<Serializable()> _
Public Class TableAnnotationCollection
    Inherits CollectionBase 

    Public Overridable Function Add(ByVal value As TableAnnotation) As Integer
        Return MyBase.List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As TableAnnotation
        Get
            Return CType(MyBase.List(index), TableAnnotation)
        End Get
        Set(ByVal value As TableAnnotation)
            MyBase.List(index) = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal sKey As String) As TableAnnotation
        Get
            Dim matches = From Annotation As TableAnnotation In MyBase.List
                     Where Annotation.Name.ToUpper = sKey.ToUpper
            If matches.Count = 0 Then
                Return Nothing
            Else
                Return matches(0)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing rather than an empty list when nothing matches, so callers must test for
    ''' Nothing before iterating.
    ''' </summary>
    Public ReadOnly Property GetBySourceTable(ByVal SourceTable As String) As List(Of TableAnnotation)
        Get
            Dim matches = (From Annotation As TableAnnotation In MyBase.List
                     Where Annotation.SourceTable.ToUpper() = SourceTable.ToUpper()).ToList
            If matches.Count = 0 Then
                Return Nothing
            Else
                Return matches
            End If
        End Get
    End Property

    ''' <summary>
    ''' Hands out the live underlying list, so items added or removed through it change this
    ''' collection directly.
    ''' </summary>
    Public ReadOnly Property Annotations() As System.Collections.IList
        Get
            Return MyBase.List
        End Get
    End Property

End Class
