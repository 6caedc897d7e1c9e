Imports System.Net.Mail

''' <summary>
''' The configuration forms: each opens over a live DSE 3 source; the data-source editor adds a source; the mail
''' form edits a remote engine's mail configuration and pushes it back.
''' </summary>
Public Class ConfigFormTests
    Implements IDisposable

    ''' <summary>
    ''' The forms are opened from the main window, as the program does; they take their owner and the allowed
    ''' source count from it (its Load, and so its licence check, does not run here).
    ''' </summary>
    Public Sub New()
        UseWorkFolder()
        LogInAdministrator()
        ' A new main window is made for each test, and Dispose releases it and clears the
        ' reference.
        DrameLix_Info.getInstance().MainForm = New frmDrameLix
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DrameLix_Info.getInstance().MainForm.Dispose()
        DrameLix_Info.getInstance().MainForm = Nothing
    End Sub

    ''' <summary>
    ''' Runs open (which may show a form modally); once a form of type T is shown, closes it (from the message loop,
    ''' so that this timer goes on) and answers No to whatever it then asks.
    ''' </summary>
    Private Shared Sub Opens(Of T As Form)(open As Action)
        ' seen turns true once the T form appears; from then on every other visible form is taken
        ' to be a prompt and gets No.
        Dim seen As Boolean = False
        ' The form stays visible until its queued Close runs, so the set keeps later ticks from
        ' queuing Close again for the same form.
        Dim closing As New HashSet(Of Form)
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible).ToList()
                                            If TypeOf f Is T Then
                                                seen = True
                                                ' BeginInvoke defers Close to the message loop, so
                                                ' the tick handler returns and the timer keeps
                                                ' ticking while any prompt that Close raises is
                                                ' shown modally.
                                                If closing.Add(f) Then f.BeginInvoke(New Action(AddressOf f.Close))
                                            ElseIf seen Then
                                                f.DialogResult = DialogResult.No
                                            End If
                                        Next
                                    End Sub
            closer.Start()
            open()
            ' Waits up to 10 s until the form has been seen and nothing is visible; the main
            ' window made in the constructor is never shown, so it does not hold this wait open.
            PumpUntil(Function() seen AndAlso Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible), 10000)
        End Using
        ' The form type's name is the failure message if the form never appeared.
        Assert.True(seen, GetType(T).Name)
    End Sub

    <Fact>
    Public Sub EachConfigForm_Opens()
        Dim port As Integer = StartEngine()
        ' Pointing the manager at the engine's port lets the forms that read tags reach the live
        ' source.
        DataSourceManager.LoadRemote("127.0.0.1", CStr(port))
        Dim manager As DataSourceManager = DataSourceManager.getInstance()
        manager.DataSources.Add(New DataSourceDSE3 With {.Name = "Line", .DSEHost = "127.0.0.1", .DSEPort = port})
        manager.AddRule(New DrameLixRule("Counter high", "DS::Line::VALUENAME::TAGGROUP::Demo::TAG::Counter>5", True, "High", "ops@localhost", True))
        manager.AddAlias("Count", "DS::Line::VALUENAME::TAGGROUP::Demo::TAG::Counter")
        ' The forms open only after the source added above reports Connected, or after 20 s.
        PumpUntil(Function() manager.DataSources("Line").Connected)
        BeltadorMailManager.Reset()
        ' Loading an empty DataSet after Reset makes the mail form open with no servers.
        BeltadorMailManager.getInstance().Load(New DataSet)

        Opens(Of MailConfigForm)(Sub() Call New MailConfigForm().DisplayFormDSE3())
        Opens(Of DatasourceConfigForm)(Sub() Call New DatasourceConfigForm().DisplayFormDSE3())
        ' Each of the three source types has its panel opened, and Close is called on the source
        ' after its panel is shown.
        For Each source As DataSource In {New DataSourceDSE3, New DataSourceDSE2_5, New DataSourceMSSQL}
            Opens(Of DataSourcePanelForm)(Sub() Call New DataSourcePanelForm().DisplayForm(source, New DatasourceConfigForm))
            source.Close()
        Next
        Opens(Of BasicRuleConfigForm)(Sub() Call New BasicRuleConfigForm().DisplayFormFromDSE3())
        Opens(Of RuleConfigForm)(Sub() Call New RuleConfigForm().DisplayForm())
        Opens(Of RuleConfigForm_LowRes)(Sub() Call New RuleConfigForm_LowRes().DisplayForm())
        ' The update form gets the first rule's saved row, taken from the DataTable its Save
        ' returns.
        Opens(Of Rule_UpdateForm_Remote)(Sub() Call New Rule_UpdateForm_Remote().ShowForm("127.0.0.1", CStr(port), manager.Rules(0).Save().Rows(0), New List(Of String) From {"Ops"}))
        Opens(Of AliasForm)(Sub() Call New AliasForm().DisplayFormFromDSE3())
        Opens(Of AliasTagPicker)(Sub() Call New AliasTagPicker().Display())
        Opens(Of SpecificTagSelector)(Sub() Call New SpecificTagSelector().Display())
        Opens(Of CopyMessageForm)(Sub() Call New CopyMessageForm().Show())
        ' Save writes the configuration, and IDLookups.xml is copied into the same
        ' ConfigurationDataPath, so the import form opened on that folder finds both.
        manager.Save()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData", "IDLookups.xml"), Path.Combine(AlveZa.Global.Configuration.ConfigurationDataPath, "IDLookups.xml"), True)
        Opens(Of RuleAlarmImport)(Sub() Call New RuleAlarmImport(AlveZa.Global.Configuration.ConfigurationDataPath).Show())
        manager.Kill()
    End Sub

    <Fact>
    Public Sub DataSourceEditor_AddsTheSourceItsPanelDescribes()
        ' Host "editor" and port "0" give a manager with no engine behind it; the test only checks
        ' what gets added.
        DataSourceManager.LoadRemote("editor", "0")
        Dim editor As New DatasourceConfigForm
        Find(Of ComboBox)(editor, "DataSourceTypeCB").SelectedItem = DataSource.SourceType.DSE3
        ' AddBtn's click shows the panel form, so this timer fills it and clicks SubmitBtn from
        ' the message loop while PerformClick is still running.
        Using fill As New Timer With {.Interval = 300}
            AddHandler fill.Tick, Sub()
                                      Dim panelForm As DataSourcePanelForm = Application.OpenForms.OfType(Of DataSourcePanelForm).FirstOrDefault(Function(f) f.Visible)
                                      If panelForm Is Nothing Then Return
                                      fill.Stop()
                                      Find(Of TextBox)(panelForm, "NameTB").Text = "Press"
                                      Find(Of TextBox)(panelForm, "HostTB").Text = "127.0.0.1"
                                      Find(Of TextBox)(panelForm, "PortTB").Text = "19400"
                                      Click(panelForm, "SubmitBtn")
                                  End Sub
            fill.Start()
            editor.DisplayFormDSE3()
            Click(editor, "AddBtn")
        End Using
        ' When the click returns, the source must be in the manager under the name typed into
        ' NameTB.
        Dim added As DataSourceDSE3 = DirectCast(DataSourceManager.getInstance().DataSources("Press"), DataSourceDSE3)
        Assert.Equal({"127.0.0.1", "19400"}, {added.DSEHost, CStr(added.DSEPort)})
        editor.Dispose()
        DataSourceManager.getInstance().Kill()
    End Sub

    Private Shared Function Crypt(encrypt As Boolean, data As Byte()) As Byte()
        Dim input As Stream = New MemoryStream(data)
        ' Encrypt and Decrypt are called with True, the same flag ReadSaved in ConfigurationTests
        ' uses for saved files.
        Return CType(If(encrypt, TormeMex.SecurityManager.Encrypt(input, True), TormeMex.SecurityManager.Decrypt(input, True)), MemoryStream).ToArray()
    End Function

    <Fact>
    Public Sub MailForm_FromRemote_PushesTheEditedConfiguration()
        Dim data As String = Nothing
        ' StartEngine fills data with the engine's own copy of the sample folder, which holds the
        ' mail file.
        Dim port As Integer = StartEngine(data)
        Dim remoteFile As String = Path.Combine(data, "MailConfiguration.encrypted")
        BeltadorMailManager.Reset()
        BeltadorMailManager.getInstance().AddMailServer(New DataservMail("Plant", True) With {.Host = "127.0.0.1", .Port = "25", .SendAddress = New MailAddress("dramelix@localhost")})
        ' The engine's mail file is made by saving the Plant server to XML and encrypting it;
        ' killing the local manager afterwards means the form must fetch the configuration from
        ' the engine.
        File.WriteAllBytes(remoteFile, Crypt(True, Text.Encoding.ASCII.GetBytes(BeltadorMailManager.getInstance().Save().GetXml())))
        BeltadorMailManager.getInstance().Kill()

        Dim form As New MailConfigForm
        ' The edit is followed by GlobalSave and then btnDone; the assertions read only the
        ' engine's file, so this pair of clicks must push the change back.
        Opens(Of MailConfigForm)(Sub()
                                     form.DisplayFromRemote("127.0.0.1", CStr(port))
                                     Find(Of TextBox)(form, "GlobalCompanyTB").Text = "Acme"
                                     Click(form, "GlobalSave")
                                     Click(form, "btnDone")
                                 End Sub)
        BeltadorMailManager.getInstance().Kill()

        Dim pushed As New DataSet
        ' The engine's file is decrypted and read: the Plant server must survive and Company must
        ' now be Acme.
        pushed.ReadXml(New MemoryStream(Crypt(False, File.ReadAllBytes(remoteFile))))
        Assert.Equal("Plant", pushed.Tables("Servers").Rows(0)("Name"))
        Assert.Equal("Acme", pushed.Tables("MailSettings").Rows(0)("Company"))
    End Sub

    <Fact>
    Public Sub RuleRow_LoadsAConditionThatEndsWithItsOperator()
        Using row As New SimpleRuleMorePanel
            row.LoadConditionalParts("AND", "Temp >")
            ' "Temp >" ends with its operator, and GetConditional returns it as "Temp > " with a
            ' trailing space and the conjunction unchanged.
            Assert.Equal(Tuple.Create("AND", "Temp > "), row.GetConditional())
        End Using
    End Sub
End Class
