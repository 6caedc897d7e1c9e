''' <summary>
''' Modal dialog that collects a target tag, picked in a tag picker window, and a typed value.
''' Display stores the data path, blocks on ShowDialog and then disposes the picker; OnSelection
''' fills the target box, and Accept copies target and value into public fields read after Display
''' returns.
''' </summary>
Public Class DetailAutoStartWriteMapping

    Private sDataPath As String

    Public resultTarget As String = ""
    Public resultValue As String = ""
    Public result As DialogResult

    Private WithEvents _picker As AdministrationUniversalTagPicker


    Sub Display(ByVal datapath As String)
        sDataPath = datapath
        result = Me.ShowDialog()
        If _picker IsNot Nothing Then
            _picker.Dispose()
            _picker = Nothing
        End If
    End Sub

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click
        ShowPicker()
    End Sub

    Private Sub ShowPicker()

        ' Repeated Select clicks reuse one picker, which loads the data path only when it is
        ' created.
        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(sDataPath)
        End If

        _picker.Visible = True

    End Sub

    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection

        TargetTB.Text = data


    End Sub

    Private Sub AcceptButton_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click
        resultTarget = TargetTB.Text
        resultValue = ValueTB.Text
    End Sub
End Class
