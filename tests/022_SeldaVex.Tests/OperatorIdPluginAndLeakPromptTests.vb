Imports Xunit

''' <summary>
''' The operator-ID plugin check and the engine's leak prompt, run from the HMI against the engine stand-in that
''' StartPathTests starts (one main screen and one engine connection per process).
''' </summary>
Public Class OperatorIdPluginAndLeakPromptTests

    <Fact>
    Public Sub OperatorIdCheck_ByTheEnginesPlugin_AcceptsListedIds_AndRejectsOthers()
        StartPathTests.MainScreen()
        Const Parameter As String = "Beltador Environment Items::TAG::OPIDValidationParameter"
        Const Enabled As String = "Beltador Environment Items::TAG::EnableOPIDValidation"
        ' The parameter's current value is read before the test changes it, so the Finally block
        ' can write it back for the other tests that share the one engine.
        Dim given As String = XDocument.Parse(StartPathTests.Engine($"Read?TagScope=Tag&ValueOnly=True&TagName=TAGGROUP::{Parameter}")).Descendants("ObjectData").First().Value
        Try
            StartPathTests.WriteEngineTag(Parameter, "PLUGIN:Badges")
            StartPathTests.WriteEngineTag(Enabled, "True")
            Dim used As String = Nothing
            Assert.True(SeldaVex.BeltadorOperatorBox.CheckValidation("777", used))
            ' The test expects the accepted ID to come back through the used argument as "00777",
            ' padded to five digits, rather than as the "777" that was typed.
            Assert.Equal("00777", used)
            Assert.False(SeldaVex.BeltadorOperatorBox.CheckValidation("778"))
        Finally
            ' Validation is switched off before the old parameter is written back.
            StartPathTests.WriteEngineTag(Enabled, "False")
            StartPathTests.WriteEngineTag(Parameter, given)
        End Try
    End Sub

    <Fact>
    Public Sub LeakPromptFromTheEngine_OpensTheLeakLocations()
        StartPathTests.MainScreen()
        Dim row = New DataTable()
        For Each c In {"PROMPTNAME", "CIRCUIT", "TRIGGERTAG", "TRIGGERVALUE", "RESPONSETAG", "RESPONSEVALUE", "LOCATION_LOOKUPLIST", "DESCRIPTION_LOOKUPLIST", "BASE64IMAGE"}
            row.Columns.Add(c)
        Next
        ' This is the single row the LeakPrompt constructor reads. Only PROMPTNAME "Bubble" is
        ' checked later, as the form's DataParameter.Name.
        row.Rows.Add("Bubble", "Leak", "", "", "", "", "", "", "")
        Dim prompt As New LanvoVo.LeakPrompt(row.Rows(0)) With {.CircuitID = "7"}
        ' The packet has the shape of a DataServ response: status 1, the prompt's full type name,
        ' the prompt serialized to base64, and an uncompressed flag.
        Dim packet = New XElement("DataServ_Response", New XElement("Response", New XElement("ResponseStatus", 1),
            New XElement("ObjectClass", GetType(LanvoVo.LeakPrompt).FullName), New XElement("ObjectData", AlveZa.Global.Functions.SerializeToBase64(prompt)),
            New XElement("ObjectCompressed", "false"))).ToString()
        Dim shown As String = Nothing
        ' The handler records which prompt the form shows and closes the form, so it does not stay
        ' open after the test.
        Using StartPathTests.WhenShown(Of SeldaVex.frmLeakLocations)(Sub(f)
                                                                          shown = f.DataParameter.Name
                                                                          f.Close()
                                                                      End Sub)
            ' As the answer reaches the HMI: off the UI thread.
            Task.Run(Sub() SeldaVex.DSEConnectionHandler.getInstance("localhost", StartPathTests.Port).ProcessRecievedPacket(packet))
            ' Waits until the form has reported its prompt, with 10 as the limit passed to
            ' WaitFor.
            Assert.True(StartPathTests.WaitFor(Function() shown IsNot Nothing, 10))
        End Using
        Assert.Equal("Bubble", shown)
    End Sub

End Class
