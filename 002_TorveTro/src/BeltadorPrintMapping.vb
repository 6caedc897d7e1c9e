''' <summary>
''' One PRINTMAPPING row: the source each layout variable is filled from. Copied out of the row so
''' a printed item can be serialized for reprints.
''' </summary>
<Serializable>
Public Class BeltadorPrintMapping
    Public Sub New(ByVal dr As DataRow)
        Name = CStr(dr("name"))
        For Each drField As DataRow In dr.Table.DataSet.Tables("FIELD").Select("PRINTMAPPING_Id=" & dr("PRINTMAPPING_Id").ToString)
            Fields(CStr(drField("variable"))) = CStr(drField("source"))
        Next
    End Sub

    Public ReadOnly Property Name As String
    ''' <summary>Source by variable name.</summary>
    Public ReadOnly Property Fields As New Dictionary(Of String, String)
End Class
