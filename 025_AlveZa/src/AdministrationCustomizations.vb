Imports DataservAnalytics
Imports AlveZa.Global

Public Class AdministrationCustomizations

    Public dsCustoms As DataSet
    Public dsCustomsInitial As DataSet

    Public sDataPath As String

    Private Sub AdministrationCustomizations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)

        ' Snapshot taken before any edits. FormClosing compares against it, and SaveData replaces
        ' it once a save succeeds.
        dsCustomsInitial = dsCustoms.Copy

        Dim dtCustomizations As DataTable
        dtCustomizations = dsCustoms.Tables("Customization")

        ' run through all the items in the customization table
        For Each drCustom As DataRow In dtCustomizations.Rows
            Dim oName As Object = drCustom.Item("Name").ToString
            Dim oDesc As Object = drCustom.Item("Description").ToString

            ' Rows with neither name nor description (a missing value reads as an empty string)
            ' are not listed but stay in the dataset and are saved as they are.
            If oName.Equals(String.Empty) And oDesc.Equals(String.Empty) Then
                Continue For
            End If

            ' create a list item for this customization
            Dim newItem As New ListViewItem(New String(1) {oName, oDesc})
            ' The row is shared with dsCustoms, so edits to names and checkboxes change the
            ' dataset directly.
            newItem.Tag = drCustom

            ' HideTextEditor writes the edited text into the Description column of this row.
            newItem.SubItems(1).Tag = drCustom     'THESE ARE OUR LATER CUSTOM PROPERTY (User defined value)

            newItem.Checked = drCustom.Item("Enabled").Equals(True)

            ListView1.Items.Add(newItem)
        Next

    End Sub

#Region " Code to manage in place editor for subitems "


    Private _selectedLSI As ListViewItem.ListViewSubItem


    'Hides the text editor and stores its value in the selected subitem.
    Private Sub HideTextEditor()
        'Hide it again.
        Me.TxtEdit.Visible = False

        Dim new_value As String = Me.TxtEdit.Text.Trim

        'Put the TextEditor's text into the ListView item.
        If Not (_selectedLSI Is Nothing) Then

            'Update the subitem's text.
            _selectedLSI.Text = new_value

            'Save the value in the subitem.
            Dim sTagObject As Object = _selectedLSI.Tag

            If sTagObject IsNot Nothing Then
                sTagObject.Item("Description") = new_value
            End If
        End If
        ' Clearing the subitem turns later Leave or MouseDown calls into no-ops, so a value is
        ' stored only once.
        _selectedLSI = Nothing

        Me.TxtEdit.Text = ""
    End Sub

    'When the text editor loses the focus, dismiss it and keep the value.
    Private Sub TxtEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtEdit.Leave
        HideTextEditor()
    End Sub

    'If the user pressed Enter, dismiss the text editor and keep the value.
    Private Sub TxtEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtEdit.KeyUp
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            HideTextEditor()
        End If
    End Sub

    ''' <summary>
    ''' A click anywhere in the list commits any open edit before a new one can start.
    ''' </summary>
    Private Sub ListView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDown

        'Make sure the previously selected value has been saved.
        HideTextEditor()

    End Sub

    'Translate subitem coordinates into form coordinates and display
    'the value for editing.
    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        Dim hti As ListViewHitTestInfo = ListView1.HitTest(e.X, e.Y)

        'Remember the subitem under the mouse, if any.
        _selectedLSI = hti.SubItem

        If Not (_selectedLSI Is Nothing) Then

            'Display a TextBox over the subitem so the
            'user can edit the subitem's text.
            Dim wid As Integer = _selectedLSI.Bounds.Width
            Dim hgt As Integer = _selectedLSI.Bounds.Height - 5
            ' Subitem bounds are relative to the ListView, so adding its Left and Top gives form
            ' coordinates. For example, a subitem at Left 127 with the list at -1 puts the editor
            ' at X 128.
            Dim X As Integer = 2 + ListView1.Left + hti.SubItem.Bounds.Left
            Dim Y As Integer = ListView1.Top + hti.SubItem.Bounds.Top

            ' The first column is edited through the ListView's own LabelEdit, so the TextBox only
            ' opens over the Description column.
            If hti.SubItem.Equals(hti.Item.SubItems(0)) Then
                _selectedLSI = Nothing
                Exit Sub
            End If

            'Display the editor.
            Me.TxtEdit.Location = New Point(X, Y)
            Me.TxtEdit.Size = New Size(wid, hgt)
            Me.TxtEdit.Visible = True
            Me.TxtEdit.BringToFront()

            'Set the editor's text to the subitem's text.
            Me.TxtEdit.Text = hti.SubItem.Text

            'Give the TextBox the focus.
            Me.TxtEdit.Select()
            Me.TxtEdit.SelectAll()
        End If
    End Sub

#End Region 'Code to manage in place editor for subitems


    ''' <summary>
    ''' updates the display name with the updated name
    ''' </summary>
    Private Sub ListView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView1.AfterLabelEdit
        ' A Nothing label means the edit was cancelled or left the text unchanged.
        If e.Label Is Nothing Then Exit Sub

        Dim iRowBound As Integer = e.Item

        If iRowBound >= 0 And iRowBound < Me.ListView1.Items.Count Then
            Dim oListViewItem As ListViewItem = Me.ListView1.Items(iRowBound)

            If oListViewItem IsNot Nothing Then
                Dim oDrMeas As Object = oListViewItem.Tag

                If oDrMeas IsNot Nothing Then
                    oDrMeas.Item("Name") = e.Label
                End If
            End If

        End If
    End Sub

    Private Sub AdministrationCustomizations_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' If the data has changed, offer to save it
        If dsCustoms.GetXml <> dsCustomsInitial.GetXml Then
            Dim iResult As MsgBoxResult
            iResult = MsgBox("Customization information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")

            If iResult = MsgBoxResult.Yes Then
                SaveData()
                ' A failed save keeps the old baseline, so the form stays open.
                e.Cancel = dsCustoms.GetXml <> dsCustomsInitial.GetXml
            ElseIf iResult = MsgBoxResult.Cancel Then
                ' Cancel keeps the form open. No closes it and drops the changes.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SaveData()
        Dim sFilename As String = "Customizations.xml"

        ' A path starting with "http" in any case means a remote server. Only its scheme, host
        ' and port are used.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            Dim Uri As New System.Uri(sDataPath)
            Dim sHost As String = Uri.Host
            Dim iPort As String = Uri.Port

            Dim sTempFile As String = System.IO.Path.GetTempFileName
            dsCustoms.WriteXml(sTempFile)
            Dim oFile As New BeltaDorFile(sTempFile)
            oFile.Name = sFilename

            Dim FileSerial As String = SerializeToBase64(oFile)

            ' The whole file is sent Base64-encoded in the query string.
            Dim url As String = Uri.Scheme & "://" & sHost & ":" & iPort & "/PutFile?File=" & FileSerial

            Dim ds As New DataSet
            Try
                ds.ReadXml(url)

                ' The reply's first row reports success as ResponseStatus 1. Otherwise ObjectData
                ' holds the error text.
                If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                    dsCustomsInitial = dsCustoms.Copy
                Else
                    MsgBox("Failed to write Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                End If
            Catch ex As Exception
                MsgBox("Failed to write Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
            End Try

            Try
                ' The temp file is removed whether or not the upload worked, and deletion errors
                ' are ignored.
                System.IO.File.Delete(sTempFile)
            Catch ex As Exception

            End Try
        Else
            Try
                WriteDatasetWithBackup(sDataPath, sFilename, dsCustoms, dsCustomsInitial)
            Catch ex As Exception
                MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                ' Leaving here keeps the old baseline, so the data still counts as changed.
                Exit Sub
            End Try
            dsCustomsInitial = dsCustoms.Copy
        End If

    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        Dim oListViewItem As ListViewItem = e.Item

        If oListViewItem IsNot Nothing Then
            Dim oCustom As Object = oListViewItem.Tag

            If oCustom IsNot Nothing Then
                oCustom.Item("Enabled") = oListViewItem.Checked
            End If
        End If
    End Sub

End Class
