''' <summary>
''' Non-modal builder; results reach the caller only through TextAccepted.
''' </summary>
Public Class Tools_InsertBuilder
    Private CaratPos As Point
    Private drEdit As DataRow
    Public Event TextAccepted(ByVal sender As Object, ByVal sNewText As String, ByVal dr As DataRow)

    Private Declare Function SetCaretPos Lib "user32.dll" (ByVal X As Integer, ByVal Y As Integer) As Boolean

    Private Declare Function ShowCaret Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean

    Private Declare Function CreateCaret Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal bmp As Bitmap, ByVal Width As Integer, ByVal Height As Integer) As Boolean

    Private Declare Function GetCaretPos Lib "user32" (ByRef lpPoint As Point) As Integer
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Display the coaleece tag builder
    ''' </summary>
    ''' <param name="dsTaglistDataset">Tag dataset to be used for the listview control</param>
    ''' <param name="sExisting">Existing tag string</param>
    ''' <param name="dr">the datarow where the tag is to be entered</param>
    Public Sub DisplayForm(ByVal dsTaglistDataset As DataSet, ByVal sExisting As String, ByRef dr As Data.DataRow)
        drEdit = dr
        lvTags.Items.Clear()
        ' Needs a "TAG" table whose rows have Name and GroupName columns.
        For i = 0 To dsTaglistDataset.Tables("TAG").Rows.Count - 1
            AddTagListviewItem(dsTaglistDataset.Tables("TAG").Rows(i))
        Next
        txtText.Text = sExisting
        ' Show returns at once, so the caller must handle TextAccepted.
        Me.Show()
    End Sub
    Private Sub AddTagListviewItem(ByVal dr As Data.DataRow)
        With lvTags.Items.Add(dr("Name"))
            .SubItems.Add(dr("GroupName"))
            .Tag = dr
        End With
    End Sub

    'Add the selected tag to the string when the tag is double clicked
    Private Sub lvTags_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTags.DoubleClick
        If lvTags.SelectedItems.Count = 1 Then
            ' Group "Dates" and tag "Today" give %%TAGGROUP::Dates::TAG::Today%%. Setting Text
            ' moves the cursor back to the start.
            txtText.Text = txtText.Text.Insert(txtText.SelectionStart, "%%TAGGROUP::" & lvTags.SelectedItems(0).SubItems(1).Text & "::TAG::" & lvTags.SelectedItems(0).SubItems(0).Text & "%%")
        End If
    End Sub

    'Cursor control
    Private Sub txtText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.LostFocus
        ' Keeps the insertion point visible while the tag list has focus.
        Try
            CreateCaret(txtText.Handle, Nothing, 1, 13) 'Create new caret
            SetCaretPos(CaratPos.X, CaratPos.Y) 'change position of caret from insertion point needed to End of Line needed
            ShowCaret(txtText.Handle) 'Display caret 
        Catch ex As TypeLoadException
            ' No user32 caret calls (Mono on Linux: DllNotFound/EntryPointNotFound): no caret without focus.
        End Try
    End Sub

    Private Sub txtText_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.MouseCaptureChanged
        ' Only mouse capture changes record the caret position, not key presses.
        Try
            GetCaretPos(CaratPos)
        Catch ex As TypeLoadException
        End Try
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' Leaves the form open and passes back the record given to DisplayForm.
        RaiseEvent TextAccepted(Me, txtText.Text, drEdit)
    End Sub
End Class
