' Computes defects per unit and first-pass yield from test-run rows. Rows are optionally filtered
' to one model number and ordered by RunDate. A CompletionCode of 1 counts as a pass. Rows that
' throw while being read are logged and skipped.
Namespace SPC
Public Module modSPC
    Public Structure DPUSTAT
        Public DPU As Double
        Public UniqueUnits As Long
    End Structure

    ''' <summary>
    ''' Divides distinct serial-and-code failure pairs by distinct serials. For example, units A and
    ''' B, with A failing on codes 3 and 5, give DPU = 2/2 = 1.
    ''' </summary>
    Public Function DPU(dt As DataTable, Optional sModelNumber As String = "") As DPUSTAT

        Dim dr() As DataRow
        If sModelNumber = "" Then
            dr = dt.Select("",
                           "RunDate ASC")
        Else
            ' Single quotes are doubled so the model number stays inside the filter literal.
            dr = dt.Select("ModelNumber='" & sModelNumber.Replace("'", "''") & "'",
               "RunDate ASC")
        End If
        Dim listAllFails As New List(Of String)
        Dim listAllUnits As New List(Of String)

        For Each row As DataRow In dr
            Try
                ' Every row's serial counts as a unit, even when its CompletionCode is null.
                If Not listAllUnits.Contains(row("SerialNumber")) Then listAllUnits.Add(row("SerialNumber"))
                If Not IsDBNull(row("CompletionCode")) Then
                    If row("CompletionCode") <> 1 Then
                        If Not listAllFails.Contains(row("SerialNumber") & "_" & row("CompletionCode").ToString) Then listAllFails.Add(row("SerialNumber") & "_" & row("CompletionCode").ToString)


                    End If
                End If
            Catch ex As Exception
                Console.Write("bad record detected")
            End Try


        Next


        ' With no matching rows, 0/0 gives NaN rather than an exception.
        Return New DPUSTAT With {
            .DPU = listAllFails.Count / listAllUnits.Count,
            .UniqueUnits = listAllUnits.Count
        }

    End Function

    Public Structure FPYSTAT
        Public FPY As Double
        Public TotalCount As Long
        Public GoodCount As Long

    End Structure

    Public Function FPY(dt As DataTable, Optional sModelNumber As String = "") As FPYSTAT

        Dim dr() As DataRow
        If sModelNumber = "" Then
            dr = dt.Select("",
                           "RunDate ASC")
        Else
            dr = dt.Select("ModelNumber='" & sModelNumber.Replace("'", "''") & "'",
               "RunDate ASC")
        End If
        Dim listGood As New List(Of String)
        Dim listBad As New List(Of String)
            Dim listTotalGood As New List(Of String)

        Dim listAllUnits As New List(Of String)

        For Each row As DataRow In dr
            Try

                If Not IsDBNull(row("CompletionCode")) Then
                    ' GoodCount collects each serial that passed on any run.
                    If Not listTotalGood.Contains(row("SerialNumber")) Then
                        If row("CompletionCode") = 1 Then listTotalGood.Add(row("SerialNumber"))
                    End If

                    ' Once a serial has failed, its later passes no longer add to listGood.
                    ' listBad holds each failed serial once.
                    If Not listBad.Contains(row("SerialNumber")) AndAlso row("CompletionCode") = 1 Then
                        listGood.Add(row("SerialNumber"))
                    ElseIf Not listBad.Contains(row("SerialNumber")) AndAlso row("CompletionCode") <> 1 Then
                        listBad.Add(row("SerialNumber"))
                    End If
                    ' Unlike in DPU, serials whose only rows have a null CompletionCode are not
                    ' counted here.
                    If Not listAllUnits.Contains(row("SerialNumber")) Then listAllUnits.Add(row("SerialNumber"))

                End If
            Catch ex As Exception
                Console.WriteLine("Bad record detected")
            End Try

        Next

        ' For example, if A passes and B fails then passes, FPY = 1/(1+1) = 0.5, GoodCount is 2
        ' and TotalCount is 2.
        Return New FPYSTAT With {
            .FPY = listGood.Count / (listGood.Count + listBad.Count),
                .GoodCount = listTotalGood.Count,
            .TotalCount = listAllUnits.Count
        }

    End Function

End Module
End Namespace
