''' <summary>
''' Answers a start-cycle command by opening a MelremexDataVac dialog with the command's OPID, then
''' returning whatever the SelectionMade handler stored in the module-level sb after ShowDialog. sb
''' is cleared beforehand, so no selection returns Nothing. The OPID is read by taking the segment
''' after the first "?", splitting it on "&amp;", and using the value of the first pair starting
''' with "OPID".
''' </summary>
Module HMICustomizations
    Dim sb As System.Text.StringBuilder

    Public Function GetLacrosseStartCycleCommand(sbin As System.Text.StringBuilder) As System.Text.StringBuilder

        Dim dataVac As New MelremexDataVac
        Dim opid = GetOPIDFromCommand(sbin)
        AddHandler dataVac.SelectionMade, AddressOf AcceptMelremexSelection
        sb = Nothing
        dataVac.ShowDialog(opid)

        ' Set by AcceptMelremexSelection; stays Nothing if no selection
        ' arrives.
        Return sb

    End Function

    Public Function GetOPIDFromCommand(sb As System.Text.StringBuilder) As String

        Dim OPID As String

        Dim rsp = Split(Split(sb.ToString, "?")(1), "&")

        For Each s In rsp
            If s.StartsWith("OPID") Then
                OPID = Split(s, "=")(1)
                Exit For
            End If
        Next

        Return OPID

    End Function

    Private Sub AcceptMelremexSelection(sender As Object, e As SalesOrderChoiceEvenArgs)

        sb = New System.Text.StringBuilder
        sb.Append(e.Response)

    End Sub

End Module
