Imports System.Data

''' <summary>
''' Base of the notifier's data sources (DSE 2.5, MS SQL, DSE 3): a named source that keeps the values
''' it reads and answers GetValue with the value and a hash of the data it came from.
''' </summary>
Public MustInherit Class DataSource

    ''' <summary>
    ''' Values match the Type column of the DataSources configuration.
    ''' </summary>
    Public Enum SourceType As Integer
        DSE2_5 = 1
        MSSQL = 2
        DSE3 = 4
    End Enum

    ''' <summary>
    ''' A value read from the source and the hash of the data it was read from.
    ''' </summary>
    Public Structure ValidationStruct
        Public value As Object
        Public hash As String
    End Structure

    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property Type As SourceType

    ''' <summary>
    ''' Guards the values the source keeps.
    ''' </summary>
    Protected ValuesLock As New Object

    Public MustOverride ReadOnly Property Connected As Boolean
    Public MustOverride Property Enabled As Boolean
    Public MustOverride Sub Load(ByVal dr As DataRow)
    Public MustOverride Function Save() As DataTable
    Public MustOverride Function DataTableStructure() As DataTable
    Public MustOverride Sub Close()
    Public MustOverride Sub Restart()
    Public MustOverride Function GetValue(ByVal str As String) As ValidationStruct
    Public MustOverride Function GetAllValues() As Dictionary(Of String, Object)
    Public MustOverride Function GetHash() As String

End Class
