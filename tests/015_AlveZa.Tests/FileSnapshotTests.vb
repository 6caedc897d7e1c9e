' Exercises the file-snapshot types. A BeltaDorFile taken of a file is sent through
' BinaryFormatter and saved elsewhere, and must keep the file's bytes, read-only flag and last
' write time. A BeltadorDirectoryInfo built over a folder must hold its files and one level of
' subfolders, and the two snapshot collections must remove items they were given. Each test works
' in its own fresh folder under the temp path, got from NewFolder, and deletes that folder at the
' end.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Xunit

Public Class FileSnapshotTests

    ''' <summary>
    ''' A GUID name gives each test a folder of its own, so tests never see each other's files.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    <Fact>
    Public Sub BeltaDorFile_SentAndSaved_KeepsBytesReadOnlyAndWriteTime()
        Dim sFolder As String = NewFolder()
        Dim sSource As String = Path.Combine(sFolder, "source.bin")
        File.WriteAllBytes(sSource, New Byte() {1, 2, 3, 250})
        ' A fixed write time and the ReadOnly flag on the source give the assertions exact values
        ' to compare after the round trip.
        Dim dtWritten As New DateTime(2020, 5, 6, 7, 8, 9)
        File.SetLastWriteTime(sSource, dtWritten)
        File.SetAttributes(sSource, FileAttributes.ReadOnly)

        ' Callers send the snapshot serialized, as 027 does with SerializeToBase64.
        Dim ms As New MemoryStream()
        Dim bf As New BinaryFormatter()
        bf.Serialize(ms, New BeltaDorFile(sSource))
        ' Deserialize reads from the stream's current position, so the stream is rewound to 0
        ' after Serialize left it at the end.
        ms.Position = 0
        ' The copy folder is not created here, so the test also needs Save to reach a path whose
        ' folder does not yet exist.
        Dim sTarget As String = Path.Combine(sFolder, "copy", "target.bin")
        CType(bf.Deserialize(ms), BeltaDorFile).Save(sTarget)

        Assert.Equal(New Byte() {1, 2, 3, 250}, File.ReadAllBytes(sTarget))
        Assert.True(New FileInfo(sTarget).IsReadOnly)
        Assert.Equal(dtWritten, File.GetLastWriteTime(sTarget))
        ' Both files are set back to Normal first, as a read-only file can make the recursive
        ' delete fail.
        File.SetAttributes(sSource, FileAttributes.Normal)
        File.SetAttributes(sTarget, FileAttributes.Normal)
        Directory.Delete(sFolder, True)
    End Sub

    <Fact>
    Public Sub BeltadorDirectoryInfo_HoldsFilesAndOneLevelOfSubfolders()
        Dim sFolder As String = NewFolder()
        File.WriteAllText(Path.Combine(sFolder, "a.txt"), "a")
        Directory.CreateDirectory(Path.Combine(sFolder, "sub", "deeper"))
        File.WriteAllText(Path.Combine(sFolder, "sub", "b.txt"), "b")

        Dim di As New BeltadorDirectoryInfo(sFolder)

        ' FileCount is 1 because only a.txt sits at the top; b.txt in sub is not counted here.
        Assert.Equal(1, di.FileCount)
        Assert.Equal("a.txt", di.GetFiles(0).Name)
        Assert.Equal("b.txt", di.GetDirectories.Single().GetFiles.Single().Name)
        ' The folder deeper lies two levels down, and the snapshot of sub gives Nothing for its
        ' subfolders, so listing stops one level below the root.
        Assert.Null(di.GetDirectories(0).GetDirectories)
        Directory.Delete(sFolder, True)
    End Sub

    <Fact>
    Public Sub SnapshotCollections_RemoveTheirOwnItems()
        Dim sFolder As String = NewFolder()
        File.WriteAllText(Path.Combine(sFolder, "a.txt"), "a")
        Dim files As New BeltadorFileInfoCollection(), folders As New BeltadorDirectoryInfoCollection()
        Dim fi As New BeltadorFileInfo(Path.Combine(sFolder, "a.txt")), di As New BeltadorDirectoryInfo(sFolder)
        files.Add(fi)
        folders.Add(di)

        files.Remove(fi)
        folders.Remove(di)

        Assert.Equal(0, files.Count + folders.Count)
        Directory.Delete(sFolder, True)
    End Sub

End Class
