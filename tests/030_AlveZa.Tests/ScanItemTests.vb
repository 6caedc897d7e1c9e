' Tests that build scan items from the ScannerConfig schema and data files, then check how an item
' validates a scan and how other items are cut from its value.
Imports Xunit

Public Class ScanItemTests

    ''' <summary>Scan items as the run screens build them: each ScanItem row with its Validation rows.</summary>
    Private Shared Function LoadScanItems() As ScanItemCollection
        Dim ds As New DataSet
        ' Reading the schema first makes ReadXml load the rows into the schema's tables and
        ' columns instead of inferring them.
        ds.ReadXmlSchema(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScannerConfig.xsd"))
        ds.ReadXml(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScannerConfig.xml"))
        Dim items As New ScanItemCollection
        For Each dr As DataRow In ds.Tables("ScanItem").Rows
            ' The Select filter gives each item only the Validation rows whose ScanItem_ID matches
            ' its own row.
            items.Add(New ScanItem(dr, ds.Tables("Validation").Select("ScanItem_ID=" & dr("ScanItem_ID"))))
        Next
        Return items
    End Function

    <Fact>
    Public Sub Validate_FirstFailingRuleSetsAction()
        Dim serial As ScanItem = LoadScanItems()("SERIAL")
        ' A failed Validate leaves an action in ActionToPerform that differs between these two
        ' inputs; a passing parameterless Validate, which checks Value, resets it to Ignore.
        Assert.False(serial.Validate("SN12"))
        Assert.Equal(ScanItemValidation.ValidationAction.Discard, serial.ActionToPerform)
        Assert.False(serial.Validate("XX123456"))
        Assert.Equal(ScanItemValidation.ValidationAction.Prompt, serial.ActionToPerform)
        serial.Value = "SN-4711-A"
        Assert.True(serial.Validate())
        Assert.Equal(ScanItemValidation.ValidationAction.Ignore, serial.ActionToPerform)
    End Sub

    <Fact>
    Public Sub OutgoingItems_CutFromTheirSourceValue()
        Dim items As ScanItemCollection = LoadScanItems()
        ' The item is looked up as Serial here and as SERIAL above, so lookup must ignore case;
        ' from SN-4711-A, Model expects 4711 and Line expects A.
        items("Serial").Value = "SN-4711-A"
        Assert.Equal(ScanItem.ScanItemSubstringTypes.Fixed, items("Model").SubstringType)
        Assert.Equal("4711", items("Serial").GetSubItemValue(items("Model")))
        Assert.Equal("A", items("Serial").GetSubItemValue(items("Line")))
        ' An unknown name yields Nothing instead of throwing.
        Assert.Null(items("Missing"))
    End Sub

End Class
