' Shows a modal dialog where an operator records where a leak is and what it is like for one or
' more circuits, and sends those records to an HTTP data engine at Host:Port. ShowLeakPromptForm
' builds the form on the main screen's thread and sets DataParameter. Me_Load then reads the
' lookup lists on a worker task and fills the pick lists through LoadDataParameters. Submitting
' inserts one LeakLocations row per circuit and reloads the committed list. Done optionally writes
' a response tag back to the engine, and the notice label's colour decides whether the form
' closes.
Imports LanvoVo
Imports AlveZa.Extensions
Imports System.IO.Ports
Imports AlveZa.BeltadorTag
Imports AlveZa.Global
Imports AlveZa.FenbeTro
Imports System.Threading
Imports AlveZa.Global.Functions
Imports BeltadorMessaging

Public Class frmLeakLocations

    ''' <summary>
    ''' Only MouseKeyboard loads controls or can be submitted; Touch and Scanner leave the panel
    ''' hidden, and SubmitLeakButton_Click throws for every other value.
    ''' </summary>
    Public Enum InputType
        None = 0
        MouseKeyboard = 1
        Scanner = 2
        Touch = 3
    End Enum

#Region "Private objects"

    ''' <summary>
    ''' The prompt being answered: it gives the circuit ID(s), the names of the two lookup lists,
    ''' the image, the title and the response tag/value.
    ''' </summary>
    Private oDataParameter As LeakPrompt

    ''' <summary>
    ''' Stays None until Me_Load has read the lookups, so the DataParameter setter's first
    ''' LoadDataParameters call skips the mouse panel.
    ''' </summary>
    Private eInputType As InputType = InputType.None
    ''' <summary>
    ''' Set by the first submit; WriteLeakPromptAsync sends the parsed ResponseValue only after this
    ''' is set, and 2 before.
    ''' </summary>
    Private hasSubmitted = False


    ''' <summary>
    ''' Engine address used in every URL; PullRequiredInfo replaces empty values with localhost and
    ''' 19336, and later requests then use those values.
    ''' </summary>
    Dim Host As String = ""
    Dim Port As String = ""

    ''' <summary>
    ''' Written by PullRequiredInfo on a worker task and read by LoadMousePanel on the UI thread;
    ''' the Await in Me_Load keeps the two apart in time.
    ''' </summary>
    Dim dsIDLookups As DataSet = Nothing

#End Region

#Region "Public Accessors"
    ''' <summary>
    ''' Data parameter link
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataParameter As LeakPrompt
        Get
            Return Me.oDataParameter
        End Get
        Set(ByVal value As LeakPrompt)
            Me.oDataParameter = value

            ' Refreshes the whole form each time the prompt changes, including a server call for
            ' existing leaks.
            LoadDataParameters()
        End Set
    End Property

    ''' <summary>
    ''' Setting this only stores the value; nothing reloads, and Me_Load overwrites it with
    ''' MouseKeyboard once the lookups are read.
    ''' </summary>
    Public Property FormInputType() As InputType
        Get
            Return Me.eInputType
        End Get
        Set(ByVal value As InputType)
            Me.eInputType = value

        End Set
    End Property

#End Region

#Region "Data and Variables"

    ''' <summary>
    ''' Holds the loaded instance so FormShowing is True between Load and Closed; Me_Closed clears
    ''' it only if it still points at that form.
    ''' </summary>
    Private Shared currentForm As frmLeakLocations = Nothing

    Public Shared ReadOnly Property FormShowing() As Boolean
        Get
            Return (Not frmLeakLocations.currentForm Is Nothing)
        End Get
    End Property

#End Region

#Region "Form Methods"

    ''' <summary>
    ''' The mouse panel stays hidden until LoadDataParameters runs in MouseKeyboard mode.
    ''' </summary>
    Public Sub New(ByVal shost As String, ByVal iport As String)
        Me.InitializeComponent()
        Me.Host = shost
        Me.Port = iport

        MouseSubmitLeakPanel.Visible = False
        UpdateNoticeText("")
    End Sub


    ''' <summary>
    ''' Rebuilds the display from DataParameter. When the form is shown through ShowLeakPromptForm
    ''' this runs twice: from the setter before load, with eInputType None, and from Me_Load after
    ''' the lookups arrive. The second run fills the pick lists.
    ''' </summary>
    Private Sub LoadDataParameters()

        ' A zero circuit ID gives no unit link, so the prompt is logged remotely, submit is
        ' disabled and a red notice is shown; any other ID clears the notice.
        If Me.DataParameter.CircuitID = 0 Then
            AlveZa.Global.Functions.SubmitRemoteLog(Host, Port, "Leak Prompt Circuit_ID is '0', Leak Prompts will not have a link to a unit, aborting prompt.", 86)
            SubmitLeakButton.Enabled = False
            UpdateNoticeText("Leak Prompt Circuit_ID is '0', Leak Prompts will not have a link to a unit, please contact a supervisor.", True)
        Else
            UpdateNoticeText("")
        End If

        If Not String.IsNullOrWhiteSpace(Me.DataParameter.Image) Then
            Me.ModelImagePB.Visible = True
        Else
            Me.ModelImagePB.Visible = False
        End If

        ' Must follow the image visibility change, because ResizeForImage sizes the layout row
        ' from that flag.
        Me.ResizeForImage()

        Select Case eInputType
            Case InputType.MouseKeyboard
                Me.LoadMousePanel()
                Me.MouseSubmitLeakPanel.Visible = True
                Exit Select
            Case InputType.Touch
                Exit Select
            Case InputType.Scanner
                Exit Select
        End Select

        ' Loads the committed leaks even when submit is disabled, so earlier entries stay visible.
        Me.PullExistingLeakSubmits()

        ' An exception while reading the prompt name is swallowed, and the title keeps its
        ' designer text.
        Try
            Me.PromptTitleLabel.Text = Me.oDataParameter.Name
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on the task started in Me_Load. It loads the schema and then the lookup XML from the
    ''' engine into dsIDLookups. A failed read is logged and shown to the operator, but the method
    ''' still returns normally.
    ''' </summary>
    Sub PullRequiredInfo()
        If String.IsNullOrWhiteSpace(Me.Host) Then Me.Host = "localhost"
        If String.IsNullOrWhiteSpace(Me.Port) Then Me.Port = "19336"

        ' The path token between the port and the file name goes into the URL as written and is
        ' left for the engine to resolve.
        Dim path As String = "http://" & Me.Host & ":" & Me.Port & "/%%SPECIAL::CONFIGURATIONDATAPATH%%" & "IDLookups.xml"

        Dim Success = True

        ' The existing DataSet is reused if there is one, so a second call reads into the same
        ' tables.
        If dsIDLookups Is Nothing Then
            dsIDLookups = New DataSet("IDLookups")
        End If

        ' The nesting ROOT > LOOKUPLIST > ITEM makes the DataSet create LOOKUPLIST and ITEM tables
        ' linked by a generated LOOKUPLIST_Id column, which LoadMousePanel uses to find a list's
        ' items.
        dsIDLookups.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?>" & _
        "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
        "  <xs:element name=""ROOT"">" & _
        "    <xs:complexType>" & _
        "      <xs:sequence>" & _
        "        <xs:element name=""LOOKUPLIST"">" & _
        "          <xs:complexType>" & _
        "            <xs:sequence>" & _
        "              <xs:element name=""UNKNOWNSTATE"">" & _
        "                <xs:complexType>" & _
        "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
        "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
        "                </xs:complexType>" & _
        "              </xs:element>" & _
        "              <xs:element name=""SOURCE"">" & _
        "                <xs:complexType>" & _
        "                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />" & _
        "                </xs:complexType>" & _
        "              </xs:element>" & _
        "              <xs:element maxOccurs=""unbounded"" name=""ITEM"">" & _
        "                <xs:complexType>" & _
        "                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />" & _
        "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" & _
        "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
        "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
        "                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />" & _
        "                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />" & _
        "                </xs:complexType>" & _
        "              </xs:element>" & _
        "            </xs:sequence>" & _
        "            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />" & _
        "          </xs:complexType>" & _
        "        </xs:element>" & _
        "      </xs:sequence>" & _
        "    </xs:complexType>" & _
        "  </xs:element>" & _
        "</xs:schema>"))

        ' DataSet.ReadXml accepts a URL, so this performs the HTTP fetch; any network or parse
        ' error ends up in the catch.
        Try
            dsIDLookups.ReadXml(path)
        Catch ex As Exception
            Success = False
        End Try

        ' The prompt's result is waited on while still on the worker task. Because nothing is
        ' rethrown, Me_Load still sees RanToCompletion and goes on with empty tables.
        If Success = False Then
            SubmitRemoteLog(Host, Port, "Failed to pull required files for Leak Location form.", 3)

            Dim prompt As New PromptForm

            Dim res = prompt.ShowPrompt("Could not retrieve necessary files for the Leak Location Form, please contact a supervisor.", PromptForm.PromptType.OK).Result
        End If

    End Sub

    ''' <summary>
    ''' Fills both pick lists from the lookup tables. A list name that matches no LOOKUPLIST row, or
    ''' more than one, leaves that list holding only "Other". For example, after a failed lookup
    ''' read both lists hold just "Other".
    ''' </summary>
    Private Sub LoadMousePanel()
        If dsIDLookups Is Nothing = False Then

            ' The list is found by its description attribute, which must equal
            ' DataParameter.LocationLookupList exactly.
            Dim ListDetailForLeakLocation = dsIDLookups.Tables("LOOKUPLIST").Select("description = '" & DataParameter.LocationLookupList & "'")
            If ListDetailForLeakLocation.Length = 1 Then
                ' Selects the ITEM rows whose generated LOOKUPLIST_Id matches the list row that
                ' was found, and adds them in table order.
                Dim Items = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id =" & ListDetailForLeakLocation(0)("LOOKUPLIST_Id") & "")

                For Each oDataRow In Items
                    Me.SubmitLeakLocLV.Items.Add(oDataRow("display").ToString)
                Next
            End If

            Dim ListDetailForLeakDescription = dsIDLookups.Tables("LOOKUPLIST").Select("description = '" & DataParameter.DescriptionLookupList & "'")
            If ListDetailForLeakDescription.Length = 1 Then
                Dim Items = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id =" & ListDetailForLeakDescription(0)("LOOKUPLIST_Id") & "")
                For Each oDataRow In Items
                    Me.SubmitLeakDescLV.Items.Add(oDataRow("display"))
                Next
            End If

            ' "Other" is always the last entry in each list; the change handler and the submit
            ' compare against this exact text.
            Me.SubmitLeakLocLV.Items.Add("Other")
            Me.SubmitLeakDescLV.Items.Add("Other")

            Me.SubmitLeakDescOtherTB.Visible = False
            Me.SubmitLeakDescOtherTB.Enabled = False
            Me.SubmitOtherLocationTB.Visible = False
            Me.SubmitOtherLocationTB.Enabled = False

            ' Setting SelectedIndex raises SubmitCB_SelectedIndexChanged. If "Other" is the only
            ' entry, its free-text box is shown at once.
            Me.SubmitLeakDescLV.SelectedIndex = 0
            Me.SubmitLeakLocLV.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Row 1 of the layout holds the image: 50 percent of the height when an image is shown, and an
    ''' auto-sized row of 0 otherwise.
    ''' </summary>
    Private Sub ResizeForImage()
        If Me.ModelImagePB.Visible = True Then
            TableLayoutPanel1.RowStyles(1).Height = 50
            TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Percent
        Else
            TableLayoutPanel1.RowStyles(1).Height = 0
            TableLayoutPanel1.RowStyles(1).SizeType = SizeType.AutoSize
        End If

    End Sub

    ''' <summary>
    ''' Callable from any thread, since off-thread calls are queued to the label with BeginInvoke.
    ''' DarkRed text marks an error, and DoneButton_Click reads that colour as the failure flag.
    ''' </summary>
    Private Sub UpdateNoticeText(ByVal str As String, Optional ByVal isError As Boolean = False)
        If Me.NoticeTextLabel.InvokeRequired Then
            Me.NoticeTextLabel.BeginInvoke(New MethodInvoker(Sub()
                                                                 Me.NoticeTextLabel.Text = str
                                                                 If isError Then Me.NoticeTextLabel.ForeColor = Color.DarkRed Else Me.NoticeTextLabel.ForeColor = Color.Black
                                                             End Sub))
        Else
            Me.NoticeTextLabel.Text = str
            If isError Then Me.NoticeTextLabel.ForeColor = Color.DarkRed Else Me.NoticeTextLabel.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Caps the label at the panel's remaining client area so long notices wrap inside it. For
    ''' example, a 400-wide panel with the label at Left 10 allows 390.
    ''' </summary>
    Private Sub NoticePanel2_ClientSizeChanged(sender As Control, e As EventArgs) Handles NoticePanel2.ClientSizeChanged
        Me.NoticeTextLabel.MaximumSize = New Drawing.Size(sender.ClientSize.Width - Me.NoticeTextLabel.Left, sender.ClientSize.Height - Me.NoticeTextLabel.Top)
    End Sub

    ''' <summary>
    ''' One handler for both lists: choosing "Other" shows and enables the matching free-text box,
    ''' and any other item hides and disables it.
    ''' </summary>
    Private Sub SubmitCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SubmitLeakLocLV.SelectedIndexChanged, SubmitLeakDescLV.SelectedIndexChanged
        If sender Is Me.SubmitLeakDescLV Then
            If Me.SubmitLeakDescLV.SelectedItem.Equals("Other") Then
                Me.SubmitLeakDescOtherTB.Visible = True
                Me.SubmitLeakDescOtherTB.Enabled = True
            Else
                Me.SubmitLeakDescOtherTB.Visible = False
                Me.SubmitLeakDescOtherTB.Enabled = False
            End If
        ElseIf sender Is Me.SubmitLeakLocLV Then
            If Me.SubmitLeakLocLV.SelectedItem.Equals("Other") Then
                Me.SubmitOtherLocationTB.Visible = True
                Me.SubmitOtherLocationTB.Enabled = True
            Else
                Me.SubmitOtherLocationTB.Visible = False
                Me.SubmitOtherLocationTB.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Releases the prompt and the lookup DataSet when the dialog closes.
    ''' </summary>
    Private Sub Me_Closed() Handles Me.Closed
        Me.oDataParameter = Nothing
        ' The identity check stops a closing form from clearing another instance that has since
        ' become current.
        If frmLeakLocations.currentForm Is Me Then frmLeakLocations.currentForm = Nothing

        If dsIDLookups Is Nothing = False Then
            dsIDLookups.Dispose()
            dsIDLookups = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Creates and shows the dialog on the main screen's UI thread.
    ''' </summary>
    Public Shared Sub ShowLeakPromptForm(ByVal host As String, ByVal port As String, ByVal lp As LeakPrompt)
        Dim showForm As New MethodInvoker(Sub()
                                              Dim OpenForm As New frmLeakLocations(host, port)
                                              OpenForm.DataParameter = lp
                                              OpenForm.TopMost = True
                                              OpenForm.StartPosition = FormStartPosition.CenterParent
                                              ' ShowDialog blocks until the dialog closes; the
                                              ' form is disposed straight after, so each call uses
                                              ' a fresh instance.
                                              OpenForm.ShowDialog(frmMainScreen.getInstance)
                                              OpenForm.Dispose()
                                          End Sub)
        ' BeginInvoke returns at once, so a caller on another thread does not wait for the dialog.
        ' A caller on the UI thread waits until it closes.
        If frmMainScreen.getInstance.InvokeRequired Then
            'we are running on a non main thread, perform an Invoke
            frmMainScreen.getInstance.BeginInvoke(showForm)
        Else
            'we are already running on the main thread
            showForm()
        End If

    End Sub

#Region "Asynchronous Methods"


    ''' <summary>
    ''' Runs on a worker task from DoneButton_Click. It sends the response tag as a KEYPAIR write
    ''' through a GET URL and reports the outcome through the notice label only.
    ''' </summary>
    Private Sub WriteLeakPromptAsync()

        Dim objection As DataSet = New DataSet
        objection.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "  <xs:element name=""BeltaDor_Response"">" &
        "    <xs:complexType>" &
        "      <xs:sequence>" &
        "        <xs:element name=""Response"">" &
        "          <xs:complexType>" &
        "            <xs:sequence>" &
        "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
        "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
        "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
        "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
        "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
        "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
        "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
        "            </xs:sequence>" &
        "          </xs:complexType>" &
        "        </xs:element>" &
        "      </xs:sequence>" &
        "    </xs:complexType>" &
        "  </xs:element>" &
        "</xs:schema>"))

        Try
            ' Before any submit the value is 2; after one, ResponseValue passes through
            ' RegularExpression.Parse. Neither the tag nor the value is URL-escaped.
            Dim strResponse As String = "http://" & Me.Host & ":" & Me.Port & "/WRITE?WRITESTYLE=KEYPAIR&" & Me.DataParameter.ResponseTag & "=" & If(Me.hasSubmitted, RegularExpression.Parse(Me.DataParameter.ResponseValue, Nothing), 2)

            Console.WriteLine(strResponse)

            objection.ReadXml(strResponse)

            ' The first table's row carries ResponseStatus; 1 counts as success, and any other
            ' value shows ObjectData as a red notice.
            If objection.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                UpdateNoticeText("Write Back Execution Successful.")
            Else
                UpdateNoticeText("Failed to get response from engine: " & objection.Tables(0).Rows(0)("ObjectData"), True)
            End If
        Catch ex As Exception
            ' Network, parse or missing-row errors all end up here as red text, which keeps
            ' DoneButton_Click from closing the form.
            UpdateNoticeText("Failed to get response from engine: " & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the committed-leak list from the engine's LeakLocations table. Each list change is
    ''' marshalled when called off the UI thread, so it works from either thread.
    ''' </summary>
    Private Sub PullExistingLeakSubmits()
        'Clear Existing
        If Me.CommitedLeakLV.InvokeRequired Then
            Me.CommitedLeakLV.BeginInvoke(New MethodInvoker(Sub()
                                                                Me.CommitedLeakLV.Items.Clear()
                                                            End Sub))
        Else
            Me.CommitedLeakLV.Items.Clear()
        End If

        'Build Criterion
        Dim objectCriterion As CriterionCollection = New CriterionCollection()
        Dim LeakField As Field = New Field
        LeakField.Name = "Circuit_ID"
        LeakField.DataType = GetType(Long)

        ' Only the first circuit of a comma list is queried, so the list shows that circuit's rows
        ' even though submit writes to every listed circuit. An exception while building the
        ' criterion is ignored, which leaves the criteria empty.
        If Me.DataParameter.CircuitID.Contains(",") Then
            Dim strCircuit = Me.DataParameter.CircuitID.Split(","c)
            Try
                objectCriterion.Add(New Criterion(LeakField, Criterion.CompareType.Equal, strCircuit(0)))
            Catch ex As Exception
            End Try
        Else
            objectCriterion.Add(New Criterion(LeakField, Criterion.CompareType.Equal, Me.DataParameter.CircuitID))
        End If

        'Pull Response
        Dim Errors As String = ""
        Dim Data As DataSet
        ' The criteria go to the engine as a base64 string. A null result or one without a
        ' LeakLocations table leaves the list empty.
        Data = GetTableDataFromDataservEngine("http://" & Host & ":" & Port & "/GetData?" & "Table=LeakLocations&" & "Criteria=" & SerializeToBase64(objectCriterion), Errors)

        If Data Is Nothing = False AndAlso Data.Tables.Contains("LeakLocations") Then

            For Each oDataRow As DataRow In Data.Tables("LeakLocations").Rows
                ' Each row becomes a two-column item: location first, then description.
                Dim StringContents As String() = {oDataRow("LeakLocation"), oDataRow("LeakDescription")}
                Dim oListViewItem = New ListViewItem(StringContents)

                If Me.CommitedLeakLV.InvokeRequired Then
                    Me.CommitedLeakLV.BeginInvoke(New MethodInvoker(Sub()
                                                                        ' The count is read when the item is added, so rows
                                                                        ' alternate even when queued. For example, counts 0,
                                                                        ' 1, 2 and 3 give the second and fourth rows a light
                                                                        ' blue back colour.
                                                                        If Me.CommitedLeakLV.Items.Count Mod 2 = 1 Then
                                                                            oListViewItem.BackColor = Color.LightBlue
                                                                        End If

                                                                        Me.CommitedLeakLV.Items.Add(oListViewItem)

                                                                    End Sub))
                Else
                    If Me.CommitedLeakLV.Items.Count Mod 2 = 1 Then
                        oListViewItem.BackColor = Color.LightBlue
                    End If

                    Me.CommitedLeakLV.Items.Add(oListViewItem)
                End If

            Next
        End If

        ' Columns are sized after every add; on the queued path the resize is also queued, so it
        ' runs after the items.
        If Me.CommitedLeakLV.InvokeRequired Then
            Me.CommitedLeakLV.BeginInvoke(New MethodInvoker(Sub()
                                                                Me.CommitedLeakLV.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                                                            End Sub))
        Else
            Me.CommitedLeakLV.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        End If

    End Sub

#End Region

#End Region

#Region "Form Load and Closing Events"

    ''' <summary>
    ''' Marks this form as current, then reads the lookups on a worker task so the UI stays
    ''' responsive.
    ''' </summary>
    Private Async Sub Me_Load() Handles Me.Load
        frmLeakLocations.currentForm = Me
        ' A Task built with New and started runs on the default scheduler; the Await resumes on
        ' the UI thread before LoadDataParameters touches controls.
        Dim LookupTask As New Task(AddressOf PullRequiredInfo)
        LookupTask.Start()
        Await LookupTask

        ' Only a completed task switches to mouse input and reloads. A faulted task throws at the
        ' Await, so this is skipped.
        Select Case LookupTask.Status
            Case TaskStatus.RanToCompletion
                Me.eInputType = InputType.MouseKeyboard
                LoadDataParameters()
        End Select

    End Sub

    ''' <summary>
    ''' Inserts the chosen location and description for every listed circuit, then refreshes the
    ''' committed list.
    ''' </summary>
    Private Async Sub SubmitLeakButton_Click(sender As Object, e As EventArgs) Handles SubmitLeakButton.Click
        ' Set before any validation, so even a failed submit changes the value
        ' WriteLeakPromptAsync sends.
        Me.hasSubmitted = True

        Dim LocationSubmit = ""
        Dim DescriptionSubmit = ""

        ' Any input type other than MouseKeyboard throws here, before anything is sent.
        Select Case Me.eInputType
            Case InputType.MouseKeyboard

                ' "Other" takes the free-text box's text, which may be empty; any other choice
                ' takes the list item itself.
                If Me.SubmitLeakLocLV.SelectedItem.Equals("Other") Then
                    LocationSubmit = Me.SubmitOtherLocationTB.Text
                Else
                    LocationSubmit = Me.SubmitLeakLocLV.SelectedItem
                End If
                If Me.SubmitLeakDescLV.SelectedItem.Equals("Other") Then
                    DescriptionSubmit = Me.SubmitLeakDescOtherTB.Text
                Else
                    DescriptionSubmit = Me.SubmitLeakDescLV.SelectedItem
                End If

            Case Else
                Throw New NotImplementedException()
        End Select


        ' One insert is sent per listed circuit, each awaited before the next starts, so rows are
        ' written in list order. A CircuitID without a comma is a single circuit.
        Dim strCircuitID = Me.DataParameter.CircuitID.Split(","c)
        For Each circuitId In strCircuitID
            Dim tsCircuit As String = circuitId
            Dim WriteBackNewLeak As Task = New Task(Sub()
                                                        Dim writeBackPath = "http://" & Me.Host & ":" & Me.Port & "/SetData?" & "Table=LeakLocations&" & "Insert=True"
                                                        ' Location and description are escaped so that their
                                                        ' text cannot split the query. For example, "A & B"
                                                        ' becomes "A%20%26%20B". The circuit ID goes in
                                                        ' unescaped.
                                                        writeBackPath = writeBackPath & "&" & "Circuit_ID_NEW=" & tsCircuit & "&" & "LeakLocation_NEW=" & Uri.EscapeDataString(LocationSubmit) & "&" & "LeakDescription_NEW=" & Uri.EscapeDataString(DescriptionSubmit)

                                                        Dim objectResponse As DataSet = New DataSet
                                                        objectResponse.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                                                                "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                                                                "  <xs:element name=""BeltaDor_Response"">" &
                                                                "    <xs:complexType>" &
                                                                "      <xs:sequence>" &
                                                                "        <xs:element name=""Response"">" &
                                                                "          <xs:complexType>" &
                                                                "            <xs:sequence>" &
                                                                "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                                                                "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                                                                "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                                                                "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                                                                "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                                                                "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                                                                "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                                                                "            </xs:sequence>" &
                                                                "          </xs:complexType>" &
                                                                "        </xs:element>" &
                                                                "      </xs:sequence>" &
                                                                "    </xs:complexType>" &
                                                                "  </xs:element>" &
                                                                "</xs:schema>"))
                                                        ReadBeltadorEngineXML(objectResponse, writeBackPath)

                                                        ' A status other than 1 builds a MessageDisplay from
                                                        ' the engine's ObjectData text.
                                                        If Not objectResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then

                                                            Dim ErrorGettingDialog As New MessageDisplay("Failed to Write Data", objectResponse.Tables(0).Rows(0)("ObjectData"), Theme.Themes.Error, ButtonType.Okay)
                                                        End If

                                                    End Sub)
            WriteBackNewLeak.Start()
            ' A failure for one circuit is shown in red and the loop moves on to the next circuit.
            Try
                Await WriteBackNewLeak
            Catch ex As Exception
                UpdateNoticeText("Failed to get response from engine: " & ex.Message, True)
            End Try
        Next

        ' Runs on the UI thread after the awaits, so the list is updated directly.
        Me.PullExistingLeakSubmits()

    End Sub

    ''' <summary>
    ''' Optionally writes the response tag, then closes unless an error was reported.
    ''' </summary>
    Private Async Sub DoneButton_Click(sender As Object, e As EventArgs) Handles DoneButton.Click
        ' Clearing first means an earlier red notice, such as a failed submit or a zero circuit
        ' ID, cannot block closing; only this write-back can.
        UpdateNoticeText("")

        ' The write-back needs both a tag and a value; otherwise the form closes at once.
        If Not String.IsNullOrWhiteSpace(Me.DataParameter.ResponseTag) AndAlso Not String.IsNullOrWhiteSpace(Me.DataParameter.ResponseValue) Then
            Dim WriteLeakPromptTask As New Task(AddressOf WriteLeakPromptAsync)
            WriteLeakPromptTask.Start()
            Await WriteLeakPromptTask
        End If


        ' The label colour is the only success signal. A write that sets DarkRed keeps the form
        ' open so the operator can read the error.
        If NoticeTextLabel.ForeColor.Equals(Color.DarkRed) = False Then
            Me.Close()
        End If
    End Sub

#End Region

End Class
