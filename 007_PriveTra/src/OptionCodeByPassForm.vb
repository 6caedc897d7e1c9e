' Builds a dialog that lets an operator start a cycle on a remote station by entering option codes
' and a model by hand. On construction, LoadData fetches three XML configuration files over HTTP
' from the given host and port, reading each against an inline schema. It then creates one labeled
' text box per incoming scan item. It also shows a list of models taken from the recipe's source
' table, or a free-text model box when that lookup fails. The add and remove handlers keep the
' ActiveOptions list and its list view in step, and StartCycleButton_Click sends everything as one
' StartCycle query, closing the form when the reply status is 1.
Imports System.IO

Public Class OptionCodeByPassForm

    Dim myHost As String = ""
    Dim myPort As Integer = 0

    ''' <summary>
    ''' Option codes entered so far, kept free of duplicates and blanks by
    ''' EnterOptionCodeButton_Click; the list view is rebuilt from this list, and its order is the
    ''' order sent to StartCycle.
    ''' </summary>
    Dim ActiveOptions As New List(Of String)

    ''' <summary>
    ''' Maps each incoming scan item's Name to the text box LoadData made for it;
    ''' StartCycleButton_Click uses the keys as query parameter names, so a repeated Name makes Add
    ''' throw out of LoadData and the constructor.
    ''' </summary>
    Dim ScanFields As New Dictionary(Of String, TextBox)

    Dim dsScannerConfig As New DataSet
    Dim dsRecipe As New DataSet
    Dim dsTable As New DataSet


    ''' <summary>
    ''' Filled from the path held in the model table's ConnectionString; only its first table is
    ''' read.
    ''' </summary>
    Dim dsModels As New DataSet

    ''' <summary>
    ''' LoadData sets at most one of these two, the list view when models loaded and the text box
    ''' otherwise; both stay Nothing when the configuration reads fail.
    ''' </summary>
    Dim ModelListView As ListView = Nothing
    Dim ModelTextBox As TextBox = Nothing

    ''' <summary>
    ''' Only creates the designer controls and loads nothing; being Private, callers must use the
    ''' constructor that takes the station endpoint.
    ''' </summary>
    Private Sub New()
        InitializeComponent()

    End Sub



    Public Sub New(sHost As String, iPort As Integer)
        InitializeComponent()
        ' The endpoint must be stored before LoadData, because every URL there is built from these
        ' fields.
        myHost = sHost
        myPort = iPort

        LoadData()
    End Sub

    ''' <summary>
    ''' Reads scanner, recipe and table configuration from the station, and only when all three load
    ''' does it build the scan fields and the model picker; otherwise one critical message is shown.
    ''' </summary>
    Private Sub LoadData()

        ' The placeholder segment is sent as written, and each file name below is appended
        ' directly after it with no separator.
        Dim configPath As String = "http://" & myHost & ":" & myPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"

        Dim scannerConfigURL As String = configPath & "ScannerConfig.xml"

        Dim tableURL As String = configPath & "Table.xml"

        Dim recipeURL As String = configPath & "Recipe.xml"

        Dim optionCodeURL As String = configPath & "OptionCodes.xml"

        ' Each read below still runs after an earlier one fails; the flag only records whether any
        ' of them failed.
        Dim bSuccessFlag As Boolean = True

        ' Loading the schema first gives the ScanItem table typed columns before the data arrives,
        ' so the Type filter and the Name lookups below find the columns they expect.
        dsScannerConfig.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
"  <xs:element name=""SCANNERCONFIG"">" &
"    <xs:complexType>" &
"      <xs:sequence>" &
"        <xs:element maxOccurs=""unbounded"" name=""ScanItem"">" &
"          <xs:complexType>" &
"            <xs:sequence>" &
"              <xs:element name=""Name"" type=""xs:string"" />" &
"              <xs:element name=""Display"" default="""" type=""xs:string"" />" &
"              <xs:element name=""Type"" type=""xs:string"" />" &
"              <xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/>" &
"              <xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/>" &
"              <xs:element name=""Source"" />" &
"              <xs:element name=""Start"" type=""xs:string"" />" &
"              <xs:element name=""Stop"" />" &
"              <xs:element name=""Length"" />" &
"              <xs:element name=""ShowManual"" type=""xs:boolean"" />" &
"              <xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" />" &
"              <xs:element minOccurs=""0"" name=""Validation"">" &
"                <xs:complexType>" &
"                  <xs:sequence>" &
"                    <xs:element name=""Rule"" type=""xs:string"" />" &
"                    <xs:element name=""Action"" type=""xs:int"" />" &
"                  </xs:sequence>" &
"                </xs:complexType>" &
"              </xs:element>" &
"            </xs:sequence>" &
"          </xs:complexType>" &
"        </xs:element>" &
"      </xs:sequence>" &
"    </xs:complexType>" &
"  </xs:element></xs:schema>"))
        Try
            ' ReadXml given a URL string fetches it over HTTP; a network or format error only
            ' clears the flag.
            dsScannerConfig.ReadXml(scannerConfigURL)
        Catch ex As Exception
            bSuccessFlag = False
        End Try

        ' The unique constraint on Name lets the dataset reject two RECIPE rows with the same
        ' name, which ends up clearing the flag.
        dsRecipe.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
"  <xs:element name=""RECIPES"">" &
"    <xs:complexType>" &
"      <xs:sequence>" &
"        <xs:element name=""RECIPE"">" &
"          <xs:complexType>" &
"            <xs:sequence>" &
"              <xs:element name=""Name"" type=""xs:string"" />" &
"              <xs:element name=""Display"" type=""xs:string"" />" &
"              <xs:element name=""ShowToUser"" type=""xs:boolean"" />" &
"              <xs:element name=""SourceTable"" type=""xs:string"" />" &
"              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />" &
"              <xs:element name=""LookupField"" type=""xs:string"" />" &
"              <xs:element name=""XAMLFile"" type=""xs:string"" />" &
"              <xs:element name=""TriggerField"" type=""xs:string"" />" &
"              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />" &
"              <xs:element name=""RecipeField"">" &
"                <xs:complexType>" &
"                  <xs:sequence>" &
"                    <xs:element name=""Source"" type=""xs:string"" />" &
"                    <xs:element name=""Destination"" type=""xs:string"" />" &
"                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />" &
"                  </xs:sequence>" &
"                </xs:complexType>" &
"              </xs:element>" &
"            </xs:sequence>" &
"          </xs:complexType>" &
"        </xs:element>" &
"      </xs:sequence>" &
"    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
"            <xs:selector xpath="".//RECIPE"" />" & vbCrLf &
"            <xs:field xpath=""Name"" />" & vbCrLf &
"            </xs:unique>  </xs:element></xs:schema>"))
        Try
            dsRecipe.ReadXml(recipeURL)
        Catch ex As Exception
            bSuccessFlag = False
        End Try

        ' Table names are unique as well, so the Name filter further down can match at most one
        ' row.
        dsTable.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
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
"    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
"              <xs:selector xpath="".//Table"" />" & vbCrLf &
"              <xs:field xpath=""Name"" />" & vbCrLf &
"              </xs:unique> </xs:element></xs:schema>"))
        Try
            dsTable.ReadXml(tableURL)
        Catch ex As Exception
            bSuccessFlag = False
        End Try

        If bSuccessFlag Then 'Add the Scanning Fields to the Scan Panel and the Models as well.

            ' Only rows whose Type is Incoming get an input box; other scan items are not shown or
            ' sent.
            Dim arrIncomingScanItems As DataRow() = dsScannerConfig.Tables("ScanItem").Select("Type='Incoming'")

            For Each drScanItem In arrIncomingScanItems

                'Create a Textbox then add to the ScanningPanel 

                Dim ScanLabel As New Label
                Dim ScanTextBox As New TextBox

                ' The same Name serves as the label text, the dictionary key and the query
                ' parameter name.
                Dim ScanName As String = drScanItem("Name")

                ScanLabel.Text = ScanName & ":"

                ' Enter in a scan box moves focus on instead of being typed; see
                ' ScanTB_TextEntered.
                AddHandler ScanTextBox.KeyPress, AddressOf ScanTB_TextEntered

                ScanFields.Add(ScanName, ScanTextBox)

                Dim y As Integer

                ' New pairs are stacked below the last control added: with a label height of 23
                ' and a box height of 20, the first label sits at Y 3 and the box at 26, so the
                ' next pair starts at y 46.
                If ScanningPanel.Controls.Count = 0 Then
                    y = 0
                Else
                    y = ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Location.Y + ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Height
                End If

                ScanLabel.Font = EnterOptionCodeTB.Font
                ScanTextBox.Font = EnterOptionCodeTB.Font

                ScanTextBox.Width = ScanningPanel.Width - 25

                ScanLabel.Location = New Point(0, y + 3)
                ScanTextBox.Location = New Point(3, y + ScanLabel.Height + 3)

                ScanningPanel.Controls.Add(ScanLabel)
                ScanningPanel.Controls.Add(ScanTextBox)
            Next


            Try

                'Add Models to a list view. First find out which table contains models.

                Dim sRecipeSourceTable As String = ""
                Dim sRecipeSourceTableLookupField As String = ""

                ' Each row overwrites the previous one, so the last recipe with a non-null
                ' SourceTable decides both the table and the lookup column.
                For Each drRecipe As DataRow In dsRecipe.Tables("RECIPE").Rows
                    If Not IsDBNull(drRecipe("SourceTable")) Then
                        sRecipeSourceTable = drRecipe("SourceTable")
                        sRecipeSourceTableLookupField = drRecipe("LookupField")
                    End If
                Next

                'Get the Model table
                Dim sTableConnectionString As String = ""

                If sRecipeSourceTable <> "" Then
                    ' Apostrophes are doubled so a table name containing one cannot break the
                    ' filter; zero matches leave the connection string empty.
                    Dim arrSourceTable As DataRow() = dsTable.Tables("Table").Select("Name='" & sRecipeSourceTable.Replace("'", "''") & "'")
                    If arrSourceTable.Count = 1 Then
                        sTableConnectionString = arrSourceTable(0)("ConnectionString")
                    End If
                End If

                ' The ConnectionString is used as a path on the same station; if it is empty the
                ' request goes to the root, and any failure drops into the Catch fallback.
                dsModels.ReadXml("http://" & myHost & ":" & myPort & "/" & sTableConnectionString)

                'We should have the models now. Lets add them to a list view.
                Dim AvailableModels As New List(Of String)

                ' A dataset with no tables or a DBNull in the lookup column throws here, which
                ' also ends in the free-text fallback.
                For Each drModel As DataRow In dsModels.Tables(0).Rows
                    AvailableModels.Add(drModel(sRecipeSourceTableLookupField))
                Next

                If AvailableModels.Count <> 0 Then


                    ' This local shadows the field of the same name; the field is only assigned
                    ' once the list is fully built.
                    Dim ModelListView As New ListView
                    ModelListView.View = View.Details

                    ModelListView.Columns.Add("Available Models")

                    ModelListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)

                    ' The list is half the panel's width and centered: for a 400-wide panel it is
                    ' 200 wide at X 100.
                    ModelListView.Size = New Size(ModelPanel.Width / 2, ModelPanel.Height - 10)
                    ModelListView.Location = New Point(ModelPanel.Width / 2 - ModelListView.Width / 2, 5)
                    ModelListView.MultiSelect = False

                    For Each s In AvailableModels
                        ModelListView.Items.Add(s)
                    Next
                    ModelListView.HideSelection = False
                    ModelListView.FullRowSelect = True
                    ModelPanel.Controls.Add(ModelListView)
                    Me.ModelListView = ModelListView
                Else
                    ' An empty model list is routed into the same fallback as a read error.
                    Throw New Exception("We could not get what we wanted, just fail through. OptionCodeByPassForm.")
                End If
            Catch ex As Exception
                'We failed somewhere. Just make a text box to type the model in.
                Dim ModelLabel As New Label
                Dim ModelTextBox As New TextBox

                ModelLabel.Text = "Model :"

                ' The fallback box gets the same Enter-to-Tab behavior as the scan boxes.
                AddHandler ModelTextBox.KeyPress, AddressOf ScanTB_TextEntered

                Dim y As Integer

                If ModelPanel.Controls.Count = 0 Then
                    y = 0
                Else
                    y = ModelPanel.Controls(ModelPanel.Controls.Count - 1).Location.Y + ModelPanel.Controls(ModelPanel.Controls.Count - 1).Height
                End If

                ModelLabel.Font = EnterOptionCodeTB.Font
                ModelTextBox.Font = EnterOptionCodeTB.Font

                ModelTextBox.Width = ScanningPanel.Width - 25

                ModelLabel.Location = New Point(0, y + 3)
                ModelTextBox.Location = New Point(3, y + ModelLabel.Height + 3)

                ModelPanel.Controls.Add(ModelLabel)
                ModelPanel.Controls.Add(ModelTextBox)
                ' Setting this field is what lets StartCycleButton_Click read a typed model.
                Me.ModelTextBox = ModelTextBox
            End Try



        Else
            ' Both model controls remain Nothing here, so StartCycle will refuse to run until the
            ' dialog is reopened.
            MsgBox("Failed to retreive system files, please reopen the dialog to attempt a refresh. If you are still having issues check that the station is accessible.", MsgBoxStyle.Critical, "DSE Read Failure")

        End If
    End Sub


    ''' <summary>
    ''' Adds the trimmed code once; blank or repeated entries are ignored, which keeps ActiveOptions
    ''' and the list view matching item for item.
    ''' </summary>
    Private Sub EnterOptionCodeButton_Click(sender As Object, e As EventArgs) Handles EnterOptionCodeButton.Click


        If EnterOptionCodeTB.Text.Trim <> "" Then
            If ActiveOptions.Contains(EnterOptionCodeTB.Text.Trim) Then

            Else
                ActiveOptions.Add(EnterOptionCodeTB.Text.Trim)
                ActiveOptionCodeListView.Items.Add(EnterOptionCodeTB.Text.Trim)

            End If
        End If


    End Sub

    Private Sub NewOptionCodeTB_TextEntered(sender As Object, e As KeyPressEventArgs) Handles EnterOptionCodeTB.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Passing Nothing works because the click handler uses neither argument.
            EnterOptionCodeButton_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ScanTB_TextEntered(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Tab moves focus to the next control in tab order, and marking the event handled
            ' stops the text box from also processing the Enter key.
            SendKeys.Send("{TAB}")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected codes by text and then rebuilds the view from ActiveOptions; since
    ''' codes are unique, each selected entry removes exactly one list item, and the view is never
    ''' changed while SelectedItems is being enumerated.
    ''' </summary>
    Private Sub RemoveOptionCodeButton_Click(sender As Object, e As EventArgs) Handles RemoveOptionCodeButton.Click

        For Each lvi As ListViewItem In ActiveOptionCodeListView.SelectedItems

            ActiveOptions.Remove(lvi.Text)

        Next

        ActiveOptionCodeListView.Items.Clear()

        For Each s As String In ActiveOptions
            ActiveOptionCodeListView.Items.Add(s)
        Next

    End Sub

    ''' <summary>
    ''' Builds a query such as
    ''' StartCycle?Serial=A1&amp;ByPassOptionCodes=1&amp;ByPassModel=M2&amp;ByPassActiveOptions=X,Y,
    ''' with values escaped but parameter names sent unescaped.
    ''' </summary>
    Private Sub StartCycleButton_Click(sender As Object, e As EventArgs) Handles StartCycleButton.Click

        Dim url As String = "http://" & myHost & ":" & myPort & "/StartCycle?"

        Dim sb As New Text.StringBuilder

        sb.Append(url)

        For Each kvp As KeyValuePair(Of String, TextBox) In ScanFields

            ' One blank scan box stops the whole request before the station is contacted; the
            ' value sent is the untrimmed text.
            If kvp.Value.Text.Trim = "" Then
                MsgBox("Scan Item '" & kvp.Key & "' cannot be blank.")
                Exit Sub
            End If

            sb.Append(kvp.Key)
            sb.Append("=")
            sb.Append(Uri.EscapeDataString(kvp.Value.Text))
            sb.Append("&")
        Next

        sb.Append("ByPassOptionCodes=1&")

        sb.Append("ByPassModel=")

        Dim sModel As String = ""

        ' The model list takes precedence over the text box; with neither control present, the
        ' form cannot start a cycle.
        If ModelListView IsNot Nothing Then
            If ModelListView.SelectedItems.Count > 0 Then
                sModel = ModelListView.SelectedItems(0).Text
            End If
        ElseIf ModelTextBox IsNot Nothing Then
            If ModelTextBox.Text.Trim <> "" Then
                sModel = ModelTextBox.Text.Trim
            End If

        Else
            MsgBox("A Model must be selected to run.")
            Exit Sub
        End If

        ' A list with no selection or a blank text box reaches this check and stops the request.
        If sModel = "" Then
            MsgBox("A Model must be selected to run.")
            Exit Sub
        End If

        sb.Append(Uri.EscapeDataString(sModel))

        sb.Append("&")


        sb.Append("ByPassActiveOptions=")

        ' Every code is followed by a comma, so the last one leaves a trailing comma, and an empty
        ' list sends the parameter with no value.
        For Each s As String In ActiveOptions
            sb.Append(Uri.EscapeDataString(s))
            sb.Append(",")
        Next


        Dim client As New Net.WebClient

        Dim dsResponse As New DataSet

        Try
            ' The GET runs synchronously and blocks the form until the station answers or the
            ' request fails.
            Dim sResponse As String = client.DownloadString(sb.ToString())
            dsResponse.ReadXml(New StringReader(sResponse))

            ' The reply is read as XML whose first row carries ResponseStatus and ObjectData;
            ' status 1 closes the dialog, and any other status shows ObjectData.
            If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                Me.Close()
            Else
                MsgBox(dsResponse.Tables(0).Rows(0)("ObjectData"))
            End If

        Catch ex As Exception
            ' Network errors, malformed replies and missing columns all end here, with the
            ' exception text appended directly after the message.
            MsgBox("Failed to write StartCycle to the Engine." & ex.Message)
        End Try

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Closes without contacting the station, so entered scans and options are discarded.
        Me.Close()
    End Sub
End Class
