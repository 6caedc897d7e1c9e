' Edits the "Task" table of a DataSet through a form: every task row is listed in ListView1, the
' selected row fills the edit controls, changes to those controls are written back into the row,
' and an editor for the chosen action is placed in Panel1. The dataset has to be assigned through
' TaskDataSet before the form loads. Assigning it also keeps a copy whose XML is compared with the
' live data to detect unsaved edits. On closing with edits, the user may save either to an HTTP
' server through a PutFile request or to a local path with a backup. A successful save resets that
' copy and raises Task_Dataset_Accepted.
Imports System.IO
Imports ZenvaTix
Imports BeltadorMessaging

Public Class AdministrationTask
    Private dataSet As DataSet
    ''' <summary>
    ''' Baseline snapshot of the data. Any difference between its GetXml and the live dataset's
    ''' GetXml counts as unsaved edits, and it is replaced only after a successful save.
    ''' </summary>
    Private dataSet_original As DataSet
    ''' <summary>
    ''' Set while PopulateFields fills the controls so that _Update ignores the change events those
    ''' fills raise; otherwise the row would be rewritten from partly filled combos.
    ''' </summary>
    Private formUpdate = False
    Public Property DataPath As String

    ''' <summary>
    ''' Setting the property stores the dataset and takes a full copy as the baseline. Load reads
    ''' the stored field directly, so this must be set before the form is shown.
    ''' </summary>
    Public Property TaskDataSet As DataSet
        Set(value As DataSet)
            dataSet = value
            dataSet_original = dataSet.Copy
        End Set
        Get
            Return dataSet
        End Get
    End Property


    Private Sub AdministrationTask_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        DataservAnalytics.Analytics.Instance.Form(Me.Text)

        ' Each item's Tag holds its own DataRow, which Button2 removes by and ShowPanel hands to
        ' the action editor.
        For i = 0 To dataSet.Tables("Task").Rows.Count - 1
            Dim tableRow As DataRow = dataSet.Tables("Task").Rows(i)
            Dim listItem As New ListViewItem(tableRow.Item("Display").ToString)
            listItem.Tag = tableRow
            ListView1.Items.Add(listItem)

        Next i
    End Sub

    Private Sub AdministrationTask_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only content that differs in the serialized XML counts as a change, so an edit that is
        ' typed and then undone prompts nothing.
        If dataSet.GetXml <> dataSet_original.GetXml Then
            Select Case MsgBox("Task information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    ' A failed save leaves the baseline unchanged, so the XML still differs;
                    ' closing is then cancelled and the edits stay in the form.
                    If dataSet.GetXml <> dataSet_original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If

    End Sub

    Private Sub SaveData()
        Dim bSuccessful As Boolean = False
        If dataSet.GetXml <> dataSet_original.GetXml Then
            ' This is set before any write is tried and cleared if the server save fails. The event
            ' below is raised only when the save succeeded.
            bSuccessful = True

            ' The check ignores case and only tests the prefix, so "https" paths also take the
            ' server route.
            If DataPath.ToUpper.StartsWith("HTTP") Then
                Dim serverUri As New Uri(DataPath)
                Dim host As String = serverUri.Host
                Dim port As String = serverUri.Port
                Dim tempPath As String = Path.GetTempFileName()
                dataSet.WriteXml(tempPath)
                Dim serverFile As New BeltaDorFile(tempPath)
                serverFile.Name = "ScheduledTask.xml"
                ' The data is written to a temp file, wrapped in a BeltaDorFile, turned into
                ' Base64 and sent in the query string; reading the URL as XML both sends the
                ' request and loads the reply.
                Dim ServerPath As String = serverUri.Scheme & "://" & host & ":" & port & "/PutFile?File=" & [Global].Functions.SerializeToBase64(serverFile)
                Dim returnData As New DataSet
                Try
                    returnData.ReadXml(ServerPath)
                    ' A ResponseStatus of 1 means the server accepted the data. Any other value
                    ' shows the reply's ObjectData as the reason, and a request or parse error
                    ' lands in the Catch.
                    If returnData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        dataSet_original = dataSet.Copy
                    Else
                        bSuccessful = False
                        MsgBox("Failed to write ScheduledTask Dataset: " & returnData.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    bSuccessful = False
                    MsgBox("Failed to write ScheduledTask Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try

                Try
                    ' The temp file is removed whether or not the upload worked, and a failure to
                    ' delete it is ignored.
                    File.Delete(tempPath)
                Catch ex As Exception

                End Try

            Else
                Try
                    [Global].Functions.WriteDatasetWithBackup(Me.DataPath, "ScheduledTask.xml", Me.dataSet, Me.dataSet_original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbCrLf & vbCrLf &
                           ex.StackTrace)
                    ' Exit Sub skips both the baseline reset and the event, even though
                    ' bSuccessful is already True.
                    Exit Sub
                End Try
                dataSet_original = dataSet.Copy
            End If


        End If
        ' When nothing had changed, bSuccessful stays False and no event is raised.
        If bSuccessful Then RaiseEvent Task_Dataset_Accepted(Me, dataSet, DataPath)
    End Sub

    Public Event Task_Dataset_Accepted(ByVal sender As Object, ByVal dsCycleDataset As DataSet, ByVal sDataPath As String)

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            Dim dt As DataTable = dataSet.Tables("Task")
            If dt Is Nothing Then Exit Sub


            Dim item As ListViewItem = ListView1.SelectedItems(0)
            If item IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' The list position is used as the table row index. This holds because Load,
                    ' Button1 and Button2 add and remove rows and items together in the same
                    ' order.
                    Me.PopulateFields(dt.Rows(item.Index))
                    ShowPanel()
                End If
            End If


        End If
    End Sub

    Private Sub PopulateFields(dr As DataRow)
        formUpdate = True
        display.Text = dr.Item("Display")
        [Global].Functions.FillEnumCombo(mode, CType(Nothing, ScheduledTask.ScheduleType), dr.Item("Mode"))
        [Global].Functions.FillEnumCombo(repeating, CType(Nothing, ScheduledTask.RepeatingType), dr.Item("RepeatingMode"))
        [Global].Functions.FillEnumCombo(day, CType(Nothing, DayOfWeek), dr.Item("DayOfWeek"))
        [Global].Functions.FillEnumCombo(action, CType(Nothing, ScheduledTask.ActionType), dr.Item("Action"))
        [Global].Functions.FillEnumCombo(trigger, CType(Nothing, ScheduledTask.TriggerType), dr.Item("TriggerType"))
        formUpdate = False

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new row gets defaults: Weekly, Specific_Time, Monday, CommandLine and Manual. It is
        ' only added to the list and is not selected or shown in the fields.
        Dim dr As DataRow = dataSet.Tables("Task").NewRow
        dr.Item("Display") = "New Task"
        dr.Item("Mode") = ScheduledTask.ScheduleType.Weekly
        dr.Item("RepeatingMode") = ScheduledTask.RepeatingType.Specific_Time
        dr.Item("DayOfWeek") = DayOfWeek.Monday
        dr.Item("Action") = ScheduledTask.ActionType.CommandLine
        dr.Item("TriggerType") = ScheduledTask.TriggerType.Manual

        dataSet.Tables("Task").Rows.Add(dr)
        Dim listItem As New ListViewItem(dr.Item("Display").ToString)
        listItem.Tag = dr
        ListView1.Items.Add(listItem)


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' Going backwards means removing an item does not shift the selection positions still to
        ' be visited.
        For i = ListView1.SelectedItems.Count - 1 To 0 Step -1
            Dim index As Integer = ListView1.SelectedItems(i).Index
            dataSet.Tables("Task").Rows.Remove(ListView1.SelectedItems(i).Tag)
            ListView1.Items.RemoveAt(index)
        Next i
    End Sub

    ''' <summary>
    ''' Runs both when the selection changes and when the action combo changes. The old editor is
    ''' disposed, and a new one is bound to the selected row.
    ''' </summary>
    Private Sub ShowPanel() Handles action.SelectedIndexChanged
        If ListView1.SelectedItems Is Nothing Or ListView1.SelectedItems.Count < 1 Then Exit Sub
        For i = Panel1.Controls.Count - 1 To 0 Step -1
            Dim oldControl As Control = Panel1.Controls(i)
            Panel1.Controls.RemoveAt(i)
            oldControl.Dispose()
        Next i

        Try
            ' If no action is selected, or the item is not a ComboItem, reading Value throws and
            ' control goes to the Catch; an action value not listed here leaves the panel empty.
            Dim iType As Integer = DirectCast(action.SelectedItem, ComboItem).Value
            Select Case iType
                Case ScheduledTask.ActionType.ClearCopy
                    Dim fileCopy As New FileCopy
                    fileCopy.Dock = DockStyle.Fill
                    Panel1.Controls.Add(fileCopy)
                    fileCopy.SetParentRow(ListView1.SelectedItems(0).Tag)
                Case ScheduledTask.ActionType.CommandLine
                    Dim task As New CommandLine
                    task.Dock = DockStyle.Fill
                    Panel1.Controls.Add(task)
                    task.SetParentRow(ListView1.SelectedItems(0).Tag)
                Case ScheduledTask.ActionType.FunctionTrigger
                    Dim func As New ManualFunction
                    func.Dock = DockStyle.Fill
                    Panel1.Controls.Add(func)
                    func.SetParentRow(ListView1.SelectedItems(0).Tag)
                Case ScheduledTask.ActionType.PLCWrite
                    Dim func As New PLCWrite
                    func.Dock = DockStyle.Fill
                    Panel1.Controls.Add(func)
                    func.SetParentRow(ListView1.SelectedItems(0).Tag)
            End Select
        Catch ex As Exception
            Dim msg As New MessageDisplay("Was unable to change task type.", Theme.Themes.Error, ButtonType.Okay, Nothing)
        End Try

    End Sub

    Private Sub _Update(sender As Object, e As EventArgs) Handles _
       action.SelectedIndexChanged,
       trigger.SelectedIndexChanged,
       display.TextChanged,
       Button1.Click,
       Button2.Click,
       mode.SelectedIndexChanged,
       repeating.SelectedIndexChanged,
       day.SelectedIndexChanged
        ' Writes back only when exactly one item is selected and PopulateFields is not running.
        If ListView1.SelectedItems.Count = 1 And Not formUpdate Then
            Try
                ' The Tag is read as Object, so the Item calls below are resolved at run time.
                Dim dr = ListView1.SelectedItems(0).Tag
                If dr Is Nothing Then Exit Sub
                ' A negative action index means the combos are not filled yet, so nothing is
                ' copied.
                If action.SelectedIndex < 0 Then Exit Sub
                dr.Item("Display") = display.Text
                ' The list text is refreshed from the row so that renaming shows at once.
                ListView1.SelectedItems(0).Text = CStr(dr.Item("Display"))
                dr.Item("Mode") = DirectCast(mode.SelectedItem, ComboItem).Value
                dr.Item("RepeatingMode") = DirectCast(repeating.SelectedItem, ComboItem).Value
                dr.Item("DayOfWeek") = DirectCast(day.SelectedItem, ComboItem).Value
                dr.Item("Action") = DirectCast(action.SelectedItem, ComboItem).Value
                dr.Item("TriggerType") = DirectCast(trigger.SelectedItem, ComboItem).Value

            Catch ex As Exception
                MsgBox("Saving failed")
            End Try
        End If
    End Sub


End Class
  
