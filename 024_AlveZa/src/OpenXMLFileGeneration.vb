' Writes lists of DataRow to a new Excel workbook through ClosedXML, one worksheet per inner list.
' Each sheet gets a header row of column names, then the rows, formatted as a table. The helpers
' log errors and rethrow them. The top level only logs them.
Imports System.IO
Public Class OpenXMLFileGeneration

    Public Shared Function OutputSheetDocument(filePrefix As String, data As List(Of List(Of DataRow))) As String


        ' The sortable "s" timestamp has its colons replaced by underscores so it can be used in a
        ' file name, giving prefix_yyyy-MM-ddTHH_mm_ss.xlsx in the working directory.
        Dim fileOut = Path.Combine(Environment.CurrentDirectory, $"{filePrefix}_{DateTime.Now.ToString("s").Replace(":", "_")}.xlsx")
        Using sheet = New ClosedXML.Excel.XLWorkbook
            Try

                Dim indexer = 1
                For Each datum In data

                    OutputSheetDocument_AppendSheet(sheet, datum, $"Sheet {indexer.ToString}", indexer)
                    indexer += 1
                Next

                sheet.SaveAs(fileOut)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

            ' The path is returned whether or not the save succeeded.
            Return fileOut
        End Using
    End Function

    Private Shared Sub OutputSheetDocument_AppendSheet(ByRef sheetDoc As ClosedXML.Excel.XLWorkbook, listData As List(Of DataRow), sheetName As String, sheetID As Integer)

        Try

            Dim sheetData As ClosedXML.Excel.IXLWorksheet = sheetDoc.AddWorksheet

            OutputTaglistDiffDocument_AppendSheetData(sheetData, listData)


        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw
        End Try


    End Sub
    Private Shared Sub OutputTaglistDiffDocument_AppendSheetData(ByRef shData As ClosedXML.Excel.IXLWorksheet, listData As List(Of DataRow))

        Try

            Dim headertitles As New List(Of String)
            ' Column names come only from the first row's table. With no rows, the header row is
            ' empty.
            If (listData.Count > 0 AndAlso listData(0).Table IsNot Nothing) Then
                For Each col As DataColumn In listData(0).Table.Columns
                    headertitles.Add(col.ColumnName)
                Next
            Else
                Console.WriteLine("no header")
            End If

            shData.Cell("A1").InsertData(New List(Of String()) From {headertitles.ToArray})
            shData.Cell("A2").InsertData(listData)


            ' A table is created only when rows exist. It spans from the first to the last used
            ' cell, so it covers the header and the data.
            If listData.Count > 0 Then
                Dim rngTable As ClosedXML.Excel.IXLRange = shData.Range(shData.FirstCellUsed(), shData.LastCellUsed())
                Dim tblCheck As ClosedXML.Excel.IXLTable = rngTable.CreateTable()
            End If
            shData.Columns().AdjustToContents()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw
        End Try

    End Sub


End Class
