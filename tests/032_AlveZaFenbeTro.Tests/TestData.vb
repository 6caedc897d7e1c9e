Imports System.IO
Imports AlveZa.Global

''' <summary>Test folders, the test Table.xml and rows for its Part table.</summary>
Public Module TestData
    Public ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data") & Path.DirectorySeparatorChar

    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fenbetro" & Guid.NewGuid.ToString("N"))).FullName & Path.DirectorySeparatorChar
    End Function

    Public Function TableSet() As DataSet
        Return Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), DataFolder)
    End Function

    ''' <summary>The Part table, stored as storage with connection string.</summary>
    Public Function PartTable(storage As Table.DataStoreType, connection As String) As Table
        Dim ds As DataSet = TableSet()
        Dim dr As DataRow = ds.Tables("Table").Select("Name='Part'")(0)
        dr("StorageType") = storage
        dr("ConnectionString") = connection
        Return New Table(dr, ds.Tables("Field").Select("Table_Id=" & dr("Table_Id")), ds.Tables("KeyField").Select("Table_Id=" & dr("Table_Id")))
    End Function

    Public Function PartRow(t As Table, serial As String, model As String, weight As Double, code As Integer, made As Date) As DataRow
        Dim dt As DataTable = t.ToDataTable()
        Return dt.Rows.Add(Nothing, serial, model, weight, code, made)
    End Function

    ''' <summary>Points ConfigurationDataPath at a new folder holding the test Table.xml.</summary>
    Public Function UseConfigurationFolder() As String
        Dim dir As String = NewFolder()
        File.Copy(DataFolder & Files.TABLE, dir & Files.TABLE)
        Args.Mappings("XMLPATH") = dir
        Configuration.ClearDataPath()
        Return dir
    End Function

    ''' <summary>
    ''' Runs action on this thread, answering each modal window it shows: answer fills it (and has it closed) when it
    ''' returns True, otherwise the window is closed. Returns each window's caption and texts.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso seen.Add(x)).ToList()
                                           texts.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                                           If answer Is Nothing OrElse Not answer(f) Then f.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Public Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private engineFolder As String

    ''' <summary>
    ''' The engine stand-in on 127.0.0.1:19336 (the port the screens name), serving a copy of Data. It runs as its
    ''' own process from its own folder, as the engine does: beside this part it would read the criteria as this
    ''' part's types.
    ''' </summary>
    Public Function EngineData() As String
        If engineFolder Is Nothing Then
            engineFolder = NewFolder()
            For Each f As String In Directory.GetFiles(DataFolder)
                File.Copy(f, engineFolder & Path.GetFileName(f))
            Next
            Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Engine/bin/Debug/net48/EngineStandIn.exe"))
            Dim start As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, $"""{exe}"" --port 19336 --data ""{engineFolder}""") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Dim engine As Process = Process.Start(start)
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() engine.Kill()
            engine.BeginOutputReadLine()
            engine.BeginErrorReadLine()
            For i As Integer = 1 To 100
                Try
                    Using c As New Net.Sockets.TcpClient("127.0.0.1", 19336)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End If
        Return engineFolder
    End Function

    ''' <summary>A System.xml row naming the engine stand-in.</summary>
    Public Function EngineSystem() As DataRow
        Dim dt As New DataTable("SYSTEM")
        For Each c As String In {"Display", "SIQSerial", "HostName", "IP", "ListenPort", "SystemType"}
            dt.Columns.Add(c)
        Next
        Return dt.Rows.Add("Engine stand-in", "S1111111", "127.0.0.1", "127.0.0.1", "19336", "Engine")
    End Function

    ''' <summary>A Friend control or menu item of a form (designer fields are Friend).</summary>
    Public Function Part(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(owner), T)
    End Function
End Module
