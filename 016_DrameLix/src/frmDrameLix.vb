Imports System.IO
Imports System.Data
Imports AlveZa.Global
Imports System.Timers
Imports System.Xml
Imports TormeMex
Imports BeltadorMessaging
Imports MeldeNor

Public Class frmDrameLix
#Region "Changes Release 3010"
    '     . User able to open Aliases window now, can modify tags or add new ones.
    '     . Tag Names will now match server case, when groups are fully qualified it will configure server correctly
    '     . Added Permission level checks to all open form requests
    '     . User Manual And Revision Manual Updated
#End Region

#Region "Variables"
    '*************************************************************************************
    '*****************VARIABLES***********************************************************
    '*************************************************************************************
    Dim MailConfigForm As MailConfigForm 'This class contains all the code to SMTP related operations. Loading, saving, and performing outgoing mail.
    Dim DataSourceConfigForm As DatasourceConfigForm 'this class contains all the code that works with the DNE DataSources. Should be rewritten.
    Dim BasicRuleConfigForm As BasicRuleConfigForm ' this class contains all the code related to DNE rules. Loading, saving. Etc.
    Dim SecurityConfigForm As TormeMex.SecurityConfigForm
    Dim AliasForm As AliasForm
    Private WithEvents TrayIcon As New NotifyIcon
    Const CONFIG_DIRECTORY As String = "CONFIG\" 'Path for the configuration files.
    Private WithEvents DisplayUpdateTimer As Timers.Timer 'This timer ticks every 500 MS and properly update the List View on this form with the correct connection and active State On the data sources
    Friend WithEvents myDataSourceManager As DataSourceManager 'Instance of the Singelton Data Source Manager.
    Public WithEvents LoggedInUser As TormeMex.BeltadorUser
    Private WithEvents mySecurityManager As SecurityManager
    Private eLicenseType As LicenseTypes 'Has if the license is a super license or engine / notification
    Private eLicenseLevel As NotificationLicenseLevels 'Level of the license. only going to run iwth just local sources. multiple sources Remote or Local. Or a limited version of a DSE 3. 
    Private eAllowedDataSources As Integer = 20 'how many sources the current copy of DNE is allowed to run. 2 sources for local / but not DrameLix Engine. All Other Licenses Can Run Up to 20 Sources and must be running DSE's any ones above 20.
    Public bFromInsideEngine As Boolean = False ' if the System is not being launched by the windows services this value will be false. This is set when the data source manager is started by the windows service.
    Dim bClosing = False 'used to see if we are closing or not to prevent the display from updating after we have started to close the program as it will crash the program.
    Dim bLicenseFailed As Boolean = False 'set when the licence check fails: the program then closes without asking.

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Values match the Type field of the licence file.
    ''' </summary>
    Private Enum LicenseTypes As Integer
        SuperLicense = -1
        DataServEngine = 1
        DrameLix = 2
    End Enum

    ''' <summary>
    ''' Values match the Level field of the licence file.
    ''' </summary>
    Private Enum NotificationLicenseLevels As Integer
        LocalOnly = 0
        Multiple = 1
        LocalOnly_WithDSE3 = 2
    End Enum
#End Region

#Region "Properties"
    Public ReadOnly Property NumberofAllowedDatasources As Integer
        Get
            ' The cap is also written back to the field, so after the first read the field
            ' never exceeds 20.
            If eAllowedDataSources > 20 Then eAllowedDataSources = 20
            Return eAllowedDataSources
        End Get
    End Property

#End Region
#Region "Functions"
    '*************************************************************************************
    '*****************Functions***********************************************************
    '*************************************************************************************

    Public Function DisplayMessage(ByVal str As String, Optional ByVal level As DrameLix_Info.LogLevel = DrameLix_Info.LogLevel.Notification) As ListViewItem

        ' Calls from other threads are marshalled to the UI thread. If Invoke throws, the
        ' exception is dropped and Nothing is returned.
        If Me.tbActivityLog.InvokeRequired Then
            Try
                Return Me.tbActivityLog.Invoke(New Func(Of ListViewItem)(Function() Me.DisplayMessage(str, level)))
            Catch ex As Exception
            End Try

        ElseIf Me.tbActivityLog.Visible = True Then
            Dim Lvi As New ListViewItem("Date: " & DateTime.Now.ToString("yyyy-MM-dd") & " Time: " & DateTime.Now.ToString("HH:mm:ss"))
            Lvi.SubItems.Add(str)
            Select Case level
                Case DrameLix_Info.LogLevel.Severe
                    Lvi.BackColor = Color.Yellow
                    Lvi.ForeColor = Color.DarkRed
                    Lvi.Font = New Font("Microsoft San Serif", 14, FontStyle.Bold)
                Case DrameLix_Info.LogLevel.ErrorEvent
                    Lvi.BackColor = Color.White
                    Lvi.ForeColor = Color.Red
                    Lvi.Font = New Font("Microsoft San Serif", 14)
                Case DrameLix_Info.LogLevel.Notification
                    Lvi.BackColor = Color.White
                    Lvi.ForeColor = Color.Black
                    Lvi.Font = New Font("Microsoft San Serif", 14)
                Case DrameLix_Info.LogLevel.Debug
                    Lvi.BackColor = Color.White
                    Lvi.ForeColor = Color.Gray
                    Lvi.Font = New Font("Microsoft San Serif", 12)
                ' Any other level keeps the list's default colours and font.
                Case Else
                    Dim itemFont As Font = Nothing
                    itemFont = ListView.DefaultFont

            End Select
            ' The check runs before the add, so the list holds at most 251 entries. The next
            ' message clears all of them and becomes the only entry.
            If lvActivityLog.Items.Count > 250 Then lvActivityLog.Items.Clear()
            Me.lvActivityLog.Items.Add(Lvi)
            Return Lvi
        End If


    End Function
#End Region
#Region "Constructor"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If DrameLix_Info.getInstance().MainForm Is Nothing Then DrameLix_Info.getInstance().MainForm = Me

        ' Debug mode is switched on for every run.
        DrameLix_Info.getInstance().DebugMode = True

        ' The settings forms are created once and reused every time they are opened. IsClosing
        ' disposes them.
        Me.MailConfigForm = New MailConfigForm 'Creates instance of Mail Config Form
        DataSourceConfigForm = New DatasourceConfigForm 'Creates Instance of Data Source Config Form
        Me.BasicRuleConfigForm = New BasicRuleConfigForm 'Creates Instance of the Rule Config Form
        SecurityConfigForm = New TormeMex.SecurityConfigForm
        AliasForm = New AliasForm
        myDataSourceManager = DataSourceManager.getInstance() 'set data source manager to be the engines current data source manager
        ' System.Timers.Timer raises Elapsed on a thread-pool thread, which is why
        ' UpdateDataSources marshals to the UI thread. The timer starts here, before Load
        ' reads the configuration, so early ticks can find no data sources.
        DisplayUpdateTimer = New System.Timers.Timer(500) 'create the timer at .5 seconds
        AddHandler DisplayUpdateTimer.Elapsed, Sub() UpdateDisplay() 'associate the the update display when timer elapses.
        DisplayUpdateTimer.Start() 'start the timer to update the data grids.

        TrayIcon.Icon = Me.Icon
        ' The tray icon is shown only while the form is minimized.
        TrayIcon.Visible = False
        mySecurityManager = TormeMex.SecurityManager.getInstance()

    End Sub

#End Region

#Region "Class Functions"
    '*************************************************************************************
    '*****************CLASS FUNCTIONS*****************************************************
    '*************************************************************************************

    Private Sub LoadConfiguration()
        'Looks in the Config Directory for the configuration files to load.

        If Directory.Exists(CONFIG_DIRECTORY) = False Then
            Directory.CreateDirectory(CONFIG_DIRECTORY)
        End If

        ' Paths are relative to the current working directory, as are the .xsd schema files.
        ' GetFiles gives no guaranteed order. When a .xml and a .encrypted file of the same
        ' kind both exist, both are loaded, and whichever comes last makes the final Load
        ' call.
        For Each CONFIG_FILE_STRING In Directory.GetFiles(CONFIG_DIRECTORY)
            ' Strips the directory prefix, e.g. "CONFIG\Rules.xml" becomes "Rules.xml". Files
            ' whose names are not listed below are ignored.
            Dim FILENAME As String = CONFIG_FILE_STRING.Replace(CONFIG_DIRECTORY, "")
            Select Case FILENAME

                Case "MailConfiguration.encrypted"

                    Dim MailDataSet As New DataSet("MailConfiguration") ' creates the mail configuration dataset
                    ' The schema is read before the data so the columns get their declared
                    ' types. It is read from the working directory, where SaveConfiguration
                    ' writes "<name>.xsd".
                    MailDataSet.ReadXmlSchema("MailConfiguration.xsd")
                    Using currentFileStream As New FileStream(CONFIG_FILE_STRING, IO.FileMode.Open, IO.FileAccess.Read)

                        Dim tmp As IO.Stream = currentFileStream
                        ' CType throws InvalidCastException if Decrypt returns a stream that
                        ' is not a MemoryStream. ReadXml reads from the current position, so
                        ' the stream is rewound first.
                        Using currentMemoryStream = CType(SecurityManager.Decrypt(tmp, True), MemoryStream) 'decrypts the configuration file from the stream.
                            currentMemoryStream.Position = 0 'sets position of stream to beginning
                            MailDataSet.ReadXml(currentMemoryStream) 'reads in the data settings xml to the dataset
                            BeltadorMailManager.getInstance().Load(MailDataSet, False) 'loads the configuration into the mail manager class.
                        End Using
                    End Using

                Case "DataSources.encrypted"


                    Dim DatasourcesDataSet As New DataSet("DataSources") 'creates the data sources dataset
                    DatasourcesDataSet.ReadXmlSchema("DataSources.xsd")

                    Using currentFileStream As New FileStream(CONFIG_FILE_STRING, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim tmp As IO.Stream = currentFileStream

                        Using currentMemoryStream = CType(SecurityManager.Decrypt(tmp, True), MemoryStream) 'decrypts the configuration file from the stream.
                            currentMemoryStream.Position = 0 'sets position of stream to beginning
                            DatasourcesDataSet.ReadXml(currentMemoryStream) 'reads in the datasources settings xml to the dataset
                            ' Only the Multiple level loads the saved sources unchanged. Every
                            ' other level accepts the file only when it has exactly two rows,
                            ' one named Local_DSE and one named Local_DB. A file with those
                            ' two plus a third source has three rows, so it is replaced by the
                            ' generated local pair.
                            If eLicenseLevel = NotificationLicenseLevels.Multiple Then
                                DataSourceManager.getInstance().LoadSources(DatasourcesDataSet) ' tell the data source manager to reconfigure the datasources.
                            Else
                                'Read in the Data Sources Configuration and Check for the proper Local DSE
                                If DatasourcesDataSet.Tables.Contains("DataSource") = True AndAlso DatasourcesDataSet.Tables("DataSource").Rows.Count = 2 AndAlso DatasourcesDataSet.Tables("DataSource").Select("Name = 'Local_DSE'").Count = 1 AndAlso DatasourcesDataSet.Tables("DataSource").Select("Name = 'Local_DB'").Count = 1 Then
                                    'The customer created these sources manually and we need to do no more. thats all of sources allowed and they meet the requirements.
                                    eAllowedDataSources = 2
                                    DataSourceManager.getInstance().LoadSources(DatasourcesDataSet)
                                Else
                                    LoadLocalOnlyDataSources()
                                End If
                            End If
                        End Using
                    End Using

                Case "Rules.encrypted"


                    Dim RulesDataSet As New DataSet("NotificationRules")
                    RulesDataSet.ReadXmlSchema("Rules.xsd")
                    Using currentFileStream As New FileStream(CONFIG_FILE_STRING, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim tmp As IO.Stream = currentFileStream
                        Using currentMemoryStream = CType(SecurityManager.Decrypt(tmp, True), MemoryStream) 'decrypts the configuration file from the stream.
                            currentMemoryStream.Position = 0 'sets position of stream to beginning
                            RulesDataSet.ReadXml(currentMemoryStream)
                            DataSourceManager.getInstance().LoadRules(RulesDataSet)
                        End Using
                    End Using

                Case "MailConfiguration.xml"
                    Dim MailDataSet As New DataSet("MailConfiguration") ' creates the mail configuration dataset
                    MailDataSet.ReadXmlSchema("MailConfiguration.xsd")

                    MailDataSet.ReadXml(CONFIG_FILE_STRING)
                    BeltadorMailManager.getInstance().Load(MailDataSet, False)

                Case "DataSources.xml"
                    Dim DatasourcesDataSet As New DataSet("DataSources") ' creates the data sources dataset
                    DatasourcesDataSet.ReadXmlSchema("DataSources.xsd")

                    DatasourcesDataSet.ReadXml(CONFIG_FILE_STRING)
                    DataSourceManager.getInstance().LoadSources(DatasourcesDataSet)

                Case "Rules.xml"
                    Dim RulesDataSet As New DataSet("NotificationRules")
                    RulesDataSet.ReadXmlSchema("Rules.xsd")
                    RulesDataSet.ReadXml(CONFIG_FILE_STRING)
                    DataSourceManager.getInstance().LoadRules(RulesDataSet)
                Case "Aliases.xml"
                    Dim AliasesDataSet As New DataSet("NotificationRules")
                    AliasesDataSet.ReadXmlSchema("Aliases.xsd")
                    AliasesDataSet.ReadXml(CONFIG_FILE_STRING)
                    DataSourceManager.getInstance().LoadAliases(AliasesDataSet)
                Case "Aliases.encrypted"

                    ' No schema is read for this file, so ReadXml infers the tables and types
                    ' every column as String.
                    Dim Aliasesdataset As New DataSet("NotificationRules")

                    Using currentFileStream As New FileStream(CONFIG_FILE_STRING, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim tmp As IO.Stream = currentFileStream

                        Using currentMemoryStream = CType(SecurityManager.Decrypt(tmp, True), MemoryStream) 'decrypts the configuration file from the stream.
                            currentMemoryStream.Position = 0 'sets position of stream to beginning
                            Aliasesdataset.ReadXml(currentMemoryStream)
                            DataSourceManager.getInstance().LoadAliases(Aliasesdataset)
                        End Using
                    End Using
            End Select
        Next

        ' GetFiles returns paths built from the relative directory, e.g.
        ' "CONFIG\DataSources.encrypted", so Path.Combine gives a string in the same form.
        ' Only the encrypted file counts here. For a non-Multiple licence, a DataSources.xml
        ' is loaded in the loop above and the local defaults are still loaded after it.
        If Directory.GetFiles(CONFIG_DIRECTORY).Contains(Path.Combine(CONFIG_DIRECTORY, "DataSources.encrypted")) = False Then
            If eLicenseLevel <> NotificationLicenseLevels.Multiple Then
                LoadLocalOnlyDataSources()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Called only for levels other than Multiple. It limits the count to two and builds one
    ''' controller row and one database row in a table named "DataSource", the name the check in
    ''' LoadConfiguration looks for. For LocalOnly the controller row is Type 1 on port 80. For
    ''' LocalOnly_WithDSE3 it is Type 4 on port 19336. For any other level the first row is
    ''' added with every field empty.
    ''' </summary>
    Private Sub LoadLocalOnlyDataSources()
        'the user currently does not have any configuration files for the data sources.
        'if a non multiple datasource license level / They will get an auto generated local data source configuration set created for them. Only runs if there are no Data Sources xml or encrypted files to load.

        eAllowedDataSources = 2
        Dim DatasourcesDataSet As New DataSet("Sources")
        Dim DatasourcesDatatable As New DataTable("DataSource")
        ' Columns added without a type are String columns, so numbers such as 1 and 80 are
        ' stored as text.
        DatasourcesDatatable.Columns.Add("Name")
        DatasourcesDatatable.Columns.Add("Type")
        DatasourcesDatatable.Columns.Add("Description")
        DatasourcesDatatable.Columns.Add("Host")
        DatasourcesDatatable.Columns.Add("Port")
        DatasourcesDatatable.Columns.Add("ConnectionString")
        DatasourcesDatatable.Columns.Add("UpdatePeriod")

        'create a new row to be added to the datasource table Local DSE.
        Dim DatasourcesRow = DatasourcesDatatable.NewRow()
        If eLicenseLevel = NotificationLicenseLevels.LocalOnly Then
            DatasourcesRow.SetField(Of String)("Name", "Local_DSE")
            DatasourcesRow.SetField(Of Integer)("Type", 1)
            DatasourcesRow.SetField(Of String)("Description", "Connection to local machine PLC")
            DatasourcesRow.SetField(Of String)("Host", "localhost")
            DatasourcesRow.SetField(Of Integer)("Port", 80)
        ElseIf eLicenseLevel = NotificationLicenseLevels.LocalOnly_WithDSE3 Then

            DatasourcesRow.SetField(Of String)("Name", "Local_DSE")
            DatasourcesRow.SetField(Of Integer)("Type", 4)
            DatasourcesRow.SetField(Of String)("Description", "Connection to local machine PLC")
            DatasourcesRow.SetField(Of String)("Host", "localhost")
            DatasourcesRow.SetField(Of Integer)("Port", 19336)
        End If

        'create a new row to be added to the datasource table Local DB.
        Dim DatasourcesRow2 = DatasourcesDatatable.NewRow()
        DatasourcesRow2.SetField(Of String)("Name", "Local_DB")
        DatasourcesRow2.SetField(Of Integer)("Type", 2)
        DatasourcesRow2.SetField(Of String)("Description", "Connection to local machine Database")
        DatasourcesRow2.SetField(Of String)("ConnectionString", "database=DataServ;server=localhost;Application Name=DataServ.Net;Pwd=YOUR_PASSWORD;User ID=cyretor;Min Pool Size=1;Max Pool Size=5;Pooling=true;Connection Lifetime=90;Enlist=true")
        DatasourcesRow2.SetField(Of Integer)("UpdatePeriod", 1000)

        'add rows to the table.
        DatasourcesDatatable.Rows.Add(DatasourcesRow)
        DatasourcesDatatable.Rows.Add(DatasourcesRow2)
        'add table to the dataset
        DatasourcesDataSet.Tables.Add(DatasourcesDatatable)
        'configure the datasource manager with the above dataset
        DataSourceManager.getInstance().LoadSources(DatasourcesDataSet)
    End Sub

    Private Sub UpdateDataSources()
        'this function updates the list view with any information regarding new connections or that are active. the timer checks every 500ms or so and falls into this class.
        'Have to handle Cross Tread Ops.
        If Me.lvDataSources.InvokeRequired Then
            Me.lvDataSources.Invoke(New Action(Sub() UpdateDataSources()))
        Else
            ' SelectedIndexChanged has no Handles clause. This RemoveHandler and the
            ' AddHandler at the end are its only wiring, so the handler is first attached
            ' after the first refresh. Detaching it keeps the reselection below from
            ' reassigning the monitor's DataSource on every tick. The two calls must stay
            ' paired.
            RemoveHandler lvDataSources.SelectedIndexChanged, AddressOf lvDataSources_SelectedIndexChanged
            'find the data source that is selected currently. Make this the active data source unless the selected data source has been changed. Fix for operators changing the selected data source and auto switching back.


            Dim SelectedDataSource As String = " "
            If lvDataSources.SelectedItems.Count > 0 Then
                SelectedDataSource = lvDataSources.SelectedItems(0).Name
            End If


            For Each currentDataSource As DataSource In Me.myDataSourceManager.DataSources

                'if the data source item does not exists add to the data grid and set it to have the properties specified below.
                If lvDataSources.Items(currentDataSource.Name) Is Nothing Then
                    'create a new list view item for the data source
                    Dim newItem As New ListViewItem(currentDataSource.Name)
                    newItem.Name = currentDataSource.Name
                    'add sub item for active
                    newItem.SubItems.Add(currentDataSource.Enabled)
                    'add sub item for connected
                    newItem.SubItems.Add(currentDataSource.Connected)
                    newItem.Tag = currentDataSource
                    lvDataSources.Items.Add(newItem)
                Else
                    lvDataSources.Items(currentDataSource.Name).SubItems(1).Text = currentDataSource.Enabled 'update the active
                    lvDataSources.Items(currentDataSource.Name).SubItems(2).Text = currentDataSource.Connected 'update the connected
                End If
                lvDataSources.Update()
            Next
            If lvDataSources.Items.ContainsKey(SelectedDataSource) Then lvDataSources.Items(SelectedDataSource).Selected = True
            AddHandler lvDataSources.SelectedIndexChanged, AddressOf lvDataSources_SelectedIndexChanged
        End If

    End Sub

    ''' <summary>
    ''' Writes "&lt;fname&gt;.encrypted" under ConfigurationDataPath and "&lt;fname&gt;.xsd"
    ''' into the working directory. For example, fname "Rules" gives Rules.encrypted and
    ''' Rules.xsd, the names LoadConfiguration reads. LoadConfiguration itself reads from
    ''' CONFIG\ under the working directory. When ds is Nothing, only the directory is created.
    ''' </summary>
    Public Shared Sub SaveConfiguration(ByVal fname As String, ByVal ds As DataSet)
        'per the saved stream down below. saves stored configuration information to the configuration directory. If there is no config directory then it will create it at the location below.
        Dim CONFIG_FILE_PATH As String = Path.Combine({AlveZa.Global.Configuration.ConfigurationDataPath})
        If IO.Directory.Exists(CONFIG_FILE_PATH) = False Then
            Directory.CreateDirectory(CONFIG_FILE_PATH)
        End If
        If ds IsNot Nothing Then
            'saves the configuration information to the config file directory. Encrypts the data to save.
            Dim currentMemoryStream As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(ds.GetXml))
            Dim tmp As IO.Stream = currentMemoryStream
            Dim currentFileStream As MemoryStream = CType(SecurityManager.Encrypt(tmp, True), MemoryStream)

            Using p As New FileStream(Path.Combine(CONFIG_FILE_PATH, fname & ".encrypted"), IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                ' OpenOrCreate does not truncate, so the length is reset to stop a shorter
                ' file from keeping the tail of the old one.
                p.SetLength(0)
                currentFileStream.Position = 0
                currentFileStream.CopyTo(p)
                p.Flush()
            End Using
            currentMemoryStream.Close()
            currentFileStream.Close()
            ds.WriteXmlSchema(fname & ".xsd")
        End If

    End Sub

    ''' <summary>
    ''' Only the mail settings are saved here.
    ''' </summary>
    Private Sub SaveConfiguration()
        BeltadorMailManager.getInstance().Save()

    End Sub

    Private Sub btRemoveDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim makeTagListConfig = New DataSet()
        makeTagListConfig.ReadXml("H:\AUTO\CUSTOMER\Norrarix\NORRARIX JEFFERSON GA\1014498 DataFill Coolant\VB Source\dataserv\Data\Taglist.xml")
        Dim TL As AlveZa.Components.Tags.TagList = AlveZa.Components.Tags.TagUtils.Convert_DSEOldToTaglist(makeTagListConfig, "test")
        Dim sbuilder = New System.Text.StringBuilder()

        For Each group As AlveZa.Components.Tags.TagGroup In TL.TagGroups
            sbuilder.Append(group.GroupName & ": " & vbCrLf)

            For Each currentTag As AlveZa.Components.Tags.Tag In group.Tags.Values
                sbuilder.Append(vbTab & currentTag.FullName & vbCrLf)
            Next
        Next

    End Sub

#End Region

#Region "Menu Strip"
#Region "Configuration"
    Private Async Sub MailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailToolStripMenuItem.Click
        ' The form opens only when HasPermissions returns True. The key string must match the
        ' permission name exactly as written.
        Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("OpenMailForm", Me)
        If PermissionsGranted = True Then
            Me.MailConfigForm.DisplayForm()
        End If
    End Sub

    Private Async Sub DataSourcesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataSourcesToolStripMenuItem.Click
        Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("OpenDataSourceForm", Me)
        If PermissionsGranted = True Then
            Me.DataSourceConfigForm.DisplayForm()
        End If
    End Sub

    Private Async Sub RulesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RulesToolStripMenuItem.Click
        Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("OpenRulesFrom", Me)
        If PermissionsGranted = True Then
            Me.BasicRuleConfigForm.DisplayForm()
        End If
    End Sub

    Private Async Sub IsClosing(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.FormClosing
        'when exit is called / This runs to clean up the application. 
        'This incorporates what the Finalizer and Sub Dispose was doing because it was racing and crashing the application.
        ' A close made again below, once confirmed, goes ahead. A close for a failed licence is not
        ' asked about.
        If bClosing Then Return
        If Not bLicenseFailed Then
            ' The answers come after an Await, too late to cancel this close: it is cancelled now
            ' and made again below when both pass.
            CType(e, System.Windows.Forms.FormClosingEventArgs).Cancel = True
            ' Confirmation is asked first and permission second. Closing goes ahead only when both
            ' pass.
            Dim [Continue] As MsgBoxResult = MsgBox("Are you sure you want to Exit DrameLix?", MsgBoxStyle.YesNo, "Exit DrameLix")

            Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("ExitApplication", Me)

            If [Continue] = MsgBoxResult.No OrElse PermissionsGranted = False Then
                Return 'Cancel Closing.
            End If
        End If
        TrayIcon.Visible = False
        TrayIcon.Icon = Nothing
        TrayIcon.Dispose()

        DrameLix_Info.getInstance.LogEvent("Exiting DrameLix requested by " & mySecurityManager.LoggedInUserName, DrameLix_Info.LogLevel.Notification, False)

        ' Set before the forms are disposed and the managers killed, so the timer stops
        ' refreshing the list.
        bClosing = True

        'All the forms that are not Dispose are structured so that when you try to load another instance of teh same form that has been closed (not disposed) it will create a new instance for you.
        'if we call a method for one of these forms and dispose the original instance even one that is out of scope it will be called for all instances. not just those who are disposed. We do not want that behaviour.
        'calls Dispose for all the other sub components that are not going to be individually disposed when being closed.
        MailConfigForm.Dispose()
        DataSourceConfigForm.Dispose()
        Me.BasicRuleConfigForm.Dispose()
        Me.SecurityConfigForm.Dispose()
        AliasForm.Dispose()
        'Call Kill for the two main classes that control the service. Close the list, save sources and rules, go though any loops disconnects from the OPC Server ect..
        If DataSourceManager.Exists = True Then
            DataSourceManager.getInstance.Kill()
        End If
        BeltadorMailManager.getInstance.Kill()


        If CType(e, System.Windows.Forms.FormClosingEventArgs).Cancel Then Me.Close()
        Application.DoEvents()


    End Sub

    Private Sub lvDataSources_SelectedIndexChanged(sender As Object, e As EventArgs)
        'the User clicks on a datasource on the list view grid / it will load the tags for the selected data source
        If lvDataSources.SelectedItems.Count > 0 Then
            ' The Tag holds the DataSource set when the item was created.
            DataSourcePLCValueMonitor1.DataSource = CType(lvDataSources.SelectedItems(0).Tag, DataSource)
        End If
    End Sub
#End Region
#Region "Updating"
    Public Sub UpdateDisplay()
        If Not bClosing Then
            ' Stopping the timer during the refresh makes the 500 ms count from the end of one
            ' update to the start of the next, so a slow UI Invoke does not stack up ticks.
            ' bClosing stops refreshes once closing has begun, because Invoke into a form
            ' being disposed fails.
            DisplayUpdateTimer.Stop()
            UpdateDataSources() 'update the data sources
            DisplayUpdateTimer.Start()
        End If

    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Any right-click in the list restarts the selected source at once, without confirmation.
    ''' </summary>
    Private Sub lvDataSources_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvDataSources.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If lvDataSources.SelectedItems.Count > 0 Then
                CType(lvDataSources.SelectedItems(0).Tag, DataSource).Restart()
            End If
        End If
    End Sub

    Private Async Sub SecurityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecurityToolStripMenuItem.Click

        Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("OpenSecurityForm", Me)
        If PermissionsGranted = True Then
            Me.SecurityConfigForm.DisplayForm(Me)
        End If

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Async Sub DisableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableToolStripMenuItem.Click
        ' Marshals to the UI thread before the menu text is read or changed.
        If InvokeRequired Then
            Invoke(New Action(Sub() DisableToolStripMenuItem_Click(sender, e)))
        Else

            ' Both permissions are awaited before the menu text decides which one applies.
            Dim DisablePermissionsGranted As Boolean = Await LoginScreen.HasPermissions("DisableRuleEvaluation", Me)
            Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("EnableRuleEvaluation", Me)

            ' The designer text is "Disable " with a trailing space, hence the Trim. The menu
            ' text is the only record here of whether evaluation is on, and it starts as
            ' "Disable", as if evaluation were enabled.
            If Me.DisableToolStripMenuItem.Text.Trim.ToUpper = "Disable".Trim.ToUpper() AndAlso DisablePermissionsGranted = True Then
                'if the Disable menu button is clicked & we have permissions. disable it.
                DrameLix_Info.getInstance.LogEvent("Evaluation Loop Disabled by User: " & mySecurityManager.LoggedInUserName, DrameLix_Info.LogLevel.Notification, False)
                myDataSourceManager.Enabled = False
                Me.DisableToolStripMenuItem.Text = "Enable"

            ElseIf DisableToolStripMenuItem.Text.Trim.ToUpper = "Enable".Trim.ToUpper Then
                'if the Disable menu button is = to enable and its been clicked. Enable it if the user has permissions
                If PermissionsGranted = True Then


                    DrameLix_Info.getInstance.LogEvent("Evaluation Loop Enabled by User: " & mySecurityManager.LoggedInUserName, DrameLix_Info.LogLevel.Notification, False)
                    myDataSourceManager.Enabled = True
                    Me.DisableToolStripMenuItem.Text = "Disable"
                End If

            End If

        End If

    End Sub

    Private Sub LoginToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginToolStripMenuItem.Click
        mySecurityManager.Login(Me)


    End Sub

    Private Sub LogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogToolStripMenuItem.Click
        mySecurityManager.Logout(Me)

    End Sub

    Private Sub LoggedInUserChanged() Handles mySecurityManager.LoggedInUserChanged
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() LoggedInUserChanged()))
        Else
            Dim UserName As String = mySecurityManager.LoggedInUserName
            Try
                ' The logged-out state is recognised only by this exact text from the security
                ' manager. After logout the Logout item is disabled but keeps the last "Logout
                ' <name>" text.
                If UserName = "No User Logged In" Then
                    Me.LoginToolStripMenuItem.Enabled = True
                    Me.LogToolStripMenuItem.Enabled = False
                Else
                    Me.LogToolStripMenuItem.Enabled = True
                    Me.LogToolStripMenuItem.Text = "Logout " & UserName
                    Me.LoginToolStripMenuItem.Enabled = False
                End If

            Catch ex As Exception
                MsgBox(ex.Message & ControlChars.NewLine & ex.StackTrace)
            End Try

        End If
    End Sub

    Private Sub frmDrameLix_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the form and shows the tray icon instead. Double-clicking the icon
        ' restores it.
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Minimized
            TrayIcon.Visible = True
            Me.Hide()

        End If
    End Sub

    ''' <summary>
    ''' Wired to the tray icon through its Handles clause.
    ''' </summary>
    Private Sub TrayIcon_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        Me.Show()
        WindowState = FormWindowState.Normal
        TrayIcon.Visible = False
    End Sub

    Private Sub frmDrameLix_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' ValidateLicense must run before LoadConfiguration, because the licence level it sets
        ' decides whether the saved data sources are loaded as they are or replaced by the two
        ' local defaults. Until it runs, the level holds 0, which is LocalOnly.
        ValidateLicense()
        If bLicenseFailed Then Return
        LoadConfiguration()
        ' Local-only levels hide the Data Sources menu, so the generated pair cannot be edited
        ' from this form.
        If eLicenseLevel = NotificationLicenseLevels.LocalOnly OrElse eLicenseLevel = NotificationLicenseLevels.LocalOnly_WithDSE3 Then
            Me.DataSourcesToolStripMenuItem.Visible = False
        End If
        CenterToScreen()


        ' Starts minimized, so the Resize handler sends the form to the tray.
        WindowState = FormWindowState.Minimized

    End Sub

    Private Sub ValidateLicense()
        'this is also done by the windows services started DSES.
        'checks to see if the license file exists. paths cannot be relative to the services apps position
        If File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License.lic")) = False Then
            Dim InvalidLicenseForm As New TormeMex.InvalidLicenseForm("", "")
            Dim Md As New MessageDisplay("Notification Enabled but Unlicensed.", "Please follow the directions on the next screen to resolve license issue.", Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            InvalidLicenseForm.SetMessage("No License Present, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")

            InvalidLicenseForm.ShowDialog()
            bLicenseFailed = True
            Me.Close()
            Return
        End If

        Dim LicenseData As New DataSet("DataServLicenses")
        'Try to read in theh License Data / if we can't there is no possible way to validate. log and stop.
        Try
            'Read in the License file that was checked for
            Dim FileStream As IO.Stream = New FileStream(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License.lic"), FileMode.Open)
            Dim Decrypted As IO.Stream = SecurityManager.Decrypt(FileStream, True)
            Dim MemStream As MemoryStream = CType(Decrypted, MemoryStream)
            LicenseData.ReadXml(MemStream)
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("Unable to Process License File: " & vbCrLf & "Message: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
            Dim InvalidLicenseForm As New TormeMex.InvalidLicenseForm("", "")
            Dim Md As New MessageDisplay("Notification Enabled but Unlicensed.", "Please follow the directions on the next screen to resolve license issue.", Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            InvalidLicenseForm.SetMessage("Unable to Process License File. Please Contact Serv-I-Quip, Inc. Please Include the Local Serial Below.")
            InvalidLicenseForm.ShowDialog()
            bLicenseFailed = True
            Me.Close()
            Return
        End Try

        'If the Serial ID cant be matched. There may be an additional logging problem to catch here. because I think the local serial may change after format of OS. and Motherboard replacement to something not listed on the license.lic. if local serial can change. which i do not beleive it does. Need to find out why not since if it can change here is a legitmate re add call to the local serial to adapt the servvice to the unlicensed method.

        Dim SerialIDinLic As Object = LicenseData.Tables("License").Rows(0).Item("SerialID")
        Dim LocalSerial As String = ""

        ' The licence is bound to one machine: the SerialID in the first License row must
        ' equal the serial generated locally.
        If SerialIDinLic <> SecurityManager.GenerateLocalSerial(LocalSerial) Then
            Dim InvalidLicenseForm As New TormeMex.InvalidLicenseForm("", "")
            Dim Md As New MessageDisplay("Notification Enabled but Unlicensed.", "Please follow the directions on the next screen to resolve license issue.", Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            InvalidLicenseForm.SetMessage("License Not Valid for Current Machine, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")
            InvalidLicenseForm.ShowDialog()
            bLicenseFailed = True
            Me.Close()
            Return
        End If

        'These lines would be what we need to implement for support of DSE3 / and a more flexible licensing scheme.
        eLicenseType = LicenseData.Tables("License").Rows(0).Item("Type")
        eLicenseLevel = LicenseData.Tables("License").Rows(0).Item("Level")
        eAllowedDataSources = LicenseData.Tables("License").Rows(0).Item("OtherInfo1")

        ' A super licence always gets the Multiple level and 20 sources, whatever the file
        ' says.
        If eLicenseType = LicenseTypes.SuperLicense Then
            eLicenseLevel = NotificationLicenseLevels.Multiple
            eAllowedDataSources = 20
        End If

        ' Only super and notification licences pass. An engine licence (Type 1) is rejected.
        If eLicenseType <> LicenseTypes.SuperLicense And eLicenseType <> LicenseTypes.DrameLix Then
            'if the license is not Super and Notification. This is a Engine License or something like that. / if you read in here and set an Engine Level it will fix it. I think...
            Dim InvalidLicenseForm As New TormeMex.InvalidLicenseForm("", "")
            Dim Md As New MessageDisplay("Notification Enabled but Unlicensed.", "Please follow the directions on the next screen to resolve license issue.", Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            InvalidLicenseForm.SetMessage("License Not Valid for Current Application, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")
            InvalidLicenseForm.ShowDialog()
            bLicenseFailed = True
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The licence form is reused to show a summary, e.g. "Application:DrameLix,
    ''' Level: Remote Sources, Allowed Number of Sources: 20".
    ''' </summary>
    Private Sub LicensingInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicensingInformationToolStripMenuItem.Click

        Dim InvalidLicenseForm As New TormeMex.InvalidLicenseForm("", "")

        Dim License As String = ""
        Select Case eLicenseType

            Case LicenseTypes.SuperLicense
                License = "All"

            Case LicenseTypes.DataServEngine
                License = "DataServ Engine"

            Case LicenseTypes.DrameLix
                License = "DrameLix"

        End Select

        Dim LicenseType As String = ""
        Select Case eLicenseLevel
            Case NotificationLicenseLevels.LocalOnly
                LicenseType = "Local Sources Only"
            Case NotificationLicenseLevels.Multiple
                LicenseType = "Remote Sources"
            Case NotificationLicenseLevels.LocalOnly_WithDSE3
                LicenseType = "Local Source Only (With a DSE 3.0 Engine)"
            Case Else
                LicenseType = "Un-Supported Level"
        End Select


        Dim Md As New MessageDisplay("Notification Enabled but Unlicensed.", "Please follow the directions on the next screen to resolve license issue.", Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        InvalidLicenseForm.SetMessage("Application:" & License & ", Level: " & LicenseType & ", Allowed Number of Sources: " & NumberofAllowedDatasources & ". Please Contact Serv-I-Quip, Inc. for More Licensing Options. Include the Local Serial Below.")
        InvalidLicenseForm.ShowDialog()
    End Sub

    Private Sub lvActivityLog_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvActivityLog.DoubleClick
        ' SubItems(1) is the message text; the first column holds only the date and time.
        If lvActivityLog.SelectedItems.Count = 1 Then
            Dim MessageText As String = lvActivityLog.SelectedItems(0).SubItems(1).Text
            Dim MessageDisplay As New CopyMessageForm
            MessageDisplay.SetLabelText(MessageText)
            MessageDisplay.Show(Me)
        End If

    End Sub

    Private Async Sub AliasesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliasesToolStripMenuItem.Click
        Dim PermissionsGranted As Boolean = Await LoginScreen.HasPermissions("OpenAliasForm", Me)
        If PermissionsGranted = True Then
            Me.AliasForm.DisplayForm()
        End If

    End Sub
End Class
