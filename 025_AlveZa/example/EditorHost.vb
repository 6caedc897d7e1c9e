Imports System.IO
Imports System.Linq.Expressions
Imports System.Reflection

''' <summary>
''' Does the engine's part for one administration editor: creates it by name, gives it the data
''' path and its datasets read from there, and writes its datasets back to their files when it
''' raises its ..._Dataset_Accepted event.
''' </summary>
Public Class EditorHost
    ''' <summary>
    ''' The file of each dataset property (the file its editor saves); any other XDataset property
    ''' reads X.xml.
    ''' </summary>
    Private Shared ReadOnly DatasetFiles As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"EnvironmentDataSet", AlveZa.Files.ENVIRONMENT}, {"FileTemplates", "FileTemplate.xml"}, {"FlowMeterDataSet", AlveZa.Files.FLOWMETER},
        {"IDLookupDataset", AlveZa.Files.IDLOOKUPS}, {"LayoutDataset", "PrintLayout.xml"}, {"ScannerDataset", AlveZa.Files.SCANNERCONFIG},
        {"TaglistDataset", AlveZa.Files.TAG}, {"TaskDataSet", "ScheduledTask.xml"}, {"StreamSampleDataset", "StreamSampling.xml"},
        {"dsCustoms", AlveZa.Files.CUSTOMIZATIONS}, {"Data", "AutoStart.xml"}}

    Public ReadOnly Property Editor As Form
    Public ReadOnly Property DataPath As String
    Private ReadOnly datasets As New List(Of KeyValuePair(Of PropertyInfo, String))

    Public Sub New(ByVal sEditor As String, ByVal sPath As String)
        Dim bRemote As Boolean = sPath.StartsWith("HTTP", StringComparison.OrdinalIgnoreCase)
        If bRemote Then
            DataPath = If(sPath.EndsWith("/") OrElse sPath.EndsWith("%%"), sPath, sPath & "/")
        Else
            DataPath = Path.GetFullPath(sPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            ' The editors' own reads of the configuration folder (ReadLocalDataSet) go to this folder too.
            AlveZa.Global.Args.Mappings("XMLPATH") = DataPath
            AlveZa.Global.Configuration.ClearDataPath()
        End If

        Dim tEditor As Type = GetType(AlveZa.AdministrationCircuit).Assembly.GetType("AlveZa." & sEditor, True, True)
        ' An editor that takes its data path when made (New(path)) gets it there.
        Dim ctorPath As ConstructorInfo = tEditor.GetConstructor({GetType(String)})
        Editor = CType(If(ctorPath IsNot Nothing, ctorPath.Invoke({DataPath}), Activator.CreateInstance(tEditor)), Form)
        tEditor.GetProperty("DataPath")?.SetValue(Editor, DataPath)
        ' An editor that takes its path and dataset in public fields (sDataPath, dsCustoms...) gets them
        ' there; it writes its file itself.
        For Each f As FieldInfo In tEditor.GetFields()
            Dim sFile As String = Nothing
            If f.Name.EndsWith("DataPath", StringComparison.OrdinalIgnoreCase) AndAlso f.FieldType.IsAssignableFrom(GetType(String)) Then
                f.SetValue(Editor, DataPath)
            ElseIf f.FieldType Is GetType(DataSet) AndAlso DatasetFiles.TryGetValue(f.Name, sFile) Then
                f.SetValue(Editor, AlveZa.Files.ReadDataSet(sFile, AlveZa.Files.GetSchema(sFile), DataPath))
            End If
        Next

        For Each p As PropertyInfo In tEditor.GetProperties()
            If p.PropertyType IsNot GetType(DataSet) OrElse Not p.CanWrite OrElse p.GetIndexParameters.Length > 0 Then Continue For
            Dim sFile As String = Nothing
            If Not DatasetFiles.TryGetValue(p.Name, sFile) Then
                If Not p.Name.EndsWith("Dataset", StringComparison.OrdinalIgnoreCase) Then Continue For
                sFile = p.Name.Substring(0, p.Name.Length - "Dataset".Length) & ".xml"
            End If
            p.SetValue(Editor, AlveZa.Files.ReadDataSet(sFile, AlveZa.Files.GetSchema(sFile), DataPath))
            datasets.Add(New KeyValuePair(Of PropertyInfo, String)(p, sFile))
        Next

        ' The editors shown through their DisplayForm get their datasets there; each writes its file itself.
        Dim Read = Function(sFile As String) AlveZa.Files.ReadDataSet(sFile, AlveZa.Files.GetSchema(sFile), DataPath)
        Select Case True
            Case TypeOf Editor Is AlveZa.AdministrationWatchdog
                CType(Editor, AlveZa.AdministrationWatchdog).DisplayForm(Read(AlveZa.Files.WATCHDOG), Read(AlveZa.Files.SCANNERCONFIG), Read(AlveZa.Files.TABLE))
            Case TypeOf Editor Is AlveZa.SystemCollection
                CType(Editor, AlveZa.SystemCollection).DisplayForm(Read("System.xml"), DataPath, "System.xml", DataPath & "RecipeScreen.xaml")
            Case TypeOf Editor Is AlveZa.DataDump
                ' The data dump reads from the engine on this machine at the URL's port.
                CType(Editor, AlveZa.DataDump).DisplayForm(If(bRemote, New Uri(DataPath).Port, 19336))
        End Select

        ' Each ..._Dataset_Accepted event gets a handler of its own delegate type that calls WriteBack.
        For Each ev As EventInfo In tEditor.GetEvents()
            If Not ev.Name.EndsWith("_Dataset_Accepted") Then Continue For
            Dim args = ev.EventHandlerType.GetMethod("Invoke").GetParameters.Select(Function(pi) Expression.Parameter(pi.ParameterType)).ToArray
            Dim body = Expression.Call(Expression.Constant(Me), GetType(EditorHost).GetMethod(NameOf(WriteBack)), Expression.NewArrayInit(GetType(DataSet), args.Where(Function(a) a.Type Is GetType(DataSet))))
            ev.AddEventHandler(Editor, Expression.Lambda(ev.EventHandlerType, body, args).Compile())
        Next
    End Sub

    ''' <summary>
    ''' Writes the datasets the event hands over (else the editor's own of that kind) to their files
    ''' in a local data folder. On the engine's URL the editor has already put the file to the
    ''' engine itself.
    ''' </summary>
    Public Sub WriteBack(ByVal accepted As DataSet())
        If DataPath.StartsWith("HTTP", StringComparison.OrdinalIgnoreCase) Then Exit Sub
        For Each kv In datasets
            Dim ds As DataSet = CType(kv.Key.GetValue(Editor), DataSet)
            ds = If(accepted.FirstOrDefault(Function(a) a.DataSetName = ds.DataSetName), ds)
            ds.WriteXml(DataPath & kv.Value)
            Console.WriteLine("Accepted: wrote " & DataPath & kv.Value)
        Next
    End Sub
End Class
