' Reads the IPv4 settings of Ethernet and wireless adapters and applies a static address, subnet
' mask and optional gateway through WMI. The constructor parses command-line switches into the
' fields below. The Shown handler then closes the form if parsing failed, applies the values and
' closes in silent mode, or otherwise fills the interface combo box. Choosing an interface shows
' its current values and pre-fills the update boxes. Apply sends the boxes and the selected
' interface's current IP to ChangeIPv4, which validates every input before changing any adapter,
' and then reloads the list.
Imports System.Management
Imports BeltadorMessaging
Imports System.Text.RegularExpressions

Public Class SetIpUtility

    Dim silent As Boolean = False
    ''' <summary>
    ''' Set when reading the switches throws. Shown checks it before silent, so a malformed command
    ''' line is never applied, even with /silent.
    ''' </summary>
    Dim ArgFail As Boolean = False

    ''' <summary>
    ''' These hold command-line values after trimming and upper-casing, which leaves digits and dots
    ''' unchanged. An empty value means the switch was not given.
    ''' </summary>
    Dim IPV4_IP As String = ""
    Dim IPV4_SUBNET As String = ""
    Dim IPV4_GATEWAY As String = ""
    Dim IPV4_CURRENTIPTOCHANGE As String = ""

    ''' <summary>
    ''' Parse arguments; they are applied when the form is shown if silent is supplied. Arguments:
    ''' 
    ''' Command Argument | Meaning
    ''' |------------------|---------------------------------------------|
    ''' /silent            Apply and exit.
    ''' /ip                Set target IP.
    ''' /subnet            Set subnet mask.
    ''' /gateway           Set default gw.
    ''' /interfaceToChangeIP    When multiple interfaces are present, specify the current IP of the interface to change
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
                ' Upper-casing makes switch matching case-insensitive.
                Select Case My.Application.CommandLineArgs(i).Trim.ToUpper
                    Case "/SILENT"
                        silent = True
                    Case "/IP"
                        IPV4_IP = My.Application.CommandLineArgs(i + 1).Trim.ToUpper
                    Case "/SUBNET"
                        IPV4_SUBNET = My.Application.CommandLineArgs(i + 1).Trim.ToUpper
                    Case "/GATEWAY"
                        IPV4_GATEWAY = My.Application.CommandLineArgs(i + 1).Trim.ToUpper
                    Case "/INTERFACETOCHANGEIP"
                        IPV4_CURRENTIPTOCHANGE = My.Application.CommandLineArgs(i + 1).Trim.ToUpper
                End Select
            Next
        Catch ex As Exception
            ' Reached when a value switch is the last argument and i + 1 is out of range. Fields
            ' set before the failure keep their values, but Shown closes without applying them.
            ArgFail = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the form is displayed. Hiding it first keeps the apply-and-exit paths from
    ''' showing the form while it closes.
    ''' </summary>
    Private Sub SetIpUtility_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If ArgFail Then
            Me.Visible = False
            Me.Close()
            Return
        End If

        If silent Then
            Me.Visible = False
            ' The 0/1 result is ignored, so silent mode closes the same way whether validation
            ' passed or failed.
            ChangeIPv4(IPV4_IP, IPV4_SUBNET, IPV4_GATEWAY, IPV4_CURRENTIPTOCHANGE)
            Me.Close()
            Return
        End If

        ' Only the interactive path fills the combo box.
        LoadInfo()
    End Sub

    ''' <summary>
    ''' Sets ipv4 address for the IP-enabled adapters
    ''' </summary>
    ''' <param name="iptochange">If multiple adapters are present, this is the current adapter with ip address to change</param>
    Public Shared Function ChangeIPv4(ip As String, snet As String, gate As String, Optional iptochange As String = "") As Integer
        ' Stops at the first invalid value. An empty gateway is allowed and leaves the gateways unset.
        If Not ValidateAsIP(ip) Then
            ' A rejected input returns 0 before any WMI object is created, so no adapter is
            ' touched.
            Dim pM As New MessageDisplay("Update IP is not a valid IP address.", Theme.Themes.Error, ButtonType.Okay)
            Return 0
        End If

        If Not ValidateAsIP(snet, True) Then
            Dim pM As New MessageDisplay("Update Subnet is not a valid IP address.", Theme.Themes.Error, ButtonType.Okay)
            Return 0
        End If

        If gate <> "" AndAlso Not ValidateAsIP(gate) Then
            Dim pM As New MessageDisplay("Gateway IP is not a valid IP address.", Theme.Themes.Error, ButtonType.Okay)
            Return 0
        End If

        ' An empty target applies the settings to every IP-enabled adapter configuration.
        If iptochange <> "" Then
            If Not ValidateAsIP(iptochange) Then
                Dim pM As New MessageDisplay("Target IP is not a valid IP address.", Theme.Themes.Error, ButtonType.Okay)
                Return 0
            End If
        End If

        ' Win32_NetworkAdapterConfiguration has one instance per adapter configuration. The loop
        ' below filters them.
        Dim networkConfigMng As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim networkConfigs As ManagementObjectCollection = networkConfigMng.GetInstances()

        For Each adapterConfig As ManagementObject In networkConfigs
            If CBool(adapterConfig("IPEnabled")) = True Then
                If iptochange <> "" Then
                    Dim adapterIPs As New List(Of String)
                    ' The WMI IPAddress property is converted to a String array so the target can
                    ' be looked up with Contains.
                    adapterIPs.AddRange(CType(adapterConfig("IPAddress"), String()))
                    If iptochange.StartsWith("169.254.") Then
                        Dim isAutoSetIp As Boolean = False
                        For Each adapterIP In adapterIPs
                            If adapterIP.StartsWith("169.254.") Then isAutoSetIp = True
                        Next
                        If isAutoSetIp = True Then
                            'found auto-set address to change. proceed...
                        Else
                            Continue For
                        End If
                    ElseIf Not adapterIPs.Contains(iptochange) Then
                        ' Any other target must equal one of the adapter's addresses exactly, or
                        ' the adapter is skipped.
                        Continue For
                    End If
                End If

                Try

                    Dim newGateway As ManagementBaseObject = Nothing
                    Dim newIP As ManagementBaseObject = Nothing

                    ' Both parameter sets are filled even when the gateway is empty, but
                    ' SetGateways is called only when a gateway was given. The gateway gets a cost
                    ' metric of 1.
                    newIP = adapterConfig.GetMethodParameters("EnableStatic")
                    newGateway = adapterConfig.GetMethodParameters("SetGateways")
                    newGateway("DefaultIPGateway") = New String() {gate}
                    newGateway("GatewayCostMetric") = New Integer() {1}
                    newIP("IPAddress") = New String() {ip}
                    newIP("SubnetMask") = New String() {snet}
                    ' The out-parameters returned by InvokeMethod are not read, so only a thrown
                    ' exception leads to the error message.
                    adapterConfig.InvokeMethod("EnableStatic", newIP, Nothing)
                    If gate <> "" Then adapterConfig.InvokeMethod("SetGateways", newGateway, Nothing)

                    ' This runs once per changed adapter, so with no target and several adapters
                    ' the message is built several times.
                    Dim p As New MessageDisplay("Updated IPAddress", "Updated IPAddress, SubnetMask and Default Gateway!", Theme.Themes.Success, ButtonType.Okay)
                Catch ex As Exception
                    Dim p As New MessageDisplay("Unable to set IPAddress", Theme.Themes.Error, ButtonType.Okay)
                End Try

            End If
        Next

        ' Returns 1 once validation passes, whether or not any adapter matched or any WMI call
        ' succeeded.
        Return 1
    End Function

    Private Shared Function ValidateAsIP(check As String, Optional asMask As Boolean = False) As Boolean
        ' The pattern only checks for four dot-separated groups of one to three digits. The 0-255
        ' range is checked numerically below because the pattern accepts values such as 999.
        Dim reg As New Regex("^(\d\d?\d?)\.(\d\d?\d?)\.(\d\d?\d?)\.(\d\d?\d?)$")
        Dim m As Match = reg.Match(check)

        If m.Success Then
            Dim bits As String = ""
            For i As Integer = 1 To m.Groups.Count - 1
                Dim groupVal As String = m.Groups(i).Value
                Dim octet As Integer = Nothing
                If Integer.TryParse(groupVal, octet) Then
                    ' 255 is accepted and 256 is rejected.
                    If octet >= 256 Then Return False
                    If octet < 0 Then Return False
                    ' Each octet is padded to 8 bits, so bits is always 32 characters. For example,
                    ' 10 becomes 00001010.
                    bits = bits & Convert.ToString(octet, 2).PadLeft(8, "0")
                Else
                    Return False
                End If
            Next
            ' A mask is a run of 1 bits followed only by 0 bits.
            If asMask AndAlso Not Regex.IsMatch(bits, "^1*0*$") Then Return False
        Else
            ' Inputs without exactly four dotted groups, such as "10.0.0", or with surrounding
            ' spaces, fail here.
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' A read-only record for one adapter. The combo box shows InterfaceName and uses IPAddress as
    ''' its value. The backing fields have no declared type and are converted to String when read.
    ''' </summary>
    Public Class IPInfo
        Dim sHostName
        Dim sInterfaceName
        Dim sIP
        Dim sSubnet
        Dim sGateway
        Public ReadOnly Property HostName As String
            Get
                Return sHostName
            End Get
        End Property
        Public ReadOnly Property InterfaceName As String
            Get
                Return sInterfaceName
            End Get
        End Property
        Public ReadOnly Property IPAddress As String
            Get
                Return sIP
            End Get
        End Property
        Public ReadOnly Property SubnetMask As String
            Get
                Return sSubnet
            End Get
        End Property
        Public ReadOnly Property Gateway As String
            Get
                Return sGateway
            End Get
        End Property

        Public Sub New(Host As String, intname As String, IP As String, Snet As String, Gate As String)
            sHostName = Host
            sInterfaceName = intname
            sIP = IP
            sSubnet = Snet
            sGateway = Gate
        End Sub

    End Class

    ''' <summary>
    ''' Get IP configuration information
    ''' </summary>
    Public Shared Function GetCurrentIPv4Info() As List(Of IPInfo)
        ' Only Ethernet and Wireless80211 interfaces are listed. Every entry carries the same
        ' local host name.
        Dim networkInfoList As New List(Of IPInfo)

        'NetworkInterface is in system.net.networkinformation namespace
        For Each adapter In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            Dim IPadd As String = ""
            Dim IPgate As String = ""
            Dim IPmask As String = ""
            If adapter.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Ethernet OrElse adapter.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Wireless80211 Then
                For Each Ip As Net.NetworkInformation.UnicastIPAddressInformation In adapter.GetIPProperties.UnicastAddresses
                    If Ip.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                        ' If an adapter has several IPv4 addresses, each one overwrites the
                        ' previous, so only the last address and its mask are kept. The same holds
                        ' for gateways below.
                        IPadd = Ip.Address.ToString
                        IPmask = Ip.IPv4Mask.ToString
                    End If
                Next
                For Each Gate As Net.NetworkInformation.GatewayIPAddressInformation In adapter.GetIPProperties.GatewayAddresses
                    If Gate.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                        IPgate = Gate.Address.ToString
                    End If
                Next
                ' Adapters with no IPv4 address are left out. A missing gateway is kept as an
                ' empty string.
                If IPadd <> "" OrElse IPmask <> "" Then
                    networkInfoList.Add(New IPInfo(Net.Dns.GetHostName, adapter.Name, IPadd, IPmask, IPgate))
                End If
            End If
        Next

        Return networkInfoList
    End Function

    Private Sub LoadInfo()
        ' Clearing first means a reload after Apply does not add duplicate entries.
        InterfaceComboBox.Items.Clear()

        For Each info In GetCurrentIPv4Info()
            InterfaceComboBox.DisplayMember = "InterfaceName"
            InterfaceComboBox.ValueMember = "IPAddress"
            InterfaceComboBox.Items.Add(info)
        Next

        If InterfaceComboBox.Items.Count > 0 Then
            ' Preselects the interface whose current IP equals /interfaceToChangeIP. If none
            ' matches, nothing is selected and the labels stay unset.
            If IPV4_CURRENTIPTOCHANGE <> "" Then
                For i As Integer = 0 To InterfaceComboBox.Items.Count - 1
                    Dim item As IPInfo = InterfaceComboBox.Items(i)
                    If item.IPAddress = IPV4_CURRENTIPTOCHANGE Then
                        InterfaceComboBox.SelectedIndex = i
                    End If
                Next
            Else
                InterfaceComboBox.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub InterfaceComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InterfaceComboBox.SelectedIndexChanged

        ' Handles a selection change raised off the UI thread by re-running the handler on the
        ' form's thread.
        If Me.InvokeRequired Then
            Me.Invoke(Sub() InterfaceComboBox_SelectedIndexChanged(sender, e))
            Return
        End If

        ' Assumes a valid selection, which LoadInfo only sets when at least one item exists.
        Dim selected As IPInfo = InterfaceComboBox.Items(InterfaceComboBox.SelectedIndex)
        SetComputerNameLabel.Text = selected.HostName
        CurrentGatewayLabel.Text = selected.Gateway
        CurrentIPLabel.Text = selected.IPAddress
        CurrentSubnetLabel.Text = selected.SubnetMask
        ' Command-line values refill the boxes on every selection change, replacing anything the
        ' user typed.
        If IPV4_IP <> "" Then UpdateIPTextBox.Text = IPV4_IP
        If IPV4_GATEWAY <> "" Then UpdateGatewayTextBox.Text = IPV4_GATEWAY
        If IPV4_SUBNET <> "" Then UpdateSubnetTextBox.Text = IPV4_SUBNET
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        ' The selected interface's current IP is the target, so only the adapter holding that
        ' address is changed. If the label is empty, every IP-enabled adapter is changed.
        ChangeIPv4(UpdateIPTextBox.Text, UpdateSubnetTextBox.Text, UpdateGatewayTextBox.Text, CurrentIPLabel.Text)
        ' Reloads so the list and labels show the adapter's new values.
        LoadInfo()
    End Sub
End Class
