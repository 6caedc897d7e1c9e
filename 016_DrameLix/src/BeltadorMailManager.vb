' Keeps one shared mail configuration: a list of DataservMail servers, named address groups, and
' default settings such as the default server name and the subject template. Load builds this
' state from a DataSet with Servers, AddressGroups and MailSettings tables. ReconcileUpdate merges
' a later DataSet into it, and Save writes the same three tables back. Callers reach the state
' through getInstance, and Reset swaps in an empty instance. Sending goes through the server named
' by DefaultMailServer, which AddMailServer and RemoveMailServer move when the list gains its
' first server or loses its default one.
Imports System.Net.Mail
Public Class BeltadorMailManager

    ''' <summary>
    ''' Created lazily by the first getInstance call and replaced outright by Reset, so references
    ''' taken before a Reset keep the old instance and its servers.
    ''' </summary>
    Private Shared chInstance As BeltadorMailManager = Nothing
    Public Shared Function getInstance() As BeltadorMailManager
        If BeltadorMailManager.chInstance Is Nothing Then
            BeltadorMailManager.chInstance = New BeltadorMailManager
        End If

        Return BeltadorMailManager.chInstance
    End Function
    ''' <summary>
    ''' Protected, so code outside the class and its subclasses cannot create instances and must go
    ''' through getInstance.
    ''' </summary>
    Protected Sub New()

    End Sub
    ''' <summary>
    ''' Only the shared reference is replaced; the old instance's servers are not closed here, which
    ''' is what Kill does.
    ''' </summary>
    Public Shared Sub Reset()
        BeltadorMailManager.chInstance = New BeltadorMailManager
    End Sub
    Private lBeltadorMailServers As New List(Of DataservMail)
    Public ReadOnly Property AddressGroups() As Dictionary(Of String, List(Of String))
        Get
            Return dAddressGroups
        End Get
    End Property
    Public ReadOnly Property MailServers() As List(Of DataservMail)
        Get
            Return lBeltadorMailServers
        End Get
    End Property
    Public DefaultMailServer As String = ""
    Public DefaultSendToAddress As String = ""
    Public DefaultCompany As String = ""
    Public DefaultMachine As String = ""
    ''' <summary>
    ''' Holds %%RuleName%%, %%MachineName%% and %%CompanyName%% tokens; nothing in this class
    ''' substitutes them.
    ''' </summary>
    Public DefaultSubjectBase As String = "DrameLix: The Rule %%RuleName%% Triggered on Machine: %%MachineName%% at Company:: %%CompanyName%%"
    Public DefaultFooterBase As String = ""
    ''' <summary>
    ''' Set by Load and reused by ReconcileUpdate and LoadServers whenever they construct a new
    ''' DataservMail, so servers added later get the same flag as the initial load.
    ''' </summary>
    Private bLoadFromRemote As Boolean = False
    ''' <summary>
    ''' Load appends to the current servers and groups without clearing them. Servers are read
    ''' before MailSettings so that a stored DefaultServer overrides the first-server default that
    ''' AddMailServer assigns.
    ''' </summary>
    Public Sub Load(ByVal ds As DataSet, Optional ByVal LoadFromRemote As Boolean = False)
        bLoadFromRemote = LoadFromRemote
        If ds.Tables.Contains("Servers") Then
            Me.LoadServers(ds.Tables("Servers"))
        End If
        If ds.Tables.Contains("AddressGroups") Then
            Me.LoadAddressGroups(ds.Tables("AddressGroups"))
        End If
        ' Only columns present in the table are copied, so a MailSettings table lacking, say,
        ' Machine leaves DefaultMachine unchanged; only row 0 is read.
        If (ds.Tables.Contains("MailSettings") AndAlso (ds.Tables("MailSettings").Rows.Count > 0)) Then
            For Each dc As DataColumn In ds.Tables("MailSettings").Columns
                Select Case (dc.ColumnName)
                    Case "DefaultServer"
                        Me.DefaultMailServer = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultServer"))

                    Case "DefaultSendToAddress"
                        Me.DefaultSendToAddress = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultSendToAddress"))

                    Case "Company"
                        Me.DefaultCompany = CStr(ds.Tables("MailSettings").Rows(0).Item("Company"))

                    Case "Machine"
                        Me.DefaultMachine = CStr(ds.Tables("MailSettings").Rows(0).Item("Machine"))
                    Case "DefaultSubjectBase"
                        Me.DefaultSubjectBase = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultSubjectBase"))
                    Case "DefaultFooterBase"
                        Me.DefaultFooterBase = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultFooterBase"))
                End Select
            Next dc
        End If

        ' The fallback is added through AddMailServer with an empty list, so DefaultMailServer
        ' becomes "GMail Default" even if MailSettings named another server.
        If (MailServers.Count = 0) Then
            Dim mDMS As New DataservMail("GMail Default", LoadFromRemote)
            mDMS.Name = "GMail Default"
            mDMS.Host = "smtp.gmail.com"
            mDMS.Port = 587
            Dim Credentials As New Net.NetworkCredential("notifications@mailhost.example", "<SMTP_PASSWORD>")
            mDMS.Credentials = Credentials
            mDMS.SendAddress = New MailAddress("notifications@mailhost.example")
            Me.AddMailServer(mDMS)
        End If
    End Sub
    Public Sub ReconcileUpdate(ByVal ds As DataSet)
        ' (1.) Reconcile deleted Servers
        If ds.Tables.Contains("Servers") Then
            ' Names are collected first because removing from lBeltadorMailServers inside its own
            ' For Each would throw.
            Dim ServerDeleteList As New List(Of String)
            For Each DMS As DataservMail In lBeltadorMailServers
                ' Single quotes are doubled for the DataTable.Select filter syntax, e.g. a server
                ' named O'Neil becomes Name='O''Neil'.
                Dim DRS As DataRow() = ds.Tables("Servers").Select("Name='" & DMS.Name.Replace("'", "''") & "'")
                If (DRS.Count() < 1) Then
                    ServerDeleteList.Add(DMS.Name)
                End If
            Next DMS

            For Each SN As String In ServerDeleteList
                Me.RemoveMailServer(SN)
            Next SN

            ' (2.) Reconcile updated servers
            For Each DR As DataRow In ds.Tables("Servers").Rows
                Dim DMS As DataservMail = Nothing
                For Each DMS1 As DataservMail In lBeltadorMailServers
                    ' The first server with a matching name is reconciled in place; later
                    ' duplicates with the same name are left untouched.
                    If (DMS1.Name = DR.Item("Name")) Then
                        DMS1.ReconcileServer(DR)
                        DMS = DMS1
                        Exit For
                    End If
                Next DMS1

                ' No existing server matched this row, so it is treated as a newly added server.
                If (DMS Is Nothing) Then
                    Dim DMS1 As New DataservMail(CStr(DR.Item("Name")), bLoadFromRemote)
                    DMS1.Load(DR)
                    Me.AddMailServer(DMS1)
                End If
            Next DR


        End If
        ' (3.) Address Groups
        If ds.Tables.Contains("AddressGroups") Then
            ' Address groups are replaced wholesale rather than merged, so groups missing from the
            ' incoming table disappear.
            Me.AddressGroups.Clear()
            Me.LoadAddressGroups(ds.Tables("AddressGroups"))
        End If

        ' MailSettings here
        If (ds.Tables.Contains("MailSettings") AndAlso (ds.Tables("MailSettings").Rows.Count > 0)) Then
            For Each dc As DataColumn In ds.Tables("MailSettings").Columns
                Select Case (dc.ColumnName)
                    Case "DefaultServer"
                        Me.DefaultMailServer = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultServer"))

                    Case "DefaultSendToAddress"
                        Me.DefaultSendToAddress = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultSendToAddress"))

                    Case "Company"
                        Me.DefaultCompany = CStr(ds.Tables("MailSettings").Rows(0).Item("Company"))

                    Case "Machine"
                        Me.DefaultMachine = CStr(ds.Tables("MailSettings").Rows(0).Item("Machine"))
                    Case "DefaultSubjectBase"
                        Me.DefaultSubjectBase = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultSubjectBase"))
                    Case "DefaultFooterBase"
                        Me.DefaultFooterBase = CStr(ds.Tables("MailSettings").Rows(0).Item("DefaultFooterBase"))
                End Select
            Next dc
        End If

    End Sub
    Public Function Save() As DataSet
        Dim ds As New DataSet("MailConfiguration")
        ' The resulting DataSet has the table names and layout that Load and ReconcileUpdate read
        ' back.
        ds.Tables.Add(Me.SaveMailServers())
        ds.Tables.Add(Me.SaveAddressGroups())

        Dim mTable As New DataTable("MailSettings")
        mTable.Columns.Add("DefaultServer")
        mTable.Columns.Add("DefaultSendToAddress")
        mTable.Columns.Add("Company")
        mTable.Columns.Add("Machine")
        mTable.Columns.Add("DefaultSubjectBase")
        mTable.Columns.Add("DefaultFooterBase")

        ' Settings are stored as a single row, matching Load's read of Rows(0).
        Dim DR As DataRow = mTable.NewRow()
        DR.SetField("DefaultServer", Me.DefaultMailServer)
        DR.SetField("DefaultSendToAddress", Me.DefaultSendToAddress)
        DR.SetField("Company", Me.DefaultCompany)
        DR.SetField("Machine", Me.DefaultMachine)
        DR.SetField("DefaultSubjectBase", Me.DefaultSubjectBase)
        DR.SetField("DefaultFooterBase", Me.DefaultFooterBase)
        mTable.Rows.Add(DR)

        ds.Tables.Add(mTable)

        Return ds
    End Function
    ''' <summary>
    ''' Servers are closed but stay in the list.
    ''' </summary>
    Public Sub Kill()
        For Each DMS As DataservMail In Me.lBeltadorMailServers
            DMS.Close()
        Next DMS
    End Sub


    Private dAddressGroups As New Dictionary(Of String, List(Of String))

    Public Sub AddAddressGroup(ByVal groupname As String)
        ' Adding an existing group name is ignored, so the group's addresses are kept.
        If Not dAddressGroups.Keys.Contains(groupname) Then
            dAddressGroups.Add(groupname, New List(Of String))
        End If
    End Sub
    Public Sub RemoveAddressGroup(ByVal groupname As String)
        If dAddressGroups.Keys.Contains(groupname) Then
            dAddressGroups.Remove(groupname)
        End If
    End Sub
    ''' <summary>
    ''' The group must already exist; Dictionary.Item throws KeyNotFoundException otherwise. The
    ''' same holds for RemoveAddressFromGroup and GetAddressesFromGroup.
    ''' </summary>
    Public Sub AddAddressToGroup(ByVal groupName As String, ByVal address As String)
        If Not dAddressGroups.Item(groupName).Contains(address) Then
            dAddressGroups.Item(groupName).Add(address)
        End If
    End Sub
    Public Sub RemoveAddressFromGroup(ByVal groupName As String, ByVal address As String)
        If dAddressGroups.Item(groupName).Contains(address) Then
            dAddressGroups.Item(groupName).Remove(address)
        End If
    End Sub
    ''' <summary>
    ''' ToArray returns a new array, so changing it does not alter the group.
    ''' </summary>
    Public Function GetAddressesFromGroup(ByVal groupName As String) As String()
        Return dAddressGroups.Item(groupName).ToArray()
    End Function

    Private Function SaveAddressGroups() As DataTable
        Dim dt As New DataTable("AddressGroups")
        dt.Columns.Add("GroupName")
        dt.Columns.Add("Addresses")
        For Each groupName As String In AddressGroups.Keys
            Dim row As DataRow = dt.NewRow()
            row.SetField("GroupName", groupName)
            Dim sb As New System.Text.StringBuilder
            For Each user As String In AddressGroups.Item(groupName)
                ' Every address gets a trailing separator, e.g. a and b give "a;b;", which
                ' LoadAddressGroups splits back apart.
                sb.Append(user & ";")
            Next user
            row.SetField("Addresses", sb.ToString())
            dt.Rows.Add(row)
        Next groupName
        Return dt
    End Function
    Private Sub LoadAddressGroups(ByVal dt As DataTable)
        For Each DR As DataRow In dt.Rows
            Dim groupName As String = CStr(DR.Item("GroupName"))
            Me.AddAddressGroup(groupName)
            ' RemoveEmptyEntries drops the empty piece after the trailing semicolon, and
            ' AddAddressToGroup skips repeated addresses.
            Dim Addresses As String() = DR.Item("Addresses").ToString.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            For Each username As String In Addresses
                Me.AddAddressToGroup(groupName, username)
            Next
        Next DR
    End Sub
    Public Sub AddMailServer(ByVal dm As DataservMail)
        ' The first server added to an empty list becomes the default.
        If Me.lBeltadorMailServers.Count = 0 Then
            Me.DefaultMailServer = dm.Name
        End If
        Me.lBeltadorMailServers.Add(dm)

    End Sub
    Public Sub RemoveMailServer(ByVal n As String)
        ' The alias is matched with the = operator here, while GetMailServer matches "Default"
        ' ignoring case.
        If n = "Default" Then
            n = Me.DefaultMailServer
        End If
        Dim DMS As DataservMail = Me.lBeltadorMailServers.Where(Function(DMS1 As DataservMail) DMS1.Name = n).FirstOrDefault()
        If DMS Is Nothing Then Exit Sub
        Me.lBeltadorMailServers.Remove(DMS)
        DMS.Close()
        ' With servers A and B and default A, removing A makes B the default. Removing the last
        ' server leaves DefaultMailServer holding the removed name.
        If (n = Me.DefaultMailServer) Then
            ' The mail server has been removed and it WAS the default mail server, so reset the default. If there are still servers in the collection.
            If (Me.lBeltadorMailServers.Count > 0) Then
                Me.DefaultMailServer = Me.lBeltadorMailServers(0).Name
            End If
        End If
    End Sub
    ''' <summary>
    ''' This overload neither closes the server nor resolves the "Default" alias. It still reassigns
    ''' the default when dm's name matches, even if dm was not in the list.
    ''' </summary>
    Public Sub RemoveMailServer(ByVal dm As DataservMail)

        Me.lBeltadorMailServers.Remove(dm)

        If (dm.Name = Me.DefaultMailServer) Then
            ' The mail server has been removed and it WAS the default mail server, so reset the default. If there are still servers in the collection.
            If (Me.lBeltadorMailServers.Count > 0) Then
                Me.DefaultMailServer = Me.lBeltadorMailServers(0).Name
            End If
        End If
    End Sub
    Public Function GetMailServer(ByVal n As String) As DataservMail
        ' Indexing the filtered sequence with (0) throws when no server has the resolved name, so
        ' callers need an existing name.
        If n.Equals("Default", StringComparison.CurrentCultureIgnoreCase) Then
            n = Me.DefaultMailServer
        End If
        Return Me.lBeltadorMailServers.Where(Function(DMS As DataservMail) DMS.Name = n)(0)
    End Function

    Private Function SaveMailServers() As DataTable
        Dim dt As DataTable = Nothing
        For Each DMS As DataservMail In Me.MailServers
            ' The first server's saved row supplies the table itself, and every later server's row
            ' is copied into it with ImportRow.
            If (dt Is Nothing) Then
                dt = DMS.Save().Table
            Else
                dt.ImportRow(DMS.Save())
            End If
        Next DMS
        ' With no servers, an empty table named Servers still gets returned, so Save always has
        ' one to add.
        If (dt Is Nothing) Then
            dt = New DataTable("Servers")
        End If
        Return dt
    End Function
    Private Sub LoadServers(ByVal dt As DataTable)
        For Each DR As DataRow In dt.Rows
            ' Uses bLoadFromRemote, which Load sets before calling this.
            Dim DMS As New DataservMail(CStr(DR("Name")), bLoadFromRemote)
            DMS.Load(DR)
            Me.AddMailServer(DMS)
        Next DR
    End Sub

    Public Function SendMailThroughDefault(ByVal messageto As String, ByVal subject As String, ByVal message As String) As Integer
        ' Goes through the shared instance rather than Me, so it always uses the default server of
        ' whatever instance getInstance currently returns.
        Dim mMailServer As DrameLix.DataservMail = BeltadorMailManager.getInstance().GetMailServer("Default")
        If (mMailServer Is Nothing) Then
            ' Returns 99 for a missing server or any exception from SendMessage, whose details are
            ' discarded, and 1 on success.
            Return 99
        End If
        Try
            mMailServer.SendMessage(messageto, subject, message)
        Catch ex As Exception
            Return 99
        End Try
        Return 1
    End Function
End Class
