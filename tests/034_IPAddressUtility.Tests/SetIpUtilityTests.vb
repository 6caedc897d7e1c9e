' Drives the SetIpUtility form the way its command line would. SetArgs writes the arguments into
' the program's application object by reflection. Start then shows the form and pumps messages so
' its startup handlers run, and Find reads designer controls by name. Messages runs an action
' while a timer presses OK on each visible message window and records its label texts, so
' validation errors can be checked without a person present. The tests change one shared command
' line, so they depend on running one at a time.
Imports System.Collections.ObjectModel
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports IPAddressUtility
Imports Xunit

Public Class SetIpUtilityTests

    ''' <summary>
    ''' These flags cover static and instance, public and non-public members, so one value finds
    ''' both the hidden Application property and the Friend designer controls.
    ''' </summary>
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Gives the program's My.Application the command line it would be started with.</summary>
    Private Shared Sub SetArgs(ParamArray args() As String)
        ' This type is not public, so it is fetched by its full name from the program's assembly.
        Dim myProject = GetType(SetIpUtility).Assembly.GetType("IPAddressUtility.My.MyProject")
        Dim app = myProject.GetProperty("Application", Any).GetValue(Nothing)
        ' The command line is held in a non-public property of the base class; replacing it makes
        ' the form read these values as if the program had been started with them.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Any).SetValue(app, New ReadOnlyCollection(Of String)(args))
    End Sub

    Private Shared Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.GetType().GetProperty(name, Any).GetValue(frm), T)
    End Function

    ''' <summary>Runs act, pressing Okay on each message it shows, and returns the messages' texts.</summary>
    Private Shared Function Messages(act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     ' A shown message window runs its own modal loop, and that
                                     ' loop lets this Tick fire. ToList takes a copy, so closing a
                                     ' window does not disturb the enumeration.
                                     For Each dlg In Application.OpenForms.OfType(Of BeltadorMessaging.MessageDisplay).Where(Function(f) f.Visible).ToList()
                                         texts.Add(String.Join(" ", All(dlg).OfType(Of Label).Select(Function(l) l.Text)))
                                         ' Setting DialogResult on a modal window ends its
                                         ' ShowDialog, which lets the code under test continue.
                                         dlg.DialogResult = DialogResult.OK
                                     Next
                                 End Sub
            tmr.Start()
            act()
        End Using
        Return texts
    End Function

    Private Shared Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    ''' <summary>Shows the form and lets its Shown handler run.</summary>
    Private Shared Function Start() As SetIpUtility
        Dim frm As New SetIpUtility
        frm.Show()
        ' Ten rounds of 20 ms, about 200 ms in all, give the Shown event and the work it queues
        ' time to run.
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Return frm
    End Function

    <Fact>
    Public Sub ListsThisMachinesAdaptersAndShowsTheSelectedOneWithTheCommandLineValues()
        ' No /subnet value is passed, so the subnet box is expected to stay empty.
        SetArgs("/ip", "192.0.2.50", "/gateway", "192.0.2.1")
        Using frm = Start()
            Dim held = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) a.Address.ToString())
            Assert.NotEmpty(Find(Of ComboBox)(frm, "InterfaceComboBox").Items)
            ' The displayed address must be one held by some adapter on this machine.
            Assert.Contains(Find(Of Label)(frm, "CurrentIPLabel").Text, held)
            Assert.Equal(Net.Dns.GetHostName(), Find(Of Label)(frm, "SetComputerNameLabel").Text)
            Assert.Equal("192.0.2.50", Find(Of TextBox)(frm, "UpdateIPTextBox").Text)
            Assert.Equal("192.0.2.1", Find(Of TextBox)(frm, "UpdateGatewayTextBox").Text)
            Assert.Equal("", Find(Of TextBox)(frm, "UpdateSubnetTextBox").Text)
        End Using
    End Sub

    <Fact>
    Public Sub AFlagGivenLastClosesTheFormWithoutLoadingAdapters()
        ' The flag /subnet comes last with no value after it, so the form closes itself before
        ' loading any adapter.
        SetArgs("/ip", "192.0.2.50", "/subnet")
        Using frm = Start()
            Assert.False(frm.Visible)
            Assert.Empty(Find(Of ComboBox)(frm, "InterfaceComboBox").Items)
        End Using
    End Sub

    <Fact>
    Public Sub SilentModeRefusesABadAddressWithItsMessageAndCloses()
        ' The last part, 300, is above 255, so validation fails. In silent mode one message is
        ' expected before the form closes.
        SetArgs("/silent", "/ip", "192.0.2.300", "/subnet", "255.255.255.0")
        Dim frm As SetIpUtility = Nothing
        Dim texts = Messages(Sub() frm = Start())
        Assert.Equal(1, texts.Count)
        Assert.Contains("Update IP is not a valid IP address.", texts(0))
        ' The form has already closed, so it is disposed directly instead of through a Using
        ' block.
        Assert.Empty(Find(Of ComboBox)(frm, "InterfaceComboBox").Items)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ApplyRefusesABadAddressWithItsMessage()
        SetArgs()
        Using frm = Start()
            ' Only three parts are given, so this is not a valid address.
            Find(Of TextBox)(frm, "UpdateIPTextBox").Text = "192.0.2"
            Dim texts = Messages(Sub() Find(Of Button)(frm, "ApplyButton").PerformClick())
            Assert.Contains("Update IP is not a valid IP address.", Assert.Single(texts))
        End Using
    End Sub

    <Fact>
    Public Sub AMaskWithAGapInItsOnesIsRefused()
        Dim result As Integer
        ' The ones in this mask do not run unbroken from the left, so ChangeIPv4 returns 0 and
        ' names the subnet.
        Dim texts = Messages(Sub() result = SetIpUtility.ChangeIPv4("192.0.2.50", "0.255.255.255", "192.0.2.1"))
        Assert.Equal(0, result)
        Assert.Contains("Update Subnet is not a valid IP address.", Assert.Single(texts))
    End Sub

    <Fact>
    Public Sub AnEmptyGatewayPassesValidation()
        ' No adapter holds 203.0.113.77, so on Windows nothing is changed; Mono has no WMI and throws
        ' NotImplementedException where ChangeIPv4 reaches it.
        Dim texts = Messages(Sub()
                                 Try
                                     SetIpUtility.ChangeIPv4("192.0.2.50", "255.255.255.0", "", "203.0.113.77")
                                 Catch ex As NotImplementedException
                                 End Try
                             End Sub)
        ' No message means the empty gateway got through validation.
        Assert.Empty(texts)
    End Sub
End Class
