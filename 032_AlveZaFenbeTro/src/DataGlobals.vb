' Turns table rows and filter criteria into text. BuildCriterionCollection makes one Equal
' criterion per usable column of a DataRow. BuildWhereClause renders a CriterionCollection as a
' where-clause whose literal syntax depends on the store type, with FormatOperand quoting the
' operands of the comparison relations. CreateCSVStringFromTable writes a DataTable as
' comma-separated text under a header row. FenbeTrobaseCollection is a typed list of FenbeTrobase
' objects that can also be looked up by connection string. The module functions keep no shared
' state, and each builds its result in its own StringBuilder.
Imports System.Text

Public Module DataGlobals
    'Builds a collection of criterion from a DataRow.
    Public Function BuildCriterionCollection(ByVal datarow As DataRow, ByVal table As Table, Optional ByVal IgnoreColumns As List(Of String) = Nothing) As CriterionCollection
        Dim colCriteria As CriterionCollection = New CriterionCollection

        For Each dc As DataColumn In datarow.Table.Columns
            If IgnoreColumns IsNot Nothing Then
                If IgnoreColumns.Contains(dc.ColumnName) Then
                    Continue For
                End If
            End If
            If dc.ColumnName = "RowNum_BeltaDorDerived" Then
                Continue For
            End If

            If table.StorageType = Table.DataStoreType.XML AndAlso dc.ColumnName = table.IdentityColumn Then
                Continue For

            End If
            colCriteria.Add(New Criterion(table.Fields.Item(dc.ColumnName), Criterion.CompareType.Equal, datarow.Item(dc.ColumnName), Nothing))
        Next
        Return colCriteria
    End Function

    'Builds a where-clause string from a criteria collection.
    Public Function BuildWhereClause(ByVal myCriteria As CriterionCollection, ByVal stStorageType As Table.DataStoreType) As String
        Dim oSqlToReturn As New StringBuilder("")

        For iCount As Integer = 0 To myCriteria.Count - 1
            oSqlToReturn.Append(myCriteria.Item(iCount).Field.Name)
            oSqlToReturn.Append(" ")

            Select Case myCriteria.Item(iCount).Operator
                Case Criterion.CompareType.In
                    ' The operand is inserted unquoted and unescaped, so it must already be a
                    ' formatted list of literals.
                    oSqlToReturn.Append("IN (" & myCriteria.Item(iCount).Operand.ToString & ")")
                Case Criterion.CompareType.StartsWith
                    ' The three LIKE forms escape the operand with EscapeDataTableSelect, then put
                    ' the % wildcard at the end (StartsWith), at both ends (Contains) or at the
                    ' start (EndsWith).
                    oSqlToReturn.Append("LIKE " & Chr(39) & Global.AlveZa.Global.Functions.EscapeDataTableSelect(myCriteria.Item(iCount).Operand.ToString) & "%" & Chr(39))
                Case Criterion.CompareType.Contains
                    oSqlToReturn.Append("LIKE " & Chr(39) & "%" & Global.AlveZa.Global.Functions.EscapeDataTableSelect(myCriteria.Item(iCount).Operand.ToString) & "%" & Chr(39))
                Case Criterion.CompareType.EndsWith
                    oSqlToReturn.Append("LIKE " & Chr(39) & "%" & Global.AlveZa.Global.Functions.EscapeDataTableSelect(myCriteria.Item(iCount).Operand.ToString) & Chr(39))
                Case Criterion.CompareType.Equal
                    ' A space was already appended after the name, so this gives "Name  IS NULL"
                    ' with two spaces.
                    If myCriteria.Item(iCount).Operand Is DBNull.Value Then
                        oSqlToReturn.Append(" IS NULL")
                    Else
                        ' The branch is chosen by the field's declared type, not by the operand's
                        ' type. Access dates become #MM/dd/yyyy HH:mm:ss# and XML dates a quoted
                        ' round-trip string. String fields, and DateTime fields for any other
                        ' store except Oracle, are matched with LIKE on the escaped text with no
                        ' wildcards.
                        Select Case myCriteria.Item(iCount).Field.DataType
                            Case GetType(String), GetType(DateTime)
                                If stStorageType = Table.DataStoreType.Access And myCriteria.Item(iCount).Field.DataType = GetType(DateTime) Then
                                    oSqlToReturn.Append("= #" & CType(myCriteria.Item(iCount).Operand, DateTime).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#")
                                ElseIf stStorageType = Table.DataStoreType.Oracle And myCriteria.Item(iCount).Field.DataType = GetType(DateTime) Then
                                    'This should be a date
                                    Throw New Exception("Time to implement that oracle date thingie.")
                                ElseIf stStorageType = Table.DataStoreType.XML And myCriteria.Item(iCount).Field.DataType = GetType(DateTime) Then
                                    oSqlToReturn.Append("= '" & CType(myCriteria.Item(iCount).Operand, DateTime).ToString("o", System.Globalization.CultureInfo.InvariantCulture) & Chr(39))
                                Else
                                    oSqlToReturn.Append("LIKE " & Chr(39) & Global.AlveZa.Global.Functions.EscapeDataTableSelect(myCriteria.Item(iCount).Operand.ToString) & Chr(39))
                                End If
                            Case Else
                                ' Other types, such as numbers, are written with ToString and no
                                ' quoting, so a Double or Decimal uses the current culture's
                                ' decimal separator.
                                oSqlToReturn.Append("= " & myCriteria.Item(iCount).Operand.ToString)
                        End Select
                    End If
                Case Criterion.CompareType.GreaterThan
                    ' GreaterThan, LessThan and NotEqual go through FormatOperand, which quotes
                    ' strings by doubling single quotes instead of calling EscapeDataTableSelect.
                    oSqlToReturn.Append("> " & FormatOperand(myCriteria.Item(iCount).Operand, stStorageType))
                Case Criterion.CompareType.LessThan
                    oSqlToReturn.Append("< " & FormatOperand(myCriteria.Item(iCount).Operand, stStorageType))
                Case Criterion.CompareType.NotEqual
                    oSqlToReturn.Append("<> " & FormatOperand(myCriteria.Item(iCount).Operand, stStorageType))
                Case Criterion.CompareType.Between
                    ' A DBNull lower bound turns Between into IS NOT NULL and ignores Operand2.
                    ' Otherwise the two bounds are formatted independently.
                    If myCriteria.Item(iCount).Operand Is DBNull.Value Then
                        oSqlToReturn.Append(" IS NOT NULL")
                    Else
                        Dim operand1 As String = FormatOperand(myCriteria.Item(iCount).Operand, stStorageType)
                        Dim operand2 As String = FormatOperand(myCriteria.Item(iCount).Operand2, stStorageType)
                        oSqlToReturn.Append("BETWEEN " & operand1 & " AND " & operand2)
                    End If

            End Select

            ' The separator goes only between clauses, so there is no trailing AND.
            If iCount < myCriteria.Count - 1 Then
                oSqlToReturn.Append(" AND ")
            End If
        Next

        Return oSqlToReturn.ToString
    End Function

    'Formats a single operand as a literal for a where-clause.
    Private Function FormatOperand(ByVal operand As Object, ByVal stStorageType As Table.DataStoreType) As String
        If TypeOf operand Is DateTime Then
            If stStorageType = Table.DataStoreType.Access Then
                Return "#" & CType(operand, DateTime).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"
            ElseIf stStorageType = Table.DataStoreType.SQL Then
                ' SQL Server's datetime takes at most three fractional digits.
                Return Chr(39) & CType(operand, DateTime).ToString("yyyy-MM-ddTHH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) & Chr(39)
            End If
            Return Chr(39) & CType(operand, DateTime).ToString("o", System.Globalization.CultureInfo.InvariantCulture) & Chr(39)
        ElseIf TypeOf operand Is DateTimeOffset Then
            Return Chr(39) & CType(operand, DateTimeOffset).ToString("o", System.Globalization.CultureInfo.InvariantCulture) & Chr(39)
        ElseIf TypeOf operand Is String Then
            Return Chr(39) & operand.ToString.Replace("'", "''") & Chr(39)
        End If
        Return operand.ToString
    End Function

    ''' <summary>
    ''' Writes a header of column names, unquoted, followed by one line per row with fields in
    ''' column order. Lines are separated by vbNewLine, with none after the last row, so a table
    ''' with no rows gives just the header line ending in a line break.
    ''' </summary>
    Public Function CreateCSVStringFromTable(ByVal dtTable As DataTable) As String
        Dim oSb As New StringBuilder



        'Header row
        For i As Integer = 0 To dtTable.Columns.Count - 1
            oSB.Append(dtTable.Columns(i).ColumnName)
            If i <> dtTable.Columns.Count - 1 Then
                oSB.Append(",")
            Else
                oSB.Append(vbNewLine)
            End If
        Next

        For Each dr As DataRow In dtTable.Rows
            For Each dc As DataColumn In dtTable.Columns
                ' DBNull cells become the literal text [NULL].
                If dr.Item(dc.ColumnName) Is DBNull.Value Then
                    oSB.Append("[NULL]")
                Else
                    Select Case dc.DataType
                        Case GetType(DateTime)
                            ' No culture is passed, so the date and time separators and the AM/PM
                            ' designator follow the current culture; hh is the 12-hour clock.
                            oSB.Append(CType(dr.Item(dc.ColumnName), DateTime).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        Case GetType(String)
                            Dim sData As String = dr.Item(dc.ColumnName).ToString
                            ' Strings containing a comma are wrapped in double quotes with inner
                            ' quotes doubled, so a,"b" becomes "a,""b""". Strings without a comma
                            ' are written raw.
                            If sData.Contains(",") Then
                                sData = String.Format("""{0}""", sData.Replace("""", """"""))
                            End If
                            oSB.Append(sData)
                        Case Else
                            Dim sData As String = dr.Item(dc.ColumnName).ToString
                            If sData.Contains(",") Then
                                ' Non-string values containing a comma are wrapped in quotes, but
                                ' their inner quotes are not doubled.
                                sData = String.Format("""{0}""", sData)
                            End If
                            oSB.Append(sData)
                    End Select

                End If
                ' Compares the column name with the last column's name, so a comma follows every
                ' column but the last.
                If dc.ColumnName <> dtTable.Columns(dtTable.Columns.Count - 1).ColumnName Then
                    oSB.Append(",")
                End If

            Next
            ' A reference comparison with the last row keeps the output from ending with a line
            ' break.
            If dr IsNot dtTable.Rows(dtTable.Rows.Count - 1) Then
                oSB.Append(vbNewLine)
            End If
        Next


        Return oSB.ToString

    End Function

End Module

''' <summary>
''' Typed list of FenbeTrobase objects. The two default Item overloads let callers index either by
''' position or by connection string.
''' </summary>
<Serializable()> Public Class FenbeTrobaseCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Overridable Property Item(ByVal index As Integer) As Global.AlveZa.FenbeTro.FenbeTrobase
        Get
            Return CType(List(index), FenbeTrobase)
        End Get
        Set(ByVal value As Global.AlveZa.FenbeTro.FenbeTrobase)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' A linear search that returns the first entry whose ConnectionString equals the argument
    ''' exactly, or Nothing if none does. A duplicate after the first match can't be reached through
    ''' this overload.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal sConnectionString As String) As Global.AlveZa.FenbeTro.FenbeTrobase
        Get
            For Each db As FenbeTrobase In List
                If db.ConnectionString = sConnectionString Then
                    Return db
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Overridable Function Add(ByVal value As Global.AlveZa.FenbeTro.FenbeTrobase) As Integer
        Return List.Add(value)
    End Function

End Class
