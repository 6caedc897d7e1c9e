''' <summary>
''' The data sources in the order added; Item(name) gives Nothing for an unknown name.
''' </summary>
Public Class DataSourceCollection
    Inherits ObjectModel.Collection(Of DataSource)

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As DataSource
        Get
            Return Me.FirstOrDefault(Function(ds) ds.Name = name)
        End Get
    End Property

    Public Overloads Sub Remove(ByVal name As String)
        Dim ds As DataSource = Item(name)
        If ds IsNot Nothing Then Remove(ds)
    End Sub
End Class
