Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The lookup, device, backup, rule, system, data dump and picker editors, each opened by the
''' example's host on a copy of the example's Config folder, edited through its controls and saved
''' its own way.
''' </summary>
Public Class DeviceLookupAndBackupEditorsTests
    Private Shared ReadOnly Config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config")

    Friend Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "025c_" & Guid.NewGuid.ToString("N"), "Config")
        For Each sFile As String In Directory.GetFiles(Config, "*", SearchOption.AllDirectories)
            Dim sCopy As String = Path.Combine(folder, sFile.Substring(Config.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(sCopy))
            File.Copy(sFile, sCopy)
        Next
        Return folder
    End Function

    Friend Shared Function Open(ByVal sEditor As String, ByVal sPath As String) As Form
        Dim editor As Form = New AdministrationExample.EditorHost(sEditor, sPath).Editor
        editor.Show()
        Return editor
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal sName As String) As T
        Return CType(parent.Controls.Find(sName, True)(0), T)
    End Function

    Friend Shared Function Member(ByVal target As Object, ByVal sName As String) As Object
        Return target.GetType.GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(target)
    End Function

    ''' <summary>Raises a control's event the way a user's action does (OnDoubleClick, OnLostFocus...).</summary>
    Private Shared Sub Raise(ByVal ctrl As Control, ByVal sOn As String)
        GetType(Control).GetMethod(sOn, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Acts on the next modal window (a message box, a file dialog or a picker) once it shows, while
    ''' the code that opened it waits. Disposing the timer returned stops the wait.
    ''' </summary>
    Friend Shared Function WhenShown(ByVal isIt As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Timer
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso isIt(f))
                                 If frm Is Nothing Then Return
                                 tmr.Stop()
                                 act(frm)
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>Presses the button sButton (Yes, OK...) of the next message box that has one.</summary>
    Friend Shared Function Answer(ByVal sButton As String) As Timer
        Return WhenShown(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.Controls.OfType(Of Button).Any(Function(b) b.Text.Replace("&", "") = sButton),
                  Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick())
    End Function

    Friend Shared Function ReadXml(ByVal sFile As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(sFile)
        Return ds
    End Function

    ''' <summary>
    ''' Restore, run where the engine runs (Config beside it): the snapshot picked for Tag becomes
    ''' Config/Tag.xml, the current file goes to Backup, and TagGroup's snapshots are not offered for Tag.
    ''' </summary>
    <Fact>
    Public Sub RestorePutsTheChosenSnapshotBack()
        Dim folder As String = NewFolder()
        Dim sCwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetDirectoryName(folder)
        Try
            Dim editor As Form = Open("AdministrationRestore", folder)
            Dim files As ListView = Find(Of ListView)(editor, "FileView"), dates As ListView = Find(Of ListView)(editor, "DateView")
            files.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Tag").Selected = True
            Assert.Equal({"2024-01-01-10-00-00"}, dates.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)))
            dates.Items(0).Selected = True
            Answer("OK")
            Find(Of Button)(editor, "Button1").PerformClick()
            editor.Dispose()
        Finally
            Environment.CurrentDirectory = sCwd
        End Try
        Assert.Equal({"Counter"}, ReadXml(Path.Combine(folder, "Tag.xml")).Tables("TAG").AsEnumerable.Select(Function(r) CStr(r("Name"))))
        Assert.Equal(2, Directory.GetFiles(Path.Combine(folder, "Backup"), "Tag.*").Length)
    End Sub

    ''' <summary>
    ''' Restore of a snapshot that is gone shows the error and leaves Config/Tag.xml in place.
    ''' </summary>
    <Fact>
    Public Sub RestoreOfAMissingSnapshotKeepsTheCurrentFile()
        Dim folder As String = NewFolder()
        Dim sCwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetDirectoryName(folder)
        Try
            Dim editor As Form = Open("AdministrationRestore", folder)
            Find(Of ListView)(editor, "FileView").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Tag").Selected = True
            Find(Of ListView)(editor, "DateView").Items(0).Selected = True
            File.Delete(Path.Combine(folder, "Backup", "Tag.2024-01-01-10-00-00.xml"))
            Answer("OK")
            Find(Of Button)(editor, "Button1").PerformClick()
            editor.Dispose()
        Finally
            Environment.CurrentDirectory = sCwd
        End Try
        Assert.True(File.Exists(Path.Combine(folder, "Tag.xml")))
    End Sub

    ''' <summary>
    ''' Downloads the data dump's selected tables, answering its save dialog with sFile, and waits
    ''' for the file until 20 s after started.
    ''' </summary>
    Private Shared Sub Download(ByVal editor As Form, ByVal sFile As String, ByVal started As Date)
        WhenShown(Function(f) f.GetType.Name = "DialogForm",
                  Sub(f)
                      Dim dlg As Object = Member(f, "owner")
                      CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), ComboBox).Text = sFile
                      CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                  End Sub)
        Find(Of Button)(editor, "cmdDownload").PerformClick()
        Do While Not File.Exists(sFile) AndAlso (Now - started).TotalSeconds < 20
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' The data dump lists the engine's tables and saves the table picked as CSV from GetData.
    ''' </summary>
    <Fact>
    Public Sub DataDumpSavesATableFromTheEngineAsCsv()
        Dim folder As String = NewFolder()
        Dim port As Integer = New EngineStandIn.Engine(folder).Listen(0)
        Dim editor As Form = Open("DataDump", $"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%")
        Dim tables As ListView = Find(Of ListView)(editor, "lvTables")
        Dim started As Date = Now
        Do While tables.Items.Count = 0 AndAlso (Now - started).TotalSeconds < 10
            Application.DoEvents()
        Loop
        tables.Items(0).Selected = True
        Find(Of CheckBox)(editor, "OpenBox").Checked = False
        Dim sCsv As String = Path.Combine(folder, "dump.csv")
        Download(editor, sCsv, started)
        editor.Dispose()
        Assert.Equal({"Model_ID,Model,FillVolume", "1,A100,250", "2,A200,500", "3,B100,750"}, File.ReadAllLines(sCsv))
    End Sub

    ''' <summary>
    ''' The data dump on an engine with a second table, Sizes, both tables selected in the format at
    ''' iFormat of its return list.
    ''' </summary>
    Private Shared Function OpenDumpOfTwoTables(ByVal folder As String, ByVal iFormat As Integer) As Form
        File.WriteAllText(Path.Combine(folder, "Sizes.xml"), "<Sizes><Size><Name>Small</Name></Size></Sizes>")
        File.WriteAllText(Path.Combine(folder, "Table.xml"), File.ReadAllText(Path.Combine(folder, "Table.xml")).Replace("</TABLES>",
            "<Table><Name>Sizes</Name><DatabaseName>Size</DatabaseName><Display>Sizes</Display><StorageType>2</StorageType><CommandType>1</CommandType><IdentityColumn /><AppendMethod>0</AppendMethod>" &
            "<ConnectionString>%%SPECIAL::CONFIGURATIONDATAPATH%%Sizes.xml</ConnectionString><SchemaStyle>1</SchemaStyle><SchemaLocation /><ShownInOutputView>false</ShownInOutputView>" &
            "<Field><Name>Name</Name><Display>Name</Display><DataType>System.String</DataType></Field></Table></TABLES>"))
        Dim port As Integer = New EngineStandIn.Engine(folder).Listen(0)
        Dim editor As Form = Open("DataDump", $"http://127.0.0.1:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%")
        Dim tables As ListView = Find(Of ListView)(editor, "lvTables")
        Dim started As Date = Now
        Do While tables.Items.Count < 2 AndAlso (Now - started).TotalSeconds < 10
            Application.DoEvents()
        Loop
        Find(Of ComboBox)(editor, "cboReturn").SelectedIndex = iFormat
        tables.Items(0).Selected = True
        tables.Items(1).Selected = True
        Find(Of CheckBox)(editor, "OpenBox").Checked = False
        Return editor
    End Function

    ''' <summary>
    ''' The data dump's XML export of two tables holds each table's own rows.
    ''' </summary>
    <Fact>
    Public Sub DataDumpXmlOfTwoTablesHoldsEachTable()
        Dim folder As String = NewFolder()
        Dim editor As Form = OpenDumpOfTwoTables(folder, 1)
        Dim sXml As String = Path.Combine(folder, "dump.xml")
        Download(editor, sXml, Now)
        editor.Dispose()
        Dim ds As DataSet = ReadXml(sXml)
        Assert.Equal(3, ds.Tables("Models").Rows.Count)
        Assert.Equal("Small", ds.Tables("Size").Rows(0)("Name"))
    End Sub

    ''' <summary>
    ''' The data dump's Excel export of two tables asks for no file, as for one table: the tables go to
    ''' its own file before the workbook is made.
    ''' </summary>
    <Fact>
    Public Sub DataDumpExcelOfTwoTablesAsksForNoFile()
        Dim folder As String = NewFolder()
        Dim editor As Form = OpenDumpOfTwoTables(folder, 2)
        Dim asked As Boolean = False
        Using WhenShown(Function(f) f.GetType.Name = "DialogForm", Sub(f)
                                                                       asked = True
                                                                       f.Close()
                                                                   End Sub)
            Find(Of Button)(editor, "cmdDownload").PerformClick()
        End Using
        editor.Dispose()
        Assert.False(asked)
        Assert.Equal("Small", ReadXml(CStr(Member(editor, "lastFile"))).Tables("Size").Rows(0)("Name"))
    End Sub

    ''' <summary>
    ''' Rule Configuration: Integer picked for a new parameter still shows when the parameter is
    ''' selected again, and is saved as System.Int32.
    ''' </summary>
    <Fact>
    Public Sub WatchdogIntegerParameterTypeIsKept()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationWatchdog", folder)
        Find(Of TabControl)(editor, "tabWatchdog").SelectedIndex = 1
        Find(Of ListView)(editor, "lvRules").Items(0).Selected = True
        Find(Of ListView)(editor, "lvLocations").Items(0).Selected = True
        CType(Member(editor, "_mnuAddParameter"), MenuItem).PerformClick()
        Dim parameters As ListView = Find(Of ListView)(editor, "lvParameters"), types As ComboBox = Find(Of ComboBox)(editor, "cboParmDataType")
        types.SelectedIndex = 1
        parameters.Items(0).Selected = False
        parameters.Items(0).Selected = True
        Assert.Equal("Integer", types.Text)
        Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Assert.Equal("System.Int32", ReadXml(Path.Combine(folder, "Watchdog.xml")).Tables("PARAMETER").Rows(0)("DataType"))
    End Sub

    ''' <summary>
    ''' Rule Configuration: a parameter with no scan item, selected after one with a scan item and
    ''' renamed, keeps no scan item.
    ''' </summary>
    <Fact>
    Public Sub WatchdogParameterWithoutScanItemKeepsNone()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationWatchdog", folder)
        Find(Of TabControl)(editor, "tabWatchdog").SelectedIndex = 1
        Find(Of ListView)(editor, "lvRules").Items(0).Selected = True
        Find(Of ListView)(editor, "lvLocations").Items(0).Selected = True
        CType(Member(editor, "_mnuAddParameter"), MenuItem).PerformClick()
        CType(Member(editor, "_mnuAddParameter"), MenuItem).PerformClick()
        Dim parameters As ListView = Find(Of ListView)(editor, "lvParameters")
        parameters.Items(0).Selected = True
        Find(Of ComboBox)(editor, "cboParmScanItem").SelectedIndex = 0
        parameters.Items(1).Selected = True
        Find(Of TextBox)(editor, "txtParameterName").Text = "Second"
        Assert.Equal("", CType(parameters.Items(1).Tag, DataRow)("ScanItem"))
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' Rule Configuration: a location renamed under its rule is written to Watchdog.xml by Save.
    ''' </summary>
    <Fact>
    Public Sub WatchdogLocationRenameIsSaved()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationWatchdog", folder)
        Find(Of ListView)(editor, "lvRules").Items(0).Selected = True
        Find(Of ListView)(editor, "lvLocations").Items(0).Selected = True
        Find(Of TextBox)(editor, "txtLocationName").Text = "Leak bench"
        Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Assert.Equal("Leak bench", ReadXml(Path.Combine(folder, "Watchdog.xml")).Tables("LOCATION").Rows(0)("Name"))
    End Sub

    ''' <summary>
    ''' Sister systems: a system added from the tile menu, picked by clicking its tile and renamed, is
    ''' written to System.xml when the editor closes and its save prompt is answered Yes.
    ''' </summary>
    <Fact>
    Public Sub SystemAddedAndRenamedOnItsTileIsSavedOnClose()
        Dim folder As String = NewFolder()
        ' The tiles poll their station; this one is polled at a port nothing serves.
        File.WriteAllText(Path.Combine(folder, "System.xml"), File.ReadAllText(Path.Combine(folder, "System.xml")).Replace("19336", "9"))
        Dim editor As Form = Open("SystemCollection", folder)
        CType(Member(editor, "_mnuAddSystem"), ToolStripMenuItem).PerformClick()
        Dim tile As Control = Find(Of Panel)(editor, "systemsPanel").Controls(1)
        Raise(tile, "OnClick")
        Assert.Equal("New System", Find(Of TextBox)(editor, "txtDisplay").Text)
        Find(Of TextBox)(editor, "txtDisplay").Text = "Line 2 Filler"
        Answer("Yes")
        editor.Close()
        Assert.Equal({"Fill Station 1", "Line 2 Filler"}, ReadXml(Path.Combine(folder, "System.xml")).Tables("SYSTEM").AsEnumerable.Select(Function(r) CStr(r("Display"))))
    End Sub

    ''' <summary>
    ''' Sister systems: the selected system deleted from its tile's menu leaves the first system
    ''' selected and shown in the details.
    ''' </summary>
    <Fact>
    Public Sub SelectedSystemDeletedFromItsTileLeavesTheFirstSelected()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "System.xml"), File.ReadAllText(Path.Combine(folder, "System.xml")).Replace("19336", "9"))
        Dim editor As Form = Open("SystemCollection", folder)
        CType(Member(editor, "_mnuAddSystem"), ToolStripMenuItem).PerformClick()
        Dim tiles As Panel = Find(Of Panel)(editor, "systemsPanel")
        Raise(tiles.Controls(1), "OnClick")
        ' A right-click on the new tile makes it the menu's source control (Mono's internal setter).
        Dim menu As ContextMenuStrip = CType(Member(editor, "_mnuSystem"), ContextMenuStrip)
        GetType(ContextMenuStrip).GetMethod("SetSourceControl", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, {tiles.Controls(1)})
        CType(Member(editor, "_mnuDeleteSystem"), ToolStripMenuItem).PerformClick()
        Assert.Equal(1, tiles.Controls.Count)
        Assert.Equal("Fill Station 1", Find(Of TextBox)(editor, "txtDisplay").Text)
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' Sister systems: when the save on close fails, the editor stays open with the edit.
    ''' </summary>
    <Fact>
    Public Sub SystemEditorStaysOpenWhenItsSaveOnCloseFails()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "System.xml"), File.ReadAllText(Path.Combine(folder, "System.xml")).Replace("19336", "9"))
        ' A file where the backup folder goes makes the save fail.
        Directory.Delete(Path.Combine(folder, "Backup"), True)
        File.WriteAllText(Path.Combine(folder, "Backup"), "")
        Dim editor As Form = Open("SystemCollection", folder)
        Raise(Find(Of Panel)(editor, "systemsPanel").Controls(0), "OnClick")
        Find(Of TextBox)(editor, "txtDisplay").Text = "Line 2 Filler"
        Answer("Yes")
        Answer("OK")
        editor.Close()
        Assert.False(editor.IsDisposed)
        Assert.Equal("Line 2 Filler", Find(Of TextBox)(editor, "txtDisplay").Text)
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' GPIB devices: the device type picked for a device is written to Inficon.xml when the editor
    ''' closes and its save prompt is answered Yes.
    ''' </summary>
    <Fact>
    Public Sub GbipDeviceTypeIsSavedOnClose()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationGBIPDevice", folder)
        Find(Of ListView)(editor, "InficonView").Items(0).Selected = True
        Find(Of ComboBox)(editor, "DeviceNameBox").SelectedIndex = 2
        Answer("Yes")
        editor.Close()
        Assert.Equal("2", ReadXml(Path.Combine(folder, "Inficon.xml")).Tables("INFICON").Rows(0)("DeviceName").ToString)
    End Sub

    ''' <summary>
    ''' Generic serial devices: an ASCII device picked in the list shows its serial and ASCII fields.
    ''' </summary>
    <Fact>
    Public Sub GenericSerialAsciiDeviceShowsItsFields()
        Dim editor As Form = Open("AdministrationGenericSerialDevice", NewFolder())
        Dim devices As ListView = Find(Of ListView)(editor, "ListView1")
        devices.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Torque gun").Selected = True
        Assert.Equal("19200", Find(Of TextBox)(editor, "BaudRateTB").Text)
        Assert.Equal("^T=(\d+)", Find(Of TextBox)(editor, "DefaultRegExTB").Text)
        Assert.True(Find(Of CheckBox)(editor, "TrimTagCheck").Checked)
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' Generic serial devices: a device stored without a delimiter, picked after another device,
    ''' shows its own wipe tag, not the one of the device shown before.
    ''' </summary>
    <Fact>
    Public Sub GenericSerialDeviceWithoutADelimiterShowsItsOwnFields()
        Dim folder As String = NewFolder()
        Dim sFile As String = Path.Combine(folder, "GenericSerialDevices.xml")
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("</GenericSerialDevices>", "<GenericSerialDevice><DeviceName>Printer</DeviceName><PortName>COM5</PortName><WipeTag>PrinterWipe</WipeTag></GenericSerialDevice></GenericSerialDevices>"))
        Dim editor As Form = Open("AdministrationGenericSerialDevice", folder)
        Dim devices As ListView = Find(Of ListView)(editor, "ListView1")
        devices.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Scale").Selected = True
        devices.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Printer").Selected = True
        Assert.Equal("PrinterWipe", Find(Of TextBox)(editor, "WipeTagTextBox").Text)
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' ID lookups: an item's text built in the insert builder (a tag double-clicked into it, the
    ''' caret calls passed on focus changes) is saved to IDLookups.xml.
    ''' </summary>
    <Fact>
    Public Sub IdLookupItemTextFromTheInsertBuilderIsSaved()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationIDLookups", folder)
        Find(Of ListView)(editor, "lvList").Items(0).Selected = True
        Find(Of ListView)(editor, "lvItem").Items(1).Selected = True
        CType(Member(editor, "_mnuEditItemText"), ToolStripMenuItem).PerformClick()
        Dim builder As AlveZa.Tools_InsertBuilder = Application.OpenForms.OfType(Of AlveZa.Tools_InsertBuilder).Last
        Dim text As TextBox = Find(Of TextBox)(builder, "txtText")
        text.SelectionStart = 0
        Raise(text, "OnMouseCaptureChanged")
        Raise(text, "OnLostFocus")
        Dim tags As ListView = Find(Of ListView)(builder, "lvTags")
        tags.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Counter").Selected = True
        Raise(tags, "OnDoubleClick")
        Find(Of Button)(builder, "cmdAccept").PerformClick()
        Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Dim items As DataTable = ReadXml(Path.Combine(folder, "IDLookups.xml")).Tables("ITEM")
        Assert.Equal("%%TAGGROUP::Demo::TAG::Counter%%True", items.Select("value=1")(0)("display"))
    End Sub

    ''' <summary>
    ''' ID lookups: a predefined colour chosen in the colour picker is saved as the item's colours.
    ''' </summary>
    <Fact>
    Public Sub IdLookupItemColourFromTheColourPickerIsSaved()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationIDLookups", folder)
        Find(Of ListView)(editor, "lvList").Items(0).Selected = True
        Find(Of ListView)(editor, "lvItem").Items(0).Selected = True
        WhenShown(Function(f) TypeOf f Is AlveZa.Tools_ColorPicker,
                  Sub(f)
                      Dim colours As ComboBox = Find(Of ComboBox)(f, "cboColor")
                      colours.SelectedIndex = colours.Items.Cast(Of AlveZa.ObjectComboItem).ToList.FindIndex(Function(i) i.Display = "Error")
                      Find(Of Button)(f, "cmdSelectDefault").PerformClick()
                  End Sub)
        CType(Member(editor, "_mnuEditItemColors"), ToolStripMenuItem).PerformClick()
        Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Dim item As DataRow = ReadXml(Path.Combine(folder, "IDLookups.xml")).Tables("ITEM").Select("value=0")(0)
        Assert.Equal({"-1", "-4179669"}, {item("forecolor").ToString, item("backcolor").ToString})
    End Sub

    ''' <summary>
    ''' Leak prompts: a new prompt named and given a trigger tag picked in the universal tag picker
    ''' is written to LEAKPROMPT.XML by Save.
    ''' </summary>
    <Fact>
    Public Sub LeakPromptWithAPickedTriggerTagIsSaved()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationLeakPrompts", folder)
        Find(Of Button)(editor, "NewBtn").PerformClick()
        Find(Of TextBox)(editor, "PromptNameTB").Text = "Leak at inlet"
        Find(Of Button)(editor, "TriggerTagSelectBtn").PerformClick()
        Dim picker As Form = CType(Member(editor, "__picker"), Form)
        Find(Of ListView)(picker, "lvGroups").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Demo").Selected = True
        Find(Of ListView)(picker, "lvTags").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "InServiceMode").Selected = True
        Find(Of Button)(picker, "Button1").PerformClick()
        Find(Of Button)(editor, "SaveBtn").PerformClick()
        picker.Dispose()
        editor.Dispose()
        Dim prompt As DataRow = ReadXml(Path.Combine(folder, "LEAKPROMPT.XML")).Tables("LEAKPROMPT").Rows(0)
        Assert.Equal({"Leak at inlet", "TAGGROUP::Demo::TAG::InServiceMode"}, {prompt("PROMPTNAME"), prompt("TRIGGERTAG")})
    End Sub

    ''' <summary>The barcode tool draws a Code 128 barcode of the text given.</summary>
    <Fact>
    Public Sub BarCodeDrawsTheSymbolPicked()
        Dim editor As Form = Open("AdministrationBarCode", NewFolder())
        Dim symbols As ComboBox = Find(Of ComboBox)(editor, "SymBox")
        symbols.SelectedIndex = symbols.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString.StartsWith("Code128"))
        Find(Of TextBox)(editor, "Data").Text = "A100"
        Find(Of Button)(editor, "Button1").PerformClick()
        Assert.NotNull(Find(Of PictureBox)(editor, "PictureBox1").Image)
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' Periodic backups: a daily backup switched on with its folder is written to
    ''' PeriodicSystemBackups.xml when the editor closes with OK.
    ''' </summary>
    <Fact>
    Public Sub PeriodicDailyBackupIsSavedOnOk()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationPeriodicBackups", folder)
        Find(Of CheckBox)(editor, "DailyBackupEnabledCB").Checked = True
        Find(Of TextBox)(editor, "DailyBackupPathTB").Text = Path.Combine(folder, "Daily")
        Find(Of Button)(editor, "OkButton").PerformClick()
        Dim backup As DataRow = ReadXml(Path.Combine(folder, "PeriodicSystemBackups.xml")).Tables(0).Select("BACKUP_NAME='SystemDefinedDaily'")(0)
        Assert.Equal(Path.Combine(folder, "Daily"), backup("BACKUP_STORAGE_PATH"))
    End Sub

    ''' <summary>
    ''' Periodic backups: a daily keep count above the spinner's 100 does not stop the weekly backup
    ''' from loading, so OK keeps both rows as stored.
    ''' </summary>
    <Fact>
    Public Sub PeriodicKeepCountAbove100KeepsTheStoredBackupsOnOk()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "PeriodicSystemBackups.xml"), "<PERIODICSYSTEMBACKUPS>" &
            "<BACKUP><BACKUP_GUID>d</BACKUP_GUID><BACKUP_NAME>SystemDefinedDaily</BACKUP_NAME><BACKUP_STORAGE_PATH>D</BACKUP_STORAGE_PATH><NUMBER_TO_KEEP>150</NUMBER_TO_KEEP><PERIOD_DAYS>1</PERIOD_DAYS></BACKUP>" &
            "<BACKUP><BACKUP_GUID>w</BACKUP_GUID><BACKUP_NAME>SystemDefinedWeekly</BACKUP_NAME><BACKUP_STORAGE_PATH>W</BACKUP_STORAGE_PATH><NUMBER_TO_KEEP>4</NUMBER_TO_KEEP><PERIOD_DAYS>7</PERIOD_DAYS></BACKUP></PERIODICSYSTEMBACKUPS>")
        ' A load error shows a modal message; it is closed so the test ends instead of waiting.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "MessageDisplay")?.Close()
        tmr.Start()
        Dim editor As Form = Open("AdministrationPeriodicBackups", folder)
        tmr.Stop()
        Find(Of Button)(editor, "OkButton").PerformClick()
        Dim backups As DataTable = ReadXml(Path.Combine(folder, "PeriodicSystemBackups.xml")).Tables(0)
        Assert.Equal({"SystemDefinedDaily:150", "SystemDefinedWeekly:4"}, backups.AsEnumerable.Select(Function(r) r("BACKUP_NAME") & ":" & r("NUMBER_TO_KEEP")))
    End Sub

    ''' <summary>
    ''' Flowmeters: a tag prefix changed for the flowmeter picked is written to Flowmeter.xml when
    ''' the editor closes and its save prompt is answered Yes.
    ''' </summary>
    <Fact>
    Public Sub FlowmeterTagPrefixIsSavedOnClose()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationFlowmeter", folder)
        Dim meters As ListView = Find(Of ListView)(editor, "ListView1")
        meters.FocusedItem = meters.Items(1)
        meters.Items(1).Selected = True
        Find(Of TextBox)(editor, "tagprefix").Text = "FMC_"
        Answer("Yes")
        editor.Close()
        Assert.Equal("FMC_", ReadXml(Path.Combine(folder, "Flowmeter.xml")).Tables("FLOWMETER").Rows(1)("TagPrefix"))
    End Sub

    ''' <summary>
    ''' Scanner configuration: a scan item's display text is written to ScannerConfig.xml by Save.
    ''' </summary>
    <Fact>
    Public Sub ScanItemDisplayIsSaved()
        Dim folder As String = NewFolder()
        Dim editor As Form = Open("AdministrationScannerConfiguration", folder)
        Find(Of ListView)(editor, "lvItem").Items(0).Selected = True
        Find(Of TextBox)(editor, "txtDisplay").Text = "Serial number"
        Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Assert.Equal("Serial number", ReadXml(Path.Combine(folder, "ScannerConfig.xml")).Tables("ScanItem").Rows(0)("Display"))
    End Sub

    ''' <summary>
    ''' The scan validator, opened from the scanner configuration on a scan item, shows the scan
    ''' text box for that item.
    ''' </summary>
    <Fact>
    Public Sub ScanValidatorOpensTheScanTextBoxOfTheItem()
        Dim editor As Form = Open("AdministrationScannerConfiguration", NewFolder())
        Find(Of ListView)(editor, "lvItem").Items(0).Selected = True
        CType(Member(editor, "_OpenInValidatorToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Dim validator As Form = Application.OpenForms.OfType(Of AlveZa.Tools_ScanValidator).Last
        Dim scans As AlveZa.ScanTextControl = validator.Controls.OfType(Of AlveZa.ScanTextControl).Single
        scans.Text = "SN-1001"
        Assert.Equal("Serial", scans.CurrentScanItem.Name)
        validator.Dispose()
        editor.Dispose()
    End Sub

    ''' <summary>
    ''' The scan validator marks an outgoing item's value where it stands in the scan, taken as
    ''' plain text (a dot in it matches only a dot), and its tooltip shows the whole value, colon
    ''' included.
    ''' </summary>
    <Fact>
    Public Sub ScanValidatorMarksAnOutgoingValueAsPlainText()
        Dim folder As String = NewFolder()
        ' Lot takes the six characters of the serial from index 7.
        Dim sConfig As String = File.ReadAllText(Path.Combine(folder, "ScannerConfig.xml"))
        Dim iLot As Integer = sConfig.IndexOf("<Name>Lot</Name>")
        sConfig = sConfig.Substring(0, iLot) & sConfig.Substring(iLot).Replace("<Source></Source>", "<Source>Serial</Source>").Replace("<Start></Start>", "<Start>7</Start>").Replace("<Length></Length>", "<Length>6</Length>")
        File.WriteAllText(Path.Combine(folder, "ScannerConfig.xml"), sConfig)
        Dim editor As Form = Open("AdministrationScannerConfiguration", folder)
        Find(Of ListView)(editor, "lvItem").Items(0).Selected = True
        CType(Member(editor, "_OpenInValidatorToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Dim validator As Form = Application.OpenForms.OfType(Of AlveZa.Tools_ScanValidator).Last
        Dim scans As AlveZa.ScanTextControl = validator.Controls.OfType(Of AlveZa.ScanTextControl).Single
        scans.Text = "105:30 1.5:30"
        ' The mouse rests on the "5" of "1.5:30".
        Dim hover As New FastColoredTextBoxNS.ToolTipNeededEventArgs(New FastColoredTextBoxNS.Place(9, 0), "5")
        scans.GetType.GetMethod("CheckTooltip", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(scans, {scans, hover})
        Assert.Equal("Output - Lot", hover.ToolTipTitle)
        Assert.Equal("Value: 1.5:30", hover.ToolTipText)
        validator.Dispose()
        editor.Dispose()
    End Sub
End Class
