''' <summary>
''' Pairs a source table name with a destination table name and an array of DataRow criteria. The
''' constructor sets all three, and the properties replace them later without validation. The
''' criteria array is held by reference, so changes the caller makes to its elements show through
''' TableMappingCriteria.
''' </summary>
Public Class TableMapping
    Private sSourceTable As String
    Private sDestinationTable As String
    Private drTableMappingCriteria() As System.Data.DataRow

    Public Property SourceTable() As String
        Get
            Return sSourceTable
        End Get
        Set(ByVal value As String)
            sSourceTable = value
        End Set
    End Property

    Public Property DestinationTable() As String
        Get
            Return sDestinationTable
        End Get
        Set(ByVal value As String)
            sDestinationTable = value
        End Set
    End Property

    Public Property TableMappingCriteria() As System.Data.DataRow()
        Get
            Return drTableMappingCriteria
        End Get
        Set(ByVal value As System.Data.DataRow())
            drTableMappingCriteria = value
        End Set
    End Property

    Public Sub New(ByVal Source As String, ByVal Destination As String,
                   ByVal drCriteria() As DataRow)
        sSourceTable = Source
        sDestinationTable = Destination
        drTableMappingCriteria = drCriteria
    End Sub

End Class
