' Converts a raw DataTable into a fixed five-column layout by reading each row's serial, model,
' date and code values from the column names configured on a Table, so differently shaped sources
' can be handled alike. Each source row becomes one new row, and a failure anywhere yields Nothing
' instead of a partial table.
Namespace BeltadorSPC
Public Module Normalization
    Public Function GetNormalizedDataTable(ByVal Table As Table, ByVal dt As DataTable) As DataTable
        Dim dtCopy As New DataTable
        dtCopy.TableName = Table.Name & "_Normalized"
        dtCopy.Columns.Add("SerialNumber").DataType = GetType(String)
        dtCopy.Columns.Add("ModelNumber").DataType = GetType(String)
        dtCopy.Columns.Add("RunDate").DataType = GetType(DateTime)
        dtCopy.Columns.Add("CompletionCode").DataType = GetType(Integer)
        dtCopy.Columns.Add("CompletionString").DataType = GetType(String)

        Try
            ' The column type is checked once, not per row; DateTimeOffset values are turned into
            ' local DateTime so they fit the DateTime RunDate column, while DBNull and plain
            ' values pass through.
            Dim dtOffsetDate = False
            If dt.Columns(Table.DateField).DataType Is GetType(DateTimeOffset) Then
                dtOffsetDate = True
            End If

            For Each drRawData As DataRow In dt.Rows
                Dim drNew As DataRow = dtCopy.NewRow
                drNew("SerialNumber") = drRawData(Table.SerialField)
                drNew("ModelNumber") = drRawData(Table.ModelField)
                If dtOffsetDate AndAlso Not IsDBNull(drRawData(Table.DateField)) Then
                    drNew("RunDate") = DirectCast(drRawData(Table.DateField), DateTimeOffset).LocalDateTime
                Else
                    drNew("RunDate") = drRawData(Table.DateField)
                End If
                drNew("CompletionCode") = drRawData(Table.CodeField)
                drNew("CompletionString") = ""
                dtCopy.Rows.Add(drNew)
            Next drRawData
            Return dtCopy
        Catch ex As Exception
            ' Reached when a configured column name is missing or a value does not convert to its
            ' target column type.
            Dim md As New BeltadorMessaging.MessageDisplay("Error in Table!", $"Table: {Table.Name} is not correctly configured for one or more of: SerialNumber, ModelNumber, RunDate, CompletionCode, CompletionString", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            Return Nothing
        End Try

    End Function

End Module
End Namespace
