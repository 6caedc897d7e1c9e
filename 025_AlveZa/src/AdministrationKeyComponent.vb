''' <summary>
''' A form for editing a key component dataset with COMPONENT and PARTNUMBER tables, shown in two
''' list views whose items carry their DataRow in Tag, so every add, delete or edit changes the
''' dataset directly. KeyComponentDataset must be set before the form loads; its setter stores a
''' copy as the baseline. Unsaved changes are found by comparing the XML of the working set with
''' that baseline. On closing with changes, SaveData writes the file, resets the baseline and raises
''' KeyComponent_Dataset_Accepted. The form handles that event itself through ProcessEvent, which
''' rebuilds the component list.
''' </summary>
Public Class AdministrationKeyComponent
    ''' <summary>
    ''' The working dataset; the rows referenced by list item Tags belong to it.
    ''' </summary>
    Dim dsKeyComponent As DataSet
    ''' <summary>
    ''' The baseline snapshot; only the KeyComponentDataset setter and a successful save replace it.
    ''' </summary>
    Dim dsKeyComponent_Original As DataSet
    Dim sDataPath As String
    
    ''' <summary>
    ''' Raised after a save that had changes, or through RaiseDatasetEvent; Load subscribes
    ''' ProcessEvent to it.
    ''' </summary>
    Public Event KeyComponent_Dataset_Accepted(sender As Object, dsKeyComponent As DataSet, sDataPath As String)

    'Allow Process Event to be called from other classes/forms/components
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsKeyComponent As DataSet, ByVal sDataPath As String)
        RaiseEvent KeyComponent_Dataset_Accepted(sender, dsKeyComponent, sDataPath)
    End Sub

    'Receive backwash ProcessEvent method
    Private Sub ProcessEvent(sender As Object, dsKeyComponent As DataSet, sDataPath As String)
        ' A dataset pushed in becomes the new baseline, as the KeyComponentDataset setter does.
        If dsKeyComponent IsNot Me.dsKeyComponent Then KeyComponentDataset = dsKeyComponent
        Me.sDataPath = sDataPath
        ' Clearing first keeps the refill from duplicating items; lvParts is left as it is.
        Me.lvComponents.Items.Clear()
        For Each dr As DataRow In dsKeyComponent.Tables("COMPONENT").Rows
            AddComponentToListview(dr)
        Next
    End Sub

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            sDataPath = Value
        End Set
    End Property

    Public Property KeyComponentDataset As DataSet
        Get
            Return dsKeyComponent
        End Get
        Set(value As DataSet)
            dsKeyComponent = Value
            ' Copy duplicates schema and data, so later edits to the working set leave the
            ' baseline untouched.
            dsKeyComponent_Original = dsKeyComponent.Copy()
        End Set
    End Property

    Private Sub AdministrationKeyComponent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        ' Reads the dataset directly, so KeyComponentDataset has to be assigned before the form is
        ' shown.
        For Each dr As DataRow In dsKeyComponent.Tables("COMPONENT").Rows
            AddComponentToListview(dr)
        Next
        ' Subscribed after the first fill, so later raises rebuild the list through ProcessEvent.
        AddHandler KeyComponent_Dataset_Accepted, AddressOf ProcessEvent
    End Sub

    Private Sub Keycomponent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Comparing the XML text catches any added, removed or edited row value, whatever its row
        ' state.
        If dsKeyComponent.GetXml <> dsKeyComponent_Original.GetXml Then
            Dim rMsg As MsgBoxResult = MsgBox("Key Component information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If rMsg = MsgBoxResult.Yes Then
                SaveData()
                ' If the write failed, SaveData returned before resetting the baseline, so the XML
                ' still differs and the close is cancelled, keeping the edits.
                If dsKeyComponent.GetXml <> dsKeyComponent_Original.GetXml Then
                    e.Cancel = True
                End If
            ElseIf rMsg = MsgBoxResult.Cancel Then
                ' Answering No falls through, and the form closes without saving.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SaveData()
        Dim bChanged As Boolean = False
        If dsKeyComponent.GetXml <> dsKeyComponent_Original.GetXml Then
            bChanged = True
            Try
                Global.AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "KeyComponent.xml", dsKeyComponent, dsKeyComponent_Original)
            Catch ex As Exception
                MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                Return
            End Try
            ' The baseline moves only after the write succeeded.
            dsKeyComponent_Original = dsKeyComponent.Copy()
        End If
        If bChanged Then
            ' The baseline is already reset here, so ProcessEvent receives this same dataset,
            ' keeps the baseline and only refills the list.
            RaiseEvent KeyComponent_Dataset_Accepted(Me, dsKeyComponent, sDataPath)
        End If
    End Sub

    Private Sub AddPart(sender As Object, e As EventArgs) Handles cmdAddComponent.Click, AddToolStripMenuItem.Click
        Dim dr As DataRow = dsKeyComponent.Tables("COMPONENT").NewRow
        ' Tick counts make each new name differ from earlier ones.
        dr("NAME") = "New Part " & Now.Ticks.ToString
        dr("DISPLAY") = "New Default Description"
        dsKeyComponent.Tables("COMPONENT").Rows.Add(dr)
        ' AcceptChanges commits row states only; change detection still compares XML against the
        ' baseline.
        dsKeyComponent.AcceptChanges()
        AddComponentToListview(dr)
    End Sub

    Private Sub DeletePart(sender As Object, e As EventArgs) Handles cmdDeleteComponent.Click, DeleteToolStripMenuItem.Click
        ' Walking from the end keeps RemoveAt from shifting indices not yet visited.
        For i = lvComponents.Items.Count - 1 To 0 Step -1
            If lvComponents.Items.Item(i).Selected Then
                dsKeyComponent.Tables("COMPONENT").Rows.Remove(lvComponents.Items(i).Tag)
                lvComponents.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub AddPartNumber(sender As Object, e As EventArgs) Handles cmdAddPartNumber.Click, AddPartNumberToolStripMenuItem.Click
        If lvComponents.SelectedItems.Count = 1 Then
            ' COMPONENT_Id links a new part number to the selected component.
            Dim iId As Integer = CType(lvComponents.SelectedItems(0).Tag, DataRow)("COMPONENT_Id")
            Dim drNew As DataRow = dsKeyComponent.Tables("PARTNUMBER").NewRow
            drNew("NUMBER") = Now.Ticks.ToString
            drNew("COMPONENT_Id") = iId
            dsKeyComponent.Tables("PARTNUMBER").Rows.Add(drNew)
            dsKeyComponent.AcceptChanges()
            AddPartNumberToListView(drNew)
        End If
    End Sub

    Private Sub DeletePartNumber(sender As Object, e As EventArgs) Handles cmdDeletePartNumber.Click, DeletePartNumberToolStripMenuItem.Click
        For i = lvParts.Items.Count - 1 To 0 Step -1
            If lvParts.Items.Item(i).Selected Then
                dsKeyComponent.Tables("PARTNUMBER").Rows.Remove(lvParts.Items(i).Tag)
                lvParts.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cmdEditComponent.Click, EditToolStripMenuItem.Click
        If lvComponents.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvComponents.SelectedItems(0).Tag
            Dim dc As New DetailComponent
            ' componentUpdated closes and disposes the dialog, which ends ShowDialog.
            AddHandler dc.Component_Updated, AddressOf componentUpdated
            dc.Component = dr
            dc.ShowDialog()
        End If

    End Sub
    Private Sub componentUpdated(sender As Object, dr As DataRow)
        CType(sender, Form).Close()
        CType(sender, Form).Dispose()
        For Each o As ListViewItem In lvComponents.Items
            ' Items are matched by reference to the DataRow held in Tag.
            If o.Tag Is dr Then
                o.SubItems(0).Text = dr("NAME")
                o.SubItems(1).Text = dr("DISPLAY")
                Return
            End If
        Next
    End Sub
    Private Sub AddPartNumberToListView(dr As DataRow)
        Dim lvi As ListViewItem = lvParts.Items.Add(dr("NUMBER"))
        lvi.Tag = dr
    End Sub

    Private Sub AddComponentToListview(dr As DataRow)
        Dim lvi As ListViewItem = lvComponents.Items.Add(dr("NAME"))
        lvi.SubItems.Add(dr("DISPLAY"))
        lvi.Tag = dr
    End Sub

    Private Sub lvComponents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvComponents.SelectedIndexChanged
        If lvComponents.SelectedItems.Count = 1 Then
            lvParts.Enabled = True
            cmdAddPartNumber.Enabled = True
            cmdDeletePartNumber.Enabled = True
            ' The filter is built as text, e.g. a component with COMPONENT_Id 5 gives
            ' "COMPONENT_Id=5".
            For Each dr As DataRow In dsKeyComponent.Tables("PARTNUMBER").Select("COMPONENT_Id=" & CType(lvComponents.SelectedItems(0).Tag, DataRow)("COMPONENT_Id"))
                AddPartNumberToListView(dr)
            Next
        Else
            lvParts.Items.Clear()
            lvParts.Enabled = False
            cmdAddPartNumber.Enabled = False
            cmdDeletePartNumber.Enabled = False
        End If
    End Sub

    Private Sub lvParts_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvParts.AfterLabelEdit
        ' Label is Nothing when the edit is cancelled, so the row keeps its number.
        If e.Label IsNot Nothing Then
            CType(lvParts.Items(e.Item).Tag, DataRow)("NUMBER") = e.Label
        End If
    End Sub
End Class
