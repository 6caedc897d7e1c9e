''' <summary>
''' WD-018
''' Added RelationField Collection property and constructor code for it
''' </summary>
<Serializable()>
Public Class Relation

    Private sParentTable As String
    Private sChildTable As String
    Private rfRelationFields As New RelationFieldCollection

    Public Property RelationFields As RelationFieldCollection
        Get
            Return rfRelationFields
        End Get
        Set(value As RelationFieldCollection)
            rfRelationFields = value
        End Set
    End Property
    ''' <summary>
    ''' Not filled by the constructor; these are set only through the display properties.
    ''' </summary>
    Private sParentTableDisplay As String
    Private sChildTableDisplay As String
    Public Property ParentTableDisplay As String
        Get
            Return sParentTableDisplay
        End Get
        Set(value As String)
            sParentTableDisplay = value
        End Set
    End Property
    Public Property ChildTableDisplay As String
        Get
            Return sChildTableDisplay
        End Get
        Set(value As String)
            sChildTableDisplay = value
        End Set
    End Property


    Public Property ParentTable() As String
        Get
            Return sParentTable
        End Get
        Set(ByVal Value As String)
            sParentTable = Value
        End Set
    End Property

    Public Property ChildTable() As String
        Get
            Return sChildTable
        End Get
        Set(ByVal Value As String)
            sChildTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Needs dr to sit in a DataSet that also holds a Field table whose TableRelation_Id column
    ''' links field pairs to this relation row.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)

        ' Row values are converted implicitly to String.
        sParentTable = dr("ParentTable")

        sChildTable = dr("ChildTable")
        ' The id is concatenated into the filter text, so a row with id 7 selects the Field rows
        ' where TableRelation_Id=7.
        Dim drFields() As DataRow = dr.Table.DataSet.Tables("Field").Select("TableRelation_Id=" & dr("TableRelation_Id"))

        ' Field pairs are added in the order Select returned them.
        For ix = 0 To drFields.Length - 1
            Me.rfRelationFields.Add(New RelationField(drFields(ix)))
        Next ix
    End Sub
End Class
