' Models search conditions as data. Each Criterion pairs a Field with a CompareType and one
' operand, or two for Between. CriterionCollection holds criteria in insertion order.
' BuildWhereClause in DataGlobals walks such a collection and renders each criterion as a
' where-clause fragment using the field's Name. ToString here gives a readable form that uses the
' field's Display text instead. Both classes are Serializable, so serializing them also needs the
' Field objects they hold to be serializable.
Option Strict On
Option Explicit On

Imports System.Text
Imports AlveZa.BeltadorLog.Logger
Imports System.Windows.Forms

''' <summary>
''' Typed wrapper over CollectionBase's untyped List. The Item getter casts each entry back to
''' Criterion. Insertion order is the order in which BuildWhereClause emits the clauses.
''' </summary>
<Serializable()> Public Class CriterionCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Overridable Property Item(ByVal index As Integer) As Global.AlveZa.FenbeTro.Criterion
        Get
            Return CType(List(index), Criterion)
        End Get
        Set(ByVal value As Global.AlveZa.FenbeTro.Criterion)
            List(index) = value
        End Set
    End Property
    Public Overridable Function Add(ByVal value As Global.AlveZa.FenbeTro.Criterion) As Integer
        Return List.Add(value)
    End Function
    Public Sub Remove(ByVal item As Criterion)
        List.Remove(item)
    End Sub
    Public Function Contains(ByVal item As Criterion) As Boolean
        Contains = List.Contains(item)
    End Function

    ''' <summary>
    ''' Wraps each criterion's readable text in brackets with no separator, so two criteria give
    ''' "[Age &gt; 30][Age &lt; 40]". An empty collection yields an empty string, and a criterion
    ''' whose ToString throws makes this throw too.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim oSB As New StringBuilder

        For Each c As Criterion In Me
            oSB.Append("[")
            oSB.Append(c.ToString)
            oSB.Append("]")
        Next
        Return oSB.ToString
    End Function
End Class

<Serializable()> Public Class Criterion
    ''' <summary>
    ''' Equal is pinned to 0, so a CompareType field left at its default value means Equal.
    ''' </summary>
    Public Enum CompareType
        [Equal] = 0
        [NotEqual]
        [Contains]
        [Between]
        [GreaterThan]
        [LessThan]
        [StartsWith]
        [EndsWith]
        [In]
        [GreaterThanOrEqual]
    End Enum


    Public Overrides Function ToString() As String
        'returns the criterion as a readable statement
        Dim sText As String
        ' GreaterThanOrEqual has no case here and reaches Case Else, so it throws. Between reads
        ' Operand2 as its upper bound.
        Select Case ctRelation
            Case CompareType.Equal
                ' For Equal, a DateTime operand uses the round-trip "o" format with invariant
                ' culture, so the text doesn't depend on the current culture. Every other operand,
                ' including DateTimes under other relations, uses its own ToString.
                If oOperand.GetType Is GetType(DateTime) Then
                    sText = fField.Display + " = " + CType(Operand, DateTime).ToString("o", System.Globalization.CultureInfo.InvariantCulture)
                Else
                    sText = fField.Display + " = " + oOperand.ToString
                End If
            Case CompareType.NotEqual
                sText = fField.Display + " <> " + oOperand.ToString
            Case CompareType.LessThan
                sText = fField.Display + " < " + oOperand.ToString
            Case CompareType.GreaterThan
                sText = fField.Display + " > " + oOperand.ToString
            Case CompareType.Between
                sText = fField.Display + " BETWEEN " + oOperand.ToString + " AND " + oOperand2.ToString
            Case CompareType.Contains
                sText = fField.Display + " CONTAINS " + oOperand.ToString
            Case CompareType.StartsWith
                sText = fField.Display + " STARTS WITH " + oOperand.ToString
            Case CompareType.EndsWith
                sText = fField.Display + " ENDS WITH " + oOperand.ToString
            Case CompareType.In
                sText = fField.Display + " ONE OF " + oOperand.ToString
            Case Else
                Throw New InvalidOperationException("Not a valid compare type for ToString")
        End Select

        Return sText
    End Function

    Public ReadOnly Property ReadableText As String
        Get
            Return Me.ToString
        End Get
    End Property


    Private fField As Field
    Public Property Field() As Field
        Get
            Return fField
        End Get
        Set(ByVal Value As Field)
            fField = Value
        End Set
    End Property


    Private ctRelation As CompareType
    Public Property [Operator]() As CompareType
        Get
            Return ctRelation
        End Get
        Set(ByVal Value As CompareType)
            ctRelation = Value
        End Set
    End Property

    Private oOperand As Object
    Public Property Operand() As Object
        Get
            Return oOperand
        End Get
        Set(ByVal Value As Object)
            oOperand = Value
        End Set
    End Property

    Private oOperand2 As Object
    Public Property Operand2() As Object
        Get
            Return oOperand2
        End Get
        Set(ByVal Value As Object)
            oOperand2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Operand2 is read only for Between; for other relations it stays at its default of Nothing.
    ''' </summary>
    Public Sub New(newField As Field, newOperator As Criterion.CompareType, newOperand As Object, Optional newOperand2 As Object = Nothing)
        ctRelation = newOperator
        fField = newField

        oOperand = newOperand
        oOperand2 = newOperand2
    End Sub

End Class
