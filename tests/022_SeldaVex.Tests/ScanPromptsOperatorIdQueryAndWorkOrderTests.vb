Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The additional scan-item prompt the engine asks for, the operator-ID check by SQL query, the work orders and the
''' MelremexDataVac sales-order customization, run from the HMI against the engine stand-in that StartPathTests
''' starts (one main screen and one engine connection per process).
''' </summary>
Public Class ScanPromptsOperatorIdQueryAndWorkOrderTests

    ''' <summary>Hands an object to the HMI as the engine's answer does, off the UI thread.</summary>
    Private Shared Sub FromTheEngine(obj As Object)
        Dim packet = New XElement("DataServ_Response", New XElement("Response", New XElement("ResponseStatus", 1),
            New XElement("ObjectClass", obj.GetType().FullName), New XElement("ObjectData", AlveZa.Global.Functions.SerializeToBase64(obj)),
            New XElement("ObjectCompressed", "false"))).ToString()
        Task.Run(Sub() SeldaVex.DSEConnectionHandler.getInstance("localhost", Port).ProcessRecievedPacket(packet))
    End Sub

    ''' <summary>The scanner box of the main screen, put there as a screen file puts it the first time.</summary>
    Private Shared Function ScannerBox() As SeldaVex.BeltadorScannerBox
        MainScreen()
        Dim handler = SeldaVex.ControlHandler.GetInstance()
        If handler.ScannerBox Is Nothing Then
            Dim box = SeldaVex.BeltadorScannerBox.CreationFields()
            box.Rows(0)("name") = "ScannerBox"
            box.Rows(0)("parent") = "doMainScreen"
            box.Rows(0)("tagfor_ScannerEnabledTag") = "LITERAL::1"
            box.Rows(0)("tagfor_ScannerEnabledValue") = "LITERAL::1"
            Dim screen As New DataSet
            screen.Tables.Add(box)
            handler.LoadScreenFromDataSet(screen)
        End If
        Return handler.ScannerBox
    End Function

    <Fact>
    Public Sub AdditionalScanItems_TheEngineAsksFor_AreSentBackToIt()
        ScannerBox()
        ' After a cycle starts, the engine asks for the conditional scan items its branch needs (Heater, of ScannerConfig.xml).
        Dim op As New AlveZa.Operation("AdditionalScans", AlveZa.Operation.OperationType.Prompt_OK, "Enter Additional Scan Items",
                                       AlveZa.Operation.TriggerTypes.ParentOperation, "", Nothing, "", AlveZa.Prompt.PromptTypes.Operation) With {.OnTheFly = True}
        op.OperationFields.Add(New AlveZa.OperationField("COMMAND::Heater", "", AlveZa.OperationField.OperationFieldDirection.Set, "", "Heater", True, "Heater", GetType(String)))
        Dim asked As String() = Nothing
        Using WhenShown(Of SeldaVex.frmRunConditionalIncomingScanItemPrompt)(
            Sub(f)
                Dim boxes = TextBoxesIn(f).ToArray()
                asked = TextsIn(f).ToArray()
                boxes(0).Text = "h7"
                Raise(boxes(0), "OnKeyDown", New KeyEventArgs(Keys.Return))
            End Sub)
            FromTheEngine(op)
            Assert.True(EngineGot($"AdditionalScans?Heater=H7&Result=1&GUID={op.CommandGUID}"))
        End Using
        Assert.Contains("Heater", asked)
    End Sub

    Private Shared Function TextBoxesIn(c As Control) As IEnumerable(Of TextBox)
        Return c.Controls.OfType(Of TextBox).Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf TextBoxesIn))
    End Function

    <Fact>
    Public Sub OperatorIdCheck_ByQuery_RunsOnTheConfiguredServer_AndRejectsWhenItCannotBeReached()
        MainScreen()
        Const Parameter As String = "Beltador Environment Items::TAG::OPIDValidationParameter"
        Const Enabled As String = "Beltador Environment Items::TAG::EnableOPIDValidation"
        Const Connection As String = "Beltador Environment Items::TAG::OPIDValidationConnectionString"
        ' A port on this machine that nothing listens on: the SQL Server the setting names cannot be reached.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim closed As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim given As String = CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::" & Parameter))
        Try
            WriteEngineTag(Connection, $"Data Source=127.0.0.1,{closed};Initial Catalog=fenbetro_test;User ID=fenbetro;Password=fenbetro;Connect Timeout=2")
            WriteEngineTag(Parameter, "ONQUERY:SELECT OPID FROM Operators")
            WriteEngineTag(Enabled, "True")
            Assert.False(SeldaVex.BeltadorOperatorBox.CheckValidation("777"))
            Assert.True(EngineGot("QUERY OPID Validation Failed To Execute Query. Query: 'SELECT OPID FROM Operators'"))
        Finally
            WriteEngineTag(Enabled, "False")
            WriteEngineTag(Parameter, given)
        End Try
    End Sub

    ''' <summary>Puts a file into the stand-in's data folder and has the HMI fetch it, as it does on a change.</summary>
    Private Shared Sub DeliverFile(name As String, content As String)
        Dim data As String = SnifferCaptureTests.EngineData()
        File.WriteAllText(Path.Combine(data, name), content)
        SeldaVex.FileHandler.getInstance.RequestSpecificFile(name)
    End Sub

    <Fact>
    Public Sub SalesOrderCustomization_OpensOnTheScan_AndCancelsTheCycleWithoutTheSalesDatabase()
        Dim box = ScannerBox()
        ' Switched on in the engine's data, with the Oracle connection string as its data: no Oracle server listens here.
        DeliverFile("Customizations.xml", "<Beltador_Customization><Customization><Name>MELREMEX_LAX_SALESORDERLOAD</Name><Enabled>true</Enabled><Location>0</Location><Type>0</Type><Description /><CustomData>Data Source=127.0.0.1:1521/SALES;User Id=lax;Password=lax</CustomData><License>_</License></Customization></Beltador_Customization>")
        Assert.True(WaitFor(Function() TelraNix.CustomizationHandler.GetInstance().IsEnabled("MELREMEX_LAX_SALESORDERLOAD"), 10))
        ' No Oracle server and no cached copy: the form tells the operator it has no user information and cancels the cycle.
        Dim opened As Boolean, told As String = Nothing
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    opened = opened OrElse Application.OpenForms.OfType(Of SeldaVex.MelremexDataVac).Any()
                                    Dim m = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "User Information Failure")
                                    If m IsNot Nothing Then
                                        told = m.Text
                                        m.Close()
                                    End If
                                End Sub
            tm.Start()
            Dim since As Integer = EngineLog.ToString().Length
            box.EnterText("7")
            Assert.True(WaitFor(Function() told IsNot Nothing, 10))
            Assert.True(opened)
            WaitFor(Function() False, 1)
            Assert.DoesNotContain("StartCycle?", EngineLog.ToString().Substring(since))
        End Using
    End Sub

    <Fact>
    Public Sub WorkOrderDisplay_ReadsTheWorkOrderFromTheEngine()
        MainScreen()
        Dim display As New SeldaVex.BeltadorWorkOrderDisplay()
        ' The web view (WebView2) cannot start here, so the display's own read of the work order is run as it runs once the view is up.
        GetType(SeldaVex.BeltadorWorkOrderDisplay).GetField("activeWorkOrder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(display, "Demo")
        GetType(SeldaVex.BeltadorWorkOrderDisplay).GetMethod("UpdateActiveWorkOrder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(display, Nothing)
        Dim definition = GetType(SeldaVex.BeltadorWorkOrderDisplay).GetField("activeWorkOrderDefinition", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(WaitFor(Function() definition.GetValue(display) IsNot Nothing, 10))
        Assert.True(EngineGot("WorkOrder?ACTION=LIST&WorkOrder=Demo -> application/json"))
        Dim wo = CType(definition.GetValue(display), AlveZa.FenbeTro.WorkOrder.Models.WorkOrderDefinition)
        Assert.Equal("Check", wo.Pages.Single().Title)
    End Sub

End Class
