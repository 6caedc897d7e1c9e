''' <summary>
''' Sources, rules and aliases saved by the DataSourceManager (encrypted, with their schemas) and loaded back.
''' </summary>
Public Class ConfigurationTests

    Public Sub New()
        ' Each test uses the run's working folder, which UseWorkFolder also makes the
        ' configuration folder that Save writes into.
        UseWorkFolder()
    End Sub

    Private Shared Function ReadSaved(name As String) As DataSet
        Dim ds As New DataSet
        ' The schema is read from name.xsd in the current folder, while the data comes from
        ' name.encrypted under ConfigurationDataPath and is decrypted into a MemoryStream.
        ds.ReadXmlSchema(name & ".xsd")
        Using fs As Stream = File.OpenRead(Path.Combine(AlveZa.Global.Configuration.ConfigurationDataPath, name & ".encrypted"))
            Dim ms As MemoryStream = CType(TormeMex.SecurityManager.Decrypt(fs, True), MemoryStream)
            ds.ReadXml(ms)
        End Using
        Return ds
    End Function

    <Fact>
    Public Sub SavedSourcesRulesAndAliases_LoadIntoAFreshManager()
        DataSourceManager.LoadRemote("save", "0")
        Dim manager As DataSourceManager = DataSourceManager.getInstance()
        manager.DataSources.Add(New DataSourceDSE3 With {.Name = "Cell", .Description = "Cell 4", .DSEHost = "127.0.0.1", .DSEPort = 1})
        manager.AddRule(New DrameLixRule("Jam", "DS::Cell::VALUENAME::TAGGROUP::Demo::TAG::Counter>3", False, "Jammed", "Ops", True) With {.MailServer = "Plant"})
        manager.AddAlias("Count", "DS::Cell::VALUENAME::TAGGROUP::Demo::TAG::Counter")
        manager.Save()

        ' The loads below use a manager got after LoadRemote with another host name, and read back
        ' only the files just saved.
        DataSourceManager.LoadRemote("load", "0")
        manager = DataSourceManager.getInstance()
        manager.LoadSources(ReadSaved("DataSources"))
        manager.LoadRules(ReadSaved("Rules"))
        manager.LoadAliases(ReadSaved("Aliases"))

        Dim source As DataSourceDSE3 = DirectCast(manager.DataSources("Cell"), DataSourceDSE3)
        Assert.Equal({"Cell 4", "127.0.0.1"}, {source.Description, source.DSEHost})
        Dim rule As DrameLixRule = manager.Rules("Jam")
        ' The rule's text, message, recipient and the MailServer set after construction must all
        ' come back from the file.
        Assert.Equal({"DS::Cell::VALUENAME::TAGGROUP::Demo::TAG::Counter>3", "Jammed", "Ops", "Plant"}, {rule.Rule, rule.Message, rule.WhoToNotify, rule.MailServer})
        Assert.False(rule.OneShot)
        Assert.Equal("DS::Cell::VALUENAME::TAGGROUP::Demo::TAG::Counter", manager.GetAlias("Count"))
        manager.Kill()
    End Sub

    <Fact>
    Public Sub LoadRemote_KeepsTheManagerOfTheSameHost()
        DataSourceManager.LoadRemote("plant", "19336")
        Dim manager As DataSourceManager = DataSourceManager.getInstance()
        ' A second call with the same host and port must leave getInstance returning the very same
        ' manager.
        DataSourceManager.LoadRemote("plant", "19336")
        Assert.Same(manager, DataSourceManager.getInstance())
        manager.Kill()
    End Sub
End Class
