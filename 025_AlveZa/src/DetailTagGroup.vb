''' <summary>
''' Edits a tag group row of TagGroup.xml. Its source is offered from the controllers of PLC.xml
''' (PLC::name).
''' </summary>
Public Class DetailTagGroup
    Inherits DetailRowForm

    Public Event TagGroup_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Sub DisplayDialog(ByVal dr As DataRow, ByVal dsPLC As DataSet)
        Row = dr
        Text = "Tag Group"
        SetChoices("GroupSource", From drPLC As DataRow In dsPLC.Tables("PLC").Rows Select "PLC::" & drPLC("PLCName").ToString)
        ShowDialog()
    End Sub

    Protected Overrides Sub OnSaved()
        RaiseEvent TagGroup_Updated(Me, Row)
    End Sub
End Class
