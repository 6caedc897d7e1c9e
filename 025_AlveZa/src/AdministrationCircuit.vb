' Backs a Windows Forms screen for editing circuit records held in a DataSet. The Circuit table
' fills the lvCircuit list, and tag fields are filled through one shared tag picker. Each picker
' button stores a code in _source before showing the picker, and SourceChanged uses that code to
' send the picked tag to the matching text box. The CircuitDataset setter keeps a copy as a
' baseline, and closing compares the XML of the two to decide whether to offer a save. Other code
' can push a replacement dataset through RaiseDatasetEvent, which ProcessEvent (subscribed in
' Load) applies before rebuilding the list.
Imports BeltadorData.Audit
Imports BeltadorData.Audit.Circuit
Imports DataservAnalytics

Partial Public Class AdministrationCircuit
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdAddTemplate As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lvTemplate As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cboFileTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteTemplate As System.Windows.Forms.Button
    Friend WithEvents mnuTemplates As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparateToolStripMenuItem As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectFDT As Controls.AutoFillTextBox
    Friend WithEvents FDTBTN As System.Windows.Forms.Button
    Friend WithEvents FDWBTN As System.Windows.Forms.Button
    Friend WithEvents SelectFDW As Controls.AutoFillTextBox
    Friend WithEvents SNTBTN As System.Windows.Forms.Button
    Friend WithEvents SelectSNT As Controls.AutoFillTextBox
    Friend WithEvents txtSerialScanItem As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents AddMantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ESNTBTN As System.Windows.Forms.Button
    Friend WithEvents SelectESNT As Controls.AutoFillTextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CircuitIDTagButton As Windows.Forms.Button
    Friend WithEvents CircuitIDTagTextBox As Controls.AutoFillTextBox
    Friend WithEvents Label20 As Windows.Forms.Label
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents Label24 As Windows.Forms.Label
    Friend WithEvents CircuitHistoryFailureFunctionTB As Controls.AutoFillTextBox
    Friend WithEvents CircuitHistoryFailureFunctionBTN As Windows.Forms.Button
    Friend WithEvents Label23 As Windows.Forms.Label
    Friend WithEvents CircuitHistoryFailureValueTB As Controls.AutoFillTextBox
    Friend WithEvents CircuitHistoryFailureValueBTN As Windows.Forms.Button
    Friend WithEvents Label22 As Windows.Forms.Label
    Friend WithEvents CircuitHistoryFailureTagTB As Controls.AutoFillTextBox
    Friend WithEvents CircuitHistoryFailureTagBTN As Windows.Forms.Button
    Friend WithEvents Label21 As Windows.Forms.Label
    Friend WithEvents cbAllowCaptureManualMode As Windows.Forms.CheckBox

    ''' <summary>
    ''' One picker instance is shared by all eight tag buttons, and its OnSelection event is routed
    ''' by _source.
    ''' </summary>
    Private WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' Target of the next picker selection, from 0 (SelectFDT) to 7
    ''' (CircuitHistoryFailureFunctionTB), in the order of the button handlers below. Any other
    ''' value makes SourceChanged ignore the selection.
    ''' </summary>
    Private _source As Integer = 0
    Private bChangingForm As Boolean = False
    Private hCopyList As Hashtable
    Private sDataPath As String
    Public Delegate Sub Circuit_Dataset_AcceptedEventHandler(ByVal sender As Object, ByVal dsCircuitDataset As DataSet, ByVal sDataPath As String)
    Public Event Circuit_Dataset_Accepted As Circuit_Dataset_AcceptedEventHandler
    Public tempString As String = ""
    ''' <summary>
    ''' Reads the output mapping and print link datasets through Files.ReadLocalDataSet and leaves
    ''' DataPath unset, so ShowPicker later passes the picker whatever sDataPath holds at that
    ''' point.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        dsOutputMappings = Files.ReadLocalDataSet(Files.OUTPUTMAPPING)
        outputData = Files.ReadLocalDataSet(Files.OUTPUTMAPPING)
        dsPrintLink = Files.ReadLocalDataSet(Files.PRINTLINK)

    End Sub

    ''' <summary>
    ''' Sets DataPath before loading, then reads each dataset from that path with the schema Files
    ''' provides for it. outputData and dsOutputMappings are filled by separate reads of the same
    ''' output mapping file.
    ''' </summary>
    Sub New(ByVal path As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        DataPath = path
        dsOutputMappings = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), path)
        outputData = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), path)
        dsPrintLink = Files.ReadDataSet(Files.PRINTLINK, Files.GetSchema(Files.PRINTLINK), path)
    End Sub

    ''' <summary>
    ''' Raises the event on behalf of outside code, so a caller can hand this form a new dataset and
    ''' data path. This form's own handler is attached only in Load, so raising the event earlier
    ''' reaches other subscribers only.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsCircuitDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent Circuit_Dataset_Accepted(sender, dsCircuitDataset, sDataPath)
    End Sub

    ''' <summary>
    ''' Assigns the field directly rather than through CircuitDataset, so dsCircuitDataset_Original
    ''' keeps its earlier content. The close check therefore compares the pushed dataset against the
    ''' last baseline.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As System.Object, ByVal dsCircuitDataset As DataSet, ByVal sDataPath As String)
        Me.dsCircuitDataset = dsCircuitDataset
        Me.sDataPath = sDataPath
        FillCircuits()
    End Sub

    ''' <summary>
    ''' Renames the selected circuit through its name box (MultiCircuitCreator numbers the source
    ''' circuit before copying it).
    ''' </summary>
    Public Sub SetName(ByVal name As String)
        txtName.Text = name
    End Sub

    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get

        Set(value As String)
            sDataPath = value
        End Set
    End Property

    Public Property CircuitDataset() As DataSet
        Get
            Return dsCircuitDataset
        End Get

        Set(value As DataSet)
            dsCircuitDataset = value
            ' The baseline is a separate copy, so later edits to dsCircuitDataset make its XML
            ' differ from dsCircuitDataset_Original and trigger the save prompt on close.
            dsCircuitDataset_Original = dsCircuitDataset.Copy() ' this set both the original and new datasets to the same content.
        End Set
    End Property


    Private Sub AdministrationCircuit_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Change detection compares the full XML serialisation of the two datasets. Any edit to
        ' any table counts as a change, and an edit that restores the old values counts as none.
        If dsCircuitDataset.GetXml <> dsCircuitDataset_Original.GetXml Then
            ' Yes saves and then closes (an unsaved edit keeps the form open), No closes without
            ' saving, and Cancel keeps the form open.
            Select Case MsgBox("Circuit information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    If dsCircuitDataset.GetXml <> dsCircuitDataset_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub AdministrationCircuit_Load(sender As Object, e As EventArgs) Handles Me.Load
        Analytics.Instance.Form(Text)

        ' The list is built from the current dataset before the event handler is attached, so the
        ' first display never waits for an event.
        FillCircuits()

        ' Attached once per Load. A later RaiseDatasetEvent then replaces the dataset and path and
        ' rebuilds the list through ProcessEvent.
        AddHandler Circuit_Dataset_Accepted, AddressOf ProcessEvent

        For i As Integer = 0 To dsCircuitDataset.Tables("Circuit").Rows.Count - 1
            Dim row As DataRow = dsCircuitDataset.Tables("Circuit").Rows(i)
        Next
    End Sub

    Private Sub FDTBTN_Click(sender As Object, e As EventArgs) Handles FDTBTN.Click
        ' The value in _source is the routing code that SourceChanged reads when the picker
        ' reports a selection.
        _source = 0
        ShowPicker()
    End Sub

    Private Sub FDWBTN_Click(sender As Object, e As EventArgs) Handles FDWBTN.Click
        _source = 1
        ShowPicker()
    End Sub

    Private Sub SNTBTN_Click(sender As Object, e As EventArgs) Handles SNTBTN.Click
        _source = 2
        ShowPicker()
    End Sub

    Private Sub ESNTBTN_Click(sender As Object, e As EventArgs) Handles ESNTBTN.Click
        _source = 3
        ShowPicker()
    End Sub

    Private Sub CircuitIDTagButton_Click(sender As Object, e As EventArgs) Handles CircuitIDTagButton.Click
        _source = 4
        ShowPicker()
    End Sub

    Private Sub CircuitHistoryFailureTagBTN_Click(sender As Object, e As EventArgs) Handles CircuitHistoryFailureTagBTN.Click
        _source = 5
        ShowPicker()
    End Sub

    Private Sub CircuitHistoryFailureValueBTN_Click(sender As Object, e As EventArgs) Handles CircuitHistoryFailureValueBTN.Click
        _source = 6
        ShowPicker()
    End Sub

    Private Sub CircuitHistoryFailureFunctionBTN_Click(sender As Object, e As EventArgs) Handles CircuitHistoryFailureFunctionBTN.Click
        _source = 7
        ShowPicker()
    End Sub

    Private Sub ShowPicker()
        Try
            ' A live picker is reused; one that has been closed is made again from DataPath.
            If _picker Is Nothing OrElse _picker.IsDisposed Then
                _picker = New AdministrationUniversalTagPicker
                ' DisplayForm runs only for a freshly created picker, so a reused picker keeps the
                ' data path it was first given even if DataPath has changed since.
                _picker.DisplayForm(DataPath)
            End If

            _picker.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Text raises TextChanged, so SetDirty writes the chosen tag into the selected circuit
    ''' row.
    ''' </summary>
    Private Sub SourceChanged(data As String) Handles _picker.OnSelection
        ' For example, clicking SNTBTN sets _source to 2, and the next selection then lands in
        ' SelectSNT.
        Select Case _source
            Case 0
                SelectFDT.Text = data
            Case 1
                SelectFDW.Text = data
            Case 2
                SelectSNT.Text = data
            Case 3
                SelectESNT.Text = data
            Case 4
                CircuitIDTagTextBox.Text = data
            Case 5
                CircuitHistoryFailureTagTB.Text = data
            Case 6
                CircuitHistoryFailureValueTB.Text = data
            Case 7
                CircuitHistoryFailureFunctionTB.Text = data
        End Select
    End Sub

    Private Sub FillCircuits()

        ' The selected circuit is remembered by its displayed name, because the items and their
        ' row tags are all rebuilt below.
        Dim sSelected As String = ""
        If lvCircuit.SelectedItems.Count > 0 Then sSelected = lvCircuit.SelectedItems(0).SubItems(0).Text

        lvCircuit.Items.Clear()
        For i As Integer = 0 To dsCircuitDataset.Tables("Circuit").Rows.Count - 1
            ' The name is shown as the item text, and the DataRow itself is kept in Tag so other
            ' handlers can reach the row without searching the table.
            Dim li As New ListViewItem(dsCircuitDataset.Tables("Circuit").Rows(i)("Name").ToString)
            li.Tag = dsCircuitDataset.Tables("Circuit").Rows(i)
            lvCircuit.Items.Add(li)

            ' Reselects by case-insensitive name. If two rows share a name differing only in case,
            ' each matching item has Selected set.
            If li.SubItems(0).Text.Equals(sSelected, StringComparison.CurrentCultureIgnoreCase) Then li.Selected = True
        Next
    End Sub

End Class
