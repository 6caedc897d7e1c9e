' Shows a window for importing PLC tags from a CSV or text file into a caller-supplied tag-list
' DataSet. DisplayDialog must run first: it stores the tag-group and tag-list DataSets and loads
' the PLC list that the other handlers read. The user checks tag groups, which must all share one
' source, and picks a file. cmdImport_Click then finds the source PLC and either copies
' descriptions onto existing tags or dispatches by PLC type to a parser. Each parser adds new rows
' or updates matching rows in the "TAG" table, then raises TaglistUpdated.
Imports System.IO
Imports DataservAnalytics
Imports CytaLio
Imports AlveZa.Components
Public Class AdministrationTag_Import
    Dim dsTagGroup As DataSet
    Dim dsTagList As DataSet
    Dim dsPLC As DataSet

    ''' <summary>
    ''' Raised after each tag import pass, passing the updated tag-list DataSet so that listeners
    ''' can refresh or save it.
    ''' </summary>
    Event TaglistUpdated(ByVal sender As Object, ByVal dsTagList As DataSet)

    ''' <summary>
    ''' Zero-based field positions in an SLC export line. Columns 1 and 2 are not used, and the five
    ''' description columns are joined to form the tag name.
    ''' </summary>
    Private Enum SLC_CSV_COLUMNS
        Address = 0
        Description_1 = 3
        Description_2 = 4
        Description_3 = 5
        Description_4 = 6
        Description_5 = 7
    End Enum
    ''' <summary>
    ''' Field positions for a Siemens line: tag name, data type and byte offset in the datablock.
    ''' ImportSiemensS7Tags indexes these positions as literals rather than through the enum.
    ''' </summary>
    Private Enum SiemensS7_CSV_COLUMNS
        Name = 0  '      DBW12
        Type = 1
        BlockOffset = 2
    End Enum
    ''' <summary>
    ''' Field positions for a Logix export line. Only rows whose Type field is "TAG" are imported.
    ''' </summary>
    Private Enum LOGIX_CSV_COLUMNS
        Type = 0
        Scope = 1  'often a Program Name
        Name = 2
        Description = 3
        DataType = 4
        Specifier = 5
    End Enum
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub DisplayDialog(ByVal TagGroup As DataSet, ByVal Taglist As DataSet, ByVal DataPath As String)
        dsPLC = New DataSet
        ' The schema is loaded before the XML so that the PLC table exists with typed columns:
        ' PLCType and DriverType become integers, and PLCType can be cast to PLC.PLC_Type in
        ' cmdImport_Click.
        dsPLC.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' DataPath is joined to the file name with no separator, so it must already end with one.
        dsPLC.ReadXml(DataPath & "PLC.xml")
        dsTagGroup = TagGroup
        dsTagList = Taglist
        ' When the first open form is an MDI container, the window opens as a non-modal child and
        ' the method returns at once; otherwise it blocks until the dialog closes.
        If Application.OpenForms(0).IsMdiContainer Then
            Me.MdiParent = Application.OpenForms(0)
            Me.Show()
        Else
            Me.ShowDialog()
        End If
    End Sub
    Private Sub AdministrationTag_Import_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)
        Dim iLoop As Integer
        ' Lists every row of the TAGGROUP table, so the checked items map directly to tag groups.
        For iLoop = 0 To Me.dsTagGroup.Tables("TAGGROUP").Rows.Count - 1
            AddGroupListviewItem(Me.dsTagGroup.Tables("TAGGROUP").Rows(iLoop))
        Next iLoop
    End Sub
    ''' <summary>
    ''' Subitem order is fixed, and the other handlers rely on it: 0 is GroupName, 1 is GroupSource,
    ''' 2 is PollFrequency and 3 is Designator. The DataRow itself is kept in Tag.
    ''' </summary>
    Private Sub AddGroupListviewItem(ByVal dr As DataRow)
        Dim lvItem As ListViewItem = Me.lvGroups.Items.Add(dr("GroupName"))
        lvItem.SubItems.Add(dr("GroupSource"))
        lvItem.SubItems.Add(dr("PollFrequency"))
        lvItem.SubItems.Add(dr("Designator"))
        lvItem.Tag = dr
    End Sub
    ''' <summary>
    ''' Enforces that all checked groups share one GroupSource. A newly checked item whose source
    ''' differs from any other checked item is unchecked again, and the others stay as they were.
    ''' </summary>
    Private Sub lvGroups_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvGroups.ItemChecked
        If e.Item.Checked Then
            Dim strLastPLCName As String = CType(sender, ListView).Items(e.Item.Index).SubItems(1).Text
            Dim iLoop As Integer
            For iLoop = 0 To CType(sender, ListView).Items.Count - 1
                If iLoop <> e.Item.Index AndAlso CType(sender, ListView).Items(iLoop).Checked Then
                    If CType(sender, ListView).Items(iLoop).SubItems(1).Text <> strLastPLCName Then
                        MsgBox("All Tag Groups in an import must be from the same PLC", MsgBoxStyle.Exclamation, "Invalid Group Selection")
                        ' Unchecking raises ItemChecked again, but that pass does nothing because
                        ' the item is no longer checked.
                        CType(sender, ListView).Items(e.Item.Index).Checked = False
                        Exit Sub
                    End If
                End If
            Next iLoop
        End If
    End Sub
    Private Sub cdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdBrowse.Click
        Dim newCDDialog As OpenFileDialog = New OpenFileDialog
        newCDDialog.Filter = "Text Files|*.csv;*.txt;"
        newCDDialog.Multiselect = False
        newCDDialog.Title = "Select CSV"
        newCDDialog.DefaultExt = ".csv"
        newCDDialog.RestoreDirectory = True
        newCDDialog.Multiselect = False
        ' The starting folder is H:\ when it exists, otherwise the folder of the file already
        ' chosen, and otherwise C:\.
        If Directory.Exists("H:\") Then
            newCDDialog.InitialDirectory = "H:\"
        Else
            If Not String.IsNullOrEmpty(txtFile.Text) Then
                newCDDialog.InitialDirectory = System.IO.Path.GetDirectoryName(txtFile.Text)
            Else
                newCDDialog.InitialDirectory = "C:\"
            End If
        End If
        If newCDDialog.ShowDialog(Me) = DialogResult.OK Then
            txtFile.Text = newCDDialog.FileName
        End If
    End Sub
    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        cmdImport.Text = "Importing..."
        ' Find the source PLC for the items selected here.
        Dim strPLCName As String = ""
        ' GroupSource is expected to be "<something>::<PLCName>"; the text after the first "::" of
        ' the first checked group is taken. For example, "Line1::Press" gives "Press".
        For Each lvItem As ListViewItem In lvGroups.Items
            If lvItem.Checked AndAlso lvItem.SubItems(1).Text.Contains("::") Then
                strPLCName = Split(lvItem.SubItems(1).Text, "::")(1)
                Exit For
            End If
        Next
        ' Single quotes are doubled so that a PLC name containing a quote still forms a valid
        ' DataTable filter.
        Dim drPLC() As DataRow = dsPLC.Tables("PLC").Select("PLCName='" & Replace(strPLCName, "'", "''") & "'")
        If drPLC.Length = 0 Then
            MsgBox("The source PLC for the items selected does not exist.", MsgBoxStyle.Exclamation, "Invalid Data")
            Exit Sub
        End If
        If Me.radDescriptions.Checked Then
            ImportDescriptions()
        Else
            ' Only the first matching PLC row is used, and its PLCType picks the parser.
            ImportTags(CType(drPLC(0)("PLCType"), PLC.PLC_Type))
            cmdImport.Text = "Imported!"
        End If
    End Sub
    ''' <summary>
    ''' Copies comment text onto tags that already exist. Lines whose first field is "COMMENT" and
    ''' that have at least six fields name a tag in field 5, and field 3 is written to that tag's
    ''' Alias. No rows are added or removed.
    ''' </summary>
    Private Sub ImportDescriptions()
        If Not File.Exists(txtFile.Text) Then
            MsgBox("Pick a valid file.", MsgBoxStyle.Exclamation, "Act like you've been here.")
            Exit Sub
        End If
        Using parser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(Me.txtFile.Text)
        Dim currentRow As String()
        parser.TextFieldType = FileIO.FieldType.Delimited
        parser.SetDelimiters(",")
        While Not parser.EndOfData
            currentRow = parser.ReadFields()
            Dim firstColumn As String = currentRow(0)
            If currentRow.Length >= 6 Then
                Dim tagName As String = currentRow(5)
                Dim drList() As DataRow = dsTagList.Tables("TAG").Select("Name='" & Replace(tagName, "'", "''") & "'")
                ' The Alias is set only when exactly one tag has that name, so names that are
                ' missing or duplicated are skipped.
                If drList.Length = 1 And firstColumn = "COMMENT" Then
                    ' Set the description for the tag.
                    drList(0)("Alias") = currentRow(3)
                End If
            End If
        End While
        End Using
    End Sub
    Private Sub ImportTags(ByVal PLCType As PLC.PLC_Type)
        If Not File.Exists(txtFile.Text) Then
            MsgBox("Pick a valid file.", MsgBoxStyle.Exclamation, "Act like you've been here.")
            Exit Sub
        End If

        ' For a full refresh, every tag whose GroupName equals a checked group's name is removed
        ' before the file is read. The loop runs backwards so that RemoveAt does not shift rows
        ' that have not been visited yet.
        If radTotalRefersh.Checked Then
            'Remove all tags that match the groups selected here.
            For Each lvItem As ListViewItem In lvGroups.Items
                If lvItem.Checked Then
                    For iLoop As Integer = dsTagList.Tables("TAG").Rows.Count - 1 To 0 Step -1
                        If dsTagList.Tables("TAG").Rows(iLoop)("GroupName") = lvItem.SubItems(0).Text Then
                            dsTagList.Tables("TAG").Rows.RemoveAt(iLoop)
                        End If
                    Next
                End If
            Next
            ' Commits the table's pending changes, so the import that follows starts from an
            ' unchanged baseline.
            dsTagList.AcceptChanges()
        End If
        Dim sLines() As String
        Try
            sLines = File.ReadAllLines(txtFile.Text)
        Catch ex2 As Exception
            MsgBox("Could not read file, '" & ex2.Message & "'.", MsgBoxStyle.Exclamation, "File not Readable")
            Exit Sub
        End Try
        If PLCType = PLC.PLC_Type.LOGIX Then
            ImportLogixTags(sLines)
        ElseIf PLCType = PLC.PLC_Type.SIEMENS_S7 Then
            ImportSiemensS7Tags(sLines)
        ElseIf PLCType <= PLC.PLC_Type.SLC Then
            ImportSLCTags(sLines)
        End If

        'expected csv layout:
        'TAG,FactoryTalk View Client,Program:Demo.Part_Detected -20,,BOOL,
        'TAG,FactoryTalk View Client,Program:Demo.Part_In_Place -20,,BOOL,
        'TAG,FactoryTalk View Client,Program:Demo.Ready_to_Detect -20,,BOOL,
        'TAG,FactoryTalk View Client,Program:Demo.Status_Text,,STRING,
    End Sub
    ''' <summary>
    ''' Imports Logix rows into every checked group whose Designator is a case-insensitive prefix of
    ''' the bare tag name in column 2. The scope is not part of that match.
    ''' </summary>
    Private Sub ImportLogixTags(ByVal sLines() As String)
        For iLoop As Integer = 0 To sLines.Length - 1
            Dim sSplit() As String = ParseCSVLine(sLines(iLoop))
            If sSplit Is Nothing Then Continue For
            If sSplit(LOGIX_CSV_COLUMNS.Type).ToUpper = "TAG" Then
                For Each lvItem As ListViewItem In lvGroups.Items
                    If lvItem.Checked AndAlso sSplit(LOGIX_CSV_COLUMNS.Name).ToUpper.StartsWith(lvItem.SubItems(3).Text.ToUpper) Then
                        Dim dr As DataRow = Nothing
                        ' A tag with a Scope is stored as "Program:<Scope>.<Name>". For example,
                        ' Scope "Demo" and Name "Ready" give "Program:Demo.Ready". An existing row
                        ' with that full name is reused, otherwise a new row is made.
                        Dim drList() As DataRow = dsTagList.Tables("TAG").Select("Name='" & Replace(If(sSplit(LOGIX_CSV_COLUMNS.Scope) = "", sSplit(LOGIX_CSV_COLUMNS.Name), "Program:" & sSplit(LOGIX_CSV_COLUMNS.Scope) & "." & sSplit(LOGIX_CSV_COLUMNS.Name)), "'", "''") & "'")
                        If drList.Length = 0 Then
                            dr = dsTagList.Tables("TAG").NewRow
                        Else
                            dr = drList(0)
                        End If
                        If sSplit(LOGIX_CSV_COLUMNS.Scope) = "" Then
                            dr("Name") = sSplit(LOGIX_CSV_COLUMNS.Name)
                        Else
                            dr("Name") = "Program:" & sSplit(LOGIX_CSV_COLUMNS.Scope) & "." & sSplit(LOGIX_CSV_COLUMNS.Name)
                        End If
                        ' Existing rows are matched by name only, so when several checked groups
                        ' match the same tag, the last one in list order ends up owning it.
                        dr("GroupName") = lvItem.SubItems(0).Text
                        dr("Source") = ""
                        Select Case sSplit(LOGIX_CSV_COLUMNS.DataType).ToUpper
                            Case "REAL" : dr("TagType") = Tags.Tag.Tag_Type.Real
                            Case "BOOL" : dr("TagType") = Tags.Tag.Tag_Type.Bool
                            Case "INT" : dr("TagType") = Tags.Tag.Tag_Type.Int
                            Case "DINT" : dr("TagType") = Tags.Tag.Tag_Type.DInt
                            Case "LINT" : dr("TagType") = Tags.Tag.Tag_Type.LInt
                            Case "STRING" : dr("TagType") = Tags.Tag.Tag_Type.STR
                            ' Unrecognised data types are kept with TagType Raw rather than
                            ' rejected.
                            Case Else : dr("TagType") = Tags.Tag.Tag_Type.Raw
                        End Select
                        dr("BitPos") = 0
                        ' Only new rows need adding; a reused row was edited in place.
                        If drList.Length = 0 Then dsTagList.Tables("TAG").Rows.Add(dr)
                    End If
                Next
            End If
        Next
        RaiseEvent TaglistUpdated(Me, dsTagList)
    End Sub
    ''' <summary>
    ''' Uses TextFieldParser so that quoted fields containing commas stay whole. It returns Nothing
    ''' when the line yields no fields, and the caller skips those lines.
    ''' </summary>
    Private Function ParseCSVLine(ByVal s As String) As String()
        Dim fields As FileIO.TextFieldParser = _
            New FileIO.TextFieldParser(New System.IO.StringReader(s))
        fields.TextFieldType = FileIO.FieldType.Delimited
        fields.SetDelimiters(",")
        fields.HasFieldsEnclosedInQuotes = True
        Return fields.ReadFields
    End Function
    ''' <summary>
    ''' SLC lines are split on plain commas, with no handling of quotes. A line is imported for each
    ''' checked group whose Designator is a prefix of the address in column 0.
    ''' </summary>
    Private Sub ImportSLCTags(ByVal sLines() As String)
        For iLoop As Integer = 0 To sLines.Length - 1
            Dim sSplit() As String = Split(sLines(iLoop), ",")
            Dim sDataAddress As String = sSplit(0)
            ' Convert the groups to a simple list.
            Dim dgList As List(Of Tuple(Of Boolean, String())) = New List(Of Tuple(Of Boolean, String()))
            For Each lvItem As ListViewItem In lvGroups.Items
                dgList.Add(New Tuple(Of Boolean, String())(lvItem.Checked, (From su As ListViewItem.ListViewSubItem In lvItem.SubItems Select su.Text).ToArray))
            Next
            For Each lvItem As Tuple(Of Boolean, String()) In dgList
                If lvItem.Item1 AndAlso sDataAddress.ToUpper.StartsWith(lvItem.Item2(3).ToUpper) Then
                    ' Each description is stripped of punctuation and then title-cased word by
                    ' word. For example, "MOTOR #1 RUN" becomes "MOTOR 1 RUN" and then " Motor 1
                    ' Run", with a leading space that the Trim on the joined name removes at the
                    ' ends.
                    sSplit(SLC_CSV_COLUMNS.Description_1) = CapFirst(TagEncode(sSplit(SLC_CSV_COLUMNS.Description_1)))
                    sSplit(SLC_CSV_COLUMNS.Description_2) = CapFirst(TagEncode(sSplit(SLC_CSV_COLUMNS.Description_2)))
                    sSplit(SLC_CSV_COLUMNS.Description_3) = CapFirst(TagEncode(sSplit(SLC_CSV_COLUMNS.Description_3)))
                    sSplit(SLC_CSV_COLUMNS.Description_4) = CapFirst(TagEncode(sSplit(SLC_CSV_COLUMNS.Description_4)))
                    sSplit(SLC_CSV_COLUMNS.Description_5) = CapFirst(TagEncode(sSplit(SLC_CSV_COLUMNS.Description_5)))
                    ' The tag name is the five cleaned descriptions joined together, and it is
                    ' also the key used to find an existing row.
                    Dim sName As String = Trim(sSplit(SLC_CSV_COLUMNS.Description_1) & sSplit(SLC_CSV_COLUMNS.Description_2) & sSplit(SLC_CSV_COLUMNS.Description_3) & sSplit(SLC_CSV_COLUMNS.Description_4) & sSplit(SLC_CSV_COLUMNS.Description_5))
                    Dim sAddress As String = Trim(sSplit(SLC_CSV_COLUMNS.Address))
                    Dim sGroupName As String = lvItem.Item2(0)
                    Dim dr As DataRow = Nothing
                    Dim snName As String = Replace(sName, "'", "''")
                    Dim drList() As DataRow = dsTagList.Tables("TAG").Select("Name='" & snName & "'")
                    If drList.Length = 0 Then
                        dr = dsTagList.Tables("TAG").NewRow
                    Else
                        dr = drList(0)
                    End If
                    dr("Name") = sName
                    dr("GroupName") = sGroupName
                    ' The data type comes from the Designator's leading letters: F gives Real, B
                    ' gives Bool, N gives Int, L gives DInt and ST gives String. Anything else,
                    ' including a lone S, gives Raw.
                    If lvItem.Item2(3).ToUpper.StartsWith("F") Then
                        dr("TagType") = Tags.Tag.Tag_Type.Real
                    ElseIf lvItem.Item2(3).ToUpper.StartsWith("B") Then
                        'SLC Bit file
                        dr("TagType") = Tags.Tag.Tag_Type.Bool
                        ' Bit addresses written as file/bit are rewritten as file:word/bit with 16
                        ' bits per word. For example, B3/18 gives word 1 and bit 2, which is
                        ' B3:1/2. Addresses that already contain ':' are kept as they are.
                        If Not sAddress.Contains(":") Then
                            ' B3/0.2 is how CAT would write an SLC tag
                            ' We need B3:0/2 format
                            Dim sPLCSplit() As String = Split(sAddress, "/")
                            Dim iWord As Integer = Math.Floor(Int32.Parse(sPLCSplit(1)) / 16)
                            Dim iBit As Integer = Int32.Parse(sPLCSplit(1) - (iWord * 16))
                            sAddress = sPLCSplit(0) & ":" & iWord.ToString & "/" & iBit.ToString
                        End If
                    ElseIf lvItem.Item2(3).ToUpper.StartsWith("N") Then ' either Integer or integer
                        dr("TagType") = Tags.Tag.Tag_Type.Int
                    ElseIf lvItem.Item2(3).ToUpper.StartsWith("L") Then ' either Integer or integer
                        dr("TagType") = Tags.Tag.Tag_Type.DInt
                    ElseIf lvItem.Item2(3).ToUpper.StartsWith("ST") Then ' either string or String
                        dr("TagType") = Tags.Tag.Tag_Type.STR
                    Else
                        dr("TagType") = Tags.Tag.Tag_Type.Raw
                    End If
                    dr("BitPos") = 0
                    dr("Source") = sAddress
                    If drList.Length = 0 Then dsTagList.Tables("TAG").Rows.Add(dr)
                End If
            Next
        Next
        RaiseEvent TaglistUpdated(Me, dsTagList)
    End Sub
    ''' <summary>
    ''' Builds S7 datablock addresses as "DB&lt;n&gt;.&lt;area&gt;&lt;offset&gt;". Every line is
    ''' added to every checked group, and an existing row is reused only when both its Name and its
    ''' GroupName match.
    ''' </summary>
    Private Sub ImportSiemensS7Tags(ByVal sLines() As String)
        ' Prompt the user for the Datablock number so it can be used to form the Address of the tags being imported.
        Dim sDatablockNumber As String = "DB"
        Const DataBlockBit As String = "DBX"
        Const DatablockWord As String = "DBW"
        Const DatablockDouble As String = "DBD"
        Const DatablockString As String = "DBS"
        Dim sDB As String = InputBox("What is the Datablock Number this file refers to?", "Siemens Datablock Number")
        Dim iDB As Integer = Nothing
        ' Input such as " db12 " becomes "12". An empty answer gives "DBXXX.", and text that is
        ' not a number leaves just "DB.".
        sDB = sDB.ToUpper.Trim
        If sDB.StartsWith("DB") Then
            sDB = sDB.Replace("DB", "")
        End If
        If sDB = "" Then
            sDatablockNumber &= "XXX"
        ElseIf Integer.TryParse(sDB, iDB) Then
            sDatablockNumber &= iDB.ToString
        End If
        sDatablockNumber &= "."
        For iLoop As Integer = 0 To sLines.Length - 1
            Dim sSplit() As String = Split(sLines(iLoop), ",")
            Dim sName As String = sSplit(0)
            Dim lvItem As ListViewItem
            For Each lvItem In lvGroups.Items
                If lvItem.Checked Then
                    ' '=' in the tag name becomes '_' and ';' is removed, so the stored Name is
                    ' not the raw column 0 text.
                    Dim sDatablockItem As String = sName.Replace("=", "_").Replace(";", "")
                    Dim sGroupName As String = lvItem.SubItems(0).Text
                    Dim sDBBit As String = sSplit(2)
                    Dim sAddress As String = sDatablockNumber
                    Dim dr As DataRow = Nothing
                    Dim sqlSafeDatablockItem As String = Replace(sDatablockItem, "'", "''")
                    Dim drList() As DataRow = dsTagList.Tables("TAG").Select("Name='" & sqlSafeDatablockItem & String.Format("' AND GroupName='{0}'", Replace(sGroupName, "'", "''")))
                    If drList.Length = 0 Then
                        dr = dsTagList.Tables("TAG").NewRow
                    Else
                        dr = drList(0)
                    End If
                    dr("Name") = sDatablockItem
                    dr("GroupName") = sGroupName
                    Select Case sSplit(1).ToUpper
                        Case "BOOL"
                            dr("TagType") = Tags.Tag.Tag_Type.Bool
                            ' Bit addresses need a bit index, so a bare byte offset gets ".0". For
                            ' example, offset 2 in DB12 gives "DB12.DBX2.0", while an INT at
                            ' offset 4 gives "DB12.DBW4".
                            If Not sDBBit.Contains(".") Then sDBBit &= ".0"
                            sAddress = sDatablockNumber & DataBlockBit & sDBBit
                        Case "INT"
                            dr("TagType") = Tags.Tag.Tag_Type.Int
                            sAddress = sDatablockNumber & DatablockWord & sDBBit
                        Case "REAL"
                            dr("TagType") = Tags.Tag.Tag_Type.Real
                            ' REAL and DINT both use the four-byte DBD area.
                            sAddress = sDatablockNumber & DatablockDouble & sDBBit
                        Case "DINT"
                            dr("TagType") = Tags.Tag.Tag_Type.DInt
                            sAddress = sDatablockNumber & DatablockDouble & sDBBit
                        Case "STRING"
                            dr("TagType") = Tags.Tag.Tag_Type.STR
                            sAddress = sDatablockNumber & DatablockString & sDBBit
                        ' The line is left out (for every checked group) and the import goes on
                        ' with the next line.
                        Case Else
                            MsgBox("Type: " & sSplit(1).ToUpper & " is currently not supported for Import")
                            Exit For
                    End Select
                    dr("BitPos") = 0
                    dr("Source") = sAddress
                    If drList.Length = 0 Then dsTagList.Tables("TAG").Rows.Add(dr)
                End If
            Next
        Next
        RaiseEvent TaglistUpdated(Me, dsTagList)
    End Sub

    ''' <summary>
    ''' Upper-cases the first character and lower-cases the rest, so "hELLO" becomes "Hello". Null
    ''' or empty input returns a single space.
    ''' </summary>
    Public Function CapitalizeFirstLetter(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return " "
        ElseIf s.Length = 1 Then
            Return s.ToUpper
        Else
            Return s.Remove(1).ToUpper & s.Substring(1).ToLower
        End If
    End Function
    Private Function CapFirst(ByVal sString As String) As String
        ' Each space-separated word is capitalised and prefixed with a space, so the result always
        ' starts with a space. Runs of spaces give extra space-only pieces, because empty words
        ' come back as " ".
        Return Split(sString, " ").Aggregate("", Function(current As String, s As String) current & " " & CapitalizeFirstLetter(s))
    End Function
    ''' <summary>
    ''' Removes characters that are not wanted in an SLC tag name. Spaces are kept so that CapFirst
    ''' can still split words.
    ''' </summary>
    Private Function TagEncode(ByVal sName As String) As String
        sName = Replace(sName, "#", "")
        sName = Replace(sName, "/", "")
        sName = Replace(sName, "\", "")
        sName = Replace(sName, "_", "")
        sName = Replace(sName, "(", "")
        sName = Replace(sName, ")", "")
        sName = Replace(sName, "^", "")
        sName = Replace(sName, "-", "")
        sName = Replace(sName, "=", "")
        sName = Replace(sName, "$", "")
        sName = Replace(sName, "|", "")
        sName = Replace(sName, "%", "")
        sName = Replace(sName, ".", "")
        sName = Replace(sName, ",", "")
        sName = Replace(sName, "@", "")
        sName = Replace(sName, "&", "")
        sName = Replace(sName, "*", "")
        sName = Replace(sName, "+", "")
        sName = Replace(sName, "<", "")
        sName = Replace(sName, ">", "")
        sName = Replace(sName, """", "")
        Return sName
    End Function

    ''' <summary>
    ''' Checking the box ticks every group except one named BELTADORTAGS, compared without case.
    ''' Each tick raises lvGroups_ItemChecked, so groups from a different source than those already
    ''' ticked are unchecked again with a warning.
    ''' </summary>
    Private Sub chkGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroups.CheckedChanged
        If chkGroups.Checked Then
            'Check All but BeltadorTags Groups.
            For Each li As ListViewItem In lvGroups.Items
                If li.SubItems(0).Text.ToUpper <> "BELTADORTAGS" Then li.Checked = True
            Next
        Else
            'Uncheck All
            For Each li As ListViewItem In lvGroups.Items
                li.Checked = False
            Next
        End If
    End Sub

End Class
