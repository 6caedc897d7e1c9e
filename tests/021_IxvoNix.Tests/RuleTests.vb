' Loads Watchdog.xml through its schema and builds one Rule per RULE row. It then checks the first
' rule's single location (table, fields, sort, criterion and two parameters) and the name of the
' second rule's first parameter.
Imports Xunit

Public Class RuleTests

    ''' <summary>Rules as the cycle loads them from Watchdog.xml, one per RULE row.</summary>
    <Fact>
    Public Sub Rule_LoadsOwnLocationsWithParametersAndCriteria()
        Dim ds As New DataSet
        ds.ReadXmlSchema(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Watchdog.xsd"))
        ds.ReadXml(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Watchdog.xml"))
        Dim rules As New RuleCollection
        For Each dr As DataRow In ds.Tables("RULE").Rows
            rules.Add(New Rule(dr))
        Next

        Assert.Equal("Leak test passed", rules(0).RuleName)
        Assert.True(rules(0).Active)
        Assert.False(rules(1).Active)
        Assert.Equal(1, rules(0).Locations.Count)
        Dim loc As Location = rules(0).Locations(0)
        Assert.Equal({"LeakTest", "*", "TestDate", "DESC"}, {loc.BeltadorTable, loc.FieldList, loc.SortField, loc.SortDirection})
        ' The criterion text is kept whole, with its keywords and its Where clause together.
        Assert.Equal("NOTEXISTS FIRST Where Passed=1", loc.WatchdogCriteria(0).Criterion)
        Assert.Equal(1, loc.WatchdogCriteria.Count)
        Assert.Equal(2, loc.Parameters.Count)
        Dim shift As Parameter = loc.Parameters("SHIFT")
        Assert.Equal("Shift", shift.ScanItem)
        Assert.Equal(ParameterDirection.Input, shift.Direction)
        Assert.Equal(GetType(Integer), shift.DataType)
        ' SHIFT is an input parameter that takes no part in the query, while SerialNumber does.
        Assert.False(shift.UsedInQuery)
        Assert.True(loc.Parameters("SerialNumber").UsedInQuery)
        Assert.Equal(0, loc.Exceptions.Count)
        Assert.Equal("ModelNumber", rules(1).Locations(0).Parameters(0).Name)
    End Sub

End Class
