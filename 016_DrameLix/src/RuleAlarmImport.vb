' Loads a rule editor's configuration into DataSets, either from a local directory or from an HTTP
' base address, each time Datapath is assigned. RefreshData gets four encrypted files: it reads
' them directly from disk, or downloads them through GrabRemoteFiles and ReadRemoteFile. It then
' decrypts each file's bytes into a DataSet built from an inline schema, and also reads a plain
' IDLookups.xml. After loading, a copy of the rules DataSet is kept as a baseline; MeClosing and
' Save compare serialized XML against it to detect unsaved edits. Save writes the rules locally
' with a backup or sends them to the remote host. Any load failure ends in CloseForFailure, which
' sets ErrorClose so the closing handler skips the save check.
Imports System.IO
Imports TormeMex
''' <summary>
''' Acts as a form: the constructor calls InitializeComponent, the class closes itself with
''' Me.Close, and MeClosing handles its Closing event.
''' </summary>
Public Class RuleAlarmImport

    'Dataset for entire Rules
    Private sDatapath As String = ""
    Private dsRules As DataSet
    ''' <summary>
    ''' Baseline copy of dsRules, taken after a successful load or save. MeClosing and Save compare
    ''' GetXml of both sets to decide whether anything changed.
    ''' </summary>
    Private dsRules_Old As DataSet
    Private dsMail As DataSet
    Private dsDataSources As DataSet
    Private dsNotificationAliases As DataSet
    Private dsIDLookups As DataSet

    'rule file objects
    Private fileRule As AlveZa.BeltaDorFile
    Private fileMail As AlveZa.BeltaDorFile
    Private fileAlias As AlveZa.BeltaDorFile
    Private fileDataSources As AlveZa.BeltaDorFile

    ''' <summary>
    ''' These are set from the parsed URL when Datapath starts with HTTP. Save sends the remote
    ''' PutFile request to remoteHost and remotePort.
    ''' </summary>
    Private isRemote As Boolean = False
    Private remoteHost As String = "localhost"
    Private remotePort As Integer = 19336
    Private remotePath As String = ""

    ''' <summary>
    ''' Set by CloseForFailure before the form closes, so MeClosing returns without touching rule
    ''' DataSets that may never have been built.
    ''' </summary>
    Public ErrorClose As Boolean = False

    ''' <summary>
    ''' Assigning a path reloads every DataSet immediately. A bad path therefore closes the form
    ''' from inside the setter.
    ''' </summary>
    Public Property Datapath() As String
        Get
            Return sDatapath
        End Get
        Set(ByVal Value As String)
            sDatapath = Value
            RefreshData()
        End Set
    End Property

    ''' <summary>
    ''' Datapath is assigned after InitializeComponent, so the load and any failure message or close
    ''' happen once the form's components exist.
    ''' </summary>
    Public Sub New(ByVal datapath As String)
        InitializeComponent()
        Me.Datapath = datapath
    End Sub

    ''' <summary>
    ''' Fills the configuration DataSets from sDatapath. Failures are reported one at a time with a
    ''' message box and collected in Success rather than returned early, so every problem is shown
    ''' before the form closes.
    ''' </summary>
    Private Sub RefreshData()

        ' Starts True and only ever flips to False. The Finally block acts on its final value.
        Dim Success As Boolean = True

        Try

            Dim dsIDLookups As DataSet

            'make sure we check to see if this is remote
            If sDatapath.ToUpper.StartsWith("HTTP") Then
                Try
                    Dim url As New Uri(sDatapath)
                    isRemote = True
                    remoteHost = url.Host
                    remotePort = url.Port
                    remotePath = url.PathAndQuery
                    ' GrabRemoteFiles catches its own download errors without touching Success. A
                    ' missing remote file is caught later by the Nothing check on the four file
                    ' fields.
                    GrabRemoteFiles()
                Catch ex As Exception
                    MessageBox.Show(String.Format("Could not parse `{0}` for existing configuration.", sDatapath))
                    Success = False
                End Try
            Else
                ' Each of the four local files is loaded in its own Try, so one unreadable file
                ' does not stop the others from being attempted or reported.
                If IO.Directory.Exists(sDatapath) Then
                    Try
                        fileAlias = New AlveZa.BeltaDorFile(sDatapath + "Aliases.encrypted")
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Could not load `Aliases.encrypted` from local `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
                        Success = False
                    End Try
                    Try
                        fileDataSources = New AlveZa.BeltaDorFile(sDatapath + "DataSources.encrypted")
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Could not load `DataSources.encrypted` from local `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
                        Success = False
                    End Try
                    Try
                        fileMail = New AlveZa.BeltaDorFile(sDatapath + "MailConfiguration.encrypted")
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Could not load `MailConfiguration.encrypted` from local `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
                        Success = False
                    End Try
                    Try
                        fileRule = New AlveZa.BeltaDorFile(sDatapath + "Rules.encrypted")
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Could not load `Rules.encrypted` from local `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
                        Success = False
                    End Try
                Else
                    MessageBox.Show(String.Format("Cannot Load `{0}` Directory.", sDatapath))
                    Success = False
                End If
            End If

            ' All four files must be present before any DataSet is built; otherwise the decryption
            ' steps are skipped entirely.
            If fileRule Is Nothing OrElse fileAlias Is Nothing OrElse fileDataSources Is Nothing OrElse fileMail Is Nothing Then
                Success = False
            Else
                Dim stream As IO.Stream

                'setup new dataset with columns for our table
                Try
                    dsRules = New DataSet

                    ' The schema is read before the data so the table and all its string columns
                    ' exist even when the decrypted XML holds no rule rows.
                    dsRules.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""Rules"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""Rules"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""DrameLixRule"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Rule"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""OneShot"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Message"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Addresses"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Enabled"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""MailServer"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Description"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Type"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""BasicOptionType"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""OptionValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

                    ' The file bytes are wrapped in a memory stream and passed through
                    ' SecurityManager.Decrypt before ReadXml parses them against the schema above.
                    stream = New IO.MemoryStream(fileRule.FileBytes)
                    dsRules.ReadXml(SecurityManager.Decrypt(stream, True))

                    ' Taken only after the rules parse successfully, so the baseline matches
                    ' exactly what was loaded.
                    dsRules_Old = dsRules.Copy

                Catch ex As Exception
                    MessageBox.Show(String.Format("Could not populate `Rules` Dataset.{0} Ex: {1}.", vbNewLine, ex.Message))
                    Success = False
                End Try

                Try
                    dsNotificationAliases = New DataSet
                    ' Aliases are stored as key/value rows in a single KVP table.
                    dsNotificationAliases.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""Aliases"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""Aliases"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""KVP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""key"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""value"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

                    stream = New IO.MemoryStream(fileAlias.FileBytes)
                    dsNotificationAliases.ReadXml(SecurityManager.Decrypt(stream, True))
                Catch ex As Exception
                    MessageBox.Show(String.Format("Could not populate `Aliases` Dataset.{0} Ex: {1}.", vbNewLine, ex.Message))
                    Success = False
                End Try

                Try
                    dsMail = New DataSet

                    ' This schema defines three tables in one DataSet: Servers, AddressGroups and
                    ' MailSettings, each made of string columns.
                    dsMail.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""MailConfiguration"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""MailConfiguration"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""Servers"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Host"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Port"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Credentials"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""username"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""password"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""FromAddress"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=""AddressGroups"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Addresses"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=""MailSettings"">          <xs:complexType>            <xs:sequence>              <xs:element name=""DefaultServer"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultSendToAddress"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Company"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Machine"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultSubjectBase"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultFooterBase"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))
                    stream = New IO.MemoryStream(fileMail.FileBytes)
                    dsMail.ReadXml(SecurityManager.Decrypt(stream, True))
                Catch ex As Exception
                    MessageBox.Show(String.Format("Could not populate `Mail` Dataset.{0} Ex: {1}.", vbNewLine, ex.Message))
                    Success = False
                End Try

                Try
                    dsDataSources = New DataSet
                    ' Data source rows keep Port and UpdatePeriod as strings, like every other
                    ' column in these schemas.
                    dsDataSources.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""Sources"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""Sources"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""DataSource"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Type"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Description"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Host"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Port"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""ConnectionString"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""UpdatePeriod"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

                    stream = New IO.MemoryStream(fileDataSources.FileBytes)
                    dsDataSources.ReadXml(SecurityManager.Decrypt(stream, True))
                Catch ex As Exception
                    MessageBox.Show(String.Format("Could not populate `DataSources` Dataset.{0} Ex: {1}.", vbNewLine, ex.Message))
                    Success = False
                End Try
            End If

            ' IDLookups is plain XML, not encrypted. It is read whatever the result of the
            ' encrypted loads, from the same sDatapath prefix.
            dsIDLookups = New DataSet()
            ' The schema nests LOOKUPLIST under ROOT. ITEM entries carry a decimal value and int
            ' colors, and isDefault and isSubmitable default to false and true when absent.
            dsIDLookups.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

            Try
                dsIDLookups.ReadXml(sDatapath + "IDLookups.xml")
            Catch ex As Exception
                MessageBox.Show(String.Format("Could not populate `IDLookups` Dataset.{0} Ex: {1}.", vbNewLine, ex.Message))
                Success = False
            End Try

        Catch ex As Exception
            MessageBox.Show(String.Format("Failed to Refresh Data.{0}Ex: {1}.", vbNewLine, ex.Message))
            Success = False
        Finally
            ' Running from Finally means a failure recorded anywhere above, including in the outer
            ' Catch, ends in CloseForFailure.
            If Not Success Then
                CloseForFailure()

            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reuses a single WebClient for all four downloads. Each download has its own Try, so one
    ''' failure still lets the rest be fetched.
    ''' </summary>
    Private Sub GrabRemoteFiles()
        Using client As New Net.WebClient()

            Try
                fileAlias = ReadRemoteFile(client, sDatapath + "Aliases.encrypted")
            Catch ex As Exception
                MessageBox.Show(String.Format("Could not load `Aliases.encrypted` from remote `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
            End Try
            Try
                fileDataSources = ReadRemoteFile(client, sDatapath + "DataSources.encrypted")
            Catch ex As Exception
                MessageBox.Show(String.Format("Could not load `DataSources.encrypted` from remote `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
            End Try
            Try
                fileMail = ReadRemoteFile(client, sDatapath + "MailConfiguration.encrypted")
            Catch ex As Exception
                MessageBox.Show(String.Format("Could not load `MailConfiguration.encrypted` from remote `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
            End Try
            Try
                fileRule = ReadRemoteFile(client, sDatapath + "Rules.encrypted")
            Catch ex As Exception
                MessageBox.Show(String.Format("Could not load `Rules.encrypted` from remote `{0}`.{1}Ex: {2}", sDatapath, vbNewLine, ex.Message))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' ErrorClose is tested first, and OrElse short-circuits, so after a failed load GetXml is
    ''' never called on DataSets that may be Nothing.
    ''' </summary>
    Private Sub MeClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        'if the in-memory data is different from what was originally read in, ask to save it
        If ErrorClose OrElse dsRules.GetXml().Equals(dsRules_Old.GetXml) Then Return

        ' Closing is never cancelled: Yes saves first, and No lets the form close and discards the
        ' edits.
        If MessageBox.Show(Me, "Changes have been made that have not been saved, would you like to save before exiting the editor?", "Save Before Exiting", _
                            MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Save()
        End If

    End Sub

    ''' <summary>
    ''' Persists dsRules when its XML differs from the baseline. On success the baseline is
    ''' replaced, so a later close does not prompt again.
    ''' </summary>
    Private Sub Save()
        'do the save call here,
        If dsRules.GetXml().Equals(dsRules_Old.GetXml) Then Return

        Try
            ' SecurityManager.SaveEncryptedXML is given the name "Rules" and the temp directory.
            ' tempFile is the path the code expects that call to produce.
            Dim tempdir As String = IO.Path.GetTempPath()
            Dim tempFile As String = IO.Path.Combine(tempdir, "Rules.encrypted")
            SecurityManager.SaveEncryptedXML(dsRules, "Rules", tempdir)
            ' Reading the written file back gives its encrypted bytes, which both branches below
            ' send or store.
            Dim file As New AlveZa.BeltaDorFile(tempFile)
            If sDatapath.ToUpper.StartsWith("HTTP") Then
                ' Name is set explicitly because the object was built from a temp-directory path.
                file.Name = "Rules.encrypted"
                Dim data As New DataSet()
                Try
                    ' The serialized file is sent as a Base64 PutFile request to the remote host.
                    ' The response comes back as a DataSet whose first row carries ResponseStatus
                    ' and ObjectData.
                    data.ReadBeltadorEngineXML(remoteHost, remotePort, "PutFile?File=" + AlveZa.Global.Functions.SerializeToBase64(file), 0)
                    'look and see if we got success back
                    If data.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        dsRules_Old = dsRules.Copy()
                    Else
                        MsgBox("Failed to write Notification Rules Dataset: " & data.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, Title:="Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Notification Rules Dataset: " + ex.Message, MsgBoxStyle.Exclamation, Title:="Write Failure")
                    'failed
                End Try
            Else
                Try
                    ' If this throws, Return skips both the baseline update and the temp file
                    ' deletion below.
                    AlveZa.Global.Functions.WriteFileWithBackup(sDatapath, "Rules.encrypted", file.FileBytes)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Notification Rules Data: " + ex.Message + vbNewLine + vbNewLine + ex.StackTrace)
                    Return
                End Try

                ' When both in-process components exist, the rules just written are reloaded from
                ' disk and handed to DataSourceManager, so the running instance sees the same
                ' rules that were stored.
                If DrameLixNestedHandler.Exists() AndAlso DataSourceManager.Exists() Then
                    'refresh in memory version
                    Dim ds As New DataSet
                    ds.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""Rules"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""Rules"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""DrameLixRule"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Rule"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""OneShot"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Message"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Addresses"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Enabled"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""MailServer"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Description"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Type"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""BasicOptionType"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""OptionValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

                    ' The saved file is read back from sDatapath rather than reusing dsRules, so
                    ' the loaded rules are exactly what the write produced.
                    SecurityManager.ReadEncryptedXML(ds, file.Name, sDatapath)

                    DataSourceManager.getInstance().LoadRules(ds)
                End If

                ' The local branch reaches this line only after the write succeeded.
                dsRules_Old = dsRules.Copy
            End If

            'delete file
            Try
                ' Errors while deleting the temp file are ignored so they cannot hide a save that
                ' succeeded.
                IO.File.Delete(tempFile)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Reached when encrypting to the temp directory or reading the temp file fails. The
            ' baseline stays unchanged in that case.
            MsgBox(String.Format("Error saving Notification Rules.{0}Ex: {1}", vbNewLine, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Downloads one remote file to a temp file and reads it; the temp file is deleted either way
    ''' (BeltaDorFile reads the whole file when made).
    ''' </summary>
    Private Function ReadRemoteFile(ByVal client As Net.WebClient, ByVal url As String) As AlveZa.BeltaDorFile
        ' GetTempFileName creates an empty file with a unique name, and DownloadFile then
        ' overwrites it. A failed download throws to the caller after the Finally block below has
        ' deleted the file.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            client.DownloadFile(url, file)
            Return New AlveZa.BeltaDorFile(file)
        Finally
            Try
                IO.File.Delete(file)
            Catch ex As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' ErrorClose is set before Close so that MeClosing, triggered by Close, returns at once
    ''' without comparing rules or offering to save.
    ''' </summary>
    Private Sub CloseForFailure()
        MessageBox.Show("Something went wrong and closing to prevent data corruption.")
        ErrorClose = True
        Me.Close()
    End Sub


End Class
