''' <summary>
''' Lists the models (the recipe's lookup field) of the recipe table; OK closes with DialogResult True
''' and the selected models in Models.
''' </summary>
Public Class RecipePicker

    Public ReadOnly Property Models As String()
        Get
            Return (From o As Object In lstModels.SelectedItems Select CStr(o)).ToArray
        End Get
    End Property

    Public Sub SetData(ByVal rcpRecipe As LanvoVo.Recipe, ByVal dtRecipe As DataTable)
        lstModels.Items.Clear()
        For Each dr As DataRow In dtRecipe.Select("", rcpRecipe.LookupField & " ASC")
            lstModels.Items.Add(dr(rcpRecipe.LookupField).ToString)
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click
        Me.DialogResult = lstModels.SelectedItems.Count > 0
    End Sub

End Class
