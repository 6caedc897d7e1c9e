''' <summary>
''' Models an IIF expression as three slots (condition, true part and false part), each held in a
''' TernaryElement. An element's Content is either a string or, for the second and third slots,
''' another TernaryExpression, so expressions nest into a tree. ToString walks that tree recursively
''' to produce the expression text. The condition slot is guarded by the IsElement1 flag: once the
''' flag is set on an element, that element's Content setter rejects a TernaryExpression. Both the
''' Element1 setter and the constructor set this flag.
''' </summary>
Public Class TernaryExpression
    Private exElement1 As New TernaryElement()
    Private exElement2 As New TernaryElement
    Private exElement3 As New TernaryElement

    Public Property Element1 As TernaryElement
        Get
            Return exElement1
        End Get
        Set(value As TernaryElement)
            ' Flagging the element before storing it makes any later Content assignment on it
            ' refuse a nested expression.
            value.IsElement1 = True
            exElement1 = value
        End Set
    End Property

    Public Property Element2 As TernaryElement
        Get
            Return exElement2
        End Get
        Set(value As TernaryElement)
            exElement2 = value
        End Set
    End Property

    Public Property Element3 As TernaryElement
        Get
            Return exElement3
        End Get
        Set(value As TernaryElement)
            exElement3 = value
        End Set
    End Property



    Public Overrides Function ToString() As String
        '=======================================================================================
        'This function will construct an exression string
        'It will take the content of each element and use it if it is a string, or
        'cast it to a TernaryExpression object.
        Dim Expression As String = "IIF(%%Element1%%,%%Element2%%,%%Element3%%)"

        ' Each slot's placeholder is replaced by its string content or by the recursively built
        ' text of its nested expression. Content of any other type, including Nothing, leaves the
        ' %%ElementN%% placeholder in the result. With the constructor's defaults this returns
        ' IIF(LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE).
        If TypeOf exElement1.Content Is String Then
            Expression = Replace(Expression, "%%Element1%%", CStr(exElement1.Content))
        ElseIf TypeOf exElement1.Content Is TernaryExpression Then
            Expression = Replace(Expression, "%%Element1%%", CType(exElement1.Content, TernaryExpression).ToString())
        End If

        If TypeOf exElement2.Content Is String Then
            Expression = Replace(Expression, "%%Element2%%", CStr(exElement2.Content))
        ElseIf TypeOf exElement2.Content Is TernaryExpression Then
            Expression = Replace(Expression, "%%Element2%%", CType(exElement2.Content, TernaryExpression).ToString())
        End If

        If TypeOf exElement3.Content Is String Then
            Expression = Replace(Expression, "%%Element3%%", CStr(exElement3.Content))
        ElseIf TypeOf exElement3.Content Is TernaryExpression Then
            Expression = Replace(Expression, "%%Element3%%", CType(exElement3.Content, TernaryExpression).ToString())
        End If


        Return Expression
    End Function
    Public Sub New()
        'Creat a dummy TernaryExpression
        Element1.IsElement1 = True
        ' The flag is set first because the field's default element starts unflagged. These
        ' defaults give ToString a complete expression with no placeholder left.
        Element1.Content = "LITERAL::1=LITERAL::1"
        Element2.Content = "LITERAL::TRUE"
        Element3.Content = "LITERAL::FALSE"
    End Sub
End Class

Public Class TernaryElement
    Private oContent As Object
    Private oDebugValue As Object
    Private bIsElement1 As Boolean = False

    Public Property IsElement1 As Boolean
        Get
            Return bIsElement1
        End Get
        Set(value As Boolean)
            bIsElement1 = value
        End Set
    End Property

    Public Property Content As Object
        Get
            Return oContent
        End Get
        Set(value As Object)
            ' Only Content is checked here, and only while the flag is already true, so the order
            ' of setting IsElement1 and Content matters.
            If bIsElement1 = True AndAlso TypeOf value Is TernaryExpression Then
                Throw New ArgumentException("Expression 1 of a Ternary Expression cannot be annother Ternary Expression")
            Else
                oContent = value
            End If
        End Set
    End Property

    Public Property DebugValue As Object
        Get
            Return oDebugValue
        End Get
        Set(value As Object)
            oDebugValue = value
        End Set
    End Property

End Class
