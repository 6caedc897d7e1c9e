' Runs WelriVio's file upload model and admin upload view model against the engine that
' EngineFixture starts on a loopback port, shared by all tests in the class. Both models finish
' their work off the test thread, so every action is followed by WaitFor polling a flag or a count
' before the assertions. The tests share the fixture's folder, so a configuration saved by one
' test is on disk when another runs.
Imports System.IO
Imports AlveZa.Global
Imports AlveZa.Global.Models
Imports Xunit

''' <summary>The file upload window's model and the admin editor's view model, against the engine stand-in.</summary>
Public Class FileUploadTests
    Implements IClassFixture(Of EngineFixture)

    Private ReadOnly engine As EngineFixture

    Public Sub New(fixture As EngineFixture)
        engine = fixture
    End Sub

    ''' <summary>The models work on pool threads; waits up to 10 s for the condition.</summary>
    Friend Shared Sub WaitFor(condition As Func(Of Boolean))
        ' 200 tries 50 ms apart give the 10 s limit. On timeout it returns without failing and
        ' leaves the assertions after it to report the failure.
        For i As Integer = 1 To 200
            If condition() Then Return
            Threading.Thread.Sleep(50)
        Next
    End Sub

    <Fact>
    Public Sub StagedFiles_GoToTheRequestFolder_AreListedAndAcknowledged()
        Dim sLocal As String = Path.Combine(Path.GetTempPath(), "photo" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(sLocal, "photo")
        Dim fum As New WelriVio.FileUploadModel With {.Host = "127.0.0.1", .Port = engine.Port.ToString}
        fum.OriginalRequest = New FileUploadRequest("SN1", "%%SPECIAL::CONFIGURATIONDATAPATH%%Uploads", "", "TAGGROUP::Demo::TAG::Counter")
        ' After the request is set, waits for the listing of existing files to finish, so the
        ' count checked later comes from the upload.
        WaitFor(Function() Not fum.RefreshingExistingFiles)

        fum.UploadFiles.Add(sLocal)
        fum.UploadAllStagedFiles()
        ' Both are needed: the upload has finished and the new file is listed.
        WaitFor(Function() Not fum.UploadingFiles AndAlso fum.ExistingFiles.Count > 0)

        Assert.Empty(fum.ReportedErrors)
        Assert.Empty(fum.UploadFiles)
        Assert.Equal({Path.GetFileName(sLocal)}, fum.ExistingFiles.ToArray())
        ' The file lands under the fixture folder in Uploads and then the request's serial SN1,
        ' keeping its local name.
        Assert.Equal("photo", File.ReadAllText(Path.Combine(engine.Folder, "Uploads", "SN1", Path.GetFileName(sLocal))))
        Assert.True(fum.SendAcknowledge().Result)
        Dim sMessage As String = ""
        ' The acknowledgement sets the request's tag, and reading it back from the engine gives 1.
        Assert.Equal("1", Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", engine.Port.ToString, "TAGGROUP::Demo::TAG::Counter", sMessage))
        File.Delete(sLocal)
    End Sub

    <Fact>
    Public Sub AdminConfigurations_LoadFromTheEngine_AndAnAddedOneIsSavedThereOnClose()
        Dim vm As New WelriVio.AdminFileUploadViewModel()
        vm.Datapath = engine.Url & "%%SPECIAL::CONFIGURATIONDATAPATH%%"
        ' The configurations load in the background from Datapath, and one is expected from the
        ' sample data.
        WaitFor(Function() vm.Configurations.Count = 1)
        Assert.Equal("Unit Photos", vm.Configurations(0).Display)
        Assert.True(vm.Configurations(0).AllowUserInitiated)

        vm.AddConfigCommand.Execute(Nothing)
        ' True from OnClosing lets the close go ahead, and the added configuration is written to
        ' the fixture folder, which is read back below straight from disk.
        Assert.True(vm.OnClosing())

        Dim ds As DataSet = AlveZa.Files.ReadDataSet(AlveZa.Files.FILEUPLOADCONFIGURATION, AlveZa.Files.GetSchema(AlveZa.Files.FILEUPLOADCONFIGURATION), engine.Folder)
        Assert.Equal({"Unit Photos", "NewUpload"}, ds.Tables("FileUploadConfig").AsEnumerable().Select(Function(r) CStr(r("Display"))).ToArray())
        ' The existing row keeps its DefaultBrowsePath through the save.
        Assert.Equal("/tmp", ds.Tables("FileUploadConfig").Rows(0)("DefaultBrowsePath"))
    End Sub

    <Fact>
    Public Sub AdminConfigurations_DatapathSetAgain_ListsEachConfigurationOnce()
        ' Counts the rows on disk instead of assuming one, since the other test may already have
        ' saved an added configuration.
        Dim iRows As Integer = AlveZa.Files.ReadDataSet(AlveZa.Files.FILEUPLOADCONFIGURATION, AlveZa.Files.GetSchema(AlveZa.Files.FILEUPLOADCONFIGURATION), engine.Folder).Tables("FileUploadConfig").Rows.Count
        Dim vm As New WelriVio.AdminFileUploadViewModel()
        vm.Datapath = engine.Url & "%%SPECIAL::CONFIGURATIONDATAPATH%%"
        WaitFor(Function() vm.Configurations.Count = iRows)
        Dim iAdded As Integer = 0
        ' Counts only Add notifications raised after the first load. Interlocked is used because
        ' the handler can run off the test thread.
        AddHandler vm.Configurations.CollectionChanged, Sub(sender, e) If e.Action = Collections.Specialized.NotifyCollectionChangedAction.Add Then Threading.Interlocked.Increment(iAdded)

        ' Setting Datapath again reloads the list. Waiting for iRows adds and then checking Count
        ' shows the list was replaced, not appended to, which would give twice iRows.
        vm.Datapath = engine.Folder
        WaitFor(Function() iAdded = iRows)

        Assert.Equal(iRows, vm.Configurations.Count)
    End Sub

End Class
