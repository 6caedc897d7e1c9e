Imports System.IO

''' <summary>
''' Names of the configuration files, their schemas (Schemas\*.xsd, embedded) and reading and
''' writing them in a configuration folder or from an engine URL.
''' </summary>
Public NotInheritable Class Files
    Public Const CIRCUIT As String = "Circuit.xml"
    Public Const CUSTOMIZATIONS As String = "Customizations.xml"
    Public Const CYCLE As String = "Cycle.xml"
    Public Const ENVIRONMENT As String = "Environment.xml"
    Public Const FILEUPLOADCONFIGURATION As String = "FileUploadConfiguration.xml"
    Public Const FLOWMETER As String = "Flowmeter.xml"
    Public Const IDLOOKUPS As String = "IDLookups.xml"
    Public Const INFICON As String = "Inficon.xml"
    Public Const LEAKPROMPT As String = "LEAKPROMPT.XML"
    Public Const MODBUS As String = "modbus.xml"
    Public Const OUTPUTMAPPING As String = "OutputMapping.xml"
    Public Const PERIODICSYSTEMBACKUPS As String = "PeriodicSystemBackups.xml"
    Public Const PLC As String = "PLC.xml"
    Public Const PRINTLINK As String = "PrintLink.xml"
    Public Const RECIPE As String = "Recipe.xml"
    Public Const SCANNERCONFIG As String = "ScannerConfig.xml"
    Public Const SCREEN As String = "SCREEN.xml"
    Public Const TABLE As String = "Table.xml"
    Public Const TABLEANNOTATIONS As String = "DATASERVTABLEANNOTATIONS.XML"
    Public Const TAG As String = "Tag.xml"
    Public Const TAGGROUP As String = "TagGroup.xml"
    Public Const WATCHDOG As String = "Watchdog.xml"

    ''' <summary>
    ''' The XSD of a configuration file, or "" when none is known.
    ''' </summary>
    Public Shared Function GetSchema(ByVal sFile As String) As String
        Dim sResource As String = "Schemas." & Path.GetFileNameWithoutExtension(sFile) & ".xsd"
        Dim asm As Reflection.Assembly = GetType(Files).Assembly
        Dim sName As String = asm.GetManifestResourceNames().FirstOrDefault(Function(n) n.Equals(sResource, StringComparison.OrdinalIgnoreCase))
        If sName Is Nothing Then Return ""
        Using reader As New StreamReader(asm.GetManifestResourceStream(sName))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Reads sPath &amp; sFile (a folder or an engine URL) over the schema given. A file that
    ''' does not exist (locally, or that the engine answers 404 for) gives the schema's empty tables.
    ''' </summary>
    Public Shared Function ReadDataSet(ByVal sFile As String, ByVal sSchema As String, ByVal sPath As String) As DataSet
        Dim ds As New DataSet
        If Not String.IsNullOrEmpty(sSchema) Then ds.ReadXmlSchema(New StringReader(sSchema))
        If sPath.StartsWith("HTTP", StringComparison.OrdinalIgnoreCase) Then
            Try
                ds.ReadXml(sPath & sFile)
            Catch ex As Net.WebException When TryCast(ex.Response, Net.HttpWebResponse)?.StatusCode = Net.HttpStatusCode.NotFound
            End Try
        ElseIf File.Exists(sPath & sFile) Then
            ds.ReadXml(sPath & sFile)
        End If
        Return ds
    End Function

    Public Shared Function ReadLocalDataSet(ByVal sFile As String) As DataSet
        Return ReadDataSet(sFile, GetSchema(sFile), [Global].Configuration.ConfigurationDataPath)
    End Function

    Public Shared Sub WriteDataSet(ByVal sFile As String, ByVal sPath As String, ByVal ds As DataSet)
        ds.WriteXml(sPath & sFile)
    End Sub

    Public Shared Sub WriteLocalDataSet(ByVal sFile As String, ByVal ds As DataSet)
        WriteDataSet(sFile, [Global].Configuration.ConfigurationDataPath, ds)
    End Sub

    ''' <summary>
    ''' Writes the default scanner configuration, an incoming Serial and an incoming Model scan
    ''' item, to the configuration folder.
    ''' </summary>
    Public Shared Sub WriteScannerConfig()
        Dim ds As New DataSet
        ds.ReadXmlSchema(New StringReader(GetSchema(SCANNERCONFIG)))
        For Each sName As String In {"Serial", "Model"}
            Dim dr As DataRow = ds.Tables("ScanItem").NewRow
            dr("Name") = sName
            dr("Display") = sName
            dr("Type") = "Incoming"
            dr("Source") = ""
            dr("Start") = ""
            dr("Stop") = ""
            dr("Length") = ""
            dr("ShowManual") = False
            dr("EarlyScan") = False
            ds.Tables("ScanItem").Rows.Add(dr)
        Next
        WriteLocalDataSet(SCANNERCONFIG, ds)
    End Sub
End Class
