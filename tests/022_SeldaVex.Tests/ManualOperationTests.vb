Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' Manual operations in the running HMI: 020's sequences from the engine's ManualOperation.xml, each shown as a
''' BeltadorManualOperation prompt, opened from the Manual Operations menu or by its trigger tag.
''' </summary>
Public Class ManualOperationTests

    ''' <summary>One sequence of two operations: Inspect opens from the menu, Refill when the Message tag reads Refill.</summary>
    Private Shared Function Operations(inspect As String) As String
        Dim op = Function(name As String, display As String, triggerType As Integer, trigger As String, value As String)
                     Return $"<OPERATION><Name>{name}</Name><Type>0</Type><Display>{display}</Display><TriggerType>{triggerType}</TriggerType>" &
                            $"<Trigger>{trigger}</Trigger><TriggerValue>{value}</TriggerValue><SpecificScreen /><WriteTagGroup><Name /></WriteTagGroup>" &
                            $"<OperationField><Name>Serial</Name><Display>Serial</Display><DataType>System.String</DataType><LookupList /><Required>true</Required>" &
                            $"<Direction>1</Direction><Source>Serial</Source><Destination /></OperationField></OPERATION>"
                 End Function
        Return "<?xml version=""1.0"" standalone=""yes""?><SEQUENCEOFOPERATIONS><SEQUENCE><Name>Service</Name><EntryPoint>Inspect</EntryPoint>" &
               op("Inspect", inspect, 0, "", "") & op("Refill", "Refill the tank", 1, "TAGGROUP::Demo::TAG::Message", "LITERAL::Refill") &
               "</SEQUENCE></SEQUENCEOFOPERATIONS>"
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

End Class
