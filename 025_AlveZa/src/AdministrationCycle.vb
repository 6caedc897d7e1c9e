Imports System.IO
Imports AlveZa.FenbeTro
Imports BeltadorLookup
Imports CalveVel
Imports DataservAnalytics
Imports AlveZa.Global

Public Class AdministrationCycle
    Dim dsCycleDataset As DataSet
    Dim dsCycleDataset_Original As DataSet
    Dim sDataPath As String
    ''' <summary>
    ''' This is true while the form copies a row into the controls. The TextChanged handlers check
    ''' it so that filling the controls does not write back into the row or mark it changed.
    ''' </summary>
    Dim bChangingForm As Boolean = False
    Dim WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' This selects which box receives the picker's choice: 0 for the string mode tag, 1 for the
    ''' numeric mode tag, 2 for the barcode permission tag.
    ''' </summary>
    Dim _source As Integer = 0
    ''' <summary>
    ''' This is the action editor created for the selected rule and placed inside
    ''' lvSelectedWatchdog.
    ''' </summary>
    Dim cboWatchdogPopup As ComboBox
    ''' <summary>
    ''' Output mapping and circuit data are loaded once when the form is built. Renames are applied
    ''' to them and written back.
    ''' </summary>
    Dim outputData
    Dim circuit
    ''' <summary>
    ''' This is raised after SaveData accepts a change. The form handles its own event through
    ''' ProcessEvent to rebuild the cycle list.
    ''' </summary>
    Public Event Cycle_Dataset_Accepted(ByVal sender As Object, ByVal dsCycleDataset As DataSet, ByVal sDataPath As String)
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsCycleDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent Cycle_Dataset_Accepted(sender, dsCycleDataset, sDataPath)
    End Sub
    ''' <summary>
    ''' This replaces the working dataset and path, then rebuilds the cycle list.
    ''' dsCycleDataset_Original is left as SaveData set it.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsCycleDataset As DataSet, ByVal sDataPath As String)
        Me.dsCycleDataset = dsCycleDataset
        Me.sDataPath = sDataPath
        FillCycles()
    End Sub
    ''' <summary>
    ''' Opens a Cycle Administration Dialog
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        outputData = Files.ReadLocalDataSet(Files.OUTPUTMAPPING)
        ' This constructor reads the local copies. DataPath stays unset until it is assigned.
        circuit = Files.ReadLocalDataSet(Files.CIRCUIT)
    End Sub

    Sub New(ByVal path As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DataPath = path
        outputData = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), path)
        circuit = Files.ReadDataSet(Files.CIRCUIT, Files.GetSchema(Files.CIRCUIT), path)
    End Sub

    ''' <summary>
    ''' Get or Set the Data Path for this circuit
    ''' </summary>
    ''' <value>Data Path for this circuit</value>
    ''' <returns>Data Path for this circuit</returns>
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal Value As String)
            sDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Get or set the Dataset for this form, setting will make a copy of the dataset
    ''' </summary>
    ''' <value>Cycle Dataset</value>
    ''' <returns>Cycle Dataset</returns>
    Public Property CycleDataset() As DataSet
        Get
            Return dsCycleDataset
        End Get
        Set(ByVal Value As DataSet)
            dsCycleDataset = Value
            ' The original is a deep copy taken when the dataset is assigned. FormClosing and
            ' SaveData compare against it. CycleDataset must be set before the form loads, because
            ' FillCycles and FormClosing use both datasets.
            dsCycleDataset_Original = dsCycleDataset.Copy
        End Set
    End Property

    ''' <summary>
    ''' Asks the end user if he or she would like to save any changes that have been made
    ''' Handles 'FormClosing' event
    ''' </summary>
    ''' <param name="sender">control that rasied event</param>
    ''' <param name="e">Events that have occured that would cause this event to fire, including forms as they close</param>
    Private Sub AdministrationCycle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'ask to save changes 
        If dsCycleDataset.GetXml <> dsCycleDataset_Original.GetXml Then
            ' Yes saves, then lets the form close unless the save failed. No closes without
            ' saving. Cancel keeps the form open.
            Select Case MsgBox("Circuit information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    If dsCycleDataset.GetXml <> dsCycleDataset_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills in the cycle listview with the cycles found in the given dataset
    ''' Handles .Load event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AdministrationCycle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Analytics.Instance.Form(Me.Text)
        FillCycles()
        ' The handler is attached on each Load. From then on, every accepted save refills lvCycle.
        AddHandler Cycle_Dataset_Accepted, AddressOf ProcessEvent 'catch event for when cycle dataset is updated
    End Sub

    ''' <summary>
    ''' Given a dataset, fills in the cycle listview
    ''' </summary>
    Private Sub FillCycles()
        lvCycle.Items.Clear()
        For i As Integer = 0 To dsCycleDataset.Tables("CYCLE").Rows.Count - 1
            ' Each item's Tag holds the CYCLE DataRow itself. SetCycleRow and DeleteCycles find
            ' rows by reference, not by name.
            Dim item As New ListViewItem(dsCycleDataset.Tables("CYCLE").Rows(i)("Name").ToString)
            item.Tag = dsCycleDataset.Tables("CYCLE").Rows(i)
            lvCycle.Items.Add(item)
        Next
    End Sub

#Region "Edit Existing Field"
    ''' <summary>
    ''' Sets the data in this class's Dataset to the current value on the form
    ''' Handles txtName 'TextChanged' event
    ''' Handles txtStartCycleIdentity 'TextChanged' event
    ''' Handles SelectSM 'TextChanged' event
    ''' Handles SelectNM 'TextChanged' event
    ''' Handles SelectBP 'TextChanged' event
    ''' </summary>
    ''' <param name="sender">Control that raised the event</param>
    ''' <param name="e">Events that have occured that would cause this event to fire</param>
    Private Sub SetDirty(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtStartCycleIdentity.TextChanged,
            SelectSM.TextChanged, SelectNM.TextChanged, SelectBP.TextChanged
        'sets the current datarow to the txtbox values
        Try
            ' Edits apply only when exactly one cycle is selected and the form is not being
            ' filled.
            If Not bChangingForm AndAlso lvCycle.SelectedItems.Count = 1 Then
                SetCycleRow(lvCycle.SelectedItems(0).Tag)
                If txtName.BackColor = Color.IndianRed Then txtName.BackColor = SystemColors.Window
            End If

        Catch ex As ConstraintException
            ' The IndianRed colour is the flag SaveData checks. While the name box is red, saving
            ' is skipped. Goldenrod and the default window colour do not block a save.
            txtName.BackColor = Color.IndianRed
        End Try
    End Sub
    ''' <summary>
    ''' Sets the given row equal to the value on the form
    ''' </summary>
    ''' <param name="dr">Data row to set</param>
    Private Sub SetCycleRow(ByVal dr As DataRow)
        'set the data table equal to the text values
        dr("Name") = txtName.Text
        ' Name and StartCycleIdentity are assigned outside any Try. If Name fails, the method
        ' stops there and none of the later columns are written for that keystroke.
        dr("StartCycleIdentity") = txtStartCycleIdentity.Text
        ' Each tag column has its own Try, so one rejected tag value does not stop the others from
        ' being written. Its failure is silently dropped.
        Try
            dr("StringModeTag") = SelectSM.Text
        Catch ex As Exception

        End Try
        Try
            dr("NumericModeTag") = SelectNM.Text
        Catch ex As Exception

        End Try
        Try

            dr("BarcodePermissionTag") = SelectBP.Text
        Catch ex As Exception

        End Try

        ' The list text is updated only for the item tagged with this row, and only when the name
        ' really changed.
        For Each lvddr As ListViewItem In lvCycle.Items
            If lvddr.Tag Is dr Then
                If lvddr.SubItems(0).Text <> dr("Name") Then
                    lvddr.SubItems(0).Text = dr("Name")
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the selected value's field properties from the dataset into the form
    ''' Handles lvCycle 'SelectedIndexChanged' event
    ''' </summary>
    ''' <param name="sender">control that raised the event</param>
    ''' <param name="e">Events that have occured that would cause this event to fire</param>
    '''<remarks>Passes the value from SetCycleDetails(ByVal dr As DataRow)</remarks>
    Private Sub lvCycle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvCycle.SelectedIndexChanged
        'when the text input changes assume they dont want to discard
        'changes anymore and set the data.
        bChangingForm = True
        If lvCycle.SelectedItems.Count = 1 Then
            Try
                SetCycleDetails(lvCycle.SelectedItems.Item(0).Tag)
            Catch ex As Exception
                MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        ElseIf lvCycle.SelectedItems.Count = 0 Then
            DisableCycleDetails()
        End If
        bChangingForm = False
    End Sub
    ''' <summary>
    ''' Used to clear the detail screen's Text/Combos/List of all values and to disable controls preventing end user manipulation.
    ''' Passes data to SetCycleDetails(ByVal dr As DataRow)
    ''' Passes data to lvCycle's 'SelectedIndexChanged' event handler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableCycleDetails()
        txtName.Enabled = False
        txtStartCycleIdentity.Enabled = False
        SelectSM.Enabled = False
        SelectBP.Enabled = False
        SelectNM.Enabled = False
        cboWatchdog.Items.Clear()
        cboWatchdog.Enabled = False
        cboAutoStart.Items.Clear()
        cboAutoStart.Enabled = False
        lvSelectedAutostarts.Items.Clear()
        lvSelectedWatchdog.Items.Clear()
        lvSelectedWatchdog.Enabled = False
        lvSniffers.Items.Clear()
        lvSniffers.Enabled = False
        cboSniffers.Items.Clear()
        cboSniffers.Enabled = False
    End Sub
    ''' <summary>
    ''' Gets data from the data table and places it in the form's controls.
    ''' </summary>
    ''' <param name="dr">Data row to read</param>
    Private Sub SetCycleDetails(ByVal dr As DataRow)
        ' Clearing first means no combo or list entries from the previously selected cycle remain.
        DisableCycleDetails()
        '----------------------------------------------------------------
        'set up the tags dataset
        Dim dsTag As New DataSet
        ' The schema is loaded before the file so the tables and columns exist even when the file
        ' is missing or empty.
        dsTag.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""TAGS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""TAG"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""GroupName"" type=""xs:string"" />" &
            "              <xs:element name=""Source"" type=""xs:string"" />" &
            "              <xs:element name=""TagType"" type=""xs:int"" />" &
            "              <xs:element name=""BitPos"" type=""xs:int"" />" &
            "              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />" &
            "              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))
        Try
            ' sDataPath is joined directly to the file name, so it must already end with a
            ' separator.
            dsTag.ReadXml(sDataPath & "Tag.xml")
        Catch ex As Exception
            dsTag.WriteXml(sDataPath & "Tag.xml")
        End Try

        dsTag.Tables("Tag").Select()
        '----------------------------------------------------------------

        'set up the watchdog dataset(watchdog combo)
        Dim dsWatchdog As New DataSet
        dsWatchdog.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""WATCHDOG"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""RULE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Active"" type=""xs:boolean"" />" &
            "              <xs:element name=""LOCATION"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""TestPosition"" type=""xs:int"" />" &
            "                    <xs:element name=""BeltadorTable"" type=""xs:string"" />" &
            "                    <xs:element name=""FieldList"" type=""xs:string"" />" &
            "                    <xs:element name=""SortField"" type=""xs:string"" />" &
            "                    <xs:element name=""SortDirection"" type=""xs:string"" />" &
            "                    <xs:element maxOccurs=""unbounded"" name=""CRITERIA"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Criterion"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element maxOccurs=""unbounded"" name=""PARAMETER"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                          <xs:element name=""ScanItem"" type=""xs:string"" />" &
            "                          <xs:element name=""Direction"" type=""xs:int"" />" &
            "                          <xs:element name=""DataType"" type=""xs:string"" />" &
            "                          <xs:element minOccurs=""0"" name=""UsedInQuery"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsWatchdog.ReadXml(sDataPath & "Watchdog.xml")
        Catch ex As Exception
            If Not File.Exists(sDataPath & "Watchdog.xml") Then dsWatchdog.WriteXml(sDataPath & "Watchdog.xml")
        End Try
        '----------------------------------------------------------------
        'set up the AutoStart dataset(autostart combo)
        Dim dsAutoStart As New DataSet
        dsAutoStart.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""BELTADORAUTOSTART"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""AUTOSTARTSOURCE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""NAME"" type=""xs:string"" />" &
            "              <xs:element name=""EVALUATIONTAG"" type=""xs:string"" />" &
            "              <xs:element name=""EVALUATIONVALUE"" type=""xs:string"" />" &
            "              <xs:element name=""TRIGGERTAG"" type=""xs:string"" />" &
            "              <xs:element name=""TRIGGERVALUE"" type=""xs:string"" />" &
            "              <xs:element name=""WRITEBACK"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""WRITEBACKTAG"" type=""xs:string"" />" &
            "                    <xs:element name=""WRITEBACKVALUE"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""SCANITEMASSIGNMENT"" type=""xs:string"" />" &
            "              <xs:element maxOccurs=""unbounded"" name=""SCANITEMSOURCETAG"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""SCANITEM"" type=""xs:string"" />" &
            "                    <xs:element name=""SOURCETAG"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsAutoStart.ReadXml(sDataPath & "AutoStart.xml")
        Catch ex As Exception
            dsAutoStart.WriteXml(sDataPath & "AutoStart.xml")
        End Try
        '----------------------------------------------------------------
        'set up the Inficon dataset(sniffer combo)
        Dim dsInficon As New DataSet
        dsInficon.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""BELTADORINFICONINTERFACE"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""INFICON"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""PortType"" type=""xs:int"" />" &
            "              <xs:element name=""PortNumber"" type=""xs:int"" />" &
            "              <xs:element name=""BaudRate"" type=""xs:int"" />" &
            "              <xs:element name=""StopBits"" type=""xs:int"" />" &
            "              <xs:element name=""DataBits"" type=""xs:int"" />" &
            "              <xs:element name=""Parity"" type=""xs:int"" />" &
            "              <xs:element name=""Handshake"" type=""xs:int"" />" &
            "              <xs:element name=""Terminator"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""Optional"" type=""xs:boolean"" />" &
            "              <xs:element minOccurs=""0"" name=""DeviceName"" type=""xs:int"" />" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsInficon.ReadXml(sDataPath & "Inficon.xml")
        Catch ex As Exception
            ' This is skipped for HTTP data paths, which are URLs rather than folders.
            If Not sDataPath.ToUpper.StartsWith("HTTP") Then dsInficon.WriteXml(sDataPath & "Inficon.xml")
        End Try

        '---------------------------------------------------------------------
        ' put the cycle information onto the screen after initializing the combos
        txtName.Enabled = True
        txtStartCycleIdentity.Enabled = True
        SelectSM.Enabled = True
        SelectBP.Enabled = True
        SelectNM.Enabled = True

        ' The values are assigned straight from the row. A DBNull in these columns throws, and
        ' lvCycle_SelectedIndexChanged shows the message.
        SelectSM.Text = dr("StringModeTag")
        SelectBP.Text = dr("BarcodePermissionTag")
        SelectNM.Text = dr("NumericModeTag")
        txtName.Text = dr("Name")
        txtStartCycleIdentity.Text = dr("StartCycleIdentity")
        '----------------------------------------------------------------
        'watchdog and sniffer lists
        cboWatchdog.Enabled = True
        cboAutoStart.Enabled = True
        lvSelectedWatchdog.Enabled = True
        cboSniffers.Enabled = True
        lvSniffers.Enabled = True


        Dim drAttached() As DataRow

        For i As Integer = 0 To dsWatchdog.Tables("RULE").Rows.Count - 1
            ' Quotes are doubled to fit the filter literal. For example, a rule named Can't Stop
            ' is matched as 'Can''t Stop'. CYCLE_Id is inserted unquoted as a number.
            drAttached = dsCycleDataset.Tables("WATCHDOGRULE").Select("Name='" + dsWatchdog.Tables("RULE").Rows(i)("Name").ToString().Replace("'", "''") + "' AND CYCLE_Id=" + dr("CYCLE_Id").ToString())


            ' Rules not yet attached to this cycle go into the combo, and attached ones go into
            ' the list. When several rows match, only the first is shown.
            If drAttached.Length = 0 Then
                cboWatchdog.Items.Add(dsWatchdog.Tables("RULE").Rows(i)("Name"))
            Else
                With lvSelectedWatchdog.Items.Add(dsWatchdog.Tables("RULE").Rows(i)("Name").ToString)
                    ' Action holds a RuleActions value. GetName gives Nothing for a value outside
                    ' the enum, which leaves the Action column blank.
                    .SubItems.Add([Enum].GetName(GetType(IxvoNix.Rule.RuleActions), drAttached(0)("Action")))
                    .Tag = drAttached(0)
                End With
            End If
        Next
        '---------------------------------------------------------------------
        'autostart

        For i As Integer = 0 To dsAutoStart.Tables("AUTOSTARTSOURCE").Rows.Count - 1
            drAttached = dsCycleDataset.Tables("AUTOSTART").Select("Name='" + dsAutoStart.Tables("AUTOSTARTSOURCE").Rows(i)("NAME").ToString().Replace("'", "''") + "' AND CYCLE_Id=" + dr("CYCLE_Id").ToString())

            If drAttached.Length = 0 Then
                cboAutoStart.Items.Add(dsAutoStart.Tables("AUTOSTARTSOURCE").Rows(i)("NAME"))
            Else
                With lvSelectedAutostarts.Items.Add(dsAutoStart.Tables("AUTOSTARTSOURCE").Rows(i)("NAME").ToString)
                    .Tag = drAttached(0)
                End With
            End If
        Next
        '---------------------------------------------------------------------
        'sniffer

        For i As Integer = 0 To dsInficon.Tables("INFICON").Rows.Count - 1
            drAttached = dsCycleDataset.Tables("BELTADORINFICON").Select("Name='" + dsInficon.Tables("INFICON").Rows(i)("Name").ToString().Replace("'", "''") + "' AND CYCLE_Id=" + dr("CYCLE_Id").ToString())

            If drAttached.Length = 0 Then
                cboSniffers.Items.Add(dsInficon.Tables("INFICON").Rows(i)("Name"))
            Else
                With lvSniffers.Items.Add(dsInficon.Tables("INFICON").Rows(i)("Name").ToString)
                    .Tag = drAttached(0)
                End With
            End If
        Next
    End Sub

#End Region

#Region "Add Setp"
    ''' <summary>
    ''' Adds a new blank data row to the data set then adds this value to the ListView
    ''' </summary>
    ''' <param name="sender">Control that raised the event</param>
    ''' <param name="e">Events that have occured that would cause this event to fire</param>
    ''' <remarks>Handles the cmdAddField 'Click' event</remarks>
    Private Sub cmdAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddField.Click, mnuAddCycle.Click
        'add step = new datarow
        Dim dr As DataRow
        dr = dsCycleDataset.Tables("CYCLE").NewRow
        ' Now.Ticks counts 100-nanosecond intervals, so each added cycle gets a different default
        ' name.
        dr("Name") = "New Cycle " & Now.Ticks
        dr("StartCycleIdentity") = "LITERAL::" & Now.Ticks
        dr("StringModeTag") = ""
        dr("NumericModeTag") = ""
        dr("BarcodePermissionTag") = ""
        dsCycleDataset.Tables("CYCLE").Rows.Add(dr)
        lvCycle.Items.Add(dr("Name")).Tag = dr
    End Sub

#End Region

#Region "Delete Step"
    ''' <summary>
    ''' Executes when the user presses a key
    ''' Handles lvCycle 'KeyUp' event
    ''' <remarks>if the pressed key is the delete key it removes the cycle</remarks>
    ''' </summary>

    Private Sub lvCycle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCycle.KeyUp
        'if they press the delete key delete.
        If e.KeyCode = Keys.Delete Then DeleteCycles()
    End Sub
    ''' <summary>
    ''' Executes on a click of cmdDeleteField
    ''' Handles cmdDeleteField 'Click' event
    ''' <remarks>Deletes the selected cycles</remarks>
    ''' </summary>
    Private Sub cmdDeleteField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteField.Click, mnuDeleteCycle.Click
        DeleteCycles()
    End Sub
    ''' <summary>
    ''' Deletes the selected cycles
    ''' </summary>
    Private Sub DeleteCycles()
        ' The loop runs backwards so that removing an item does not shift the items still to be
        ' visited.
        For i As Integer = lvCycle.Items.Count - 1 To 0 Step -1
            If lvCycle.Items(i).Selected Then 'iterate through the list view items backwards looking if each one is selected and removing the selected ones
                ' Rows.Remove drops the row outright. The XML comparison therefore sees it gone
                ' and prompts to save.
                dsCycleDataset.Tables("CYCLE").Rows.Remove(lvCycle.Items(i).Tag)
                lvCycle.Items.Remove(lvCycle.Items(i))
            End If
        Next
    End Sub

#End Region

#Region "Save Data"
    ''' <summary>
    ''' Saves any changes that have been made to the cycle file.  
    ''' Does not save changes made on the detail screen unless the end user has left the current field.
    ''' Handles Save button's 'Click' event
    ''' </summary>
    ''' <param name="sender">Control that raised the event</param>
    ''' <param name="e">Events that have occured that would cause this event to fire</param>
    ''' <remarks></remarks>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Saves any changes to the cycle file.
    ''' Does not save changes made on the detail screen unless the end user has left the current cycle element.
    ''' </summary>
    Private Sub SaveData()
        Dim bChanged = False
        ' Changes are detected by comparing the XML text of both datasets. With no difference,
        ' nothing is written and Cycle_Dataset_Accepted is not raised.
        If dsCycleDataset.GetXml <> dsCycleDataset_Original.GetXml Then
            ' While the name box is red, the save is skipped without a message and bChanged stays
            ' False.
            If Not txtName.BackColor = Color.IndianRed Then
                bChanged = True
                'Save changes
                If sDataPath.ToUpper.StartsWith("HTTP") Then
                    ' The data path is a URL here. The station's host and port are taken from it,
                    ' and the file is sent as a base64 query value to PutFile.
                    Dim procURL As New Uri(sDataPath)
                    Dim remoteIP As String = procURL.Host
                    Dim remotePort As String = procURL.Port
                    Dim sTempFile As String = System.IO.Path.GetTempFileName
                    dsCycleDataset.WriteXml(sTempFile)
                    Dim cycleFile As New BeltaDorFile(sTempFile)
                    cycleFile.Name = "Cycle.xml"
                    ' The whole serialized file goes into the URL, so the request grows with the
                    ' size of the cycle file.
                    Dim serializedFile As String = procURL.Scheme & "://" & remoteIP & ":" & remotePort & "/PutFile?File=" & SerializeToBase64(cycleFile)
                    Dim ds As New DataSet
                    Try
                        ds.ReadXml(serializedFile)
                        ' The reply is read as a DataSet. The saved copy moves forward only on
                        ' Success, so a failed write still counts as a pending change when the
                        ' form closes.
                        If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                            dsCycleDataset_Original = dsCycleDataset.Copy
                        Else
                            MsgBox("Failed to write Cycle Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                            bChanged = False
                        End If
                    Catch ex As Exception
                        MsgBox("Failed to write Cycle Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                        bChanged = False
                    End Try
                    ' The temp file is deleted whatever the outcome. Delete errors are ignored.
                    Try
                        System.IO.File.Delete(sTempFile)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        ' The original copy is passed so a backup can be written alongside
                        ' Cycle.xml. If this throws, the original is not updated and the event is
                        ' not raised.
                        WriteDatasetWithBackup(sDataPath, "Cycle.xml", dsCycleDataset, dsCycleDataset_Original)
                    Catch ex As Exception
                        MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                        Exit Sub
                    End Try
                    dsCycleDataset_Original = dsCycleDataset.Copy
                End If

            End If

        End If
        If bChanged Then RaiseEvent Cycle_Dataset_Accepted(Me, dsCycleDataset, sDataPath)
    End Sub

    ''' <summary>
    ''' Removes an automatically started process from the cycle.
    ''' Handles 'Remove this Auto Start' menu item's 'Click' event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RemoveThisAutoStartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveThisAutoStartToolStripMenuItem.Click

        Dim name As String
        For i As Integer = lvSelectedAutostarts.Items.Count - 1 To 0 Step -1
            If lvSelectedAutostarts.Items.Item(i).Selected = True Then
                Dim dr As DataRow = lvSelectedAutostarts.Items.Item(i).Tag
                name = dr.Item("Name")
                dsCycleDataset.Tables("AUTOSTART").Rows.Remove(dr)
                lvSelectedAutostarts.Items.Item(i).Remove()
                cboAutoStart.Items.Add(name)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Removes a watchdog rule from the service
    ''' Handles 'Remove Rule' menu item's 'Click' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub RemoveRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRuleToolStripMenuItem.Click

        Dim name As String
        For i As Integer = lvSelectedWatchdog.Items.Count - 1 To 0 Step -1
            If lvSelectedWatchdog.Items.Item(i).Selected = True Then
                Dim dr As DataRow = lvSelectedWatchdog.Items.Item(i).Tag
                name = dr.Item("Name")
                dsCycleDataset.Tables("WATCHDOGRULE").Rows.Remove(dr)
                lvSelectedWatchdog.Items.Item(i).Remove()
                cboWatchdog.Items.Add(name)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Removes a sniffer from the circuit
    ''' Handles 'Remove Sniffer' menu item's 'Click' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub mnuRemoveSniffer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveSniffer.Click
        Dim name As String
        For i As Integer = lvSniffers.Items.Count - 1 To 0 Step -1
            If lvSniffers.Items.Item(i).Selected = True Then
                Dim drSniffer As DataRow = lvSniffers.Items.Item(i).Tag
                name = drSniffer.Item("Name")
                dsCycleDataset.Tables("BELTADORINFICON").Rows.Remove(drSniffer)
                lvSniffers.Items.Item(i).Remove()
                cboSniffers.Items.Add(name)
            End If
        Next i
    End Sub

#End Region

#Region "Autostart Procedures"
    ''' <summary>
    ''' Adds a selected autostart process to the cycle.
    ''' Handles cmdAddAutoStart's 'Click' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdAddAutoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAutoStart.Click
        If lvCycle.SelectedItems.Count = 0 Or cboAutoStart.SelectedItem Is Nothing Then Exit Sub
        Dim dr As DataRow
        dr = dsCycleDataset.Tables("AUTOSTART").NewRow
        ' The row is linked to the first selected cycle through CYCLE_Id.
        dr("CYCLE_Id") = CType(lvCycle.SelectedItems(0).Tag, DataRow).Item("CYCLE_Id")
        dr("Name") = cboAutoStart.SelectedItem.ToString  'autostart name
        dsCycleDataset.Tables("AUTOSTART").Rows.Add(dr)
        lvSelectedAutostarts.Items.Add(cboAutoStart.SelectedItem.ToString).Tag = dr
        cboAutoStart.Items.Remove(cboAutoStart.SelectedItem)
    End Sub
    ''' <summary>
    ''' Adds a watchdog rule to the service
    ''' Handles cmdAddWatchdog's 'Click' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdAddWatchdog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddWatchdog.Click
        If lvCycle.SelectedItems.Count = 0 Or cboWatchdog.SelectedItem Is Nothing Then Exit Sub
        Dim dr As DataRow
        dr = dsCycleDataset.Tables("WATCHDOGRULE").NewRow
        dr("CYCLE_Id") = lvCycle.SelectedItems(0).Tag.Item("CYCLE_Id")
        dr("Name") = cboWatchdog.SelectedItem.ToString  'watchdog name
        ' New rules start as Unset with an empty prompt. The action is then chosen in the popup
        ' combo.
        dr("Action") = IxvoNix.Rule.RuleActions.Ignore
        dr("Prompt") = ""
        dsCycleDataset.Tables("WATCHDOGRULE").Rows.Add(dr)
        Dim item = lvSelectedWatchdog.Items.Add(cboWatchdog.SelectedItem.ToString)
        item.SubItems.Add(IxvoNix.Rule.RuleActions.Ignore.ToString)
        item.Tag = dr
        ' The rule leaves the available list so it cannot be attached twice to the same cycle.
        cboWatchdog.Items.Remove(cboWatchdog.SelectedItem)
    End Sub
    ''' <summary>
    ''' Adds a Inficon sniffer to the circuit
    ''' Handles 'Add Sniffer' button 's 'Click' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdAddSniffer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSniffer.Click
        If cboSniffers.SelectedItem Is Nothing Or cboSniffers.SelectedItem Is Nothing Then Exit Sub
        Dim drSniffer As DataRow
        drSniffer = dsCycleDataset.Tables("BELTADORINFICON").NewRow
        drSniffer("CYCLE_Id") = CType(lvCycle.SelectedItems(0).Tag, DataRow).Item("CYCLE_Id")
        drSniffer("Name") = cboSniffers.SelectedItem.ToString
        dsCycleDataset.Tables("BELTADORINFICON").Rows.Add(drSniffer)
        lvSniffers.Items.Add(drSniffer("Name")).Tag = drSniffer
        ' The sniffer leaves the available list so it cannot be attached twice to the same cycle.
        cboSniffers.Items.Remove(cboSniffers.SelectedItem)
    End Sub
#End Region

#Region "Watchdog Rule Editing"
    ''' <summary>
    ''' Handles selection change in the watchdog rule list.
    ''' Passes data to the Popup ComboBox
    ''' Handles watchdog selected change event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lvSelectedWatchdog_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSelectedWatchdog.SelectedIndexChanged, lvSelectedAutostarts.SelectedIndexChanged
        ' This also runs for autostart selection changes, but only the watchdog list's selection
        ' is read.
        bChangingForm = True
        'initialize the watchdog prompt to "Watchdog Message"
        If lvSelectedWatchdog.SelectedItems.Count = 0 Then
            KillTheCombo() 'remove the popup combo used to select the rule's action
            lblWatchdogPrompt.Text = "Watchdog Message"
            'initialize the watchdog prompt to "Watchdog Prompt"
        ElseIf lvSelectedWatchdog.SelectedItems.Count = 1 Then
            AddTheCombo() 'new combo to select action taken by selected rule
            lblWatchdogPrompt.Text = "Watchdog Prompt"
            ' The prompt is set while bChangingForm is True, so txtWatchdogPrompt_TextChanged does
            ' not write it back.
            txtWatchdogPrompt.Text = CType(lvSelectedWatchdog.SelectedItems(0).Tag, DataRow)("Prompt") 'set the prompt
        End If
        bChangingForm = False
    End Sub
    ''' <summary>
    ''' Sets current watchdog rule's action based on the selected item in the popup combobox
    ''' Handles popup combo box's 'SelectedIndexChanged' event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub SetCurrentAction(ByVal sender As Object, ByVal e As EventArgs)
        ' The selected ComboItem's Value is stored as the Action. The Action column is then
        ' redrawn from the enum name.
        lvSelectedWatchdog.SelectedItems(0).Tag("Action") = CType(CType(sender, ComboBox).SelectedItem, ComboItem).Value
        lvSelectedWatchdog.SelectedItems(0).SubItems(1).Text = CType(lvSelectedWatchdog.SelectedItems(0).Tag("Action"), IxvoNix.Rule.RuleActions).ToString

    End Sub
    ''' <summary>
    ''' Creats a popup combo box that is used to select actions for selected watchdog rules
    ''' Passes data to GlobalFunctions.FillEnumCombo(ByRef combo As ComboBox, ByVal enumeration As [Enum], ByVal index As Integer)
    ''' </summary>
    Private Sub AddTheCombo()
        ' At most one popup sits in the list at a time. The previous one is taken out before a new
        ' one is made.
        KillTheCombo() 'remove the current combo
        cboWatchdogPopup = New ComboBox
        cboWatchdogPopup.DropDownStyle = ComboBoxStyle.DropDown
        ' The row's current Action is passed so the combo opens on it. The SelectedIndexChanged
        ' handler is attached after filling, so this preselection does not write back.
        Functions.FillEnumCombo(cboWatchdogPopup, IxvoNix.Rule.RuleActions.Ignore, CType(lvSelectedWatchdog.SelectedItems(0).Tag, DataRow)("Action"))
        lvSelectedWatchdog.Controls.Add(cboWatchdogPopup) 'add the combo to the control
        AddHandler cboWatchdogPopup.SelectedIndexChanged, AddressOf SetCurrentAction

        ' The popup is laid over the Action cell and raised 3 pixels to line up with the row.
        Dim lPosition As Point = lvSelectedWatchdog.SelectedItems(0).SubItems(1).Bounds.Location
        lPosition.Y -= 3

        cboWatchdogPopup.Location = lPosition
        cboWatchdogPopup.Size = lvSelectedWatchdog.SelectedItems(0).SubItems(1).Bounds.Size
        cboWatchdogPopup.BringToFront()
    End Sub
    ''' <summary>
    ''' Removes the combo box (Popup) created in AddTheCombo()
    ''' </summary>
    Private Sub KillTheCombo()
        Try
            lvSelectedWatchdog.Controls.Remove(cboWatchdogPopup)
            If cboWatchdogPopup IsNot Nothing Then
                RemoveHandler cboWatchdogPopup.SelectedIndexChanged, AddressOf SetCurrentAction
                cboWatchdogPopup.Dispose()
                cboWatchdogPopup = Nothing
            End If
        Catch ex As Exception
            'there was no combobox on the watchdog/autostart list, no need to do anything
        End Try
    End Sub
    ''' <summary>
    ''' Sets the watchdog rule's prompt to the text in the txtWatchDogPrompt form control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Handles txtWatchdogPrompt's 'TextChanged' event</remarks>
    Private Sub txtWatchdogPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWatchdogPrompt.TextChanged
        ' The prompt is written only for a single selected rule, and not while the form itself
        ' sets the text.
        If Not bChangingForm AndAlso lvSelectedWatchdog.SelectedItems.Count = 1 Then CType(lvSelectedWatchdog.SelectedItems(0).Tag, DataRow)("Prompt") = txtWatchdogPrompt.Text
    End Sub
#End Region

    Private Sub SMBTN_Click(sender As Object, e As EventArgs) Handles SMBTN.Click
        _source = 0
        ShowPicker()
    End Sub

    Private Sub NMBTN_Click(sender As Object, e As EventArgs) Handles NMBTN.Click
        _source = 1
        ShowPicker()
    End Sub

    Private Sub BPBTN_Click(sender As Object, e As EventArgs) Handles BPBTN.Click
        _source = 2
        ShowPicker()
    End Sub


    Private Sub ShowPicker()
        Try
            ' A live picker is reused. One that has been closed and disposed is recreated and
            ' loaded from DataPath.
            If _picker Is Nothing OrElse _picker.IsDisposed Then
                _picker = New AdministrationUniversalTagPicker
                _picker.DisplayForm(DataPath)
            End If

            _picker.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Text raises TextChanged, so SetDirty writes the chosen tag into the selected cycle
    ''' row.
    ''' </summary>
    Private Sub SourceChanged(data As String) Handles _picker.OnSelection
        Select Case _source
            Case 0
                SelectSM.Text = data
            Case 1
                SelectNM.Text = data
            Case 2
                SelectBP.Text = data
        End Select
    End Sub

    ''' <summary>
    ''' The name is captured when the box gets focus and compared when it loses focus. The cascade
    ''' therefore runs once per edit, not on every keystroke.
    ''' </summary>
    Private Sub NameEnter() Handles txtName.Enter
        nameOnEnter = txtName.Text
    End Sub

    Private Sub NameLeave() Handles txtName.Leave
        NameChanged(nameOnEnter, txtName.Text)
    End Sub
    ''' <summary>
    ''' This holds the cycle name as it was when txtName received focus.
    ''' </summary>
    Dim nameOnEnter = ""

    Private Sub NameChanged(old As String, current As String)
        ' Cascading renames work only on file paths. Here the check ignores case, like the
        ' ToUpper checks in SaveData.
        If DataPath.ToUpper.StartsWith("HTTP") Then
            MsgBox("Cascading name changes are not currently supported on the dashboard.")
            txtName.BackColor = SystemColors.Window
            Exit Sub
        End If

        If old <> current AndAlso Not txtName.BackColor = Color.IndianRed Then
            txtName.BackColor = SystemColors.Window
            Dim cnt As Integer = 0

            For Each row As DataRow In outputData.Tables("Mapping").Rows
                ' Source is split on ':' and each piece is compared as a whole to the old name.
                ' For example, "Leak:Out1" matches "Leak" but not "Lea". Only the matching
                ' pieces are then replaced.
                Dim items = DirectCast(row("Source"), String).Split(CType(":", Char))
                If items.Any(Function(subString) subString = old) Then
                    row("Source") = String.Join(":", items.Select(Function(subString) If(subString = old, current, subString)).ToArray())
                    cnt += 1
                End If
            Next

            For Each row In circuit.Tables("CIRCUIT").Rows
                If row.Item("Cycle") = old Then
                    row.Item("Cycle") = current
                    cnt += 1
                End If
            Next

            ' In the screen file a cycle name is matched only between dots. For example, "Leak"
            ' becomes ".Leak.", so the same text elsewhere in the file is left alone.
            old = "." + old + "."
            current = "." + current + "."

            'Change name in screen map if cycle name is changed.
            Dim sScreen = System.IO.File.ReadAllText(DataPath & Files.SCREEN)
            sScreen = sScreen.Replace(old, current)
            System.IO.File.WriteAllText(DataPath & Files.SCREEN, sScreen)

            If cnt > 0 Then MsgBox(String.Format("Replaced {0} instances of the cycle name.", cnt))
            ' Both datasets are written back even when cnt is 0.
            Files.WriteDataSet(Files.OUTPUTMAPPING, sDataPath, outputData)
            Files.WriteDataSet(Files.CIRCUIT, sDataPath, circuit)
        End If
    End Sub

    ''' <summary>
    ''' This returns True when the name is one whole ':' segment of any Mapping Source, or the Cycle
    ''' of any CIRCUIT row.
    ''' </summary>
    Private Function HasOutputMapping(arg As String)
        For Each row As DataRow In outputData.Tables("Mapping").Rows
            Dim items = DirectCast(row("Source"), String).Split(CType(":", Char))
            If items.Any(Function(subString) subString = arg) Then Return True
        Next
        Return CType(circuit.Tables("CIRCUIT").Rows, IEnumerable).Cast(Of Object)().Any(Function(row) row.Item("Cycle") = arg)
    End Function

    Private Sub DetectNameInput() Handles txtName.TextChanged
        ' Goldenrod marks a typed name that no output mapping segment or circuit refers to. It is
        ' only a hint, because SaveData tests IndianRed alone.
        If txtName.Focused And Not HasOutputMapping(txtName.Text) Then txtName.BackColor = Color.Goldenrod
    End Sub

    Private Sub AddPromptBeforeReprocessingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddPromptBeforeReprocessingToolStripMenuItem.Click
        If lvCycle.SelectedItems.Count = 0 Then Exit Sub
        Dim dr As DataRow
        dr = dsCycleDataset.Tables("WATCHDOGRULE").NewRow
        ' This needs a selected cycle. The first selected one is used.
        dr("CYCLE_Id") = CType(lvCycle.SelectedItems(0).Tag, DataRow).Item("CYCLE_Id")
        ' This name must match the one GenerateWatchdogRule builds. For example, cycle "Leak"
        ' gives "PromptBeforeReprocessing_Leak".
        dr("Name") = String.Format("PromptBeforeReprocessing_{0}", CType(lvCycle.SelectedItems(0).Tag, DataRow).Item("Name"))
        dr("Action") = IxvoNix.Rule.RuleActions.Prompt
        dr("Prompt") = "This unit has already been successfully processed.  Would you like to reprocess?"
        dsCycleDataset.Tables("WATCHDOGRULE").Rows.Add(dr)

        ' On failure the cycle's rule row is taken back out. On success the details are reloaded
        ' so the rule appears in the selected list.
        If Not GenerateWatchdogRule() Then
            dsCycleDataset.Tables("WATCHDOGRULE").Rows.Remove(dr)
        Else
            SetCycleDetails(lvCycle.SelectedItems(0).Tag)
        End If
    End Sub

    ''' <summary>
    ''' This adds a rule to the Watchdog file with one LOCATION for each table reached from the
    ''' cycle's circuits through their output mappings. It returns False when the rule already
    ''' exists, when the cycle has no circuit, or when no table has a CodeField.
    ''' </summary>
    Private Function GenerateWatchdogRule() As Boolean

        Dim boolGenerateWatchdogRule As Boolean = False
        Try
            Dim dsWatchdog As DataSet = Files.ReadDataSet(Files.WATCHDOG, Files.GetSchema(Files.WATCHDOG), sDataPath)
            Dim origWatchdog = dsWatchdog.Copy()

            Dim dsCircuit As DataSet = Files.ReadDataSet(Files.CIRCUIT, Files.GetSchema(Files.CIRCUIT), sDataPath)
            Dim dsOutputMapping As DataSet = Files.ReadDataSet(Files.OUTPUTMAPPING, Files.GetSchema(Files.OUTPUTMAPPING), sDataPath)
            Dim dsTable As DataSet = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), sDataPath)

            Dim cycle As String = CType(lvCycle.SelectedItems(0).Tag, DataRow).Item("Name")

            Dim dt As DataTable
            Dim dr As DataRow
            Dim drs As DataRow()

            dt = dsWatchdog.Tables("RULE")
            'Check if second copy of watchdog rule
            drs = dt.Select(String.Format("Name = 'PromptBeforeReprocessing_{0}'", cycle.Replace("'", "''")))
            ' When a rule of this name already exists, False is returned and nothing is written.
            If drs.Count > 0 Then
                Return boolGenerateWatchdogRule
            End If

            Dim boolLocationAdded As Boolean = False

            dr = dt.NewRow
            dr.Item("Name") = String.Format("PromptBeforeReprocessing_{0}", cycle)
            dr.Item("Active") = "True"
            dt.Rows.Add(dr)

            dsWatchdog.AcceptChanges()

            Dim dtLocation As DataTable
            dtLocation = dsWatchdog.Tables("LOCATION")

            Dim id As Object
            ' RULE_Id links the LOCATION rows added below to this rule.
            id = dr.Item("RULE_Id")

            ' Without a circuit using this cycle, False is returned before anything is written.
            drs = dsCircuit.Tables("CIRCUIT").Select(String.Format("Cycle = '{0}'", cycle.Replace("'", "''")))
            If drs.Count = 0 Then
                Return boolGenerateWatchdogRule
            End If

            For Each circuit_row In drs
                Dim circuitId As String = circuit_row("CIRCUIT_Id")
                Dim outputMappingRows As DataRow() = dsCircuit.Tables("OUTPUTMAPPING").Select(String.Format("CIRCUIT_Id = '{0}'", circuitId))

                If outputMappingRows.Count = 0 Then
                    Continue For
                End If

                For Each outputMappingRow As DataRow In outputMappingRows
                    Dim outputMapRows As DataRow() = dsOutputMapping.Tables("OUTPUTMAPPING").Select(String.Format("Name = '{0}'", outputMappingRow.Item("Name").ToString().Replace("'", "''")))

                    ' Exactly one output map and exactly one table must match. Zero matches or
                    ' duplicates skip the mapping.
                    If outputMapRows.Count = 1 Then

                        Dim tableName As String = outputMapRows(0).Item("Table")
                        Dim tableRow As DataRow() = dsTable.Tables("Table").Select(String.Format("Name = '{0}'", tableName.Replace("'", "''")))

                        If tableRow.Count = 1 Then
                            ' Tables without a CodeField are skipped. At least one table with a
                            ' CodeField is needed for the rule to be kept.
                            If Not IsDBNull(tableRow(0).Item("CodeField")) AndAlso Not String.IsNullOrEmpty(tableRow(0).Item("CodeField")) Then

                                Dim drLocation As DataRow
                                drLocation = dtLocation.NewRow
                                drLocation.Item("RULE_Id") = id
                                drLocation.Item("Name") = String.Format("{0}", tableRow(0).Item("Name"))
                                drLocation.Item("TestPosition") = "1"
                                drLocation.Item("BeltadorTable") = String.Format("{0}", tableRow(0).Item("Name"))
                                drLocation.Item("FieldList") = "*"
                                drLocation.Item("SortField") = String.Format("{0}", tableRow(0).Item("DateField"))
                                drLocation.Item("SortDirection") = "DESC"
                                dtLocation.Rows.Add(drLocation)

                                dtLocation.AcceptChanges()

                                Dim newId As Object
                                newId = drLocation.Item("LOCATION_Id")

                                Dim dtCriteria As DataTable
                                dtCriteria = dsWatchdog.Tables("CRITERIA")
                                Dim drCriteria As DataRow
                                drCriteria = dtCriteria.NewRow
                                drCriteria.Item("LOCATION_Id") = newId
                                ' The criterion is built from the CodeField. For example,
                                ' CodeField "Passed" gives "NOTEXISTS FIRST Where Passed=1".
                                drCriteria.Item("Criterion") = String.Format("NOTEXISTS FIRST Where {0}=1", tableRow(0).Item("CodeField"))
                                dtCriteria.Rows.Add(drCriteria)

                                Dim dtParam As DataTable
                                Dim drParamSerial As DataRow
                                Dim drParamModel As DataRow
                                dtParam = dsWatchdog.Tables("PARAMETER")
                                drParamSerial = dtParam.NewRow
                                drParamSerial.Item("LOCATION_Id") = newId
                                ' The table's serial and model fields are tied to the Serial and
                                ' Model scan items.
                                drParamSerial.Item("Name") = String.Format("{0}", tableRow(0).Item("SerialField"))
                                drParamSerial.Item("ScanItem") = "Serial"
                                drParamSerial.Item("Direction") = "1"
                                drParamSerial.Item("DataType") = "System.String"
                                dtParam.Rows.Add(drParamSerial)
                                drParamModel = dtParam.NewRow
                                drParamModel.Item("LOCATION_Id") = newId
                                drParamModel.Item("Name") = String.Format("{0}", tableRow(0).Item("ModelField"))
                                drParamModel.Item("ScanItem") = "Model"
                                drParamModel.Item("Direction") = "1"
                                drParamModel.Item("DataType") = "System.String"
                                dtParam.Rows.Add(drParamModel)

                                boolLocationAdded = True
                            End If
                        End If
                    End If
                Next

            Next

            ' With no table qualifying, the rule row is removed and the file is still written
            ' below without it.
            If boolLocationAdded = False Then
                dt.Rows.Remove(dr)
                MessageBox.Show("Watchdog Not Added, Check if Table(s) have Code Field Set.")
            Else
                boolGenerateWatchdogRule = True
            End If

            ' The outcome of the remote write does not change the value returned.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim procURL As New Uri(sDataPath)
                Dim remoteIP As String = procURL.Host
                Dim remotePort As String = procURL.Port
                Dim sTempFile As String = System.IO.Path.GetTempFileName
                dsWatchdog.WriteXml(sTempFile)
                Dim watchdogFile As New BeltaDorFile(sTempFile)
                watchdogFile.Name = Files.WATCHDOG
                Dim serializedFile As String = procURL.Scheme & "://" & remoteIP & ":" & remotePort & "/PutFile?File=" & SerializeToBase64(watchdogFile)
                Dim ds As New DataSet
                Try
                    ds.ReadXml(serializedFile)
                    If Not ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        MsgBox("Failed to write Watchdog Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        Exit Try
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Watchdog Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                Try
                    System.IO.File.Delete(sTempFile)
                Catch ex As Exception
                End Try
            Else
                WriteDatasetWithBackup(sDataPath, Files.WATCHDOG, dsWatchdog, origWatchdog)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return boolGenerateWatchdogRule
    End Function

    ''' <summary>
    ''' Only the cycle's own fields are copied. Watchdog rules, autostarts and sniffers are not.
    ''' String.Format turns a DBNull into an empty string.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If lvCycle.SelectedItems.Count = 1 Then
            Dim dr As DataRow

            dr = dsCycleDataset.Tables("CYCLE").NewRow

            ' For example, "Leak" is copied as "Leak_Copy".
            dr("Name") = String.Format("{0}_Copy", lvCycle.SelectedItems(0).Tag.Item("Name"))
            dr("StartCycleIdentity") = String.Format("{0}", lvCycle.SelectedItems(0).Tag.Item("StartCycleIdentity"))
            dr("StringModeTag") = String.Format("{0}", lvCycle.SelectedItems(0).Tag.Item("StringModeTag"))
            dr("NumericModeTag") = String.Format("{0}", lvCycle.SelectedItems(0).Tag.Item("NumericModeTag"))
            dr("BarcodePermissionTag") = String.Format("{0}", lvCycle.SelectedItems(0).Tag.Item("BarcodePermissionTag"))

            dsCycleDataset.Tables("CYCLE").Rows.Add(dr)
            lvCycle.Items.Add(dr("Name")).Tag = dr

        End If
    End Sub
End Class
