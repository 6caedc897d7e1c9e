' Checks the criteria built from a Part row and the where clause text they give for each store
' type. Text is compared with LIKE, numbers are written bare and dates take a form that depends on
' the store. Also checks how the CSV writer quotes values and writes nulls.
Imports Xunit

Public Class SqlBuildingTests
    <Fact>
    Public Sub WhereClauseCriteriaAndCsv_FollowTheEngine()
        Dim t As Table = PartTable(Table.DataStoreType.XML, "")
        Dim row As DataRow = PartRow(t, "A,1", "M1", 2.5, 7, #2024-01-02 03:04:05#)
        Dim fromRow As CriterionCollection = BuildCriterionCollection(row, t)
        ' The XML identity column is left out of the criteria built from a row.
        Assert.Equal({"Serial", "Model", "Weight", "Code", "Made"}, fromRow.Cast(Of Criterion).Select(Function(c) c.Field.Name))
        ' Text fields use LIKE and numbers are bare, while the XML store writes dates in
        ' round-trip form with seven fraction digits.
        Assert.Equal("Serial LIKE 'A,1' AND Model LIKE 'M1' AND Weight = 2.5 AND Code = 7 AND Made = '2024-01-02T03:04:05.0000000'",
                     BuildWhereClause(fromRow, Table.DataStoreType.XML))

        Dim dates As New CriterionCollection
        dates.Add(New Criterion(t.Fields("Made"), Criterion.CompareType.Equal, #2024-01-02#))
        Assert.StartsWith("Made = #", BuildWhereClause(dates, Table.DataStoreType.Access))
        Assert.Throws(Of Exception)(Function() BuildWhereClause(dates, Table.DataStoreType.Oracle))
        dates(0) = New Criterion(t.Fields("Made"), Criterion.CompareType.Between, #2024-01-01#, #2024-02-01#)
        dates.Add(New Criterion(t.Fields("Serial"), Criterion.CompareType.Contains, "50%"))
        ' SQL dates carry three fraction digits. Contains wraps the value in % and writes its
        ' literal % as [%].
        Assert.Equal("Made BETWEEN '2024-01-01T00:00:00.000' AND '2024-02-01T00:00:00.000' AND Serial LIKE '%50[%]%'",
                     BuildWhereClause(dates, Table.DataStoreType.SQL))

        row("Model") = DBNull.Value
        ' Nulls print as [NULL], a value with a comma is quoted, and the date uses month/day order
        ' with AM/PM.
        Assert.Equal("Part_ID,Serial,Model,Weight,Code,Made" & vbNewLine & "[NULL],""A,1"",[NULL],2.5,7,01/02/2024 03:04:05 AM",
                     CreateCSVStringFromTable(row.Table))
    End Sub
End Class
