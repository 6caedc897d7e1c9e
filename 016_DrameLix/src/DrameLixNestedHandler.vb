' Checks the machine's license file at construction and, when it is valid, loads encrypted or
' plain XML configuration for data sources, rules and aliases from a configurable directory into
' the shared DataSourceManager. The license decides how many sources are allowed and whether saved
' sources are used as they are or replaced by a fixed pair of local sources. One shared instance
' is kept for the process. Callers are expected to get it, then call SetConfigAndLoad, because the
' license fields that constructor validation fills in drive the loading rules. The shared
' SaveConfiguration writes any DataSet back encrypted into the same directory.
Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports TormeMex
Imports DrameLix.DrameLix_Info

Public Class DrameLixNestedHandler

    ''' <summary>
    ''' Lazily created by getInstance. Exists reports whether it has been created, without creating
    ''' it.
    ''' </summary>
    Shared chInstance As DrameLixNestedHandler = Nothing
    Private MailConfigForm As MailConfigForm
    ''' <summary>
    ''' Shared and set by SetConfigAndLoad, so the shared SaveConfiguration writes to whichever
    ''' directory was loaded last. It is joined to file names by plain concatenation, so it needs a
    ''' trailing separator, as the default "CONFIG\" has.
    ''' </summary>
    Shared CONFIG_DIRECTORY As Object = "CONFIG\"
    Friend WithEvents myDataSourceManager As DataSourceManager
    Public Shared Function getInstance() As DrameLixNestedHandler
        If (chInstance Is Nothing) Then
            chInstance = New DrameLixNestedHandler
        End If
        Return chInstance
    End Function

    Public Shared Function Exists() As Boolean
        Return Not chInstance Is Nothing
    End Function

    Private eLicenseType As LicenseTypes
    Private eLicenseLevel As NotificationLicenseLevels
    ''' <summary>
    ''' Overwritten by ValidateLicense from the license, and forced to 2 whenever local-only sources
    ''' are in effect.
    ''' </summary>
    Private eAllowedDataSources As Integer = 20 '2021.01.07 - Defaulting to 20 Sources which should be plenty.
    Public bFromInsideEngine As Boolean = False

#Region "Enums for License Data"
    Private Enum LicenseTypes
        SuperLicense = -1
        DataServEngine = 1
        DrameLix = 2
    End Enum
    Private Enum NotificationLicenseLevels
        LocalOnly = 0
        Multiple = 1
        LocalOnly_WithDSE3 = 2
    End Enum

#End Region

    Public ReadOnly Property NumberofAllowedDatasources As Integer
        Get
            ' Caps the count and stores the cap. For example, a license giving 35 sources reports
            ' 20.
            If eAllowedDataSources > 20 Then
                eAllowedDataSources = 20
            End If
            Return eAllowedDataSources
        End Get
    End Property

    Public Sub New()
        ' On a failed license, the instance still exists, but DataSourceManager is killed and the
        ' info settings below are skipped.
        If Not ValidateLicense() Then
            CloseAndDispose()
            Exit Sub
        End If

        DrameLix_Info.getInstance().MainForm = Nothing
        DrameLix_Info.getInstance().DebugMode = True

    End Sub

    ''' <summary>
    ''' Meant to run after construction, because LoadConfiguration branches on the license level
    ''' that ValidateLicense set.
    ''' </summary>
    Public Sub SetConfigAndLoad(Optional ByVal datapath As String = "CONFIG\")
        CONFIG_DIRECTORY = datapath
        LoadConfiguration()
    End Sub

    Private Sub LoadConfiguration()
        If Not IO.Directory.Exists(CONFIG_DIRECTORY) Then IO.Directory.CreateDirectory(CONFIG_DIRECTORY)
        For Each fname In Directory.GetFiles(CONFIG_DIRECTORY) 'Load Data Sources First
            ' GetFiles returns paths prefixed with the directory, so stripping it leaves the bare
            ' file name that the cases below match.
            Dim fn As String = fname.Replace(CONFIG_DIRECTORY, "")
            Select Case fn
                Case "DataSources.encrypted"
                    Dim ds As New System.Data.DataSet("DataSources")
                    ' Schemas are read by relative name from the process working directory, not
                    ' from CONFIG_DIRECTORY. These are the files the shared SaveConfiguration
                    ' writes.
                    ds.ReadXmlSchema("DataSources.xsd")
                    Using fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
                        Using ms As MemoryStream = SecurityManager.Decrypt(CType(fs, Stream), True)
                            ms.Position = 0
                            ds.ReadXml(ms)
                            ' Only a Multiple license, which includes any SuperLicense, loads
                            ' saved sources unchanged.
                            If eLicenseLevel = NotificationLicenseLevels.Multiple Then 'Remote Sources
                                DataSourceManager.getInstance.LoadSources(ds) 'DataSources
                            Else
                                If ds.Tables.Contains("DataSource") Then
                                    ' Any other level accepts the saved file only if it has
                                    ' exactly two rows, one named Local_DSE and one named
                                    ' Local_DB. For example, three rows, or two rows with another
                                    ' name, are discarded for the built-in local pair.
                                    If ds.Tables("DataSource").Rows.Count = 2 Then
                                        If ds.Tables("DataSource").Select("Name = 'Local_DSE'").Count = 1 AndAlso ds.Tables("DataSource").Select("Name = 'Local_DB'").Count = 1 Then
                                            ' Applies the local-only limit that the property
                                            ' reports.
                                            eAllowedDataSources = 2
                                            DataSourceManager.getInstance.LoadSources(ds) 'DataSources
                                        Else
                                            LoadLocalOnlyDataSources()
                                        End If
                                    Else
                                        LoadLocalOnlyDataSources()
                                    End If
                                Else
                                    LoadLocalOnlyDataSources()
                                End If
                            End If
                        End Using
                    End Using
                Case "Rules.encrypted"
                    Dim ds As New System.Data.DataSet("NotificationRules")
                    ds.ReadXmlSchema("Rules.xsd")
                    Using fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
                        Using ms As MemoryStream = SecurityManager.Decrypt(CType(fs, Stream), True)
                            ms.Position = 0
                            ds.ReadXml(ms)
                            DataSourceManager.getInstance.LoadRules(ds) 'NotificationRules
                        End Using
                    End Using
                Case "DataSources.xml"
                    Dim ds As New System.Data.DataSet("DataSources")
                    ds.ReadXmlSchema("DataSources.xsd")
                    ds.ReadXml(fname)
                    DataSourceManager.getInstance.LoadSources(ds) 'DataSources
                Case "Rules.xml"
                    Dim ds As New System.Data.DataSet("NotificationRules")
                    ds.ReadXmlSchema("Rules.xsd")
                    ds.ReadXml(fname)
                    DataSourceManager.getInstance.LoadRules(ds) 'NotificationRules
                Case "Aliases.xml"
                    Dim ds As New System.Data.DataSet("NotificationRules")
                    ds.ReadXmlSchema("Aliases.xsd")
                    ds.ReadXml(fname)
                    DataSourceManager.getInstance.LoadAliases(ds) 'NotificationRules
                Case "Aliases.encrypted"
                    Dim ds As New System.Data.DataSet("NotificationRules")
                    ' Unlike the other cases, no schema is read first, so ReadXml takes its table
                    ' structure from the decrypted XML itself.
                    Using fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
                        Using ms As MemoryStream = SecurityManager.Decrypt(CType(fs, Stream), True)
                            ms.Position = 0
                            ds.ReadXml(ms)
                            DataSourceManager.getInstance.LoadAliases(ds) 'NotificationRules
                        End Using
                    End Using
            End Select
        Next
        'Check to see if the Data Source file was present, if the file is not present, then we will assume local sources only.
        If Directory.GetFiles(CONFIG_DIRECTORY).Contains(Path.Combine(CONFIG_DIRECTORY, "DataSources.encrypted")) = False Then
            If Not eLicenseLevel = NotificationLicenseLevels.Multiple Then 'Remote Sources
                LoadLocalOnlyDataSources()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a two-row DataSource table in memory and loads it in place of any saved sources,
    ''' restricting the count to 2.
    ''' </summary>
    Private Sub LoadLocalOnlyDataSources()
        eAllowedDataSources = 2
        Dim ds As New System.Data.DataSet("Sources")
        Dim dtDataSource As New DataTable("DataSource")
        dtDataSource.Columns.Add("Name")
        dtDataSource.Columns.Add("Type")
        dtDataSource.Columns.Add("Description")
        dtDataSource.Columns.Add("Host")
        dtDataSource.Columns.Add("Port")
        dtDataSource.Columns.Add("ConnectionString")
        dtDataSource.Columns.Add("UpdatePeriod")

        Dim drLocalDSE As DataRow = dtDataSource.NewRow
        ' LocalOnly uses a DSE2_5 source on port 80, and LocalOnly_WithDSE3 uses a DSE3 source on
        ' port 19336. At any other level this row keeps only empty fields but is still added.
        If eLicenseLevel = NotificationLicenseLevels.LocalOnly Then
            drLocalDSE.SetField(Of String)("Name", "Local_DSE")
            drLocalDSE.SetField(Of Integer)("Type", DataSource.SourceType.DSE2_5)
            drLocalDSE.SetField(Of String)("Description", "Connection to local machine PLC")
            drLocalDSE.SetField(Of String)("Host", "localhost")
            drLocalDSE.SetField(Of Integer)("Port", 80)
        ElseIf eLicenseLevel = NotificationLicenseLevels.LocalOnly_WithDSE3 Then
            drLocalDSE.SetField(Of String)("Name", "Local_DSE")
            drLocalDSE.SetField(Of Integer)("Type", DataSource.SourceType.DSE3)
            drLocalDSE.SetField(Of String)("Description", "Connection to local machine PLC")
            drLocalDSE.SetField(Of String)("Host", "localhost")
            drLocalDSE.SetField(Of Integer)("Port", 19336)
        End If

        Dim drLocalDB As DataRow = dtDataSource.NewRow
        drLocalDB.SetField(Of String)("Name", "Local_DB")
        drLocalDB.SetField(Of Integer)("Type", DataSource.SourceType.MSSQL)
        drLocalDB.SetField(Of String)("Description", "Connection to local machine Database")
        drLocalDB.SetField(Of String)("ConnectionString", "database=DataServ;server=localhost;Application Name=DataServ.Net;Pwd=PASSWORD_PLACEHOLDER;User ID=cyretor")
        drLocalDB.SetField(Of Integer)("UpdatePeriod", 1000)

        dtDataSource.Rows.Add(drLocalDSE)
        dtDataSource.Rows.Add(drLocalDB)
        ds.Tables.Add(dtDataSource)
        DataSourceManager.getInstance.LoadSources(ds) 'DataSources
    End Sub

    ''' <summary>
    ''' Serialises the DataSet's XML, encrypts it, writes it to the configuration directory as fname
    ''' plus ".encrypted", and writes the schema alongside for LoadConfiguration to read. A Nothing
    ''' DataSet writes nothing.
    ''' </summary>
    Public Shared Sub SaveConfiguration(ByVal fname As String, ByVal ds As System.Data.DataSet)
        If Not IO.Directory.Exists(CONFIG_DIRECTORY) Then IO.Directory.CreateDirectory(CONFIG_DIRECTORY)
        If ds Is Nothing = False Then
            ' ASCII encoding turns any character outside ASCII into '?' before encryption.
            Using ms As New MemoryStream(Encoding.ASCII.GetBytes(ds.GetXml))
                Dim enc As MemoryStream
                enc = SecurityManager.Encrypt(ms, True)
                Using fs As New FileStream(CONFIG_DIRECTORY & fname & ".encrypted", FileMode.OpenOrCreate, FileAccess.Write)
                    ' OpenOrCreate keeps existing content, so truncating first stops a shorter
                    ' save from leaving old bytes at the end of the file.
                    fs.SetLength(0)
                    enc.Position = 0
                    enc.CopyTo(fs)
                    fs.Flush()
                End Using
                ms.Close()
                enc.Close()
            End Using
            ' Written to the working directory, where LoadConfiguration reads "DataSources.xsd"
            ' and "Rules.xsd" when fname is "DataSources" or "Rules".
            ds.WriteXmlSchema(fname & ".xsd")
        End If
    End Sub
    Private Sub SaveConfiguration()
        BeltadorMailManager.getInstance.Save()
    End Sub
    Private Sub CloseAndDispose()
        If DataSourceManager.Exists Then DataSourceManager.getInstance.Kill()
    End Sub
    ''' <summary>
    ''' Returns False after showing the license form when the file is missing, cannot be read as
    ''' XML, was issued for another machine, or is not a SuperLicense or DrameLix type. On success
    ''' it leaves the license type, level and source count in the instance fields.
    ''' </summary>
    Public Function ValidateLicense() As Boolean
        Dim fs As FileStream
        Dim ms As MemoryStream
        If Not File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License.lic")) Then
            Dim frm As New TormeMex.InvalidLicenseForm("", "")
            Dim md As New BeltadorMessaging.MessageDisplay("Notification Enabled but Unlicensed.",
                                                       "Please follow the directions on the next screen to resolve license issue.",
                                                       BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            frm.SetMessage("No License Present, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")
            frm.ShowDialog()
            Return False
        End If

        ' Existence was checked under the application base directory, but this relative path opens
        ' the file from the current working directory.
        fs = New FileStream("License.lic", FileMode.Open)
        ms = SecurityManager.Decrypt(fs, True)
        fs.Close()
        fs.Dispose()
        ms.Position = 0
        Dim LicenseData As New DataSet("DataServLicenses")
        Try
            LicenseData.ReadXml(ms)
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("Unable to Process License File: " & vbCrLf & "Message: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace, LogLevel.Severe, False)
            Dim frm As New TormeMex.InvalidLicenseForm("", "")
            Dim md As New BeltadorMessaging.MessageDisplay("Notification Enabled but Unlicensed.",
                                                       "Please follow the directions on the next screen to resolve license issue.",
                                                       BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            frm.SetMessage("Unable to Process License File. Please Contact Serv-I-Quip, Inc. Please Include the Local Serial Below.")
            frm.ShowDialog()
            Return False
        End Try

        Dim objlicserial As Object
        objlicserial = LicenseData.Tables("License").Rows(0).Item("SerialID")
        ' The license row's SerialID must equal the serial generated for this machine.
        If objlicserial <> SecurityManager.GenerateLocalSerial("") Then
            Dim frm As New TormeMex.InvalidLicenseForm("", "")
            Dim md As New BeltadorMessaging.MessageDisplay("Notification Enabled but Unlicensed.",
                                                       "Please follow the directions on the next screen to resolve license issue.",
                                                       BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            frm.SetMessage("License Not Valid for Current Machine, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")
            frm.ShowDialog()
            Return False
        End If

        ' Only the first License row is read. Its Type, Level and OtherInfo1 values are converted
        ' implicitly to the enums and the count.
        Dim ltype As LicenseTypes = LicenseData.Tables("License").Rows(0).Item("Type")
        Dim lLevel As NotificationLicenseLevels = LicenseData.Tables("License").Rows(0).Item("Level")
        Dim lSources As Integer = LicenseData.Tables("License").Rows(0).Item("OtherInfo1")
        ' These are stored before the type check, so they stay set even when the check below
        ' fails.
        eLicenseType = ltype
        eLicenseLevel = lLevel
        eAllowedDataSources = lSources
        'We are Super User
        If eLicenseType = LicenseTypes.SuperLicense Then
            eLicenseLevel = NotificationLicenseLevels.Multiple
            eAllowedDataSources = 20
        End If
        'Only Enabled Count If this is a Service License
        If Not (eLicenseType = LicenseTypes.SuperLicense Or eLicenseType = LicenseTypes.DrameLix) Then
            Dim frm As New TormeMex.InvalidLicenseForm("", "")
            Dim md As New BeltadorMessaging.MessageDisplay("Notification Enabled but Unlicensed.",
                                                       "Please follow the directions on the next screen to resolve license issue.",
                                                       BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            frm.SetMessage("License Not Valid for Current Application, Please Contact Serv-I-Quip, Inc. for Licensing Information. Include the Local Serial Below.")
            frm.ShowDialog()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Shows the current license type, level and capped source count in the license form. An
    ''' unknown type leaves the application text empty.
    ''' </summary>
    Private Sub LicensingInformationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        Dim frm As New TormeMex.InvalidLicenseForm("", "")
        Dim msg As String = ""
        Select Case eLicenseType
            Case LicenseTypes.SuperLicense
                msg = "All"
            Case LicenseTypes.DataServEngine
                msg = "DataServ Engine"
            Case LicenseTypes.DrameLix
                msg = "DrameLix"
        End Select
        Dim strLicensebyLevel As String = ""
        Select Case eLicenseLevel
            Case NotificationLicenseLevels.LocalOnly
                strLicensebyLevel = "Local Sources Only"
            Case NotificationLicenseLevels.Multiple
                strLicensebyLevel = "Remote Sources"
            Case NotificationLicenseLevels.LocalOnly_WithDSE3 'New Local to Engine Specific Level
                strLicensebyLevel = "Local Source Only (With a DSE 3.0 Engine)"
            Case Else
                strLicensebyLevel = "Un-Supported Level"
        End Select

        Dim md As New BeltadorMessaging.MessageDisplay("Notification Enabled but Unlicensed.",
                                                       "Please follow the directions on the next screen to resolve license issue.",
                                                       BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        frm.SetMessage("Application:" & msg & ", Level: " & strLicensebyLevel & ", Allowed Number of Sources: " & NumberofAllowedDatasources & ". Please Contact Serv-I-Quip, Inc. for More Licensing Options. Include the Local Serial Below.")
        frm.ShowDialog()
    End Sub
End Class
