''' <summary>
''' A form that lists the tables a local data service offers and downloads one or several of them as
''' CSV, XML or Excel files. DisplayForm sets the shared port, shows the window and loads the table
''' list on a pool thread, which hands results back to the controls through BeginInvoke. The
''' download click fetches each selected table over HTTP as an XML response envelope and decodes its
''' base64 payload. It then saves one table directly or merges several into one DataSet first. For
''' Excel it converts the payload into a workbook. The lastFile field carries the saved path to the
''' final "show folder" and "open file" steps.
''' </summary>
Public Class DataDump
    Inherits System.Windows.Forms.Form

    Public Sub DisplayForm(ByVal port As Integer)
        myStation.ListenPort = port
        Me.Text = "Download Data From " & myStation.Display & " (" & myStation.HostToRead & ":" & myStation.ListenPort & ")"

        ' Shown first: the loader's BeginInvoke needs the window handle.
        MyBase.Show()

        ' The list is loaded on a pool thread because the HTTP reads inside it block. Every
        ' control update it makes is marshalled back with BeginInvoke.
        Threading.ThreadPool.QueueUserWorkItem(Sub() LoadTableInformation())
    End Sub

#Region " Station Wrapper Class "
    ''' <summary>
    ''' Shared fields, so a port set by DisplayForm applies to every DataDump instance and to every
    ''' URL built afterwards.
    ''' </summary>
    Private Class myStation
        Public Shared ReadOnly HostToRead = "localhost"
        Public Shared ReadOnly Display = "Local"
        Public Shared ReadOnly HostName = "localhost"
        Public Shared ListenPort = 19336
    End Class
#End Region

#Region " Table Loading "
    Private Sub LoadTableInformation()
        lblMessage.BeginInvoke(Sub()
                                   lblMessage.ForeColor = Color.Black
                                   lblMessage.Text = "Fetching Table List from Dataserv Engine..."
                               End Sub)

        Try
            Dim ds As New DataSet

            ' The inline schema fixes the column types and defaults for each Table element, so
            ' ReadXml fills typed rows rather than inferring types. The unique constraint on Name
            ' makes a listing with two tables of the same name fail and land in the Catch.
            ds.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
            ' Reads the listing over HTTP from the configured host and port, using the literal
            ' path token before Table.xml.
            ds.ReadXml("http://" & myStation.HostToRead & ":" & myStation.ListenPort & "/" & "%%SPECIAL::CONFIGURATIONDATAPATH%%" & "Table.xml")
            lvTables.BeginInvoke(Sub()
                                     ' Each row becomes one list item: Name is the item text
                                     ' (SubItems(0), which the download handler reads back as the
                                     ' table name) and Display is the second column.
                                     For i = 0 To ds.Tables("Table").Rows.Count - 1
                                         lvTables.Items.Add(ds.Tables("Table").Rows(i).Item("Name").ToString).SubItems.Add(ds.Tables("Table").Rows(i).Item("Display").ToString)
                                     Next
                                     lblMessage.Text = "Table List Received"
                                 End Sub)
        Catch ex As Exception
            lblMessage.BeginInvoke(Sub()
                                       lblMessage.ForeColor = Color.Red
                                       lblMessage.Text = "Failed to Fetch Tables"
                                   End Sub)
            ' Shows the exception text and stack trace after the label has been queued to show the
            ' failure.
            MsgBox(ex.Message & "," & ex.StackTrace)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Only the Excel conversion is awaited. Every HTTP read and save dialog before it runs
    ''' synchronously on the UI thread.
    ''' </summary>
    Private Async Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click
        Dim ComCheck As New DataSet
        Dim bExcel As Boolean = False
        Dim SelectedFile As BeltaDorFile = Nothing

        If lvTables.SelectedItems.Count <= 0 Then
            MsgBox("Please select a table.", MsgBoxStyle.Information, "No Table Selected")
            Exit Sub
        End If
        ' Cleared so the final show/open steps cannot act on a file from an earlier download; only
        ' a completed save sets it again.
        lastFile = Nothing

        Dim sReturnFormat As String = ""
        ' Index 2 (Excel) asks the server for XML and marks bExcel so the result is converted
        ' later. Any other index leaves the format as an empty string.
        Select Case cboReturn.SelectedIndex
            Case 0
                sReturnFormat = "CSV"
            Case 1
                sReturnFormat = "XML"
            Case 2
                bExcel = True
                sReturnFormat = "XML"
        End Select
        ' A single selection saves the server's file object as it is. Several selections are
        ' merged into one DataSet first.
        If lvTables.SelectedItems.Count = 1 Then
            Dim sItm As String = lvTables.SelectedItems.Item(0).SubItems(0).Text
            lblMessage.Text = "Fetching export of table '" & sItm & "'"
            ' The IDLOOKUPS value comes from the radio buttons: Exclude gives NONE, Include gives
            ' INCLUDE, and anything else gives REPLACE.
            Dim sDataString As String = "http://" & myStation.HostToRead & ":" & myStation.ListenPort & "/GetData?" & "RETURNFORMAT=" & sReturnFormat & "&" & "TABLE=" & sItm & "&" & "IDLOOKUPS=" & (If(radExclude.Checked, "NONE", If(radInclude.Checked, "INCLUDE", "REPLACE")))

            ' With this schema loaded, the Response element becomes a table. The later lookup of
            ' "RESPONSE" finds it because DataSet table-name lookup ignores case when only one
            ' table matches.
            ComCheck.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ComCheck.ReadXml(sDataString)

            ' Only the first Response row is examined. A status other than 1 produces the warning
            ' toast and saves nothing.
            If ComCheck.Tables("RESPONSE").Rows(0).Item("ResponseStatus") = 1 Then
                ' When ObjectClass names a different type, its value is shown in a message box and
                ' nothing is saved.
                If ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectClass") = "AlveZa.BeltaDorFile" Then
                    ' The ObjectCompressed flag picks the decoder. Both decoders take the same
                    ' base64 ObjectData text.
                    If CBool(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectCompressed")) = True Then
                        SelectedFile = AlveZa.[Global].Functions.DeserializeCompressedObjectFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                    Else
                        SelectedFile = AlveZa.[Global].Functions.DeserializeFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                    End If
                    ' With bExcel set, this writes to a temporary path without a dialog. The Excel
                    ' block below then replaces lastFile with the workbook path.
                    SaveFile(SelectedFile, bExcel)
                    Dim toast = New MeldeNor.Toasts.ToastNotification(Me, "Data Saved!")
                    MeldeNor.Toasts.ToastManager.AddToast(toast)
                Else
                    MsgBox(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectClass"))
                End If
            Else
                Dim toast = New MeldeNor.Toasts.ToastNotification(Me, "Error Saving!")
                toast.SetType(MeldeNor.Toasts.NotificationType.Warning)
                MeldeNor.Toasts.ToastManager.AddToast(toast)
            End If
        Else
            lblMessage.Text = "Fetching export of selected tables."
            ' Collects the tables from every successful response so they can be saved as one file.
            Dim ds As New DataSet
            For i = 0 To lvTables.SelectedItems.Count - 1
                Dim sItm As String = lvTables.SelectedItems.Item(i).SubItems(0).Text
                lblMessage.Text = "Fetching export of table '" & sItm & "'"
                Dim sDataString As String = "http://" & myStation.HostToRead & ":" & myStation.ListenPort & "/GetData?" & "RETURNFORMAT=" & sReturnFormat & "&" & "TABLE=" & sItm
                Try
                    ' The schema is applied again on each pass. Clear then drops the previous
                    ' table's response rows, so Rows(0) below always belongs to the current
                    ' request.
                    ComCheck.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                    ComCheck.Clear()
                    ComCheck.ReadXml(sDataString)
                    If ComCheck.Tables("RESPONSE").Rows(0).Item("ResponseStatus") = 1 Then
                        If ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectClass") = "AlveZa.BeltaDorFile" Then
                            If CBool(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectCompressed")) = True Then
                                SelectedFile = AlveZa.[Global].Functions.DeserializeCompressedObjectFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                            Else
                                SelectedFile = AlveZa.[Global].Functions.DeserializeFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
                            End If
                            ' The payload bytes are decoded as UTF-8 XML. ReadSchema mode loads
                            ' its inline schema, so that table's structure and rows are added to
                            ' the shared DataSet.
                            ds.ReadXml(New IO.StringReader(System.Text.Encoding.UTF8.GetString(SelectedFile.FileBytes)), XmlReadMode.ReadSchema)
                        Else
                            MsgBox(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectClass"))
                        End If
                    Else
                        Dim toast = New MeldeNor.Toasts.ToastNotification(Me, "Error Saving!")
                        toast.SetType(MeldeNor.Toasts.NotificationType.Warning)
                        MeldeNor.Toasts.ToastManager.AddToast(toast)
                    End If
                Catch ex As Exception
                    ' A failure on one table is reported and the loop moves on to the next
                    ' selected table.
                    MsgBox("Could not retreive data for table '" & sItm & "'", MsgBoxStyle.Exclamation)
                End Try
            Next
            lblMessage.Text = "Finished fetching data."
            ' Saves whatever the merge gathered, which is an empty DataSet if every table failed.
            SaveFile(ds, bExcel)
        End If

        ' The payload is decoded again from the response ComCheck currently holds, which is the
        ' one read last.
        If cboReturn.SelectedIndex = 2 AndAlso ComCheck IsNot Nothing Then
            Dim DSF As BeltaDorFile = Nothing
            If CBool(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectCompressed")) = True Then
                DSF = AlveZa.[Global].Functions.DeserializeCompressedObjectFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
            Else
                DSF = AlveZa.[Global].Functions.DeserializeFromBase64(CStr(ComCheck.Tables("RESPONSE").Rows(0).Item("ObjectData")))
            End If

            Dim dstabs As New DataSet
            ' ReadXml in its default Auto mode uses the payload's inline schema when it has one.
            dstabs.ReadXml(New IO.StringReader(System.Text.Encoding.UTF8.GetString(DSF.FileBytes)))
            ' The report routine returns the path of a generated file. That file is moved into the
            ' fixed output folder under a name built from the host and a timestamp; File.Move
            ' throws if that name already exists.
            Dim output = Await FenbeTro.modGenerateExcelReport.SingleSheetExcelDocument(dstabs, Nothing)
            Dim file As String = "C://rensanor/DSE 3.0/DataDump_" & myStation.HostName & "_" & Now.ToString("dd-MM-yyyy_hh-mm-ss") & ".xlsx"
            IO.File.Move(output, file)
            ' Pointing lastFile at the workbook makes the show/open steps act on it instead of the
            ' temporary XML.
            lastFile = file
        End If
        ' Passing a directory to Process.Start opens it in the shell. An empty lastFile, such as
        ' after a cancelled dialog, skips both steps.
        If Me.ShowBox.Checked AndAlso Not String.IsNullOrEmpty(lastFile) Then
            Dim finfo As IO.FileInfo
            finfo = New IO.FileInfo(lastFile)
            Process.Start(finfo.DirectoryName)
        End If
        If Me.OpenBox.Checked AndAlso Not String.IsNullOrEmpty(lastFile) Then
            Process.Start(lastFile)
        End If
    End Sub

    ''' <summary>
    ''' The path of the most recent saved output. SaveFile writes it and the click handler reads it
    ''' at the end.
    ''' </summary>
    Dim lastFile As String

    ''' <summary>
    ''' Writes the DataSet with its schema to a temporary file, builds a BeltaDorFile from that path
    ''' and names it with the host and a timestamp plus ".xml". It then passes it to the other
    ''' overload and deletes the temporary file, ignoring any failure to delete.
    ''' </summary>
    Private Sub SaveFile(ds As DataSet, Optional bExcel As Boolean = False)
        Dim myFile = IO.Path.GetTempFileName
        ds.WriteXml(myFile, XmlWriteMode.WriteSchema)
        Dim DSF As BeltaDorFile = New BeltaDorFile(myFile)
        DSF.Name = "DataDump_" & myStation.HostName & "_" & Now.ToString("dd-MM-yyyy_hh-mm-ss") & ".xml"
        SaveFile(DSF, bExcel)
        Try
            IO.File.Delete(myFile)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Without bExcel, a save dialog opens in the fixed output folder, filtered by the chosen
    ''' format. OK saves and records the path, while Cancel leaves lastFile unchanged. With bExcel,
    ''' the file goes to a temporary path with no prompt.
    ''' </summary>
    Private Sub SaveFile(ByVal myFile As BeltaDorFile, Optional ByVal bExcel As Boolean = False)

        If bExcel = False Then
            Dim outsaver As New SaveFileDialog
            outsaver.InitialDirectory = "C://rensanor/DSE 3.0/"
            outsaver.FileName = myFile.Name
            outsaver.OverwritePrompt = True
            outsaver.AddExtension = True
            Select Case cboReturn.SelectedIndex
                Case 0
                    outsaver.Filter = "Comma Separated Variable Files (*.csv)|*.csv"
                Case 1
                    outsaver.Filter = "XML Files (*.xml)|*.xml"
                Case 2
                    outsaver.Filter = "Excel Files (*.xslx)|*.xslx"
            End Select

            If outsaver.ShowDialog = DialogResult.OK Then
                Dim sFile As String = outsaver.FileName
                lastFile = sFile
                myFile.Save(sFile)
                lblMessage.Text = "File Saved"
            Else
                lblMessage.Text = "File Save Canceled"
            End If
        Else
            ' GetTempFileName creates an empty file to reserve a unique name. Deleting it leaves
            ' that name free for Save to write to.
            lastFile = IO.Path.GetTempFileName
            IO.File.Delete(lastFile)
            myFile.Save(lastFile)
            lblMessage.Text = "File Saved"
        End If

    End Sub

    Private Sub DataDump_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Choosing index 0 also raises SelectedIndexChanged, so the form opens in CSV mode with
        ' single selection.
        cboReturn.SelectedIndex = 0
    End Sub

    Private Sub cboReturn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboReturn.SelectedIndexChanged
        ' CSV allows one table at a time, and clearing the selection stops a multi-selection made
        ' in XML or Excel mode from carrying over. The other formats allow several tables and use
        ' the merge path.
        If cboReturn.SelectedIndex = 0 Then
            lvTables.MultiSelect = False
            lvTables.SelectedItems.Clear()
        Else
            lvTables.MultiSelect = True
        End If
    End Sub
End Class
