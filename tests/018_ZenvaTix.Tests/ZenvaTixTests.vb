' Checks that PushSource_LocalPath's save string round-trips unchanged and that Available follows
' whether the file exists.
Imports System.IO
Imports AlveZa.Components.Controllers
Imports Xunit

Public Class ZenvaTixTests

    <Fact>
    Public Sub LocalPath_SaveDataRoundTripsAndKeepsDriveColon()
        Dim src As New PushSource_LocalPath()
        ' The path holds a colon of its own, after C, and the string must still come back
        ' unchanged.
        Assert.True(src.LoadSaveData("|SourcePath:C:\data\a.csv|"))
        Assert.Equal("|SourcePath:C:\data\a.csv|", src.GetSaveData())
        Assert.Equal(SourceType.Local_Path, src.PushSourceType)
    End Sub

    <Fact>
    Public Sub LocalPath_AvailableOnlyWhileFileExists()
        Dim file As String = Path.GetTempFileName()
        Dim src As PushSource = New PushSource_LocalPath()
        src.LoadSaveData("|SourcePath:" & file & "|")
        Assert.True(src.Available)
        IO.File.Delete(file)
        Assert.False(src.Available)
    End Sub

End Class
