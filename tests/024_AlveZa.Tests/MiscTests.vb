' Covers assorted helpers: per-model SPC figures over a shared run table, the check digit, natural
' serial sorting, spreadsheet export, the date range dialog and the configuration path switch.
' Form tests drive real WinForms controls found by name.
Imports System.IO
Imports AlveZa.Global
Imports AlveZa.GlobalCustomizations
Imports AlveZa.SPC
Imports Xunit

Public Class MiscTests

    ''' <summary>
    ''' Model M1 has two serials: A with three runs coded 5, 5 then 1 on successive days, and B with
    ''' one run coded 1. C is the only M2 unit and must be left out of the M1 figures.
    ''' </summary>
    Private Shared Function Runs() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("SerialNumber")
        dt.Columns.Add("ModelNumber")
        dt.Columns.Add("CompletionCode", GetType(Integer))
        dt.Columns.Add("RunDate", GetType(Date))
        dt.Rows.Add("A", "M1", 5, #1/1/2024#)
        dt.Rows.Add("A", "M1", 5, #1/2/2024#)
        dt.Rows.Add("A", "M1", 1, #1/3/2024#)
        dt.Rows.Add("B", "M1", 1, #1/1/2024#)
        dt.Rows.Add("C", "M2", 7, #1/1/2024#)
        Return dt
    End Function

    <Fact>
    Public Sub SPC_DPUAndFPYPerModel()
        Dim dpu As DPUSTAT = modSPC.DPU(Runs(), "M1")
        Assert.Equal(0.5, dpu.DPU)
        Assert.Equal(2L, dpu.UniqueUnits)
        Dim fpy As FPYSTAT = modSPC.FPY(Runs(), "M1")
        Assert.Equal(0.5, fpy.FPY)
        Assert.Equal(2L, fpy.GoodCount)
        Assert.Equal(2L, fpy.TotalCount)
    End Sub

    <Fact>
    Public Sub CheckDigit_WeighsEachCharacterByPosition()
        ' 12 gives 1×1 + 2×2 = 5, and the even length adds nothing.
        Assert.Equal("5", GenerateDrariviaCheckDigit("12"))
        ' A=1 at 1, ~ dropped, 9 at 2, $ counts 1 at 3: 1 + 18 + 3 + 1 (odd length) = 23.
        Assert.Equal("3", GenerateDrariviaCheckDigit("a~9$"))
    End Sub

    <Fact>
    Public Sub AlphaNumericSort_OrdersLongSerialNumbersByValue()
        ' By value, 2 < 99999999999 < 123456789012, and the larger two are past Integer range; a
        ' plain string sort would put SN123456789012 first.
        Dim serials As New List(Of String) From {"SN123456789012", "SN99999999999", "SN2"}
        serials.Sort(New AlphaNumericSort)
        Assert.Equal({"SN2", "SN99999999999", "SN123456789012"}, serials.ToArray())
    End Sub

    <Fact>
    Public Sub ExcelExport_WritesOneSheetPerListWithHeaders()
        Dim dt As DataTable = Runs()
        ' The first argument is a path without an extension, and the call returns the written
        ' file's name; each inner list becomes one sheet.
        Dim sFile As String = OpenXMLFileGeneration.OutputSheetDocument(Path.Combine(Path.GetTempPath(), "spc" & Guid.NewGuid.ToString("N")),
                                                                         New List(Of List(Of DataRow)) From {dt.Rows.Cast(Of DataRow).ToList(), dt.Select("ModelNumber='M2'").ToList()})
        Using wb As New ClosedXML.Excel.XLWorkbook(sFile)
            Assert.Equal(2, wb.Worksheets.Count)
            Assert.Equal("SerialNumber", wb.Worksheet(1).Cell("A1").GetString())
            ' Row 1 holds the column names, so A2 is the first data row, and sheet 2 holds only
            ' the M2 row.
            Assert.Equal("C", wb.Worksheet(2).Cell("A2").GetString())
        End Using
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub DatePicker_RaisesTheRangeOnlyWhenStopIsAfterStart()
        Dim frm As New DatePicker
        Dim chosen As New List(Of Date)
        AddHandler frm.DatesChosen, Sub(s, dStart, dStop) chosen.Add(dStop)
        frm.Show()
        Dim dtStart = CType(frm.Controls.Find("dtStart", True)(0), DateTimePicker)
        Dim dtStop = CType(frm.Controls.Find("dtStop", True)(0), DateTimePicker)
        Dim cmdAccept = CType(frm.Controls.Find("cmdAccept", True)(0), Button)
        dtStart.Value = #1/2/2024#
        dtStop.Value = #1/1/2024#
        ' The refusal is a message box: close it from a timer so the click returns.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If f IsNot frm Then f.Close()
                                 Next
                             End Sub
        tmr.Start()
        cmdAccept.PerformClick()
        tmr.Stop()
        ' The refused click raised nothing, and the valid click below raises the event once with
        ' its stop date.
        Assert.Empty(chosen)
        dtStop.Value = #1/3/2024#
        cmdAccept.PerformClick()
        Assert.Equal({#1/3/2024#}, chosen.ToArray())
        frm.Close()
    End Sub

    <Fact>
    Public Sub ConfigurationDataPath_FollowsTheXmlPathSwitch()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alveza" & Guid.NewGuid.ToString("N"), "Config")
        Args.Mappings("XMLPATH") = dir
        ' Clearing before the read makes the path follow the new XMLPATH mapping; the Finally
        ' clears again after removing the mapping so later tests get the default path.
        Configuration.ClearDataPath()
        Try
            Assert.Equal(dir & Path.DirectorySeparatorChar, Configuration.ConfigurationDataPath)
            Assert.True(Directory.Exists(dir))
        Finally
            Args.Mappings.Remove("XMLPATH")
            Configuration.ClearDataPath()
        End Try
    End Sub
End Class
