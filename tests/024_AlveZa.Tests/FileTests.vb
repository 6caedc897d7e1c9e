' Exercises the file helpers on disk: backup-on-write, pruning of the Backup subfolder, existence
' checks, the working Data folder, zip packing, time-stamped names, and schema-driven DataSet
' reads and writes. Each test asserts on the files left in its own temporary folder.
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports AlveZa.Global
Imports Xunit

Public Class FileTests
    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test gets its own uniquely named folder;
    ''' the trailing separator lets file names be appended directly.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "alveza" & Guid.NewGuid.ToString("N"))).FullName & Path.DirectorySeparatorChar

    <Fact>
    Public Sub WriteFileWithBackup_MovesTheOldFileToBackup()
        ' The first write has nothing to back up, and the second moves byte 1 into Backup, so
        ' exactly one backup results.
        Functions.WriteFileWithBackup(dir, "Tag.xml", {1})
        Functions.WriteFileWithBackup(dir, "Tag.xml", {2})
        Assert.Equal({CByte(2)}, File.ReadAllBytes(dir & "Tag.xml"))
        Dim backups() As String = Directory.GetFiles(dir & "Backup")
        Assert.Single(backups)
        Assert.Equal({CByte(1)}, File.ReadAllBytes(backups(0)))
    End Sub

    <Fact>
    Public Sub WriteDatasetWithBackup_WritesNewAndBacksUpOld()
        Dim dsOld As New DataSet("OLD"), dsNew As New DataSet("NEW")
        Functions.WriteDatasetWithBackup(dir, "Cycle.xml", dsNew, dsOld)
        ' A DataSet's name becomes its XML root element, so <NEW and <OLD show which file got
        ' which dataset.
        Assert.Contains("<NEW", File.ReadAllText(dir & "Cycle.xml"))
        Assert.Contains("<OLD", File.ReadAllText(Directory.GetFiles(dir & "Backup")(0)))
    End Sub

    <Fact>
    Public Sub PruneBackups_KeepsTheFiveNewestOfThatFile()
        Directory.CreateDirectory(dir & "Backup")
        For i As Integer = 1 To 7
            File.WriteAllText(dir & "Backup" & Path.DirectorySeparatorChar & $"Tag.{i}.xml", "")
            File.SetCreationTime(dir & "Backup" & Path.DirectorySeparatorChar & $"Tag.{i}.xml", Now.AddMinutes(i))
        Next
        File.WriteAllText(dir & "Backup" & Path.DirectorySeparatorChar & "Cycle.1.xml", "")
        Functions.PruneBackups(dir, "Tag.xml")
        ' Creation times rise with i, so pruning to five drops Tag.1 and Tag.2; the five kept plus
        ' Cycle.1.xml, a backup of another file, make 6.
        Assert.Equal(6, Directory.GetFiles(dir & "Backup").Length)
        Assert.False(File.Exists(dir & "Backup" & Path.DirectorySeparatorChar & "Tag.1.xml"))
    End Sub

    <Fact>
    Public Sub UNCExists_AnswersForFilesAndFolders()
        File.WriteAllText(dir & "a.txt", "")
        Assert.True(Functions.UNCFileExists(dir & "a.txt"))
        Assert.False(Functions.UNCFileExists(dir & "b.txt"))
        Assert.True(Functions.UNCDirectoryExists(dir))
    End Sub

    <Fact>
    Public Sub WorkingDataDirectory_IsAHiddenDataFolderBesideTheProgram()
        Dim sExpected As String = Path.Combine(Directory.GetParent(Application.StartupPath).FullName, "Data")
        Dim bExisted As Boolean = Directory.Exists(sExpected)
        Assert.Equal(sExpected, Functions.GetWorkingDataDirectory())
        Assert.True(Directory.Exists(sExpected))
        ' The folder is removed only if this test created it.
        If Not bExisted Then Directory.Delete(sExpected)
    End Sub

    <Fact>
    Public Sub ZipArchive_TakesTheFolderFilesUnderTheBasePath()
        File.WriteAllText(dir & "a.txt", "A")
        File.WriteAllText(dir & "b.txt", "B")
        Using ms As New MemoryStream()
            ' leaveOpen keeps the MemoryStream readable after the archive is disposed, which is
            ' when the archive finishes writing.
            Using za As New ZipArchive(ms, ZipArchiveMode.Create, True)
                Functions.AddFilesToZipArchive(za, dir, "Config\", False)
            End Using
            Using za As New ZipArchive(New MemoryStream(ms.ToArray()))
                ' Entries use forward slashes even though the base path has a backslash; sorting
                ' makes the check ignore entry order.
                Assert.Equal({"Config/a.txt", "Config/b.txt"}, za.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TimeStampFileName_PutsASortDateBeforeTheExtension()
        ' Fixed-width date and time fields make these names sort by time as plain strings.
        Assert.Matches(New Regex("^Tag\.\d{4}-\d{2}-\d{2}-\d{2}-\d{2}-\d{2}\.xml$"), Functions.TimeStampFileName("Tag.xml"))
    End Sub

    <Fact>
    Public Sub Files_ReadDataSet_GivesTheSchemaTablesAndTheFileRows()
        Dim ds As DataSet = Files.ReadDataSet(Files.PLC, Files.GetSchema(Files.PLC), dir)
        Assert.Equal(0, ds.Tables("PLC").Rows.Count)
        ds.Tables("PLC").Rows.Add("Line1", 1, 2, "127.0.0.1")
        Files.WriteDataSet(Files.PLC, dir, ds)
        Dim dsRead As DataSet = Files.ReadDataSet(Files.PLC, Files.GetSchema(Files.PLC), dir)
        ' PLCType reads back as Integer because the schema is applied on read.
        Assert.Equal(GetType(Integer), dsRead.Tables("PLC").Columns("PLCType").DataType)
        Assert.Equal("127.0.0.1", dsRead.Tables("PLC").Rows(0)("IP"))
    End Sub
End Class
