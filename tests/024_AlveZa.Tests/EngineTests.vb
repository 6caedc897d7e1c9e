' Runs the engine readers against a local TestEngine, each test scripting the reply and checking
' what was parsed and which request line the engine saw. A Response document carries no blank line
' unless the test appends CRLFCRLF, so the tests tell apart readers that end on a timeout, on
' connection close, on the blank line or on Content-Length. NextRequest yields request lines in
' arrival order, so calls that send several requests can be checked step by step.
Imports AlveZa.Global
Imports Xunit

Public Class EngineTests

    <Fact>
    Public Sub RawRequest_OnTimeout_KeepsTheDataReceived()
        ' The reply never ends with CRLFCRLF, so the reader stops on its timeout and must still
        ' hand the data it got to the caller's DataSet.
        Using engine As New TestEngine(Function(req) TestEngine.Response(1, "ok")) With {.HoldMs = 1500}
            Dim ds As New DataSet
            ds.ReadBeltadorEngineXML("127.0.0.1", engine.Port, "Status?", 300)
            ' The raw request line is just the verb and path, with no HTTP version after it.
            Assert.Equal("GET /Status?", engine.NextRequest())
            Assert.Equal("ok", ds.Tables("Response").Rows(0)("ObjectData"))
        End Using
    End Sub

    <Fact>
    Public Sub RawRequest_OnTimeout_FillsATypedResponse()
        ' Callers such as 003's UnitReport read the response schema first, so ResponseStatus is an Integer.
        Using engine As New TestEngine(Function(req) TestEngine.Response(1, "ok")) With {.HoldMs = 1500}
            Dim ds As New DataSet("DataServ_Response")
            ' The assertion compares against a boxed Integer, so the read must fill this pre-typed
            ' column rather than store the status as text.
            ds.Tables.Add("Response").Columns.Add("ResponseStatus", GetType(Integer))
            ds.ReadBeltadorEngineXML("127.0.0.1", engine.Port, "Status?", 300)
            Assert.Equal(1, ds.Tables("Response").Rows(0)("ResponseStatus"))
        End Using
    End Sub

    <Fact>
    Public Sub PathRequest_EndsWhenTheEngineClosesWithoutABlankLine()
        ' HoldMs stays 0, so the engine closes the connection right after writing a reply that has
        ' no blank line.
        Using engine As New TestEngine(Function(req) TestEngine.Response(1, "ok"))
            Dim ds As New DataSet
            Dim t As Task = Task.Run(Sub() ds.ReadBeltadorEngineXML($"http://127.0.0.1:{engine.Port}/Status"))
            Assert.True(t.Wait(5000))
            Assert.Equal("ok", ds.Tables("Response").Rows(0)("ObjectData"))
        End Using
    End Sub

    <Fact>
    Public Sub EngineAssemblyVersion_IsReadFromStatusUntilCrLfCrLf()
        ' The version is the AssemblyVersion: value inside the status ObjectData.
        Using engine As New TestEngine(Function(req) TestEngine.Response(1, "StatusMessageResponse?Name:DSE&AssemblyVersion:3.2.1") & vbCrLf & vbCrLf)
            Assert.Equal("3.2.1", Functions.GetEngineAssemblyVersionByDataPath($"http://127.0.0.1:{engine.Port}/Config/"))
        End Using
    End Sub

    <Fact>
    Public Sub HttpReader_ReadsTheBodyByContentLength()
        Using engine As New TestEngine(Function(req) TestEngine.Http(TestEngine.Response(1, "body")))
            Dim ds As New DataSet
            ds.ReadBeltadorEngineXMLFromHttp("127.0.0.1", engine.Port, "GetData?Table=T", 5000)
            Assert.Equal("GET /GetData?Table=T", engine.NextRequest())
            Assert.Equal("body", ds.Tables("Response").Rows(0)("ObjectData"))
        End Using
    End Sub

    <Fact>
    Public Sub Schema_LoadsTablesWithoutRows()
        ' The reply is bare schema text, not a Response document.
        Dim xsd As String = Files.GetSchema(Files.PLC)
        Using engine As New TestEngine(Function(req) xsd)
            Dim ds As New DataSet
            ds.ReadBeltadorEngineXMLSchema($"http://127.0.0.1:{engine.Port}/GetSchema?File=PLC.xml")
            Assert.Equal("GET /GetSchema?File=PLC.xml", engine.NextRequest())
            Assert.True(ds.Tables("PLC").Columns.Contains("IP"))
            Assert.Equal(0, ds.Tables("PLC").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SingleTagValue_FailureGivesNothingAndTheEngineMessage()
        Using engine As New TestEngine(Function(req) TestEngine.Response(0, "No such tag") & vbCrLf & vbCrLf)
            Dim sMessage As String = ""
            ' Status 0 gives Nothing and passes the ObjectData text back through sMessage.
            Assert.Null(Functions.GetSingleTagValueFromDataservEngine("127.0.0.1", engine.Port, "TAGGROUP::G::TAG::T", sMessage))
            Assert.Equal("No such tag", sMessage)
            Assert.Equal("GET /Read?TagScope=TAG&VALUEONLY=True&TagName=TAGGROUP::G::TAG::T", engine.NextRequest())
        End Using
    End Sub

    <Fact>
    Public Sub PagedRemoteData_JoinsEveryPage()
        ' Row count is 3; page 1 gives a and b, any other page gives c, and each page is a Base64
        ' DataSet inside ObjectData.
        Dim reply = Function(req As String) As String
                        If req.Contains("/GetRowCount?") Then Return TestEngine.Http(TestEngine.Response(1, "3"))
                        Dim dsPage As New DataSet
                        dsPage.Tables.Add("T").Columns.Add("N")
                        dsPage.Tables(0).Rows.Add(If(req.Contains("PageNumber=1"), "a", "c"))
                        If req.Contains("PageNumber=1") Then dsPage.Tables(0).Rows.Add("b")
                        Return TestEngine.Http(TestEngine.Response(1, Functions.SerializeToBase64(dsPage)))
                    End Function
        Using engine As New TestEngine(reply)
            Dim sMessage As String = ""
            ' 3 rows at page size 2: getting exactly a, b, c shows that page 1 and one later page
            ' were fetched and appended in page order.
            Dim dt As DataTable = Functions.GetPagedRemoteData("127.0.0.1", engine.Port, "T", 2, sMessage)
            Assert.Equal({"a", "b", "c"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("N"))).ToArray())
            Assert.StartsWith("GET /GetRowCount?Table=T ", engine.NextRequest())
            Assert.Contains("/GetData?Table=T&", engine.NextRequest())
        End Using
    End Sub

    <Fact>
    Public Sub RemoteLog_SendsMessageAndEvent()
        Using engine As New TestEngine(Function(req) TestEngine.Http(TestEngine.Response(1, "")))
            Functions.SubmitRemoteLog("127.0.0.1", engine.Port, "Started", 5)
            Dim req As String = engine.NextRequest()
            ' The message is URL-encoded, with the space sent as %20, and is followed by a From:
            ' suffix.
            Assert.StartsWith("GET /LOG?MESSAGE=Started%20From:", req)
            Assert.Contains("&EVENT=5 ", req)
        End Using
    End Sub

    <Fact>
    Public Sub OperatorID_RegexModeChecksTheSuppliedID()
        Dim reply = Function(req As String) As String
                        ' The enable switch answers True, and any other setting gets a REGEX: rule
                        ' of OP plus three digits.
                        Dim value As String = If(req.Contains("EnableOPIDValidation"), "True", "REGEX:^OP\d{3}$")
                        Return TestEngine.Response(1, value) & vbCrLf & vbCrLf
                    End Function
        Using engine As New TestEngine(reply)
            Dim sResult As String = ""
            ' OP123 matches the rule and is echoed into sResult; OPX lacks the three digits and
            ' fails.
            Assert.True(Functions.OperatorIDValidationCheck("127.0.0.1", engine.Port, "OP123", sResult))
            Assert.Equal("OP123", sResult)
            Assert.False(Functions.OperatorIDValidationCheck("127.0.0.1", engine.Port, "OPX"))
        End Using
    End Sub
End Class
