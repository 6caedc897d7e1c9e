' Starts the engine, points a DataSourceDSE3 at it and adds two mail rules. It then writes a tag
' through the engine and counts what reaches the SmtpSink. The source starts disabled so both
' rules exist before it reads, and the test checks that no mail arrives until the write.
Imports System.Net.Mail

''' <summary>
''' The notifier's jobs behind the licence check: a rule on a DSE 3 data source (the engine stand-in) mails
''' through the loopback SMTP server.
''' </summary>
Public Class NotifierTests

    Public Sub New()
        UseWorkFolder()
    End Sub

    <Fact>
    Public Sub RuleOnDse3Source_MailsOnceWhenItBecomesTrue()
        Dim port As Integer = StartEngine()
        Using smtp As New SmtpSink
            BeltadorMailManager.Reset()
            Dim server As New DataservMail("Local") With {.Host = "127.0.0.1", .Port = CStr(smtp.Port), .SendAddress = New MailAddress("dramelix@localhost")}
            BeltadorMailManager.getInstance().AddMailServer(server)

            DataSourceManager.LoadRemote("127.0.0.1", CStr(port))
            Dim manager As DataSourceManager = DataSourceManager.getInstance()
            Dim line As New DataSourceDSE3 With {.Name = "Line", .DSEHost = "127.0.0.1", .DSEPort = port, .Enabled = False}
            manager.DataSources.Add(line)
            manager.AddRule(New DrameLixRule("Counter high", "DATASOURCE::Line::VALUENAME::TAGGROUP::Demo::TAG::Counter>5", True,
                                             "Counter is %%DS::Line::VALUENAME::TAGGROUP::Demo::TAG::Counter%%", "ops@localhost", True))
            manager.AddRule(New DrameLixRule("Counter tripled", "MULTI(DATASOURCE::Line::VALUENAME::TAGGROUP::Demo::TAG::Counter,3)>=9", True,
                                             "Tripled", "ops@localhost", True))
            ' 21 >= 9 holds only by value ("21" < "9" as text). The rules are evaluated before the source's first read.
            Thread.Sleep(1000)
            line.Enabled = True
            PumpUntil(Function() manager.DataSources("Line").Connected)
            Thread.Sleep(1000)
            Assert.Empty(smtp.Messages)

            Dim ds As New DataSet
            ' Counter=7 satisfies both rules: 7 > 5, and MULTI(7,3) = 21, which is >= 9.
            ds.ReadBeltadorEngineXML("127.0.0.1", port, "/Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::Counter=7", 5000)
            PumpUntil(Function() smtp.Messages.Count > 0)
            ' The extra 4 s lets any repeated send show up, so exactly two messages means each
            ' rule mailed once.
            Thread.Sleep(4000)

            Assert.Equal(2, smtp.Messages.Count)
            Assert.Contains(smtp.Messages, Function(m) m.Contains("Counter tripled"))
            Dim mail As String = smtp.Messages.First(Function(m) m.Contains("Counter high"))
            Assert.Contains("Counter high", mail)
            ' The %%DS::...%% insert in the rule's message is replaced by the written value 7.
            Assert.Contains("Counter is 7", mail)
            Assert.Contains("ops@localhost", mail)
            server.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ParseExp_ComparesNumbersByValueAndTextAsText()
        Dim re As New RegularExpression
        ' 12 > 5 holds by value, and b > abc holds as text because "b" sorts after "a" at the
        ' first character.
        Assert.Equal(True, re.parseExp("LITERAL::12>5"))
        Assert.Equal(True, re.parseExp("LITERAL::b>LITERAL::abc"))
    End Sub
End Class
