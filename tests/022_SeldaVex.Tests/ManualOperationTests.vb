Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' Manual operations in the running HMI: 020's sequences from the engine's ManualOperation.xml, each shown as a
''' BeltadorManualOperation prompt, opened from the Manual Operations menu or by its trigger tag.
''' </summary>
Public Class ManualOperationTests

    ''' <summary>
    ''' One sequence of two operations: Inspect opens from the menu, Refill when the Message tag reads Refill. Both ask
    ''' for a Serial unless Refill's fields are given.
    ''' </summary>
    Private Shared Function Operations(inspect As String, Optional refillFields As String = Nothing) As String
        Dim serial As String = Field("Serial", "Serial")
        Dim op = Function(name As String, display As String, triggerType As Integer, trigger As String, value As String, fields As String)
                     Return $"<OPERATION><Name>{name}</Name><Type>0</Type><Display>{display}</Display><TriggerType>{triggerType}</TriggerType>" &
                            $"<Trigger>{trigger}</Trigger><TriggerValue>{value}</TriggerValue><SpecificScreen /><WriteTagGroup><Name /></WriteTagGroup>" &
                            fields & "</OPERATION>"
                 End Function
        Return "<?xml version=""1.0"" standalone=""yes""?><SEQUENCEOFOPERATIONS><SEQUENCE><Name>Service</Name><EntryPoint>Inspect</EntryPoint>" &
               op("Inspect", inspect, 0, "", "", serial) & op("Refill", "Refill the tank", 1, "TAGGROUP::Demo::TAG::Message", "LITERAL::Refill", If(refillFields, serial)) &
               "</SEQUENCE></SEQUENCEOFOPERATIONS>"
    End Function

    ''' <summary>A field the operator gives (direction 1), or with direction 2 one the HMI shows.</summary>
    Private Shared Function Field(name As String, source As String, Optional direction As Integer = 1, Optional required As Boolean = True, Optional lookupList As String = "") As String
        Return $"<OperationField><Name>{name}</Name><Display>{name}</Display><DataType>System.String</DataType><LookupList>{lookupList}</LookupList>" &
               $"<Required>{required.ToString().ToLower()}</Required><Direction>{direction}</Direction><Source>{source}</Source><Destination /></OperationField>"
    End Function

    Private Shared Function MenuItem(display As String) As ToolStripItem
        Dim menu = Member(Of ToolStripMenuItem)(MainScreen(), "ManualOperationsToolStripMenuItem")
        Dim item As ToolStripItem = Nothing
        WaitFor(Function()
                    Try
                        item = menu.DropDownItems.Cast(Of ToolStripItem).FirstOrDefault(Function(i) i.Text = display)
                    Catch ex As InvalidOperationException
                    End Try
                    Return item IsNot Nothing
                End Function, 15)
        Return item
    End Function

    ''' <summary>The shown prompt of the named operation: its form and its control.</summary>
    Private Shared Function Prompt(name As String) As SeldaVex.BeltadorManualOperation
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).SelectMany(Function(f) f.Controls.OfType(Of SeldaVex.BeltadorManualOperation)).
            FirstOrDefault(Function(m) m.Operation.Name = name)
    End Function

    Private Shared Sub Answer(manop As SeldaVex.BeltadorManualOperation, serial As String)
        manop.OpFiPanels.Single().Controls.OfType(Of TextBox).Single().Text = serial
        AllControls(manop).OfType(Of Button).First(Function(b) b.Text = "Submit" AndAlso b.Visible).PerformClick()
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The prompt is modal: once the named operation's prompt shows, answer runs on it.</summary>
    Private Shared Function WhenPrompted(name As String, answer As Action(Of SeldaVex.BeltadorManualOperation)) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim manop = Prompt(name)
                                If manop Is Nothing Then Return
                                tm.Stop()
                                answer(manop)
                            End Sub
        tm.Start()
        Return tm
    End Function

    Private Shared Sub WriteTag(name As String, value As String)
        Dim wrote = Engine($"Write?WriteStyle=KEYPAIR&TAGGROUP::Demo::TAG::{name}={value}")
    End Sub

    <Fact>
    Public Sub UserStartedOperation_OpensFromTheMenu_AsTheLatestFileDefinesIt()
        MainScreen()
        ProcessScreenTests.DeliverFile("ManualOperation.xml", Operations("Inspect the part"))
        Assert.NotNull(MenuItem("Inspect the part"))
        ' The engine's file changes: the menu and the prompt it opens follow the new definition.
        ProcessScreenTests.DeliverFile("ManualOperation.xml", Operations("Inspect the hose"))
        Dim item = MenuItem("Inspect the hose")
        Dim shown As String = Nothing
        Using WhenPrompted("Inspect", Sub(manop)
                                          shown = manop.Operation.Display
                                          Answer(manop, "A17")
                                          EngineGot("Inspect?Serial=A17&Result=1&GUID=")
                                          manop.FindForm().Close()
                                      End Sub)
            item.PerformClick()
        End Using
        Assert.Equal("Inspect the hose", shown)
        Assert.Contains("Inspect?Serial=A17&Result=1&GUID=", EngineLog.ToString())
    End Sub

    <Fact>
    Public Sub TriggerTag_ShowsTheOperation_WhichStaysUntilAnsweredAndTheTagClears()
        MainScreen()
        ProcessScreenTests.DeliverFile("ManualOperation.xml", Operations("Inspect the part"))
        Assert.NotNull(MenuItem("Inspect the part"))
        Dim refused As Boolean, stillShown As Boolean
        Dim message = WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m)
                                                                         refused = String.Join(" ", TextsIn(m)).Contains("Cannot Close")
                                                                         m.DialogResult = DialogResult.OK
                                                                     End Sub)
        Dim prompted = WhenPrompted("Refill", Sub(manop)
                                                  ' Closed before the engine answered, while the tag still asks: refused.
                                                  manop.FindForm().Close()
                                                  stillShown = Prompt("Refill") IsNot Nothing
                                                  Answer(manop, "B2")
                                                  EngineGot("Refill?Serial=B2&Result=1&GUID=")
                                                  WriteTag("Message", "Done")
                                              End Sub)
        WriteTag("Message", "Refill")
        Assert.True(WaitFor(Function() Prompt("Refill") Is Nothing AndAlso EngineLog.ToString().Contains("Refill?Serial=B2&Result=1&GUID="), 20))
        message.Dispose()
        prompted.Dispose()
        Assert.True(refused AndAlso stillShown)
    End Sub

    ''' <summary>Refill, with the fields given, shown by its trigger tag; answer runs on it, then the tag clears.</summary>
    Private Shared Sub Refill(inspect As String, fields As String, answer As Action(Of SeldaVex.BeltadorManualOperation))
        MainScreen()
        ProcessScreenTests.DeliverFile("ManualOperation.xml", Operations(inspect, fields))
        Assert.NotNull(MenuItem(inspect))
        ' The file can be read twice, and each read rebuilds the operations 3 s later; a rebuild
        ' after the prompt shows would leave it without the tag watch that closes it.
        WaitFor(Function() False, 4)
        Dim answered As Boolean
        ' The prompt is modal: it is answered, and the tag cleared, while it shows.
        Using WhenPrompted("Refill", Sub(manop)
                                         answer(manop)
                                         answered = True
                                         ' The prompt watches its trigger tag from 3 s after it shows.
                                         WaitFor(Function() False, 4)
                                         WriteTag("Message", "Done")
                                     End Sub)
            WriteTag("Message", "Refill")
            Assert.True(WaitFor(Function() answered AndAlso Prompt("Refill") Is Nothing, 20))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInTheLastField_SendsTheTriggeredOperationOnce()
        Const sent As String = "Refill?Serial=B7&Lot=L5&Result=1&GUID="
        Refill("Inspect the lot", Field("Serial", "Serial") & Field("Lot", "Lot"),
               Sub(manop)
                   For Each pair In manop.OpFiPanels.Zip({"B7", "L5"}, Function(p, v) New With {p, v})
                       Dim box = pair.p.Controls.OfType(Of TextBox).Single()
                       box.Text = pair.v
                       Raise(box, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                   Next
                   EngineGot(sent)
               End Sub)
        Dim log As String = EngineLog.ToString()
        Assert.Equal(1, (log.Length - log.Replace(sent, "").Length) \ sent.Length)
    End Sub

    <Fact>
    Public Sub DisplayTextTagField_ShowsTheTagValue()
        Dim shown As String = Nothing
        Refill("Inspect the gauge", Field("Serial", "Serial") & Field("Count", "DISPLAYTEXTTAG::TAGGROUP::Demo::TAG::Counter", direction:=2),
               Sub(manop)
                   WriteTag("Counter", "317")
                   Dim label = manop.OpFiPanels.Single(Function(p) p.OperationField.Name = "Count").Controls.OfType(Of Label).Single()
                   WaitFor(Function() label.Text = "317", 10)
                   shown = label.Text
               End Sub)
        Assert.Equal("317", shown)
    End Sub

    <Fact>
    Public Sub LookupFieldWithoutItsList_IsSentEmpty()
        Refill("Inspect the colour", Field("Serial", "Serial") & Field("Colour", "Colour", required:=False, lookupList:="No Such List"),
               Sub(manop)
                   manop.OpFiPanels(0).Controls.OfType(Of TextBox).Single().Text = "C3"
                   AllControls(manop).OfType(Of Button).First(Function(b) b.Text = "Submit" AndAlso b.Visible).PerformClick()
                   EngineGot("Refill?Serial=C3&Colour=&Result=1&GUID=")
               End Sub)
        Assert.Contains("Refill?Serial=C3&Colour=&Result=1&GUID=", EngineLog.ToString())
    End Sub

End Class
