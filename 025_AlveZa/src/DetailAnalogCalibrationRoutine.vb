''' <summary>
''' Edits one analog calibration routine row in a modal dialog: DisplayForm copies nine columns into
''' the form, shows it, and on OK writes the edited values back into the same DataRow. The tag
''' buttons share one tag picker, built on first use. Each button first records in _source which
''' text box should receive the next selection, then shows the picker. SourceChanged routes the
''' picker's OnSelection string to that box. The picker lasts only for one DisplayForm call, because
''' it is disposed once the dialog closes.
''' </summary>
Public Class DetailAnalogCalibrationRoutine
    Private drCurrent As DataRow
    Private ParentDataPath As String

    Public Function DisplayForm(ByVal datapath As String, ByRef activeRow As DataRow) As DataRow
        drCurrent = activeRow
        ParentDataPath = datapath

        ' A missing column or a null PasswordProtected throws here and stops filling at that
        ' field, so later boxes stay empty while the dialog still opens.
        Try
            'Populate Form with existing data.
            With Me
                .NameTB.Text = drCurrent.Item("Name").ToString
                .DescTB.Text = drCurrent.Item("Desc").ToString
                .DeviceNumberTagTB.Text = drCurrent.Item("CalibNumberTag").ToString
                .InputMinTagTB.Text = drCurrent.Item("InputMinTag").ToString
                .InputMaxTagTB.Text = drCurrent.Item("InputMaxTag").ToString
                .ScaledMinTagTB.Text = drCurrent.Item("ScaledMinTag").ToString
                .ScaledMaxTagTB.Text = drCurrent.Item("ScaledMaxTag").ToString
                .ExecuteTagTB.Text = drCurrent.Item("ExecuteTag").ToString
                .PasswordCB.Checked = drCurrent.Item("PasswordProtected")
            End With

        Catch ex As Exception

        End Try


        ' Cancelling or closing the dialog skips the write-back and leaves the row as it was
        ' passed in.
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Save Form Data Back to drCurrent.
            With Me
                drCurrent.SetField(Of String)("Name", .NameTB.Text)
                drCurrent.SetField(Of String)("Desc", .DescTB.Text)
                drCurrent.SetField(Of String)("CalibNumberTag", .DeviceNumberTagTB.Text)
                drCurrent.SetField(Of String)("InputMinTag", .InputMinTagTB.Text)
                drCurrent.SetField(Of String)("InputMaxTag", .InputMaxTagTB.Text)
                drCurrent.SetField(Of String)("ScaledMinTag", .ScaledMinTagTB.Text)
                drCurrent.SetField(Of String)("ScaledMaxTag", .ScaledMaxTagTB.Text)
                drCurrent.SetField(Of String)("ExecuteTag", .ExecuteTagTB.Text)
                drCurrent.SetField(Of Boolean)("PasswordProtected", .PasswordCB.Checked)
            End With
        End If
        ' Disposing here means the next DisplayForm call builds a new picker, which loads from
        ' that call's datapath.
        If _picker IsNot Nothing Then
            _picker.Dispose()
            _picker = Nothing
        End If

        ' The returned row is the same object as activeRow, so callers see the edits through
        ' either reference.
        Return drCurrent
    End Function

#Region "Tag Picker"

    ''' <summary>
    ''' Index of the box that receives picker selections: 0 for Name through 7 for ExecuteTag,
    ''' matching the Select Case in SourceChanged.
    ''' </summary>
    Private _source As Integer = 0

    Private WithEvents _picker As AdministrationUniversalTagPicker

    ''' <summary>
    ''' The picker is made visible rather than shown modally, so it can stay open. It is created and
    ''' loaded from ParentDataPath once, then reused.
    ''' </summary>
    Private Sub ShowPicker()
        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(ParentDataPath)
        End If

        _picker.Visible = True
    End Sub

    ''' <summary>
    ''' Any _source value outside 0 to 7 drops the selection.
    ''' </summary>
    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection

        Select Case _source

            Case 0
                Me.NameTB.Text = data

            Case 1
                Me.DescTB.Text = data

            Case 2
                Me.DeviceNumberTagTB.Text = data

            Case 3
                Me.InputMinTagTB.Text = data

            Case 4
                Me.InputMaxTagTB.Text = data

            Case 5
                Me.ScaledMinTagTB.Text = data

            Case 6
                Me.ScaledMaxTagTB.Text = data

            Case 7
                Me.ExecuteTagTB.Text = data

            Case Else

        End Select
    End Sub

    Private Sub InputMinTagPicker_Click(sender As Object, e As EventArgs) Handles InputMinTagPicker.Click
        ' Set before ShowPicker, so a selection made while the picker is open lands in the box
        ' whose button was clicked last.
        _source = 3
        ShowPicker()
    End Sub

    Private Sub InputMaxTagPicker_Click(sender As Object, e As EventArgs) Handles InputMaxTagPicker.Click
        _source = 4
        ShowPicker()
    End Sub

    Private Sub ScaledMinTagPicker_Click(sender As Object, e As EventArgs) Handles ScaledMinTagPicker.Click
        _source = 5
        ShowPicker()
    End Sub

    Private Sub ScaledMaxTagPicker_Click(sender As Object, e As EventArgs) Handles ScaledMaxTagPicker.Click
        _source = 6
        ShowPicker()
    End Sub

    Private Sub DeviceNumberTagPicker_Click(sender As Object, e As EventArgs) Handles DeviceNumberTagPicker.Click
        _source = 2
        ShowPicker()
    End Sub

    Private Sub ExecuteTagPicker_Click(sender As Object, e As EventArgs) Handles ExecuteTagPicker.Click
        _source = 7
        ShowPicker()
    End Sub

#End Region
End Class
