''' <summary>
''' Edits print mappings held in a DataSet. Each PRINTMAPPING row is listed in lvPrintMappings, and
''' selecting one lists its FIELD rows (variable and source) in lvFields, matched by
''' PRINTMAPPING_Id. Every ListView item carries its DataRow in Tag, so label edits, deletions and
''' source changes write straight into the dataset. Load reads dsPrintMapping and sDataPath, so
''' PrintMappingDataset and DataPath must be set first; the setter also takes the snapshot that
''' SaveData and FormClosing compare by XML to detect changes. A save goes either to a local folder
''' or, for an HTTP data path, through a PutFile request, then raises PrintMapping_Dataset_Accepted,
''' which this form handles itself to reload its mapping list.
''' </summary>
Public Class AdministrationPrintMapping

    ''' <summary>
    ''' The list the context menu was opened over, set by mnuFields_Opening and read by the add,
    ''' edit and delete handlers; it stays Nothing until the menu first opens.
    ''' </summary>
    Private lvEditing As ListView = Nothing
    ''' <summary>
    ''' dsPrintMapping_Original is the last loaded or saved state, and comparing its GetXml text
    ''' with dsPrintMapping's is the only change test used. dsPrintLayouts backs the Import submenu.
    ''' </summary>
    Private dsPrintMapping, dsPrintMapping_Original, dsPrintLayouts As DataSet
    ''' <summary>
    ''' Prefix for PrintLayout.xml and the save target; a value starting with "http" in any case
    ''' selects the remote save path.
    ''' </summary>
    Private sDataPath As String

    ''' <summary>
    ''' Raised by SaveData after a successful write; after Load this form also handles it through
    ''' ProcessEvent.
    ''' </summary>
    Public Event PrintMapping_Dataset_Accepted(ByVal sender As Object, ByVal dsPrintMapping As DataSet, ByVal sDataPath As String)
    ''' <summary>
    ''' Lets outside code raise the same event, which after Load also reaches ProcessEvent here and
    ''' rebuilds the mapping list.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsPrintMapping As DataSet, ByVal sDataPath As String)
        RaiseEvent PrintMapping_Dataset_Accepted(sender, dsPrintMapping, sDataPath)
    End Sub

    ''' <summary>
    ''' Adopts the dataset and path carried by the event and rebuilds the mapping list; the snapshot
    ''' in dsPrintMapping_Original is left as it is.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsPrintMapping As DataSet, ByVal sDataPath As String)
        Me.dsPrintMapping = dsPrintMapping
        Me.sDataPath = sDataPath

        FillMappings()
    End Sub

    Public Property PrintMappingDataset() As DataSet
        Get
            Return dsPrintMapping
        End Get
        Set(value As DataSet)
            dsPrintMapping = value
            ' Copy duplicates schema and data, so later edits to dsPrintMapping leave the snapshot
            ' unchanged until a save replaces it.
            dsPrintMapping_Original = dsPrintMapping.Copy
        End Set
    End Property
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            sDataPath = value
        End Set
    End Property

    Private Sub AdministrationPrintMapping_Load(sender As Object, e As EventArgs) Handles Me.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        FillMappings()
        ' The handler is attached after the first FillMappings, so only later saves or
        ' RaiseDatasetEvent calls rerun FillMappings through ProcessEvent.
        AddHandler PrintMapping_Dataset_Accepted, New AdministrationPrintMapping.PrintMapping_Dataset_AcceptedEventHandler(AddressOf ProcessEvent)
        FillLayouts()
    End Sub

    ''' <summary>
    ''' Any exception here is caught and ignored; if ReadXml fails, the Clear has not run and the
    ''' Import submenu keeps its previous items.
    ''' </summary>
    Private Sub FillLayouts()
        Try

            dsPrintLayouts = New DataSet
            ' Fixed schema: LAYOUTS holds LAYOUT elements with TEXT, BARCODE, IMAGE, SHAPE and
            ' VARIABLE children. Loading it first makes the DataSet build nested tables joined by
            ' a generated LAYOUT_Id column, which ImportVariables filters on.
            dsPrintLayouts.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LAYOUTS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LAYOUT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""TEXT"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forcedheight"" type=""xs:int"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""BARCODE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""labeltext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""symbology"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textforecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textbackcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textlocation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""barheight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""unitsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""checkdigit"" type=""xs:boolean"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""IMAGE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""sourcetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SHAPE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""shapetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""lineweight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""bordercolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""color"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""VARIABLE"">                <xs:complexType>                  <xs:attribute name=""name"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""sampletext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""type"" type=""xs:string"" default=""Normal"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />            <xs:attribute name=""height"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""width"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""dpi"" type=""xs:int"" use=""required"" />            <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />            <xs:attribute name=""revision"" type=""xs:string"" use=""optional"" default=""1"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' sDataPath is joined with no separator, so it must end with one; ReadXml also accepts
            ' a URL, so an HTTP data path works here too.
            dsPrintLayouts.ReadXml(sDataPath & "PrintLayout.xml")
            mnuImport.DropDownItems.Clear()

            For Each drLayout As DataRow In dsPrintLayouts.Tables("LAYOUT").Rows
                Dim newLayout As New ToolStripMenuItem
                newLayout.Text = drLayout("Name")
                ' The LAYOUT row rides in Tag so the shared Click handler knows which layout was
                ' chosen.
                newLayout.Tag = drLayout
                AddHandler newLayout.Click, AddressOf ImportVariables
                mnuImport.DropDownItems.Add(newLayout)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds one FIELD row per VARIABLE of the chosen layout to the selected mapping, skipping names
    ''' that mapping already has, so importing the same layout twice adds only variables that are
    ''' still missing.
    ''' </summary>
    Private Sub ImportVariables(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim drLayout As DataRow = CType(CType(sender, ToolStripMenuItem).Tag, DataRow)

        ' The key is numeric, so it is concatenated without quotes.
        Dim drVars() As DataRow = dsPrintLayouts.Tables("VARIABLE").Select("LAYOUT_Id=" & drLayout("LAYOUT_Id"))

        ' The new fields need the selected mapping's PRINTMAPPING_Id, so nothing is imported
        ' without a selection.
        If lvPrintMappings.SelectedItems.Count = 0 Then
            MsgBox("Create then Import after selecting new mapping.")
        Else
            For Each drVar As DataRow In drVars
                ' Apostrophes are doubled for the Select filter, so a name a'b is matched as
                ' variable='a''b'.
                If dsPrintMapping.Tables("FIELD").Select("PRINTMAPPING_Id=" & DirectCast(lvPrintMappings.SelectedItems(0).Tag, DataRow).Item("PRINTMAPPING_Id").ToString & " AND variable='" & drVar("name").ToString.Replace("'", "''") & "'").Length = 0 Then
                    Dim drField As DataRow = dsPrintMapping.Tables("FIELD").NewRow
                    drField("variable") = drVar("name")
                    ' The sample text becomes a literal source; sampletext 12.50 gives source
                    ' "LITERAL::12.50".
                    drField("source") = "LITERAL::" & drVar("sampletext")
                    drField("PRINTMAPPING_Id") = DirectCast(lvPrintMappings.SelectedItems(0).Tag, DataRow).Item("PRINTMAPPING_Id")
                    dsPrintMapping.Tables("FIELD").Rows.Add(drField)
                    ' Items are appended rather than refilled, which keeps lvFields in step
                    ' because it shows the same selected mapping the rows were added to.
                    Dim lviField As ListViewItem = lvFields.Items.Add(drField("variable"))
                    lviField.SubItems.Add(drField("source"))
                    lviField.Tag = drField
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Closing with no change asks nothing; No closes without saving.
    ''' </summary>
    Private Sub AdministrationPrintMapping_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If dsPrintMapping.GetXml <> dsPrintMapping_Original.GetXml Then
            Select Case MsgBox("Mapping information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    ' The form stays open after Yes if the save reports a failure, as it does
                    ' after Cancel.
                    SaveData()
                    If dsPrintMapping.GetXml <> dsPrintMapping_Original.GetXml Then
                        e.Cancel = True
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the XML matches the snapshot. On success the snapshot is replaced, so
    ''' later comparisons see no change, and the event is raised.
    ''' </summary>
    Private Sub SaveData()
        Dim bChange As Boolean = False

        If dsPrintMapping.GetXml <> dsPrintMapping_Original.GetXml Then
            ' bChange is set before writing. A local write failure exits before the event, and a
            ' failed remote write clears it.
            bChange = True

            ' "HTTP" also matches an "https" path, since only the prefix is tested.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New System.Uri(sDataPath)

                Dim sHost As String = uri.Host
                ' Uri.Port gives the scheme's default port when none is written, so the request
                ' URL always carries an explicit port.
                Dim sPort As String = uri.Port
                ' GetTempFileName creates an empty file, which WriteXml then overwrites with the
                ' dataset.
                Dim sFile As String = IO.Path.GetTempFileName
                dsPrintMapping.WriteXml(sFile)

                Dim mappingFile As New BeltaDorFile(sFile)
                mappingFile.Name = "PrintMapping.xml"
                ' Only scheme, host and port of sDataPath are kept, so PutFile is requested at the
                ' server root whatever path the data URL has; the file object travels
                ' base64-encoded in the query string.
                Dim sURL As String = uri.Scheme & "://" & sHost & ":" & sPort & "/PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(mappingFile)
                Dim dsStatus As New DataSet
                Try
                    ' Reading the reply sends the request. The first row's ResponseStatus must be
                    ' 1 for success; otherwise ObjectData holds the error text. A reply with no
                    ' table or row throws and lands in the Catch below.
                    dsStatus.ReadXml(sURL)

                    If dsStatus.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        dsPrintMapping_Original = dsPrintMapping.Copy
                    Else
                        MsgBox("Failed to write Print Mapping Dataset: " & dsStatus.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        bChange = False
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Print Mapping Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    bChange = False
                End Try

                Try
                    ' The temp file is removed whether or not the upload succeeded; a failed
                    ' delete is ignored.
                    IO.File.Delete(sFile)
                Catch ex As Exception

                End Try
            Else
                Try
                    ' The helper gets both the current and the original dataset. On an exception
                    ' the snapshot stays old and no event fires, so closing prompts again.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "PrintMapping.xml", dsPrintMapping, dsPrintMapping_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Circuit Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                dsPrintMapping_Original = dsPrintMapping.Copy
            End If
        End If

        If bChange Then
            RaiseEvent PrintMapping_Dataset_Accepted(Me, dsPrintMapping, sDataPath)
        End If

    End Sub

    ''' <summary>
    ''' One item per PRINTMAPPING row in table order, each tagged with its row; lvFields is not
    ''' touched here.
    ''' </summary>
    Private Sub FillMappings()
        lvPrintMappings.Items.Clear()

        For i As Integer = 0 To dsPrintMapping.Tables("PRINTMAPPING").Rows.Count - 1
            Dim drMapping As DataRow = dsPrintMapping.Tables("PRINTMAPPING").Rows(i)

            Dim lvItem As ListViewItem = lvPrintMappings.Items.Add(drMapping("name"))
            lvItem.Tag = dsPrintMapping.Tables("PRINTMAPPING").Rows(i)
        Next
    End Sub

    Private Sub lvPrintMappings_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.LabelEditEventArgs) Handles lvPrintMappings.AfterLabelEdit
        Try
            ' The label becomes the row's name, the value FillMappings shows and the dataset
            ' saves.
            DirectCast(lvPrintMappings.Items(e.Item).Tag, DataRow)("name") = e.Label
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lvPrintMappings_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvPrintMappings.SelectedIndexChanged
        ' Fields are shown for exactly one selected mapping; none or several clears and disables
        ' lvFields.
        If lvPrintMappings.SelectedItems.Count = 1 Then
            lvFields.Enabled = True
            FillFields()
        Else
            lvFields.Items.Clear()
            lvFields.Enabled = False
        End If
    End Sub

    Private Sub FillFields()

        ' Reads the selected mapping's id, so this runs only when exactly one mapping is selected.
        Dim drFields() As DataRow = dsPrintMapping.Tables("FIELD").Select("PRINTMAPPING_Id=" & DirectCast(lvPrintMappings.SelectedItems(0).Tag, DataRow).Item("PRINTMAPPING_Id").ToString)
        For drCnt As Integer = 0 To drFields.Length - 1

            AddFieldItem(drFields(drCnt))
        Next
    End Sub

    ''' <summary>
    ''' Column 0 shows the variable and column 1 the source; SourceChanged and AddFormat update
    ''' column 1 by index.
    ''' </summary>
    Private Sub AddFieldItem(ByVal dr As DataRow)
        Dim lvItem As ListViewItem = lvFields.Items.Add(dr("variable"))
        lvItem.SubItems.Add(dr("source"))
        lvItem.Tag = dr
    End Sub

    Private Sub mnuFields_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles mnuFields.Opening
        ' Records which list the menu opened over; the Set Source/Path item is shown only for
        ' lvFields.
        lvEditing = mnuFields.SourceControl
        If lvEditing Is lvFields Then
            mnuEditVar.Text = "Set Source/Path"
            mnuEditVar.Visible = True
        ElseIf lvEditing Is lvPrintMappings Then
            mnuEditVar.Visible = False
        End If
    End Sub

    Private Sub mnuEditVar_Click(sender As Object, e As System.EventArgs) Handles mnuEditVar.Click
        ' Editing needs exactly one selected item; an existing row is passed, so SourceChanged
        ' takes its update branch.
        If lvEditing.SelectedItems.Count = 1 Then
            Dim drSelected As DataRow = lvEditing.SelectedItems(0).Tag
            If lvEditing Is lvFields Then

                EditSource(drSelected)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The new field row is not added here. EditSource parks it in lastRow, and SourceChanged adds
    ''' it only if the picker reports a selection. Otherwise the row is never added, and
    ''' "Literal::1" is never stored.
    ''' </summary>
    Private Sub mnuAddVar_Click(sender As Object, e As System.EventArgs) Handles mnuAddVar.Click
        ' Adding a field reads the selected mapping's id, so a mapping must be selected in
        ' lvPrintMappings.
        If lvEditing Is lvFields Then
            Dim drNewField As DataRow = dsPrintMapping.Tables("FIELD").NewRow

            drNewField("PRINTMAPPING_Id") = DirectCast(lvPrintMappings.SelectedItems(0).Tag, DataRow).Item("PRINTMAPPING_Id")
            drNewField("source") = "Literal::1"
            ' The tick count gives each default name a distinct numeric suffix.
            drNewField("variable") = "NewVariable_" & Now.Ticks.ToString
            EditSource(drNewField)
        ElseIf lvEditing Is lvPrintMappings Then
            Dim drNewMapping As DataRow = dsPrintMapping.Tables("PRINTMAPPING").NewRow

            ' A cancelled or empty answer adds nothing.
            Dim sResult As String = InputBox("Enter new Print Mapping name.", "New Print Mapping", "New Mapping " & Now.Ticks.ToString)
            If sResult <> "" Then
                drNewMapping("name") = sResult

                dsPrintMapping.Tables("PRINTMAPPING").Rows.Add(drNewMapping)
                ' AcceptChanges marks rows unchanged, but the change test compares GetXml text, so
                ' the new mapping still counts as unsaved.
                dsPrintMapping.AcceptChanges()

                Dim lvItem As ListViewItem = lvPrintMappings.Items.Add(drNewMapping("name"))
                lvItem.Tag = drNewMapping
            End If

        End If
    End Sub

    ''' <summary>
    ''' A Nothing row is replaced by a fresh detached FIELD row for the selected mapping. The row is
    ''' kept in lastRow and the picker opened; its choice arrives later through SourceChanged.
    ''' </summary>
    Private Sub EditSource(ByVal dr As DataRow)
        If dr Is Nothing Then
            dr = dsPrintMapping.Tables("FIELD").NewRow
            dr("PRINTMAPPING_Id") = DirectCast(lvPrintMappings.SelectedItems(0).Tag, DataRow).Item("PRINTMAPPING_Id")
        End If
        lastRow = dr
        Dim newTagPicker As New AdministrationUniversalTagPicker
        AddHandler newTagPicker.OnSelection, AddressOf SourceChanged
        ' Each call creates a new picker with its own handler, all reporting to the same
        ' SourceChanged.
        newTagPicker.DisplayForm(DataPath)

    End Sub

    ''' <summary>
    ''' Shared between EditSource and SourceChanged; it holds only the most recent row sent to a
    ''' picker.
    ''' </summary>
    Private lastRow As DataRow

    ''' <summary>
    ''' An attached row with one selected field updates that item's text and row. A detached row
    ''' gets the tag as source and is added to FIELD and to lvFields. The update branch writes to
    ''' the selected item's row, not to lastRow.
    ''' </summary>
    Private Sub SourceChanged(ByVal tag As String)
        If lastRow.RowState <> DataRowState.Detached AndAlso lvFields.SelectedItems.Count = 1 Then
            lvFields.SelectedItems(0).SubItems(1).Text = tag
            lvFields.SelectedItems(0).Tag("source") = tag
        Else
            lastRow("source") = tag
            dsPrintMapping.Tables("FIELD").Rows.Add(lastRow)

            AddFieldItem(lastRow)
        End If
    End Sub

    Private Sub lvFields_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.LabelEditEventArgs) Handles lvFields.AfterLabelEdit
        Try
            ' Renames the field's variable in the dataset, the name matched by ImportVariables'
            ' duplicate check.
            DirectCast(lvFields.Items(e.Item).Tag, DataRow)("variable") = e.Label
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDeleteVar_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteVar.Click
        If lvEditing.SelectedItems.Count > 0 Then
            ' Walking backwards keeps the remaining SelectedItems indexes valid while items are
            ' removed; the same code deletes mappings or fields, depending on lvEditing.
            For i As Integer = lvEditing.SelectedItems.Count - 1 To 0 Step -1
                Dim lvItem As ListViewItem = lvEditing.SelectedItems(i)
                Dim dr As DataRow = lvItem.Tag
                ' Rows.Remove takes the row out of its table entirely, so it vanishes from GetXml
                ' and the deletion counts as a change.
                dr.Table.Rows.Remove(dr)

                lvEditing.Items.Remove(lvItem)
            Next
        End If
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    Private Sub OpenExpressionDesignerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenExpressionDesignerToolStripMenuItem.Click
        If lvFields.SelectedItems.Count = 1 Then
            Dim expr As String = lvFields.SelectedItems(0).SubItems(1).Text
            ' The designer gets the field's current source text and
            ' AdministrationPrintCondition.parse; it is shown modeless, so this form stays usable.
            Dim xd As New MibeNix.ExpressionDesigner(expr, AdministrationPrintCondition.parse)

            xd.Show()
        End If
    End Sub

    Private Sub AddFormatToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddFormatToolStripMenuItem.Click
        If lvFields.SelectedItems.Count = 1 Then
            Dim expr As String = lvFields.SelectedItems(0).SubItems(1).Text
            Dim format As String = InputBox("Enter FORMAT string, ex: 0.##")
            If Not String.IsNullOrWhiteSpace(format) Then
                ' Wraps the current source; source X with format 0.## becomes "FORMAT(X,
                ' LITERAL::0.##)", and applying it again nests a second FORMAT around it.
                Dim newExpr As String = String.Format("FORMAT({0}, LITERAL::{1})", expr, format)
                lvFields.SelectedItems(0).SubItems(1).Text = newExpr
                lvFields.SelectedItems(0).Tag("source") = newExpr
            End If
        End If
    End Sub
End Class
