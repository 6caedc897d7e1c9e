''' <summary>
''' Helpers the editors share.
''' </summary>
Public Class Globals
    Friend Shared ReadOnly DataTypes() As String = {"System.String", "System.Boolean", "System.Int32", "System.DateTime", "System.Single"}

    ''' <summary>
    ''' Fills the combo with the data types a field can take (full type names) and selects
    ''' sSelected. A stored name that is not in the list is added, so that it is kept.
    ''' </summary>
    Public Shared Sub FillTypeCombo(ByVal cbo As ComboBox, ByVal sSelected As String)
        cbo.Items.Clear()
        cbo.Items.AddRange(DataTypes)
        If sSelected <> "" AndAlso Not cbo.Items.Contains(sSelected) Then cbo.Items.Add(sSelected)
        cbo.SelectedItem = sSelected
    End Sub

    ''' <summary>
    ''' The tags of Tag.xml in sPath as the tag picker names them: TAGGROUP::group::TAG::name.
    ''' </summary>
    Friend Shared Function TagSources(ByVal sPath As String) As String()
        Dim dsTags As DataSet = Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), sPath)
        Return (From dr As DataRow In dsTags.Tables("TAG").Rows Select "TAGGROUP::" & dr("GroupName").ToString & "::TAG::" & dr("Name").ToString).ToArray
    End Function
End Class
