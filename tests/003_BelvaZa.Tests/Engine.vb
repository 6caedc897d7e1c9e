Imports System.IO
Imports EngineStandIn
Imports TorveTro

''' <summary>
''' The engine stand-in, in this process on a free loopback port, serving a copy of its sample data
''' and Data, with the labels printed for circuits 11 and 12 (Units SN1001 and SN1002) in PrintedItem.
''' </summary>
Public Class EngineFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "BelvaZa_" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
    Public ReadOnly Port As Integer

    Public Sub New()
        Directory.CreateDirectory(Folder)
        For Each sSource As String In {"SampleData", "Data"}
            For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sSource))
                File.Copy(f, Folder & Path.GetFileName(f), True)
            Next
        Next
        Dim items As New DataSet
        items.Tables.Add("PrintedItem").Columns.AddRange({New DataColumn("PrintedItem_ID", GetType(Long)), New DataColumn("Source"), New DataColumn("Source_ID", GetType(Long)), New DataColumn("SourceData")})
        items.Tables(0).Rows.Add(1, "Circuit", 11, Stored(PrintedItem("SN1001", "OLDVAR")))
        items.Tables(0).Rows.Add(2, "Circuit", 12, Stored(PrintedItem("SN1002", "OLDVAR")))
        items.WriteXml(Folder & "PrintedItem.xml")
        Port = New Engine(Folder).Listen(0)
    End Sub

    ''' <summary>The printed label of a unit: the "Unit" layout of an earlier revision (another text, and one more variable when given), filled in.</summary>
    Public Function PrintedItem(sSerial As String, Optional sExtraVariable As String = Nothing) As DatabasePrintedItem
        Dim ds As New DataSet
        ds.ReadXml(Folder & "PrintLayout.xml")
        If sExtraVariable IsNot Nothing Then
            Dim drVariable As DataRow = ds.Tables("VARIABLE").NewRow
            drVariable("name") = sExtraVariable
            drVariable("sampletext") = "X"
            drVariable("LAYOUT_Id") = 0
            ds.Tables("VARIABLE").Rows.Add(drVariable)
        End If
        ds.Tables("TEXT").Rows(0)("basetext") = "%%SERIAL%% (old)"
        Dim lay As New BeltadorPrintLayout(ds.Tables("LAYOUT").Rows(0))
        lay.Variables("SERIAL").Value = sSerial
        lay.Variables("MODEL").Value = "A100"
        Dim dsLink As New DataSet
        dsLink.ReadXml(New StringReader("<PRINTLINKS><PRINTLINK NAME=""L"" PRINTER=""Label"" /></PRINTLINKS>"))
        Dim dsMap As New DataSet
        dsMap.ReadXml(New StringReader("<PRINTMAPPINGS><PRINTMAPPING name=""M""><FIELD source=""TABLE::Units::FIELD::Serial"" variable=""SERIAL"" /></PRINTMAPPING></PRINTMAPPINGS>"))
        Return New DatabasePrintedItem(New BeltadorPrintLink(dsLink.Tables(0).Rows(0)), lay, New BeltadorPrintMapping(dsMap.Tables("PRINTMAPPING").Rows(0)))
    End Function

    ''' <summary>An object as a PrintedItem row's SourceData holds it: serialized, compressed, base 64.</summary>
    Private Shared Function Stored(obj As Object) As String
        Return Convert.ToBase64String(AlveZa.Global.Functions.Compress(AlveZa.Global.Functions.SerializeToMemoryStream(obj)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
