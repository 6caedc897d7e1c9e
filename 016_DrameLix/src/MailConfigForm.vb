' Edits the mail configuration held by the BeltadorMailManager singleton through three tabs: mail
' servers, address groups and global defaults. The form is filled either from the manager's
' current state (DisplayForm, DisplayFormDSE3) or from a remote host (DisplayFromRemote). In the
' remote case the manager is reset, and a configuration is downloaded, decrypted and loaded into
' it. Each tab's Load routine rebuilds its controls from the manager, and each edit handler
' changes the manager and then reloads, so the lists are rebuilt after every change. On Done or
' closing, the manager's state is saved locally or encrypted and pushed back to the remote host,
' and the form hides instead of closing.
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports AlveZa
Imports AlveZa.Global.Functions
Imports System.Text.RegularExpressions
Imports System.Net.Mail

Public Class MailConfigForm
    ''' <summary>
    ''' Name of the group to reselect after LoadAddressTab clears the group list; set when a group
    ''' is selected or added.
    ''' </summary>
    Private PreviouslySelectedAddressGroup As String
    ''' <summary>
    ''' Chooses where btnDone_Click saves. It is set only by DisplayFromRemote and is not cleared in
    ''' this class. It is also passed to each new DataservMail.
    ''' </summary>
    Private bLoadFromRemote As Boolean = False
    ''' <summary>
    ''' Host and port of the remote configuration source, reused by btnDone_Click to build the
    ''' update URL.
    ''' </summary>
    Public remoteHost As String = ""
    Public remotePort As String = ""

#Region " Form Display and Load "

    ''' <summary>
    ''' Shows the form, owned by the main form when one exists and offset 10 pixels right and down
    ''' from it, then fills all three tabs from the manager's current state.
    ''' </summary>
    Public Sub DisplayForm()

        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Show(DrameLix_Info.getInstance().MainForm)
        Else
            Me.Show()
        End If

        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Location = DrameLix_Info.getInstance().MainForm.Location + New Point(10, 10)
        End If

        LoadServerTab()
        LoadAddressTab()
        LoadGlobalSettingTab()

    End Sub
    Public Sub DisplayFormDSE3()

        Me.Show()

        LoadServerTab()
        LoadAddressTab()
        LoadGlobalSettingTab()

    End Sub
    ''' <summary>
    ''' Replaces the manager's state with the remote host's configuration. On any failure it shows a
    ''' message and returns without showing the form, leaving the manager reset.
    ''' </summary>
    Public Sub DisplayFromRemote(ByVal host As String, ByVal port As String)
        bLoadFromRemote = True
        remoteHost = host
        remotePort = port

        ' Clears the manager first so servers and groups already held locally don't mix with the
        ' remote ones.
        BeltadorMailManager.Reset()

        Dim RemoteConfigurationFile As String = _
                "HTTP://" + host + ":" + port + "/%%SPECIAL::CONFIGURATIONDATAPATH%%MailConfiguration.encrypted"

        Dim ds As New DataSet
        Dim tmpFile As String = ""
        Try
            ' Reading the schema before the data fixes the three tables and their string columns,
            ' so ReadXml fills those tables instead of inferring its own.
            Dim mailconfig As New DataSet("MailConfiguration")
            mailconfig.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""MailConfiguration"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""MailConfiguration"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""Servers"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Host"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Port"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Credentials"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""username"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""password"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""FromAddress"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=""AddressGroups"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Addresses"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=""MailSettings"">          <xs:complexType>            <xs:sequence>              <xs:element name=""DefaultServer"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultSendToAddress"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Company"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Machine"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultSubjectBase"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""DefaultFooterBase"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

            Dim wc As New Net.WebClient

            ' The temp name is created inside the Try so the Finally can delete it even when the
            ' download or decryption fails. If a step before this throws, tmpFile stays empty and
            ' the Finally skips the delete.
            tmpFile = IO.Path.GetTempFileName

            Dim encryptedStream As Byte() = wc.DownloadData(RemoteConfigurationFile)

            IO.File.WriteAllBytes(tmpFile, encryptedStream)

            ' The downloaded bytes are decrypted from a file stream on the temp file. The Using
            ' blocks close that stream before the Finally deletes the file.
            Using fs As FileStream = New FileStream(tmpFile, FileMode.Open, _
                                                           FileAccess.Read)
                Using ms As MemoryStream = TormeMex.SecurityManager.Decrypt(fs, True)
                    ' Rewinds the decrypted stream so ReadXml starts at the first byte.
                    ms.Position = 0
                    mailconfig.ReadXml(ms)
                    DrameLix.BeltadorMailManager.getInstance.Load(mailconfig, True)
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Could not open remote mail configuration file.")
            Exit Sub
        Finally
            Try
                If tmpFile <> "" Then IO.File.Delete(tmpFile)
            Catch
            End Try
        End Try

        ' Tabs are filled only after a successful load, and the form is shown last.
        LoadServerTab()
        LoadAddressTab()
        LoadGlobalSettingTab()
        Me.Show()
    End Sub


#Region " Server Tab Functions"

    ''' <summary>
    ''' Rebuilds the server list with one row per server showing its name and status. Each row also
    ''' gets a CheckBox placed over the third column that marks the default server.
    ''' </summary>
    Private Sub LoadServerTab()
        Me.MailServersListView.Items.Clear()
        ' Disposing a child control removes it from Controls, so the loop runs from the end to
        ' keep the remaining indices valid.
        For i As Integer = Me.MailServersListView.Controls.Count - 1 To 0 Step -1
            Me.MailServersListView.Controls(i).Dispose()
        Next
        Me.MailServersListView.Controls.Clear()
        For Each serv As DataservMail In BeltadorMailManager.getInstance.MailServers
            Dim lvi As New ListViewItem(serv.Name)
            lvi.SubItems.Add(serv.Status)
            lvi.SubItems.Add("")
            lvi.Tag = serv
            Me.MailServersListView.Items.Add(lvi)

            Dim ckBox As New CheckBox
            ckBox.Tag = serv.Name
            ' The box's position is taken from the third subitem's bounds at the moment the row is
            ' added.
            ckBox.Location = lvi.SubItems(2).Bounds.Location
            ckBox.Size = New System.Drawing.Size(20, 20)

            Me.MailServersListView.Controls.Add(ckBox)

            If serv.Name = BeltadorMailManager.getInstance.DefaultMailServer Then
                ckBox.Checked = True
            End If

            ' The handler is attached after Checked is set, so marking the default here does not
            ' fire DefaultCheckChanged and loop back into this method.
            AddHandler ckBox.CheckedChanged, AddressOf DefaultCheckChanged

        Next

        ' Selecting the first row raises SelectedIndexChanged, which copies that server into the
        ' edit fields.
        If Me.MailServersListView.Items.Count > 0 Then
            Me.MailServersListView.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected server into the edit text boxes. With an empty selection nothing
    ''' happens, and the boxes keep their last values.
    ''' </summary>
    Private Sub MailServersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailServersListView.SelectedIndexChanged
        ResetErrorLabels()

        Dim curServer As DataservMail
        If MailServersListView.SelectedItems.Count > 0 Then
            curServer = MailServersListView.SelectedItems(0).Tag

            Me.tbServerName.Text = curServer.Name
            Me.tbServerHost.Text = curServer.Host
            Me.tbServerPort.Text = curServer.Port
            Me.tbUsername.Text = curServer.Credentials.UserName
            Me.tbPassword.Text = curServer.Credentials.Password
            Me.tbFromAddress.Text = curServer.SendAddress.Address
        End If
    End Sub

    ''' <summary>
    ''' Validates the edit fields and either updates the server with the typed name or adds a new
    ''' one. Each valid field is written to the server object as it is checked, and CanAdd only
    ''' decides whether a new server is added to the manager. For example, a name matching an
    ''' existing server edits that server in place. A name not yet known creates a DataservMail that
    ''' is kept only if every check passes.
    ''' </summary>
    Private Sub btnAddUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUpdate.Click
        ResetErrorLabels()

        Dim CanAdd As Boolean = True

        Dim IsNew As Boolean = False

        ' The name DEFAULT is rejected in any letter case, e.g. default or Default.
        If Me.tbServerName.Text = "" Or Me.tbServerName.Text.ToUpper = "DEFAULT" Then
            SetLabelToError(Me.NameLabel, "Cannot be Blank or Default")
            CanAdd = False
        End If
        Dim serv As DataservMail = BeltadorMailManager.getInstance.GetMailServer(Me.tbServerName.Text)

        If serv Is Nothing Then
            serv = New DataservMail(Me.tbServerName.Text, bLoadFromRemote)
            IsNew = True
        End If


        If Me.tbServerHost.Text = "" Then
            SetLabelToError(Me.HostLabel, "Cannot be Blank")
            CanAdd = False
        Else
            serv.Host = Me.tbServerHost.Text
        End If

        If Me.tbServerPort.Text = "" Then
            SetLabelToError(Me.PortLabel, "Cannot be Blank")
            CanAdd = False
        Else
            serv.Port = Me.tbServerPort.Text
        End If

        serv.Credentials.UserName = Me.tbUsername.Text
        serv.Credentials.Password = Me.tbPassword.Text

        If Me.tbFromAddress.Text = "" Then
            SetLabelToError(Me.FromLabel, "Cannot be Blank")
            CanAdd = False
        ElseIf Not Regex.IsMatch(Me.tbFromAddress.Text, ".*@.*\..*") Then
            SetLabelToError(Me.FromLabel, "Must be an Email Address")
            CanAdd = False
        Else
            serv.SendAddress = New MailAddress(Me.tbFromAddress.Text)
        End If

        If CanAdd Then
            If IsNew Then
                BeltadorMailManager.getInstance.AddMailServer(serv)
            End If
        End If

        ' Reloading shows the result and selects the first row again.
        Call LoadServerTab()

    End Sub

    ''' <summary>
    ''' Tests the host and port as typed in the boxes, not as stored on a server. On success it
    ''' reuses SetLabelToError for the text and then turns it green.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ResetErrorLabels()

        If DataservMail.TestConnection(Me.tbServerHost.Text, Me.tbServerPort.Text) Then
            SetLabelToError(Me.ErrorLabel, "Connection Successful")
            Me.ErrorLabel.ForeColor = Color.ForestGreen
        Else
            SetLabelToError(Me.ErrorLabel, "Failed to Connect or Not SMTP Server")
        End If

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ResetErrorLabels()
        If MailServersListView.SelectedItems.Count > 0 Then
            BeltadorMailManager.getInstance().RemoveMailServer(MailServersListView.SelectedItems(0).Tag)
        End If
        Call LoadServerTab()
    End Sub

    ''' <summary>
    ''' Restores every label's base text, because SetLabelToError appends and messages would
    ''' otherwise pile up across attempts.
    ''' </summary>
    Private Sub ResetErrorLabels()
        Me.NameLabel.Text = "Name:"
        Me.NameLabel.ForeColor = Color.Black

        Me.HostLabel.Text = "IP/Hostname:"
        Me.HostLabel.ForeColor = Color.Black

        Me.PortLabel.Text = "Port:"
        Me.PortLabel.ForeColor = Color.Black

        Me.UserNameLabel.Text = "Username:"
        Me.UserNameLabel.ForeColor = Color.Black

        Me.PasswordLabel.Text = "Password:"
        Me.PasswordLabel.ForeColor = Color.Black

        Me.FromLabel.Text = "From Address:"
        Me.FromLabel.ForeColor = Color.Black

        Me.ErrorLabel.Text = ""
    End Sub
    ''' <summary>
    ''' Appends the message after the label's current text, e.g. Port: becomes Port: Cannot be
    ''' Blank.
    ''' </summary>
    Private Sub SetLabelToError(ByRef label As Label, ByVal message As String)
        label.Text &= " " & message
        label.ForeColor = Color.DarkRed
    End Sub

#End Region

#Region " Address Groups Tab Functions"

    ''' <summary>
    ''' Enter in the box acts like the Add button, and Handled stops the key from being processed
    ''' further.
    ''' </summary>
    Private Sub NewGroupTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NewGroupTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            AddGroup(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Adds a group only when the name is not blank and not already a key. Otherwise it does
    ''' nothing and keeps the typed text.
    ''' </summary>
    Private Sub AddGroup(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupAddButton.Click

        If NewGroupTextBox.Text <> "" Then
            If (Not BeltadorMailManager.getInstance().AddressGroups.Keys.Contains(NewGroupTextBox.Text)) Then
                BeltadorMailManager.getInstance.AddAddressGroup(Me.NewGroupTextBox.Text)
                ' Stored before LoadAddressTab clears the list so the new group can be reselected.
                ' That selection raises SelectedIndexChanged and loads the group's empty address
                ' list.
                PreviouslySelectedAddressGroup = NewGroupTextBox.Text
                Me.NewGroupTextBox.Text = ""
                LoadAddressTab()
                Me.lbAddressGroups.SelectedItem = PreviouslySelectedAddressGroup
            End If
        End If
    End Sub

    Private Sub NewAddressTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NewAddressTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            AddAddress(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Needs a typed address and a selected group. An address already in the group, or one not
    ''' matching the pattern, is ignored without a message and stays in the box.
    ''' </summary>
    Private Sub AddAddress(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddressAddButton.Click
        If Me.NewAddressTextBox.Text <> "" AndAlso Me.lbAddressGroups.SelectedItem IsNot Nothing Then
            If Not BeltadorMailManager.getInstance().AddressGroups.Item(Me.lbAddressGroups.SelectedItem.ToString).Contains(Me.NewAddressTextBox.Text) Then
                ' Same rule as the server From check but anchored: an @ followed later by a dot.
                If Regex.IsMatch(Me.NewAddressTextBox.Text, "^(.*)@(.*)\.(.*)$") Then
                    BeltadorMailManager.getInstance().AddAddressToGroup(Me.lbAddressGroups.SelectedItem.ToString, Me.NewAddressTextBox.Text)
                    Me.NewAddressTextBox.Text = ""
                    LoadAddressTab()
                    ' Reselecting the group reloads its addresses, since LoadAddressTab empties
                    ' the address list.
                    Me.lbAddressGroups.SelectedItem = PreviouslySelectedAddressGroup
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the group names and empties the address list; callers reselect a group to show its
    ''' addresses.
    ''' </summary>
    Private Sub LoadAddressTab()
        Me.lbAddressGroups.Items.Clear()
        For Each gr As String In BeltadorMailManager.getInstance.AddressGroups.Keys
            Me.lbAddressGroups.Items.Add(gr)
        Next
        Me.lbAddresses.Items.Clear()
    End Sub

    Private Sub lbAddressGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAddressGroups.SelectedIndexChanged
        If Me.lbAddressGroups.SelectedItem IsNot Nothing Then
            PreviouslySelectedAddressGroup = Me.lbAddressGroups.SelectedItem.ToString
            LoadAddressForGroup(Me.lbAddressGroups.SelectedItem.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Lists the addresses of the named group as stored in the manager.
    ''' </summary>
    Private Sub LoadAddressForGroup(ByVal groupname As String)
        Me.lbAddresses.Items.Clear()
        For Each addy As String In BeltadorMailManager.getInstance.AddressGroups.Item(groupname)
            Me.lbAddresses.Items.Add(addy)
        Next
    End Sub

    ''' <summary>
    ''' After deleting, selects the first remaining group, or clears both lists when none remain.
    ''' </summary>
    Private Sub GroupDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupDeleteButton.Click
        If Me.lbAddressGroups.SelectedItem IsNot Nothing Then
            BeltadorMailManager.getInstance.RemoveAddressGroup(Me.lbAddressGroups.SelectedItem.ToString)
            LoadAddressTab()
            If (Me.lbAddressGroups.Items.Count > 0) Then
                Me.lbAddressGroups.SelectedItem = Me.lbAddressGroups.Items(0)
            Else
                Me.lbAddressGroups.SelectedItem = Nothing
                Me.lbAddresses.Items.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every selected address from the selected group, then reloads and reselects the group
    ''' so the list shows what is left.
    ''' </summary>
    Private Sub AddressDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressDeleteButton.Click
        If Me.lbAddresses.SelectedItems.Count <> 0 Then
            For Each Item As String In Me.lbAddresses.SelectedItems
                BeltadorMailManager.getInstance.RemoveAddressFromGroup(Me.lbAddressGroups.SelectedItem.ToString, Item)
            Next
            LoadAddressTab()
            Me.lbAddressGroups.SelectedItem = PreviouslySelectedAddressGroup
        End If
    End Sub

#End Region

#Region "Global Mail Settings Tab Functions"

    ''' <summary>
    ''' Copies the manager's default values into the global settings boxes; they are written back
    ''' only by GlobalSave_Click.
    ''' </summary>
    Private Sub LoadGlobalSettingTab()
        Me.GlobalCompanyTB.Text = BeltadorMailManager.getInstance.DefaultCompany
        Me.GlobalMachineTB.Text = BeltadorMailManager.getInstance.DefaultMachine

        Me.GlobalSendToTB.Text = BeltadorMailManager.getInstance.DefaultSendToAddress
        Me.GlobalSubjectTB.Text = BeltadorMailManager.getInstance.DefaultSubjectBase
        Me.GlobalFooterBaseTB.Text = BeltadorMailManager.getInstance.DefaultFooterBase
    End Sub

    ''' <summary>
    ''' Any change of a box, checked or unchecked, makes that box's server the default. The rebuild
    ''' then checks only the box whose name matches.
    ''' </summary>
    Private Sub DefaultCheckChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ckBox As CheckBox = CType(sender, CheckBox)
        BeltadorMailManager.getInstance().DefaultMailServer = ckBox.Tag

        LoadServerTab()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Handles both the Done button and FormClosing. In remote mode the manager's state is turned
    ''' into XML, encrypted to a temp file and wrapped in a BeltaDorFile. That file is
    ''' Base64-encoded into the query of an UpdateMailConfiguration URL and sent through
    ''' ReadBeltadorEngineXML, and the first Response row is shown. Otherwise the state is saved
    ''' locally under MailConfiguration. The form then hides, and a user close is cancelled so this
    ''' instance can be shown again.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click, Me.FormClosing
        If bLoadFromRemote Then
            Try
                Dim ds As DataSet = BeltadorMailManager.getInstance.Save()
                
                Dim tmpFile As String = IO.Path.GetTempFileName

                ' UTF-8 encoding keeps any character outside ASCII in the settings intact.
                Dim ms As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(ds.GetXml))

                Dim encrypted As MemoryStream = TormeMex.SecurityManager.Encrypt(ms, True)
                Using fs As FileStream = New FileStream(tmpFile, FileMode.OpenOrCreate,
                                                       FileAccess.Write)
                    ' OpenOrCreate does not truncate an existing file, so SetLength(0) empties the
                    ' temp file before the encrypted bytes are copied in.
                    fs.SetLength(0)
                    ' Rewinds the encrypted stream so CopyTo starts at the beginning.
                    encrypted.Position = 0
                    encrypted.CopyTo(fs)
                    fs.Flush()
                End Using
                ms.Close()
                encrypted.Close()

                Dim configData As New AlveZa.BeltaDorFile(tmpFile)
                Dim strConfigData As String = _
                        DataservEscapeUriString("http://" & remoteHost & ":" & remotePort & "/UpdateMailConfiguration?File=" & _
                                                SerializeToBase64(configData))

                Try
                    Dim XmlResponse As New System.Data.DataSet
                    XmlResponse.ReadBeltadorEngineXML(
                       strConfigData)
                    MsgBox(XmlResponse.Tables("Response").Rows(0).Item("ObjectData"))

                Catch ex As Exception
                    MsgBox("Error updating remote. " & ex.Message)
                    ' When the push fails during a user close, the close is cancelled and the
                    ' method returns before hiding, leaving the form open for another try. The
                    ' Finally still deletes the temp file.
                    If TypeOf (e) Is System.Windows.Forms.FormClosingEventArgs AndAlso DirectCast(e, FormClosingEventArgs).CloseReason = CloseReason.UserClosing Then
                        DirectCast(e, FormClosingEventArgs).Cancel = True
                    End If
                    Exit Sub
                Finally
                    Try
                        IO.File.Delete(tmpFile)
                    Catch
                    End Try
                End Try

            Catch ex As Exception
                ' A failure while building or encrypting only shows this message; execution
                ' continues and the form is hidden.
                MsgBox("Could not save and push updated configuration file.")
            End Try

        Else

            DrameLix.frmDrameLix.SaveConfiguration("MailConfiguration", BeltadorMailManager.getInstance.Save())
        End If
        Me.Hide()
        If TypeOf (e) Is System.Windows.Forms.FormClosingEventArgs AndAlso DirectCast(e, FormClosingEventArgs).CloseReason = CloseReason.UserClosing Then
            DirectCast(e, FormClosingEventArgs).Cancel = True
        End If
    End Sub

#Region "Global Settings"

    ''' <summary>
    ''' Writes the global boxes into the manager. An empty send-to address is accepted and clears
    ''' the default. A non-empty one failing the @-then-dot pattern is not stored, and the box
    ''' reverts to the stored value. Nothing is saved to disk here; btnDone_Click does that.
    ''' </summary>
    Private Sub GlobalSave_Click(sender As Object, e As EventArgs) Handles GlobalSave.Click

        BeltadorMailManager.getInstance.DefaultCompany = GlobalCompanyTB.Text
        BeltadorMailManager.getInstance.DefaultMachine = GlobalMachineTB.Text
        If GlobalSendToTB.Text = "" Then
            BeltadorMailManager.getInstance.DefaultSendToAddress = GlobalSendToTB.Text
        ElseIf Not Regex.IsMatch(Me.GlobalSendToTB.Text, ".*@.*\..*") Then
            Me.GlobalSendToTB.Text = BeltadorMailManager.getInstance.DefaultSendToAddress
        Else
            BeltadorMailManager.getInstance.DefaultSendToAddress = GlobalSendToTB.Text
        End If

        BeltadorMailManager.getInstance.DefaultSubjectBase = GlobalSubjectTB.Text
        BeltadorMailManager.getInstance.DefaultFooterBase = GlobalFooterBaseTB.Text
    End Sub

#End Region

    ''' <summary>
    ''' Hides the form without saving to disk. Changes already made stay in the manager and are
    ''' saved by a later Done or close.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
        If TypeOf (e) Is System.Windows.Forms.FormClosingEventArgs Then
            DirectCast(e, FormClosingEventArgs).Cancel = True
        End If
    End Sub
End Class
