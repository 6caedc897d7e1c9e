''' <summary>
''' Edits the sniffer-test settings and the table definitions they depend on, working on three
''' DataSets loaded from Environment.xml, Table.xml and TableRelation.xml under dataPath. The Load
''' handler reads the environment settings and fills the controls, then LoadTables reads the table
''' and relation files and lists every table with a check box. The check boxes, the enabled check
''' box and the file-share controls write straight into the in-memory DataSets. Nothing reaches disk
''' until Button1 saves all three files, each with the snapshot taken when it was read. Button2 adds
''' a new result table, its fields and a relation to a chosen output table, and Button3 recompresses
''' the files in the Assets folder.
''' </summary>
Public Class AdministrationSnifferTest
    ''' <summary>
    ''' Each working DataSet has an _Original twin holding a Copy made right after its file was
    ''' read. Both are passed to WriteDatasetWithBackup on save.
    ''' </summary>
    Private dsEnvironment As New DataSet
    Private dsEnvironment_Original As New DataSet

    Private dsTableDataset As New DataSet
    Private dsTableDataset_Original As New DataSet

    ''' <summary>
    ''' Most file paths are built by plain concatenation, such as dataPath &amp; "Table.xml", so
    ''' this value must already end with a path separator.
    ''' </summary>
    Private dataPath As String
    ''' <summary>
    ''' Set while LoadTables fills ListView1, so that ListView1_ItemChecked ignores the check events
    ''' caused by the fill instead of toggling the rows.
    ''' </summary>
    Private loading As Boolean

    ''' <summary>
    ''' Holds TableRelation rows, each with one nested Field row naming the parent and child columns
    ''' that join two tables.
    ''' </summary>
    Private relationsDs As New DataSet
    Private relationDs_Original As New DataSet

    ''' <summary>
    ''' The path is stored before InitializeComponent, so it is already set when any later handler
    ''' builds a file path.
    ''' </summary>
    Public Sub New(ByVal dataPath As String)

        ' This call is required by the designer.
        Me.dataPath = dataPath
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Copies the margin from NumericUpDown1 into dsEnvironment first, because the margin is the
    ''' only setting not written back as the control changes. Then it saves all three files.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SetMargin(CInt(NumericUpDown1.Value))

        ' Each DataSet goes out with the snapshot taken when it was loaded. Rows added or changed
        ' since then, such as a default margin row added by GetMargin, are part of the saved data.
        Global.AlveZa.Global.Functions.WriteDatasetWithBackup(Me.dataPath, "Environment.xml", dsEnvironment, dsEnvironment_Original)
        Global.AlveZa.Global.Functions.WriteDatasetWithBackup(Me.dataPath, "Table.xml", dsTableDataset, dsTableDataset_Original)
        Global.AlveZa.Global.Functions.WriteDatasetWithBackup(Me.dataPath, "TableRelation.xml", relationsDs, relationDs_Original)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Fallback connection string. It is used only when Table.xml has no table named Cycle.
        Dim nConnStr As String = "database=DataServ;server=localhost;Application Name=DataServ.Net 3.0;Pwd=<password>;User ID=appuser"

        ' When a table named Cycle exists, its connection string replaces the fallback, so the new
        ' result table points at the same database.
        Dim cyDr As DataRow() = dsTableDataset.Tables("Table").Select("Name='Cycle'")

        If cyDr.Count > 0 Then
            nConnStr = cyDr(0)("ConnectionString")
        End If

        ' A modal picker built in code. It offers only tables whose ShownInOutputView is True as
        ' parents of the new relation.
        Dim selectionForm As New Form
        selectionForm.Text = "Select Output Table"
        selectionForm.Size = New Size(300, 90)
        Dim cyclecombo As New ComboBox
        cyclecombo.Dock = DockStyle.Top
        cyclecombo.Items.AddRange(dsTableDataset.Tables("Table").Select("ShownInOutputView='True'").Select(Function(t) t("Name")).ToArray())

        Dim bDone As New Button
        bDone.Dock = DockStyle.Bottom
        bDone.Text = "Done"
        bDone.DialogResult = DialogResult.OK

        selectionForm.Controls.AddRange({cyclecombo, bDone})
        selectionForm.ShowDialog()

        Dim cSelect As Object = cyclecombo.SelectedItem
        ' Whatever closes the dialog, its result is not checked. The method stops without changes
        ' only when no item was chosen.
        If cSelect Is Nothing Then Exit Sub

        ' Links the chosen output table as parent and the new SnifferResult table as child.
        Dim trRow As DataRow = relationsDs.Tables("TableRelation").NewRow
        trRow("ParentTable") = cSelect
        trRow("ChildTable") = "SnifferResult"
        relationsDs.Tables("TableRelation").Rows.Add(trRow)

        relationsDs.AcceptChanges()

        ' TableRelation_Id is the key column the DataSet creates for the nested Field element
        ' under TableRelation. Copying it into the Field row ties that join definition to this
        ' relation.
        Dim nTR_ID As Object = trRow("TableRelation_Id")

        Dim frow As DataRow = relationsDs.Tables("Field").NewRow
        frow("TableRelation_Id") = nTR_ID
        frow("ChildField") = "CircuitId"
        ' The join maps the result table's CircuitId column to the parent's Circuit_ID column.
        frow("ParentField") = "Circuit_ID"

        relationsDs.Tables("Field").Rows.Add(frow)

        relationsDs.AcceptChanges()

        ' Every value in the schema without a default is filled here. Table_Id is generated by the
        ' DataSet in the same way as TableRelation_Id, and AddField reads it to attach the fields.
        Dim nTableRowToAdd As DataRow = dsTableDataset.Tables("Table").NewRow

        nTableRowToAdd("Name") = "SnifferResult"
        nTableRowToAdd("Display") = "Sniffer Test Results"
        nTableRowToAdd("ConnectionString") = nConnStr
        ' The database name is simply the table name, SnifferResult.
        nTableRowToAdd("Databasename") = nTableRowToAdd("Name")
        nTableRowToAdd("AppendMethod") = FenbeTro.Table.AppendMethods.InsertOnly
        nTableRowToAdd("StorageType") = FenbeTro.Table.DataStoreType.SQL
        nTableRowToAdd("CommandType") = CommandType.Text
        ' ResultId, added as Int64 below, is named as the identity column. The table uses
        ' InsertOnly appends into SQL storage.
        nTableRowToAdd("IdentityColumn") = "ResultId"
        nTableRowToAdd("SchemaStyle") = FenbeTro.Table.SchemaStyle.None
        nTableRowToAdd("SchemaLocation") = ""
        nTableRowToAdd("ShownInOutputView") = True
        ' Flagged as a sniffer table, so LoadTables shows it already checked in the list.
        nTableRowToAdd("IsSnifferTable") = True
        dsTableDataset.Tables("Table").Rows.Add(nTableRowToAdd)

        ' The row must be in the Table table before these calls, because each Field row takes its
        ' Table_Id from it.
        AddField(nTableRowToAdd, "ResultId", "System.Int64")
        AddField(nTableRowToAdd, "CircuitId", "System.Int64")
        AddField(nTableRowToAdd, "Name", "System.String")
        AddField(nTableRowToAdd, "ActualRate", "System.Single")
        AddField(nTableRowToAdd, "AllowedTime", "System.Single")
        AddField(nTableRowToAdd, "ActualTime", "System.Single")
        AddField(nTableRowToAdd, "MinRate", "System.Single")
        AddField(nTableRowToAdd, "MaxRate", "System.Single")
        AddField(nTableRowToAdd, "Units", "System.String")
        AddField(nTableRowToAdd, "Index", "System.Int32")
        AddField(nTableRowToAdd, "PointName", "System.String")
        AddField(nTableRowToAdd, "PointX", "System.Single")
        AddField(nTableRowToAdd, "PointY", "System.Single")

        ' Passing the DataSet in memory makes LoadTables only rebuild ListView1. It skips
        ' rereading Table.xml and TableRelation.xml, so the rows just added stay.
        LoadTables(dsTableDataset)
    End Sub

    ''' <summary>
    ''' Adds one Field row under tableDr. Name and Display are both set to name, and dataType is a
    ''' .NET type name such as "System.Single". DefaultValue is left to its schema default.
    ''' </summary>
    Private Sub AddField(ByVal tableDr As DataRow, ByVal name As String, ByVal dataType As String)

        Dim drField As DataRow = dsTableDataset.Tables("Field").NewRow

        drField("Table_Id") = tableDr("Table_Id")
        drField("Display") = name
        drField("DataType") = dataType
        drField("Name") = name

        dsTableDataset.Tables("Field").Rows.Add(drField)
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        SetEnabled(CheckBox1.Checked)
    End Sub

    ''' <summary>
    ''' The schema is loaded before the data, so ReadXml maps the file onto these tables and columns
    ''' instead of inferring them.
    ''' </summary>
    Private Sub AdministrationSnifferTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strXmlschema As String
        Dim nTextReader As System.IO.TextReader


        strXmlschema = "<?xml version=""1.0"" encoding=""utf-8""?>" & _
         "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
         "  <xs:element name=""ENVIRONMENT"">" &
         "    <xs:complexType>" &
         "      <xs:sequence>" &
         "        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">" &
         "          <xs:complexType>" &
         "            <xs:sequence>" &
         "              <xs:element name=""Name"" type=""xs:string"" />" &
         "              <xs:element name=""Value"" type=""xs:string"" />" &
         "              <xs:element name=""Display"" type=""xs:string"" />" &
         "              <xs:element name=""DataType"" type=""xs:string"" />" &
         "              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />" &
         "              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />" &
         "              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />" &
         "            </xs:sequence>" &
         "          </xs:complexType>" &
         "        </xs:element>" & _
         "      </xs:sequence>" &
         "    </xs:complexType>" &
         "  </xs:element>" &
         "</xs:schema>"


        nTextReader = New System.IO.StringReader(strXmlschema)
        dsEnvironment.ReadXmlSchema(nTextReader)

        ' Unlike TableRelation.xml, this file is not checked for existence first.
        dsEnvironment.ReadXml(Me.dataPath & "Environment.xml")

        ' The snapshot is taken before GetMargin can add its default row. An added row therefore
        ' shows up as new data on save.
        dsEnvironment_Original = dsEnvironment.Copy


        ' Setting these controls can raise their change handlers, which write the same values back
        ' into dsEnvironment.
        NumericUpDown1.Value = GetMargin()
        CheckBox1.Checked = GetEnabled()
        ' Called with no argument, so it reads Table.xml and TableRelation.xml from disk.
        LoadTables()

        FileShareTextBox.Text = If(GetFileShare(), "")

        loading = False
    End Sub

    ''' <summary>
    ''' Returns the Value of the first ENVIRONMENTITEM row named SnifferTestTopMargin, converted to
    ''' Integer. When no such row exists, it adds one holding 266 and returns 266. For example, on a
    ''' file without the setting, the spinner shows 266 and the next save writes the new row.
    ''' </summary>
    Private Function GetMargin() As Integer
        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestTopMargin" Then
                Return CType(Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value"), Integer)
            End If
        Next

        Dim drNew As DataRow = Me.dsEnvironment.Tables("ENVIRONMENTITEM").NewRow

        drNew("Name") = "SnifferTestTopMargin"
        drNew("Display") = "Sniffer Test Top Margin"
        drNew("Value") = 266
        drNew("DataType") = "System.Int32"
        drNew("Location") = "Generic"

        Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Add(drNew)

        Return 266
    End Function

    ''' <summary>
    ''' Updates the first SnifferTestTopMargin row only. When there is none, it adds a row with the
    ''' same Display, DataType and Location that GetMargin uses.
    ''' </summary>
    Private Sub SetMargin(ByVal value As Integer)
        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestTopMargin" Then
                Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value") = value
                Return
            End If
        Next

        Dim drNew As DataRow = Me.dsEnvironment.Tables("ENVIRONMENTITEM").NewRow

        drNew("Name") = "SnifferTestTopMargin"
        drNew("Display") = "Sniffer Test Top Margin"
        drNew("Value") = value
        drNew("DataType") = "System.Int32"
        drNew("Location") = "Generic"

        Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Add(drNew)
    End Sub

    ''' <summary>
    ''' Accepts "-1", the Integer value of True in Visual Basic, or "True" in any letter case. Any
    ''' other text, or a missing row, means disabled.
    ''' </summary>
    Private Function GetEnabled() As Boolean
        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestEnabled" Then
                Return Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value").ToString.Equals("-1") OrElse _
                       Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value").ToString.Equals("True", StringComparison.CurrentCultureIgnoreCase)
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' The Value column is a string, so a Boolean stored here becomes "True" or "False". GetEnabled
    ''' accepts both forms.
    ''' </summary>
    Private Sub SetEnabled(ByVal value As Boolean)
        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestEnabled" Then
                Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value") = value
            End If
        Next

    End Sub

    ''' <summary>
    ''' With no argument, it loads the table definitions and relations from disk and takes their
    ''' snapshots. Given a DataSet, it uses that one and rebuilds the list only. Either way,
    ''' ListView1 shows one checked or unchecked item per table.
    ''' </summary>
    Private Sub LoadTables(Optional tableDS As Object = Nothing)
        Dim strXmlschema As String
        Dim nTextReader As System.IO.TextReader
        loading = True

        If tableDS Is Nothing Then




            ' Besides the column layout, the schema declares a unique constraint on Table Name, so
            ' two tables with the same name are rejected. The defaults fill columns missing from
            ' older files, such as LoadRange 30.
            strXmlschema = "<?xml version=""1.0"" encoding=""utf-8""?>" & _
             "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
             "  <xs:element name=""TABLES"">" &
             "    <xs:complexType>" &
             "      <xs:sequence>" &
             "        <xs:element maxOccurs=""unbounded"" name=""Table"">" &
             "          <xs:complexType>" &
             "            <xs:sequence>" &
             "              <xs:element name=""Name"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" &
             "              <xs:element name=""Display"" type=""xs:string"" />" &
             "              <xs:element name=""StorageType"" type=""xs:int"" />" &
             "              <xs:element name=""CommandType"" type=""xs:int"" />" &
             "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" &
             "              <xs:element name=""AppendMethod"" type=""xs:int"" />" &
             "              <xs:element name=""ConnectionString"" type=""xs:string"" />" &
             "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" &
             "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" &
             "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" &
             "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" &
             "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" &
             "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" &
             "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" &
             "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" &
             "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" &
             "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" &
             "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" &
             "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" &
             "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" &
             "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" &
             "                <xs:complexType>" &
             "                  <xs:sequence>" &
             "                    <xs:element name=""Name"" type=""xs:string"" />" &
             "                  </xs:sequence>" &
             "                </xs:complexType>" &
             "              </xs:element>" &
             "              <xs:element maxOccurs=""unbounded"" name=""Field"">" &
             "                <xs:complexType>" &
             "                  <xs:sequence>" &
             "                    <xs:element name=""Name"" type=""xs:string"" />" &
             "                    <xs:element name=""Display"" type=""xs:string"" />" &
             "                    <xs:element name=""DataType"" type=""xs:string"" />" &
             "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" &
             "                  </xs:sequence>" &
             "                </xs:complexType>" &
             "              </xs:element>" &
             "            </xs:sequence>" &
             "          </xs:complexType>" &
             "        </xs:element>" &
             "      </xs:sequence>" &
             "    </xs:complexType>" &
             " <xs:unique name=""Constraint2"">" & vbNewLine & _
             "              <xs:selector xpath="".//Table"" />" & vbNewLine & _
             "              <xs:field xpath=""Name"" />" & vbNewLine & _
             "              </xs:unique> " &
             "</xs:element>" &
             "</xs:schema>"

            nTextReader = New System.IO.StringReader(strXmlschema)
            dsTableDataset.ReadXmlSchema(nTextReader)

            dsTableDataset.ReadXml(Me.dataPath & "Table.xml")
            dsTableDataset_Original = dsTableDataset.Copy

        Else
            ' The argument replaces the working DataSet, but dsTableDataset_Original stays as it
            ' was when the file was read.
            dsTableDataset = CType(tableDS, DataSet)
        End If

        ListView1.Items.Clear()

        For nRow As Integer = 0 To dsTableDataset.Tables("Table").Rows.Count - 1
            Dim nitem As New ListViewItem(dsTableDataset.Tables("Table").Rows(nRow)("Display").ToString)
            ' IsSnifferTable defaults to false in the schema, so a table without it in the file
            ' shows unchecked.
            nitem.Checked = dsTableDataset.Tables("Table").Rows(nRow)("IsSnifferTable")
            ' The item keeps its DataRow, so a check change can be written back to that row
            ' without a lookup.
            nitem.Tag = dsTableDataset.Tables("Table").Rows(nRow)
            ListView1.Items.Add(nitem)
        Next

        ' Applied on every call, before the optional read of TableRelation.xml.
        Dim relationsStr As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""DataServTableRelations"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element maxOccurs=""unbounded"" name=""TableRelation"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""ParentTable"" type=""xs:string"" />" &
            "              <xs:element name=""ChildTable"" type=""xs:string"" />" &
            "              <xs:element name=""Field"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""ParentField"" type=""xs:string"" />" &
            "                    <xs:element name=""ChildField"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"

        nTextReader = New System.IO.StringReader(relationsStr)
        relationsDs.ReadXmlSchema(nTextReader)

        ' TableRelation.xml is optional. When it is absent, relationsDs keeps only the schema with
        ' no rows and relationDs_Original is not replaced. It is read only with Table.xml, so a
        ' rebuild from the dataset in memory keeps the relations already held.
        If tableDS Is Nothing AndAlso System.IO.File.Exists(Me.dataPath & "TableRelation.xml") Then
            relationsDs.ReadXml(Me.dataPath & "TableRelation.xml")

            relationDs_Original = relationsDs.Copy

        End If
        loading = False

    End Sub

    ''' <summary>
    ''' Writes the check state of one item back to its row's IsSnifferTable.
    ''' </summary>
    Private Sub ListView1_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListView1.ItemChecked
        If loading Then
            Return
        End If

        Dim dr As DataRow = e.Item.Tag
        ' Flips the stored flag instead of copying e.Item.Checked, then sets the item to match the
        ' row, so the row decides the final state.
        dr("IsSnifferTable") = Not dr("IsSnifferTable")

        e.Item.Checked = dr("IsSnifferTable")
    End Sub

    ''' <summary>
    ''' Reencodes every file in dataPath\Assets as a JPEG at quality 30 and overwrites it in place,
    ''' whatever its original format. When the folder is missing, nothing happens and no message is
    ''' shown.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim nImageFolder = System.IO.Path.Combine(dataPath, "Assets")
        If IO.Directory.Exists(nImageFolder) Then
            Dim nFiles As String() = IO.Directory.GetFiles(nImageFolder)

            For Each fPath As String In nFiles
                Try
                    Dim nBuffer As Byte() = IO.File.ReadAllBytes(fPath)
                    If nBuffer Is Nothing Then
                        Continue For
                    End If

                    Using nStream As New IO.MemoryStream()
                        Dim nJPGEncoder As New System.Windows.Media.Imaging.JpegBitmapEncoder
                        nJPGEncoder.QualityLevel = 30
                        ' The whole file is read into memory first, so the stream the frame
                        ' decodes from does not hold the file open while it is overwritten.
                        nJPGEncoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(New IO.MemoryStream(nBuffer)))
                        nJPGEncoder.Save(nStream)

                        IO.File.WriteAllBytes(fPath, nStream.ToArray)
                    End Using
                Catch ex As Exception
                    ' A file that fails to decode or write is reported and skipped, and the loop
                    ' goes on to the next file.
                    MsgBox(String.Format("{0} was unable to be compressed, try again.", fPath))
                End Try
            Next
            ' Shown once after the loop, even when some files were reported as failed.
            MsgBox("Images Compressed!")
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing when no SnifferTestFileSharePath row exists. The Load handler turns that
    ''' into an empty text box.
    ''' </summary>
    Private Function GetFileShare() As String
        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestFileSharePath" Then
                Return Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value").ToString
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets every SnifferTestFileSharePath row and mirrors the value into FileShareTextBox.
    ''' </summary>
    Private Sub SetFileShare(ByVal value As String)
        Dim bFound As Boolean = False

        For nRow As Integer = 0 To Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
            If Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Name") = "SnifferTestFileSharePath" Then
                Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows(nRow)("Value") = value
                ' Assigning the text box the value that came from it does not change its text, so
                ' TextChanged does not call this method again.
                FileShareTextBox.Text = value
                bFound = True
            End If
        Next

        If Not bFound Then
            Dim drNew As DataRow = Me.dsEnvironment.Tables("ENVIRONMENTITEM").NewRow
            drNew("Name") = "SnifferTestFileSharePath"
            drNew("Display") = "Sniffer Test File Share Path"
            drNew("Value") = value
            drNew("DataType") = "System.String"
            drNew("Location") = "Generic"

            Me.dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Add(drNew)

            ' The second call finds the row just added and runs the update branch, which also
            ' refreshes the text box.
            SetFileShare(value)
        End If
    End Sub

    Private Sub FileShareButton_Click(sender As Object, e As EventArgs) Handles FileShareButton.Click
        Using dialog As New FolderBrowserDialog
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' A cancelled dialog leaves the stored path unchanged.
                SetFileShare(dialog.SelectedPath)
            End If
        End Using
    End Sub

    Private Sub FileShareTextBox_TextChanged(sender As Object, e As EventArgs) Handles FileShareTextBox.TextChanged
        ' Runs on every edit, so each keystroke writes the current text into dsEnvironment. The
        ' first edit adds the row if it is missing.
        SetFileShare(FileShareTextBox.Text)
    End Sub
End Class
