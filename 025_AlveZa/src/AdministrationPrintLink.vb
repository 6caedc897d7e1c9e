' Windows form for editing print links, where each row of the PRINTLINK table ties a layout and a
' mapping to a printer with paper, resolution, margin, orientation, alignment, scaling and copy
' settings. The caller sets the print link dataset and data path before the form loads. Load then
' reads the layout and mapping files from that path, fills the combo boxes and lists every link
' row, keeping each DataRow in its list item's Tag. Selecting one link copies its row into the
' controls under the bFormChanging guard, and every later control change is written back to that
' row by UpdatePrintLink. SaveData writes the whole dataset, locally or to an HTTP PutFile
' service, when its XML differs from the baseline copy. The preview button renders the link's
' layout with sample text and shows it in a PrintPreviewDialog.
Imports BeltadorLookup
Imports TorveTro
Imports AlveZa.Global
Imports System.Drawing.Printing

Public Class AdministrationPrintLink

    ''' <summary>
    ''' Folder or http URL the data files live under; file names are appended to it directly, so a
    ''' folder path needs its trailing separator.
    ''' </summary>
    Private sDataPath As String
    ''' <summary>
    ''' Row handed in by DisplayDialog; only cmdOK_Click writes to it.
    ''' </summary>
    Private drPrintLink As DataRow
    Private dsPrintLink As DataSet
    ''' <summary>
    ''' Deep copy taken when the dataset is assigned and after each successful save; comparing its
    ''' GetXml with the live dataset's is how unsaved edits are detected.
    ''' </summary>
    Private dsPrintLink_Original As DataSet
    ''' <summary>
    ''' While True, UpdatePrintLink ignores control events, so filling the controls from a row does
    ''' not write the same values straight back into it.
    ''' </summary>
    Private bFormChanging As Boolean = False
    ''' <summary>
    ''' Layouts and mappings read from the data path in Load; they feed cboLayout and cboMapping,
    ''' and cmdPreview_Click looks layouts up by name here.
    ''' </summary>
    Private dsPrintLayouts, dsPrintMappings As DataSet
    Public Event PrintLink_Dataset_Accepted(sender As Object, dsPrintLink As DataSet, sDataPath As String)
    ''' <summary>
    ''' Lets other code raise PrintLink_Dataset_Accepted with its own arguments, the same event
    ''' SaveData raises after a changed dataset is written.
    ''' </summary>
    Public Sub RaiseDatasetEvent(sender As Object, dsPrintLink As DataSet, sDataPath As String)
        RaiseEvent PrintLink_Dataset_Accepted(sender, dsPrintLink, sDataPath)
    End Sub
    ''' <summary>
    ''' Subscribed to this form's own PrintLink_Dataset_Accepted in Load, so each save reassigns the
    ''' dataset and path from the event arguments and then calls FillForm.
    ''' </summary>
    Private Sub ProcessEvent(sender As Object, dsPrintLink As DataSet, sDataPath As String)
        Me.dsPrintLink = dsPrintLink
        Me.sDataPath = sDataPath
        FillForm()
    End Sub
    ''' <summary>
    ''' Raised by cmdOK_Click once the three required selections have been written into drPrintLink.
    ''' </summary>
    Public Event PrintLinkDataRowAccepted(sender As Object, drPrintLink As DataRow)
    ''' <summary>
    ''' Shared by cmdPreview_Click, which sets printer and page settings on it, and by PrePrint and
    ''' ShowPrintPreview, which handle its BeginPrint and PrintPage events.
    ''' </summary>
    WithEvents myPrintpPreviewDocument As New PrintDocument
    Public Property PrintLinkDataset() As DataSet
        Get
            Return dsPrintLink
        End Get
        Set(ByVal Value As DataSet)

            dsPrintLink = Value
            ' Assigning a dataset also resets the baseline, so it starts with no unsaved changes;
            ' this must happen before Load, which reads its PRINTLINK table.
            dsPrintLink_Original = dsPrintLink.Copy
        End Set
    End Property

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(ByVal Value As String)

            sDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the path and row before showing the form modally, so Load and cmdOK_Click can use
    ''' them; the call returns only when the form closes.
    ''' </summary>
    Public Sub DisplayDialog(sDataPath As String, drPrintLink As DataRow)
        Me.sDataPath = sDataPath
        Me.drPrintLink = drPrintLink
        Me.ShowDialog()

    End Sub
    Private Sub FillForm()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' All three combos need a selection; otherwise the user is told and the row is left
        ' untouched.
        If Me.cboLayout.SelectedIndex < 0 OrElse Me.cboMapping.SelectedIndex < 0 OrElse Me.cboPrinter.SelectedIndex < 0 Then
            MsgBox("Please select a Layout, a Mapping, and a Printer.", vbOKOnly Or MsgBoxStyle.Information, "All items are required")
            Exit Sub
        End If
        ' Layout and mapping are stored by their display text and the printer by its value, so the
        ' two fixed printer entries store DSESaveOnly or NOTAVAILABLE.
        drPrintLink("Layout") = CType(Me.cboLayout.SelectedItem, ObjectComboItem).Display
        drPrintLink("Mapping") = CType(Me.cboMapping.SelectedItem, ObjectComboItem).Display
        drPrintLink("Printer") = CType(Me.cboPrinter.SelectedItem, ObjectComboItem).Value
        drPrintLink("Copies") = Integer.Parse(Me.udCopies.Value.ToString)
        ' Raising the event does not close the form.
        RaiseEvent PrintLinkDataRowAccepted(Me, drPrintLink)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing goes through AdministrationPrintLink_FormClosing, which may still offer to save
        ' or cancel the close.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Rebuilds the paper and resolution lists for the newly chosen printer and preselects the
    ''' entries matching the selected link's saved PAPERNAME and RESOLUTION. A new PrintDocument is
    ''' used only to query that printer's settings by name.
    ''' </summary>
    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPrinter.SelectedIndexChanged

        ' The items are PaperSize objects, so both members point at their PaperName property.
        cboPaper.DisplayMember = "PaperName"
        cboPaper.ValueMember = "PaperName"
        cboPaper.Items.Clear()

        ' Needs a selected link in the list view; its row supplies the saved names to preselect.
        Dim savedDataRow As DataRow = Me.lvPrintLink.SelectedItems(0).Tag
        Dim MyPrintDocument As New Printing.PrintDocument
        Try
            MyPrintDocument.PrinterSettings.PrinterName = CType(cboPrinter.SelectedItem, ObjectComboItem).Value
        Catch ex As NullReferenceException
            ' Mono throws here for a printer it does not have (Save Only, Printer Not Present); the
            ' name is taken all the same, as on Windows.
        End Try
        ' A link being loaded keeps the guard set after this returns.
        Dim bWasChanging As Boolean = Me.bFormChanging
        ' Held True while the lists are refilled so the paper and resolution selection changes are
        ' not copied into the row by UpdatePrintLink.
        Me.bFormChanging = True
        ' Mono gives no paper sizes or resolutions for such a printer (InvalidPrinterException);
        ' both lists then stay empty.
        Try
        'While the printer settings have selected the pl's printer,
        'we can set the paper combobox and the resolution combobox.
        'We use these printer settings to set these comboboxes
        'because the underlying printer methods don't
        'return the correct values.
        For i As Integer = 0 To MyPrintDocument.PrinterSettings.PaperSizes.Count - 1
            Dim idxInserted As Integer = cboPaper.Items.Add(MyPrintDocument.PrinterSettings.PaperSizes(i))
            ' Matching by name picks the saved paper, e.g. a row with PAPERNAME Letter selects the
            ' printer's Letter entry; with no match cboPaper keeps no selection.
            If savedDataRow("PAPERNAME") = MyPrintDocument.PrinterSettings.PaperSizes(i).PaperName Then
                cboPaper.SelectedIndex = idxInserted
            End If
        Next i
        Catch ex As InvalidPrinterException
        End Try
        'Set this printer's possible resolutions now.
        cboResolution.Items.Clear()
        cboResolution.DisplayMember = "Display"
        cboResolution.ValueMember = "Value"
        Try
        ' One item is added per pass after the list was cleared, so the loop index i is also the
        ' new item's index in cboResolution.
        For i As Integer = 0 To MyPrintDocument.PrinterSettings.PrinterResolutions.Count - 1
            Dim pr As System.Drawing.Printing.PrinterResolution = MyPrintDocument.PrinterSettings.PrinterResolutions(i)
            If pr.Kind = Drawing.Printing.PrinterResolutionKind.Custom Then
                ' Custom resolutions are keyed as "X,Y", e.g. 300 by 300 shows as "300 Horizontal,
                ' 300 Vertical" with value "300,300"; cmdPreview_Click matches RESOLUTION against
                ' the same form.
                cboResolution.Items.Add(New ObjectComboItem((pr.X) & " Horizontal, " & (pr.Y) & " Vertical", (pr.X) & "," & (pr.Y)))
                If CType(cboResolution.Items(i), ObjectComboItem).Value = savedDataRow("RESOLUTION") Then
                    cboResolution.SelectedIndex = i
                End If
            Else
                ' Preset kinds use the enum name as both text and value, so a stored RESOLUTION
                ' holds either such a name or an "X,Y" pair.
                cboResolution.Items.Add(New ObjectComboItem(pr.Kind.ToString, pr.Kind.ToString))
                If savedDataRow("RESOLUTION") = pr.Kind.ToString Then
                    cboResolution.SelectedIndex = i
                End If
            End If
            pr = Nothing
        Next
        Catch ex As InvalidPrinterException
        End Try
        ' Restoring rather than clearing keeps the guard set when SetPrintLinkDetails caused this
        ' change.
        Me.bFormChanging = bWasChanging

    End Sub

    Private Sub cboPaper_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPaper.SelectedIndexChanged
        ' PaperSize dimensions are in hundredths of an inch; dividing by 100 gives inches, e.g.
        ' 850 by 1100 becomes 8.5 wide by 11 high.
        Me.udPaperHeight.Value = CDec((CType(cboPaper.SelectedItem, PaperSize).Height) / 100)
        Me.udPaperWidth.Value = CDec((CType(cboPaper.SelectedItem, PaperSize).Width) / 100)
        ' Only with the first paper entry selected are the height and width boxes editable; any
        ' other entry fixes them to its size.
        Me.udPaperHeight.Enabled = cboPaper.SelectedIndex = 0
        Me.udPaperWidth.Enabled = cboPaper.SelectedIndex = 0
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub
    ''' <summary>
    ''' Writes the dataset only when its XML differs from the baseline, then raises
    ''' PrintLink_Dataset_Accepted. An http data path sends the file to the server's PutFile
    ''' endpoint; any other path goes through WriteDatasetWithBackup with both the current and
    ''' original datasets.
    ''' </summary>
    Private Sub SaveData()

        Dim bUpdated As Boolean = False
        If Not Me.dsPrintLink.GetXml = Me.dsPrintLink_Original.GetXml Then
            bUpdated = True
            ' Upper-casing makes the scheme check case-insensitive, so a path starting with http
            ' or HTTP takes the upload branch.
            If sDataPath.ToUpper.StartsWith("HTTP") Then

                ' Only host and port are kept from the path, and the request is rebuilt against
                ' PutFile; Uri.Port gives the scheme default, 80, when the path names none.
                Dim uri As New Uri(sDataPath)
                Dim sHost As String = uri.Host
                Dim lPort As String = uri.Port

                ' The dataset goes to a temporary file first so it can be wrapped in a
                ' BeltaDorFile and carried in the query string.
                Dim tempFile As String = IO.Path.GetTempFileName
                Me.dsPrintLink.WriteXml(tempFile)
                Dim fileTag As New BeltaDorFile(tempFile)
                ' The name set here is what the server receives, not the random temp file name.
                fileTag.Name = "PrintLink.xml"

                ' The wrapped file is serialized to Base64 and sent as the File query value.
                Dim sUrl As String = "http://" + sHost + ":" + lPort + "/PutFile?File=" + AlveZa.Global.Functions.SerializeToBase64(fileTag)
                Dim dsS As New DataSet
                Try
                    ' ReadXml on a URL sends the request and parses the reply as a dataset; a
                    ' ResponseStatus of 1 in the first row means the write succeeded, and the
                    ' baseline moves up to the saved state.
                    dsS.ReadXml(sUrl)
                    If dsS.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        Me.dsPrintLink_Original = Me.dsPrintLink.Copy
                    Else
                        ' On any other status the baseline stays as it was, so the form still sees
                        ' unsaved changes; ObjectData carries the server's message.
                        MsgBox("Failed to write Print Link Dataset: " & dsS.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ev As Exception
                    MsgBox("Failed to write Print Link Dataset: " & ev.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whether or not the upload worked; a failed delete is
                ' ignored.
                Try
                    IO.File.Delete(tempFile)
                Catch ex As Exception
                End Try

            Else

                Try
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "PrintLink.xml", Me.dsPrintLink, Me.dsPrintLink_Original)
                Catch ex As Exception
                    ' Leaving here skips both the baseline update and the event, so the changes
                    ' stay pending.
                    MsgBox("Operation Aborted, Error saving Print Link Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                ' Only after a successful local write does the baseline match the dataset again.
                Me.dsPrintLink_Original = Me.dsPrintLink.Copy

            End If
        End If
        ' bUpdated is set whenever a difference was found, so the event follows both branches
        ' except when the local write threw.
        If bUpdated Then
            RaiseEvent PrintLink_Dataset_Accepted(Me, Me.dsPrintLink, Me.sDataPath)
        End If
    End Sub


    ''' <summary>
    ''' Prompts only when the XML differs from the baseline. Yes saves, and keeps the form open if
    ''' the save did not bring the two back in line; No closes and drops the edits; Cancel keeps the
    ''' form open.
    ''' </summary>
    Private Sub AdministrationPrintLink_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.dsPrintLink.GetXml = Me.dsPrintLink_Original.GetXml Then
            Dim ReturnValue As MsgBoxResult = MsgBox("Print Link information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If ReturnValue = MsgBoxResult.Yes Then
                SaveData()
                ' SaveData moves the baseline only on success, so a remaining difference means the
                ' save failed.
                If Not Me.dsPrintLink.GetXml = Me.dsPrintLink_Original.GetXml Then e.Cancel = True
            ElseIf ReturnValue = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub lvPrintLink_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvPrintLink.SelectedIndexChanged
        ' Details appear only for exactly one selected link; none or several clear the name and
        ' disable the editors.
        If Me.lvPrintLink.SelectedItems.Count = 1 Then
            SetPrintLinkDetails()
        Else
            txtName.Text = ""
            txtName.Enabled = False
            cboLayout.Enabled = False
            cboMapping.Enabled = False
            cboPrinter.Enabled = False
            cboPaper.Enabled = False
            cboOrientation.Enabled = False
            udPaperHeight.Enabled = False
            udPaperWidth.Enabled = False
            cboAlignment.Enabled = False
            udCopies.Enabled = False
            cboResolution.Enabled = False
            cboMargins.Enabled = False
            cboLandscape.Enabled = False
            udAbsoluteXPos.Enabled = False
            udAbsoluteYPos.Enabled = False
            cboColor.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the selected link's row into the controls. The guard is set first so the many change
    ''' events raised here do not write back into the row through UpdatePrintLink.
    ''' </summary>
    Private Sub SetPrintLinkDetails()
        Me.bFormChanging = True
        Dim dr As DataRow = Me.lvPrintLink.SelectedItems(0).Tag
        Me.txtName.Enabled = True
        Me.txtName.Text = dr("NAME")
        Me.udPaperHeight.Enabled = True
        Me.udPaperHeight.Value = dr("PAPERHEIGHT")
        Me.udPaperWidth.Enabled = True
        Me.udPaperWidth.Value = dr("PAPERWIDTH")
        Me.udCopies.Enabled = True
        Me.udCopies.Value = dr("COPIES")
        Me.cboLayout.Enabled = True
        ' Layout and mapping are matched against each item's Value; with no match the previous
        ' selection stays.
        For i2 As Integer = 0 To Me.cboLayout.Items.Count - 1
            If CType(Me.cboLayout.Items(i2), ObjectComboItem).Value = dr("LAYOUT") Then
                Me.cboLayout.SelectedIndex = i2
                Exit For
            End If
        Next

        Me.cboColor.Enabled = True
        ' Color entries are ordered True first, index 0 for True and 1 for False; cboLandscape
        ' uses the same order below.
        If CBool(dr("COLOR")) Then
            Me.cboColor.SelectedIndex = 0
        Else
            Me.cboColor.SelectedIndex = 1
        End If
        Me.cboMapping.Enabled = True
        For i2 As Integer = 0 To Me.cboMapping.Items.Count - 1
            If CType(Me.cboMapping.Items(i2), ObjectComboItem).Value = dr("MAPPING") Then
                Me.cboMapping.SelectedIndex = i2
                Exit For
            End If
        Next
        Me.cboAlignment.Enabled = True
        For i2 As Integer = 0 To Me.cboAlignment.Items.Count - 1
            If CType(Me.cboAlignment.Items(i2), ComboItem).Value = dr("PAPERFIT") Then
                Me.cboAlignment.SelectedIndex = i2
                Exit For
            End If
        Next
        Me.cboLandscape.Enabled = True
        Me.cboLandscape.SelectedIndex = If(CBool(dr("LANDSCAPE")), 0, 1)
        Me.cboOrientation.Enabled = True
        ' The index is the rotation in quarter turns, e.g. ROTATION 270 gives 270 / 90 = 3, the
        ' fourth entry.
        Me.cboOrientation.SelectedIndex = CInt(dr("ROTATION") / 90)

        Me.cboPaper.Enabled = True
        Me.cboResolution.Enabled = True
        Me.cboMargins.Enabled = True
        'set margin listbox
        If dr("MARGINS") = "Hardware" Then
            Me.cboMargins.SelectedIndex = 0
        Else
            Me.cboMargins.SelectedIndex = 1
        End If
        'set combobox items
        Me.cboPrinter.Enabled = True
        ' Index 1 is the fixed Printer Not Present entry added in Load; it stays selected when the
        ' row's PRINTER matches no listed printer.
        Me.cboPrinter.SelectedIndex = 1
        'set printer
        For i2 As Integer = 0 To Me.cboPrinter.Items.Count - 1
            ' Selecting the printer fires cboPrinter_SelectedIndexChanged, which refills the paper
            ' and resolution lists and preselects the row's saved entries.
            If CType(Me.cboPrinter.Items(i2), ObjectComboItem).Value = dr("PRINTER") Then
                Me.cboPrinter.SelectedIndex = i2
                ' The guard is set again so the remaining assignments do not reach
                ' UpdatePrintLink.
                Me.bFormChanging = True
                Exit For
            End If
        Next


        ' When no paper matched the saved name but the printer lists sizes, the first one is
        ' selected.
        If Me.cboPaper.SelectedIndex = -1 AndAlso Me.cboPaper.Items.Count >= 1 Then Me.cboPaper.SelectedIndex = 0

        ' X and Y positions are loaded and enabled only for Absolute alignment; otherwise those
        ' boxes keep their current state and values.
        If DirectCast(dr("PAPERFIT"), Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles) = Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Absolute Then
            Me.udAbsoluteXPos.Enabled = True
            Me.udAbsoluteYPos.Enabled = True

            Me.udAbsoluteXPos.Value = dr("XPOS")
            Me.udAbsoluteYPos.Value = dr("YPOS")

        End If
        ' A null scale flag in the row shows as unchecked.
        If dr("SCALEHORIZONTAL") Is DBNull.Value Then
            Me.chkScaleHorizontal.Checked = False
        Else
            Me.chkScaleHorizontal.Checked = dr("SCALEHORIZONTAL")
        End If
        If dr("SCALEVERTICAL") Is DBNull.Value Then
            Me.chkScaleVertical.Checked = False
        Else
            Me.chkScaleVertical.Checked = dr("SCALEVERTICAL")
        End If

        ' From here on, control changes write to the row again.
        Me.bFormChanging = False

    End Sub

    ''' <summary>
    ''' Runs when the form is first shown; sDataPath and the print link dataset must already be set.
    ''' </summary>
    Private Sub AdministrationPrintLink_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        ' The guard stays set while the combos and list are filled so the resulting events write
        ' nothing.
        Me.bFormChanging = True

        Me.dsPrintLayouts = New DataSet
        Dim xmlLayoutSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LAYOUTS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LAYOUT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""TEXT"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forcedheight"" type=""xs:int"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""BARCODE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""labeltext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""symbology"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textforecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textbackcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textlocation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""barheight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""unitsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""checkdigit"" type=""xs:boolean"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""IMAGE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""sourcetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SHAPE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""shapetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""lineweight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""bordercolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""color"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""VARIABLE"">                <xs:complexType>                  <xs:attribute name=""name"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""sampletext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""type"" type=""xs:string"" default=""Normal"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />            <xs:attribute name=""height"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""width"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""dpi"" type=""xs:int"" use=""required"" />            <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />            <xs:attribute name=""revision"" type=""xs:string"" use=""optional"" default=""1"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
        ' Loading the schema before the data gives the tables the typed columns it declares, e.g.
        ' dpi as an integer, which ShowPrintPreview divides by.
        Me.dsPrintLayouts.ReadXmlSchema(New System.IO.StringReader(xmlLayoutSchema))
        Me.dsPrintLayouts.ReadXml(Me.sDataPath & "PrintLayout.xml")
        Me.dsPrintMappings = New DataSet
        Dim sSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PRINTMAPPINGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PRINTMAPPING"">          <xs:complexType>            <xs:sequence>              <xs:element maxOccurs=""unbounded"" name=""FIELD"">                <xs:complexType>                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""variable"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
        Me.dsPrintMappings.ReadXmlSchema(New System.IO.StringReader(sSchema))
        Me.dsPrintMappings.ReadXml(Me.sDataPath & "PrintMapping.xml")
        'Fill the combo boxes
        AlveZa.Global.Functions.FillObjectCombo(Me.cboMapping, Me.dsPrintMappings.Tables("PRINTMAPPING").Select, "")
        AlveZa.Global.Functions.FillObjectCombo(Me.cboLayout, Me.dsPrintLayouts.Tables("LAYOUT").Select, "")

        AlveZa.Global.Functions.FillEnumCombo(Me.cboAlignment, CType(0, Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles), 0)
        Me.cboPrinter.DisplayMember = "Display"
        Me.cboPrinter.ValueMember = "Value"
        ' The two fixed entries always take indexes 0 and 1, ahead of installed printers;
        ' SetPrintLinkDetails relies on index 1 being Printer Not Present.
        Me.cboPrinter.Items.Add(New ObjectComboItem("Save Only (not printed)", "DSESaveOnly"))
        Me.cboPrinter.Items.Add(New ObjectComboItem("Printer Not Present", "NOTAVAILABLE"))

        ' Installed printers use their name as both text and value, matching what PRINTER stores.
        For i As Integer = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            Me.cboPrinter.Items.Add(New ObjectComboItem(System.Drawing.Printing.PrinterSettings.InstalledPrinters(i), System.Drawing.Printing.PrinterSettings.InstalledPrinters(i)))
        Next
        For x As Integer = 0 To Me.dsPrintLink.Tables("PRINTLINK").Rows.Count - 1
            Dim drPrintLink As DataRow = Me.dsPrintLink.Tables("PRINTLINK").Rows(x)
            ' Each list item carries its DataRow in Tag; the handlers read the row from there
            ' rather than looking it up.
            CType(lvPrintLink.Items.Add(drPrintLink("NAME")), ListViewItem).Tag = Me.dsPrintLink.Tables("PRINTLINK").Rows(x)
        Next
        Me.bFormChanging = False
        ' Hooks ProcessEvent to this form's own event so each save refreshes the held dataset and
        ' path.
        AddHandler PrintLink_Dataset_Accepted, AddressOf ProcessEvent
    End Sub

    ''' <summary>
    ''' Copies the editors' values into the selected link's row. It runs on any change of the listed
    ''' controls, but acts only with exactly one link selected and the bFormChanging guard clear.
    ''' </summary>
    Private Sub UpdatePrintLink(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMapping.SelectedIndexChanged, cboOrientation.SelectedIndexChanged, cboLayout.SelectedIndexChanged, udCopies.ValueChanged, udPaperHeight.ValueChanged, udPaperWidth.ValueChanged, cboPaper.SelectedIndexChanged, cboAlignment.SelectedIndexChanged, udAbsoluteXPos.ValueChanged, udAbsoluteYPos.ValueChanged, txtName.TextChanged, chkScaleHorizontal.CheckedChanged, chkScaleVertical.CheckedChanged, cboColor.SelectedIndexChanged, cboResolution.SelectedIndexChanged, cboMargins.SelectedIndexChanged, cboLandscape.SelectedIndexChanged, cboPrinter.SelectedIndexChanged
        If Not bFormChanging AndAlso Me.lvPrintLink.SelectedItems.Count = 1 Then
            Dim dr As DataRow = Me.lvPrintLink.SelectedItems(0).Tag
            'This must be done before other items because it affects the event triggered by changing the index of the PL selection listview
            dr("NAME") = Me.txtName.Text
            ' The list item's text follows the name as it is typed.
            lvPrintLink.SelectedItems(0).SubItems(0).Text = Me.txtName.Text
            If Not Me.cboLayout.SelectedItem Is Nothing Then
                dr("LAYOUT") = CType(Me.cboLayout.SelectedItem, ObjectComboItem).Value
            End If
            If Not Me.cboMapping.SelectedItem Is Nothing Then
                dr("MAPPING") = CType(Me.cboMapping.SelectedItem, ObjectComboItem).Value
            End If
            If Not Me.cboPrinter.SelectedItem Is Nothing Then
                Dim printerName = CType(Me.cboPrinter.SelectedItem, ObjectComboItem).Value

                ' The Printer Not Present entry never overwrites PRINTER, so a link whose printer
                ' is missing here keeps its stored name.
                If Not printerName = "NOTAVAILABLE" Then
                    dr("PRINTER") = printerName
                End If
            End If
            If Not Me.cboPrinter.SelectedItem Is Nothing Then
                ' Copies are written only when a printer is selected; Convert.ToInt32 rounds
                ' halves to even, e.g. 2.5 becomes 2.
                dr("COPIES") = Convert.ToInt32(Me.udCopies.Value)
            End If

            If Me.cboResolution.SelectedIndex > -1 Then
                dr("RESOLUTION") = CType(Me.cboResolution.SelectedItem, ObjectComboItem).Value
            End If
            If Me.cboMargins.SelectedIndex = 0 Then
                dr("MARGINS") = "Hardware"
            Else
                dr("MARGINS") = "Software"
            End If

            'Set paper size by name so that PL "knows" paper name.
            If Me.cboPaper.SelectedIndex > -1 Then

                dr("PAPERNAME") = CType(Me.cboPaper.SelectedItem, System.Drawing.Printing.PaperSize).PaperName

            ElseIf Me.cboPrinter.SelectedItem Is Nothing OrElse Not CType(Me.cboPrinter.SelectedItem, ObjectComboItem).Value = "NOTAVAILABLE" Then

                ' With no paper selected the name is cleared, unless Printer Not Present is
                ' chosen, in which case the stored name is kept.
                dr("PAPERNAME") = ""

            End If
            dr("PAPERHEIGHT") = Me.udPaperHeight.Value
            dr("PAPERWIDTH") = Me.udPaperWidth.Value
            ' Orientation items are the angles as text, e.g. "180" is stored as 180; CBool on the
            ' landscape item below needs text such as True or False.
            dr("ROTATION") = Integer.Parse(Me.cboOrientation.SelectedItem.ToString)
            dr("PAPERFIT") = CType(Me.cboAlignment.SelectedItem, ComboItem).Value
            dr("LANDSCAPE") = CBool(Me.cboLandscape.SelectedItem.ToString)
            ' This replaces the Hardware or Software value set above with the selected margin
            ' item's text.
            dr("MARGINS") = Me.cboMargins.SelectedItem.ToString
            dr("COLOR") = If(Me.cboColor.SelectedIndex = 0, True, False)


            ' Alignment value 0 enables the X and Y boxes; any other value disables them.
            If CType(Me.cboAlignment.SelectedItem, ComboItem).Value = 0 Then
                Me.udAbsoluteYPos.Enabled = True
                Me.udAbsoluteXPos.Enabled = True
            Else
                Me.udAbsoluteXPos.Enabled = False
                Me.udAbsoluteYPos.Enabled = False
            End If

            ' Positions are written only while the boxes are enabled, so other alignments keep the
            ' stored XPOS and YPOS.
            If Me.udAbsoluteXPos.Enabled = True Then
                dr("XPOS") = Me.udAbsoluteXPos.Value
                dr("YPOS") = Me.udAbsoluteYPos.Value
            End If
            dr("SCALEVERTICAL") = Me.chkScaleVertical.Checked
            dr("SCALEHORIZONTAL") = Me.chkScaleHorizontal.Checked

        End If

    End Sub
    'This is called from the print preview dialog (ie the printer control in the preview dialog)
    'and from the print dialog (ie the pring control brings up a printer setup diaglo)
    'We want to be able to distinguish these calls.
    Dim xPos_PrintPreview As Integer = 0
    ''' <summary>
    ''' Class-level placement offsets in hundredths of an inch, set by ShowPrintPreview on each page
    ''' for the recognised alignments.
    ''' </summary>
    Dim yPos_PrintPreview As Integer = 0
    ''' <summary>
    ''' Rendered layout bitmap, made and rotated in cmdPreview_Click and drawn by ShowPrintPreview.
    ''' </summary>
    Private myPrintPreviewBitmap As Bitmap
    ''' <summary>
    ''' Link and layout rows of the current preview; ShowPrintPreview reads margins, alignment,
    ''' scaling and dpi from them.
    ''' </summary>
    Private drPrintPreviewLinkRow, drPrintPreviewLayoutRow As DataRow
    ''' <summary>
    ''' Recorded in PrePrint so each page can tell a preview from a real print.
    ''' </summary>
    Private myPrintAction As Printing.PrintAction

    ''' <summary>
    ''' Builds the preview for the first selected link: renders its layout with sample text, applies
    ''' the link's printer, paper, resolution, orientation and color to the shared PrintDocument,
    ''' then opens a PrintPreviewDialog over it.
    ''' </summary>
    Private Sub cmdPreview_Click(sender As System.Object, e As System.EventArgs) Handles cmdPreview.Click
        If Me.lvPrintLink.SelectedItems.Count = 0 Then
            Exit Sub
        Else
            drPrintPreviewLinkRow = Me.lvPrintLink.SelectedItems(0).Tag
        End If

        ' Single quotes are doubled for the Select filter, so a name like Bin's Tag becomes
        ' 'Bin''s Tag'; the first matching layout row is used.
        Dim drSelected() As DataRow = dsPrintLayouts.Tables("LAYOUT").Select("name='" & Me.drPrintPreviewLinkRow("LAYOUT").ToString.Replace("'", "''") & "'")
        Dim prDocument As BeltadorPrintLayout = New BeltadorPrintLayout(drSelected(0))
        Me.drPrintPreviewLayoutRow = drSelected(0)

        ' Sample text is applied before rendering so the variables show their sample values in the
        ' bitmap.
        prDocument.Variables.ApplySampleText()

        Me.myPrintPreviewBitmap = prDocument.Render
        ''set the printer name and the printer settings.
        Try
            ' The name comes straight from the row, so it can also be one of the fixed DSESaveOnly
            ' or NOTAVAILABLE values.
            Me.myPrintpPreviewDocument.PrinterSettings.PrinterName = drPrintPreviewLinkRow("PRINTER")
        Catch ex As NullReferenceException
            ' Mono, for a printer it does not have: see cboPrinter_SelectedIndexChanged.
        End Try
        Try
        'first set the PRINTER settings
        '1. select the appropriate paper size
        For Each itm As System.Drawing.Printing.PaperSize In Me.myPrintpPreviewDocument.PrinterSettings.PaperSizes
            ' Paper is matched by name; with no match the document keeps its default paper size.
            If CType(itm, Drawing.Printing.PaperSize).PaperName = Me.drPrintPreviewLinkRow("PAPERNAME") Then
                Me.myPrintpPreviewDocument.DefaultPageSettings.PaperSize = itm
                Exit For
            End If
        Next
        '3. set the resolution
        Dim myResString As String = ""
        ' Each resolution is turned into the same text cboPrinter_SelectedIndexChanged stores,
        ' "X,Y" for custom and the kind name otherwise, and compared with RESOLUTION.
        For Each myRes As System.Drawing.Printing.PrinterResolution In Me.myPrintpPreviewDocument.PrinterSettings.PrinterResolutions
            If myRes.Kind = Drawing.Printing.PrinterResolutionKind.Custom Then
                myResString = myRes.X & "," & myRes.Y
            Else
                myResString = myRes.Kind.ToString
            End If
            If myResString = Me.drPrintPreviewLinkRow("RESOLUTION") Then
                Me.myPrintpPreviewDocument.DefaultPageSettings.PrinterResolution = myRes
                Exit For
            End If
        Next
        Catch ex As InvalidPrinterException
        End Try
        ''set the page settings 4 layout, color, margins
        '4 landscape
        Me.myPrintpPreviewDocument.DefaultPageSettings.Landscape = CBool(Me.drPrintPreviewLinkRow("LANDSCAPE"))
        'color
        Me.myPrintpPreviewDocument.DefaultPageSettings.Color = CBool(Me.drPrintPreviewLinkRow("COLOR"))

        ' Only 90, 180 and 270 rotate the bitmap; 0 or any other value leaves it as rendered.
        Dim val As Object = Me.drPrintPreviewLinkRow("ROTATION")
        If val = 90 Then
            Me.myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
        ElseIf val = 180 Then
            Me.myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
        ElseIf val = 270 Then
            Me.myPrintPreviewBitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End If
        ' Showing the dialog prints to preview, which runs PrePrint and then ShowPrintPreview;
        ' printing from the dialog runs both again with a different PrintAction.
        Dim Ppv As New PrintPreviewDialog
        Ppv.WindowState = FormWindowState.Normal
        Ppv.StartPosition = FormStartPosition.CenterScreen
        Ppv.Document = Me.myPrintpPreviewDocument
        Ppv.ShowDialog()

    End Sub

    Private Sub PrePrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles myPrintpPreviewDocument.BeginPrint
        'self.clientclientsize is physical. 
        'pageSettings.PageBounds is apparent --depends on whether it is portrait or landscape
        'pageSettings.Bounds is physical
        'PageSettings.MarginBounds (a rectangle) is apparent
        'pageSettings.PrintableArea is physical. Width x height location Left,Top Right, Bottom
        'e.printareato preview is physical
        'here we have the graphics object. It has properties PageBounds, PaperSize
        '(the following properties are rectangles per the .net docs, although the intellisense infotip
        'Says that the upper left and lower left area points to ZEROzero
        Me.myPrintAction = e.PrintAction
        ' Hardware margins put the drawing origin at the printable area; Software margins move it
        ' to the margin bounds through OriginAtMargins.
        If Me.drPrintPreviewLinkRow("MARGINS") = "Hardware" Then
            CType(sender, System.Drawing.Printing.PrintDocument).OriginAtMargins = False
        Else
            CType(sender, System.Drawing.Printing.PrintDocument).OriginAtMargins = True
        End If

    End Sub
    ''' <summary>
    ''' Places the rendered bitmap on the page. Sizes are converted to hundredths of an inch, the
    ''' print area is chosen by margin mode and swapped for landscape, and the alignment picks an
    ''' offset inside it; the outline is drawn in preview and the measurements are logged on a real
    ''' print.
    ''' </summary>
    Private Sub ShowPrintPreview(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles myPrintpPreviewDocument.PrintPage

        Dim info As String = ""
        'negative start coords for previewpage; no adjustments for screen
        'the printing control will preview, but physically with the month margins, etc.
        'positive start coords for printto preview, with adjustments for generic **Printer Level** margins.
        '**printer level** margins may affect the printing control to the extent that the printer level controls things.
        'or not (have experience a printer size of 10.5 x 10.5 while the prnting control showed 11x8.5.
        'when entire page size was viewble by setting margins)
        Dim xStart As Integer = 0
        Dim yStart As Integer = 0

        ' Converts pixels to hundredths of an inch: with dpi 300 the ratio is 100/300, about
        ' 0.333, so a 900 by 600 bitmap comes out at about 300 by 200.
        Dim ratio As Decimal = 100 / drPrintPreviewLayoutRow("dpi")
        info = "Pixel Ration = " & ratio.ToString & vbCrLf
        Dim ApparentHeight As Integer = Math.Ceiling(Me.myPrintPreviewBitmap.Height * ratio)
        Dim ApparentWidth As Integer = Math.Ceiling(Me.myPrintPreviewBitmap.Width * ratio)
        info = info & "ApparentHeight=" & ApparentHeight & vbCrLf
        info = info & "ApparentWidth=" & ApparentWidth & vbCrLf
        ' Hardware uses the printer's printable area truncated to whole units; Software uses the
        ' margin bounds.
        Dim rectPrintableArea As Rectangle = If(Me.drPrintPreviewLinkRow("MARGINS") = "Hardware", Rectangle.Truncate(e.PageSettings.PrintableArea), e.MarginBounds)
        info = info & "rectPrintableArea (physical): Top=" & rectPrintableArea.Top & ", Left=" & rectPrintableArea.Left & ", Height=" & rectPrintableArea.Height & ", Width=" & rectPrintableArea.Width & vbCrLf
        'eliminated multiple angle rotation of bitmap: render with proper rotation Then use bitmap based on landscape/vert orientation and paper shire data record
        If myPrintAction = PrintAction.PrintToPreview Then
            'vertical rotation is needed because landscape system rotates coordinates by 90 degrees!
            'go straight if NOT landscape.
            'vertical is minus
            xStart = If(e.PageSettings.Landscape, e.PageSettings.PaperSize.Height - rectPrintableArea.Height - rectPrintableArea.Top, rectPrintableArea.X)

            'vertical is minus
            yStart = If(e.PageSettings.Landscape, rectPrintableArea.Left, rectPrintableArea.Y)
        End If
        ' The area's Left and Top are added in every mode, on top of the preview start above, e.g.
        ' a portrait area at Left 25, Top 25 starts at 50,50 in preview and at 25,25 when printed.
        xStart += rectPrintableArea.Left
        yStart += rectPrintableArea.Top

        'width, height are determined by looking at th epaper size
        Dim Height As Integer = If(e.PageSettings.Landscape, rectPrintableArea.Width, rectPrintableArea.Height)
        ' In landscape the area's width and height are swapped so the rectangle is in the rotated
        ' page's terms.
        Dim Width As Integer = If(e.PageSettings.Landscape, rectPrintableArea.Height, rectPrintableArea.Width)

        'START WITH THIS RECTANGLE
        Dim rectActualPrint As Rectangle = New Rectangle(xStart, yStart, Width, Height)

        info = info & "rectActualPrint (rotated when necessary): Top=" & rectActualPrint.Top & ", Left=" & rectActualPrint.Left & ", Height=" & rectActualPrint.Height & ", Width=" & rectActualPrint.Width & vbCrLf

        Dim myDestRect As New Rectangle
        ' Each alignment offsets the image inside rectActualPrint, e.g. Middle_Center on an 800
        ' wide area with a 300 wide image gives (800 - 300) / 2 = 250; an image larger than the
        ' area gives a negative offset.
        Select Case DirectCast(Me.drPrintPreviewLinkRow("PAPERFIT"), Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles)
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Bottom_Center
                ' A result ending in .5 is rounded to even when stored as Integer, e.g. 250.5
                ' becomes 250.
                xPos_PrintPreview = (rectActualPrint.Width - ApparentWidth) / 2
                yPos_PrintPreview = rectActualPrint.Height - ApparentHeight
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Bottom_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = rectActualPrint.Height - ApparentHeight
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Bottom_Right
                xPos_PrintPreview = rectActualPrint.Width - ApparentWidth
                yPos_PrintPreview = rectActualPrint.Height - ApparentHeight
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Middle_Center
                xPos_PrintPreview = (rectActualPrint.Width - ApparentWidth) / 2
                yPos_PrintPreview = (rectActualPrint.Height - ApparentHeight) / 2
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Middle_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = (rectActualPrint.Height - ApparentHeight) / 2
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Middle_Right
                xPos_PrintPreview = rectActualPrint.Width - ApparentWidth
                yPos_PrintPreview = (rectActualPrint.Height - ApparentHeight) / 2
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Top_Center
                xPos_PrintPreview = (rectActualPrint.Width - ApparentWidth) / 2
                yPos_PrintPreview = 0
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Top_Left
                xPos_PrintPreview = 0
                yPos_PrintPreview = 0
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Top_Right
                xPos_PrintPreview = rectActualPrint.Width - ApparentWidth
                yPos_PrintPreview = 0
            Case Global.TorveTro.GraphicsGlobal.PrintAlignmentStyles.Absolute

                ' Absolute XPOS and YPOS are scaled by 100 into the same hundredths, e.g. 1.25
                ' becomes 125.
                xPos_PrintPreview = CInt(Me.drPrintPreviewLinkRow("XPOS") * 100)
                yPos_PrintPreview = CInt(Me.drPrintPreviewLinkRow("YPOS") * 100)
        End Select
        info = info & "xPos_PrintPreview=" & xPos_PrintPreview & vbCrLf
        info = info & "yPos_PrintPreview=" & yPos_PrintPreview & vbCrLf
        'may not be exactly accurate because of scaling. We'll see later.
        myDestRect = New Rectangle(xPos_PrintPreview + xStart, yPos_PrintPreview + yStart, ApparentWidth, ApparentHeight)
        info = info & "rectDestination (unscaled): Top=" & myDestRect.Top & ", Left=" & myDestRect.Left & ", Height=" & myDestRect.Height & ", Width=" & myDestRect.Width & vbCrLf

        ' Scaling stretches the destination to the full area width or height; a null flag counts
        ' as off.
        If (Me.drPrintPreviewLinkRow("SCALEHORIZONTAL") IsNot DBNull.Value AndAlso Me.drPrintPreviewLinkRow("SCALEHORIZONTAL") = True) Then
            myDestRect.Width = rectActualPrint.Width
        End If
        If (Me.drPrintPreviewLinkRow("SCALEVERTICAL") IsNot DBNull.Value AndAlso Me.drPrintPreviewLinkRow("SCALEVERTICAL") = True) Then
            myDestRect.Height = rectActualPrint.Height
        End If
        info = info & "rectDestination (scaled): Top=" & myDestRect.Top & ", Left=" & myDestRect.Left & ", Height=" & myDestRect.Height & ", Width=" & myDestRect.Width & vbCrLf

        If myPrintAction = PrintAction.PrintToPreview Then
            ''THIS IS NOT PRINTING, NOT WRITING LOG FILES!
            e.Graphics.DrawRectangle(System.Drawing.Pens.Red, myDestRect)
        End If
        'put out rectangle info
        If myPrintAction <> PrintAction.PrintToPreview Then
            ' The log is written only on a real print, to PrintAreaLog.txt relative to the current
            ' working directory, replacing any earlier log.
            IO.File.WriteAllText("PrintAreaLog.txt", info)
        End If

        'Physical printer margin data is no longer needed
        'let's just give the bitmap to the graphics.drawimage with no source rectangle

        Dim rfSource As RectangleF = New RectangleF(CSng(rectPrintableArea.Left), CSng(rectPrintableArea.Top), CSng(rectPrintableArea.Width - rectPrintableArea.Left), CSng(rectPrintableArea.Height - rectPrintableArea.Top))
        ' The bitmap is drawn into a rectangle at the area's top-left, with the left offset taken
        ' off the width and the top offset off the height, e.g. Left 25 and Width 800 give a drawn
        ' width of 775; myDestRect serves only as the preview outline.
        e.Graphics.DrawImage(Me.myPrintPreviewBitmap, rfSource)
    End Sub
    Private Sub NewToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NewToolStripMenuItem.Click
        NewPrintLink()
    End Sub
    ''' <summary>
    ''' Adds a row with default settings, lists it and accepts changes in the dataset; the baseline
    ''' copy lacks the row, so the XML comparison still counts it as unsaved.
    ''' </summary>
    Private Sub NewPrintLink()
        Dim drNewPrintLink As DataRow = Me.dsPrintLink.Tables("PRINTLINK").NewRow
        ' New names are suffixed with the current date and time.
        drNewPrintLink("NAME") = "New Printlink - " & Now.ToString
        Try
            ' The first layout's name is used, or an empty name when the table has no rows and
            ' Rows(0) throws; the mapping below works the same way.
            drNewPrintLink("LAYOUT") = Me.dsPrintLayouts.Tables("LAYOUT").Rows(0).Item("name")
        Catch ex As Exception
            drNewPrintLink("LAYOUT") = ""
        End Try
        Try
            drNewPrintLink("MAPPING") = Me.dsPrintMappings.Tables("PRINTMAPPING").Rows(0).Item("name")
        Catch ex As Exception
            drNewPrintLink("MAPPING") = ""
        End Try
        ' A new link starts on the Save Only (not printed) entry until a printer is chosen.
        drNewPrintLink("PRINTER") = "DSESaveOnly"
        drNewPrintLink("COLOR") = False
        drNewPrintLink("COPIES") = 1
        drNewPrintLink("PAPERNAME") = "Default"
        drNewPrintLink("MARGINS") = "Software"
        drNewPrintLink("RESOLUTION") = "300,300"
        drNewPrintLink("PAPERHEIGHT") = 3
        drNewPrintLink("PAPERWIDTH") = 5
        drNewPrintLink("ROTATION") = 0
        drNewPrintLink("LANDSCAPE") = False
        drNewPrintLink("PAPERFIT") = 3
        drNewPrintLink("XPOS") = 0
        drNewPrintLink("YPOS") = 0
        Me.dsPrintLink.Tables("PRINTLINK").Rows.Add(drNewPrintLink)
        ' The guard is set while the list item is added so events raised meanwhile do not write to
        ' any row.
        bFormChanging = True
        Me.dsPrintLink.AcceptChanges()
        CType(Me.lvPrintLink.Items.Add(drNewPrintLink("NAME")), ListViewItem).Tag = drNewPrintLink
        bFormChanging = False

    End Sub

    ''' <summary>
    ''' Removes every selected link from both the table and the list.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If Me.lvPrintLink.SelectedItems.Count > 0 Then

            ' Walking backwards keeps the indexes of items not yet visited valid as RemoveAt
            ' shifts later ones down.
            For x As Integer = lvPrintLink.Items.Count - 1 To 0 Step -1
                If lvPrintLink.Items(x).Selected Then
                    Dim dr As DataRow = Me.lvPrintLink.Items(x).Tag
                    ' Rows.Remove drops the row outright rather than marking it deleted, so it
                    ' vanishes from GetXml and the close prompt will offer to save.
                    Me.dsPrintLink.Tables("PRINTLINK").Rows.Remove(dr)
                    lvPrintLink.Items.RemoveAt(x)
                End If
            Next

        End If

    End Sub

End Class
