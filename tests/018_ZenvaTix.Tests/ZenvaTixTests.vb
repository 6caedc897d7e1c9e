Imports System.IO
Imports AlveZa.Components.Controllers
Imports AlveZa.Components.Tags
Imports Xunit

Public Class ZenvaTixTests

    <Fact>
    Public Sub WriteTagCollection_KeepsEachValueSourceWithItsTag()
        Dim tg As New Tag("Pump1", "StreamBlock", "PLC1", Tag.Tag_Type.DInt, 0, "Pump")
        Dim col As New WriteTagCollection()
        col.Add(New WriteTag("Literal::1", Nothing))
        Dim i As Integer = col.Add(New WriteTag("Field::Speed", tg))
        Assert.Equal(1, i)
        Assert.Equal("Field::Speed", col(i).ValueSource)
        Assert.Same(tg, col(i).Tag)
    End Sub

    <Fact>
    Public Sub TableMapping_PairsSourceAndDestinationWithCriteria()
        Dim dt As New DataTable("CRITERIA")
        dt.Columns.Add("Field")
        Dim rows() As DataRow = {dt.Rows.Add("SerialNo")}
        Dim map As New TableMapping("UNIT", "UNITHISTORY", rows)
        Assert.Equal("UNIT", map.SourceTable)
        Assert.Equal("UNITHISTORY", map.DestinationTable)
        Assert.Equal("SerialNo", map.TableMappingCriteria(0)("Field"))
    End Sub

    <Fact>
    Public Sub LocalPath_SaveDataRoundTripsAndKeepsDriveColon()
        Dim src As New PushSource_LocalPath()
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
