' Shows every rule held by the shared DataSourceManager as a BasicRuleConfigPanel, sorted into
' three stacked groups by rule type, and lets permitted users open the advanced rule form or
' auto-generate rules from tag lookups. UpdateForm is the one rebuild path: Clear resets the group
' flags and panels, the loop refills them, BalancePanels sizes the visible groups from those
' flags, and CheckForAdvanced sets menu visibility. DisplayForm, DisplayFormFromDSE3, the specific
' auto-generate handler and the advanced form's close handler all rebuild through it.
' Auto-generation downloads an id-lookup XML per data source over HTTP, caches the parsed DataSet
' in FileDic, and adds either one rule per lookup item or a single range rule. Closing saves
' through DataSourceManager and hides the form unless a remote host was set.
Imports CytaLio
Imports BeltadorTag
Imports MeldeNor
Imports System.Windows.Forms
Imports BeltadorGlobal
Imports BeltadorLog
Imports TormeMex
Imports System.Text

Public Class BasicRuleConfigForm
    ''' <summary>
    ''' Set inside UpdateForm's loop and read by BalancePanels to choose which group containers
    ''' show. Clear resets them first, so a group that has lost all its rules since the last rebuild
    ''' is hidden.
    ''' </summary>
    Private HasDuringCycleRule As Boolean = False, HasPostCycleRule As Boolean = False, HasOtherRule As Boolean = False
    ''' <summary>
    ''' Parsed lookup XML per data source, keyed by the source name plus "_idlookups". Entries are
    ''' only ever added, so once a source's file has loaded, later auto-generate calls reuse it for
    ''' the life of the form without downloading again.
    ''' </summary>
    Private FileDic As New Dictionary(Of String, DataSet)
    ''' <summary>
    ''' Set only by DisplayFormRemote. A non-blank remoteHost makes the closing handler skip saving,
    ''' so the form really closes.
    ''' </summary>
    Private remoteHost As String = "", remotePort As String = ""
    ''' <summary>
    ''' Created on first use in the advanced-form click handler and reused while it is not disposed.
    ''' The closing handler disposes it and clears it to Nothing.
    ''' </summary>
    Private WithEvents AdvancedRuleConfigForm As RuleConfigForm_LowRes = Nothing

    ''' <summary>
    ''' Rebuilds the panels before Show, so the first paint already shows the manager's current
    ''' rules.
    ''' </summary>
    Public Sub DisplayForm()
        UpdateForm()
        Show()
    End Sub

    ''' <summary>
    ''' Same as DisplayForm, but turning off AllowMerge keeps this form's menu strip on the form
    ''' instead of merging it into an MDI parent's menu.
    ''' </summary>
    Public Sub DisplayFormFromDSE3()
        UpdateForm()
        MenuStrip1.AllowMerge = False
        Show()
    End Sub

    ''' <summary>
    ''' Neither rebuilds nor shows the form. The panels stay empty until something later calls
    ''' UpdateForm.
    ''' </summary>
    Public Sub DisplayFormRemote(host As String, port As String)
        'Kill current Data Source Manager so we start a fresh one thats loading from the remote machine

        If DataSourceManager.Exists Then
            DataSourceManager.getInstance.Kill()
        End If

        ' Storing the host is what marks this instance as remote for the closing handler.
        remoteHost = host
        remotePort = port
        DataSourceManager.LoadRemote(remoteHost, remotePort)

    End Sub

    ''' <summary>
    ''' Builds one BasicRuleConfigPanel per rule and appends it to the panel matching its type. A
    ''' rule whose type is none of the three cases gets a panel that is never added.
    ''' </summary>
    Private Sub UpdateForm()
        ' Suspending layout batches the many Controls.Add and Location changes into one layout
        ' pass at ResumeLayout.
        Me.SuspendLayout()
        ' Must run first. Otherwise panels from the previous build would remain and the stacking
        ' offsets below would start after them.
        Clear()
        For Each R As DrameLixRule In DataSourceManager.getInstance.Rules
            Dim RuleConfig As New BasicRuleConfigPanel(R)
            Select Case R.Type
                Case DrameLixRule.RuleType.During_Cycle
                    HasDuringCycleRule = True
                    ' Panels stack by count times height. For example, with a panel height of 60,
                    ' the third During_Cycle rule finds 2 controls already there and lands at y =
                    ' 120. This relies on every BasicRuleConfigPanel having the same height.
                    RuleConfig.Location = New Point(0, (DuringCyclePanel.Controls.Count * RuleConfig.Height))
                    DuringCyclePanel.Controls.Add(RuleConfig)
                Case DrameLixRule.RuleType.Post_Cycle
                    HasPostCycleRule = True
                    RuleConfig.Location = New Point(0, (PostCyclePanel.Controls.Count * RuleConfig.Height))
                    PostCyclePanel.Controls.Add(RuleConfig)
                Case DrameLixRule.RuleType.Other
                    HasOtherRule = True
                    RuleConfig.Location = New Point(0, (OtherPanel.Controls.Count * RuleConfig.Height))
                    OtherPanel.Controls.Add(RuleConfig)
            End Select
        Next

        ' Only valid after the loop, because it reads the flags the loop has just set.
        BalancePanels()

        CheckForAdvanced()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Shows only the groups that have rules and splits the form's client area evenly among them,
    ''' top to bottom in the fixed order During, Post, Other.
    ''' </summary>
    Private Sub BalancePanels()
        Dim NumberInStack As Integer = 0
        If HasDuringCycleRule Then
            NumberInStack += 1
            DuringCycleContainer.Visible = True
        Else
            DuringCycleContainer.Visible = False
        End If

        If HasPostCycleRule Then
            NumberInStack += 1
            PostCycleContainer.Visible = True
        Else
            PostCycleContainer.Visible = False
        End If

        If HasOtherRule Then
            NumberInStack += 1
            OtherContainer.Visible = True
        Else
            OtherContainer.Visible = False
        End If

        ' When no group has rules, the sizing is skipped, so the division below never runs with
        ' zero.
        If NumberInStack > 0 Then
            Dim StartY As Integer = 24
            Dim X As Integer = 12
            Dim NewWidth As Integer = Me.Width - 48
            ' Example: a form height of 600 with all three groups gives (600 - 72) / 3 = 176. The
            ' containers then sit at y = 24, 200 and 376. The result of / is converted back to
            ' Integer on assignment.
            Dim NewHeight As Integer = (Me.Height - 72) / NumberInStack

            If HasDuringCycleRule Then
                DuringCycleContainer.Location = New Point(X, StartY)
                StartY += NewHeight
                DuringCycleContainer.Width = NewWidth
                DuringCycleContainer.Height = NewHeight
            End If

            If HasPostCycleRule Then
                PostCycleContainer.Location = New Point(X, StartY)
                StartY += NewHeight
                PostCycleContainer.Width = NewWidth
                PostCycleContainer.Height = NewHeight
            End If

            If HasOtherRule Then
                OtherContainer.Location = New Point(X, StartY)
                StartY += NewHeight
                OtherContainer.Width = NewWidth
                OtherContainer.Height = NewHeight
            End If
        End If

        ' Runs after the containers are resized, so each rule panel takes its group panel's
        ' current width minus 25.
        For Each C As Control In DuringCyclePanel.Controls
            C.Width = DuringCyclePanel.Width - 25
        Next
        For Each C As Control In PostCyclePanel.Controls
            C.Width = PostCyclePanel.Width - 25
        Next
        For Each C As Control In OtherPanel.Controls
            C.Width = OtherPanel.Width - 25
        Next

    End Sub

    ''' <summary>
    ''' Only resets state. The rule panels are rebuilt by the rest of UpdateForm.
    ''' </summary>
    Private Sub Clear()
        HasDuringCycleRule = False
        HasPostCycleRule = False
        HasOtherRule = False
        DuringCyclePanel.Controls.Clear()
        PostCyclePanel.Controls.Clear()
        OtherPanel.Controls.Clear()

        Dim D1 As New DataSet
        Dim T As Type = D1.GetType

    End Sub


    ''' <summary>
    ''' Visibility tracks the current user's "OpenAdvancedRuleForm" permission and is rechecked on
    ''' every UpdateForm.
    ''' </summary>
    Private Sub CheckForAdvanced()
        If SecurityManager.getInstance.CurrentUser.ChallengePermissions("OpenAdvancedRuleForm") Then
            OpenAdvancedRuleFormToolStripMenuItem.Visible = True
        Else
            OpenAdvancedRuleFormToolStripMenuItem.Visible = False
        End If
    End Sub

    Private Sub CheckForAutoGenerateSpecific()
        If SecurityManager.getInstance.CurrentUser.ChallengePermissions("AutoGenerateSpecific") Then
            AutoGenerateSpecificToolStripMenuItem.Visible = True
        Else
            AutoGenerateSpecificToolStripMenuItem.Visible = False
        End If
    End Sub

    Private Sub CheckForAutoGenerateAll()
        If SecurityManager.getInstance.CurrentUser.ChallengePermissions("AutoGenerateAll") Then
            AutoGenerateAllToolStripMenuItem.Visible = True
        Else
            AutoGenerateAllToolStripMenuItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Permission is checked again through LoginScreen at click time, even though the item is
    ''' hidden without it. The advanced form is created only when none exists or the old one was
    ''' disposed, so one instance is reused across clicks.
    ''' </summary>
    Private Async Sub OpenAdvancedRuleFormToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenAdvancedRuleFormToolStripMenuItem.Click
        If Await LoginScreen.HasPermissions("OpenAdvancedRuleForm", Me) Then
            If AdvancedRuleConfigForm Is Nothing OrElse AdvancedRuleConfigForm.IsDisposed Then
                If Screen.PrimaryScreen.Bounds.Width <= 1500 Then
                    AdvancedRuleConfigForm = New RuleConfigForm_LowRes()
                Else
                    AdvancedRuleConfigForm = New RuleConfigForm_LowRes()
                End If

            End If

            AddHandler AdvancedRuleConfigForm.FormClosed, AddressOf AdvancedForm_closing

            ' Gives the advanced form the same MDI parent, so it opens inside the same container
            ' as this form.
            If Me.MdiParent IsNot Nothing Then
                AdvancedRuleConfigForm.MdiParent = Me.MdiParent
            End If

            ' This form stays hidden until the advanced form's FormClosed runs
            ' AdvancedForm_closing, which rebuilds the panels and shows this form again.
            Me.Hide()
            AdvancedRuleConfigForm.DisplayForm()
        End If

    End Sub

    ''' <summary>
    ''' Wired to FormClosing despite its name. For a local form it saves the rules, disposes the
    ''' advanced form, hides, and cancels the close so this instance survives to be shown again. For
    ''' a remote form it does nothing and the close goes ahead.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles Me.FormClosing
        'If this is a remote form then we dont need to save
        If String.IsNullOrWhiteSpace(remoteHost) Then
            DataSourceManager.getInstance.Save()

            If AdvancedRuleConfigForm IsNot Nothing Then
                AdvancedRuleConfigForm.Dispose()
                AdvancedRuleConfigForm = Nothing
            End If

            Me.Hide()
            'If we are DSE3 then it will handle saving the rules and killing the DataSourceManager so we don't call it directly
            If TypeOf e Is FormClosingEventArgs Then
                DirectCast(e, FormClosingEventArgs).Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The optional s lets AutoGenerateAll pass a tag path directly. An empty s opens the
    ''' SpecificTagSelector dialog instead. If that dialog is cancelled, Tag stays empty, no rule is
    ''' made, and UpdateForm still runs at the end.
    ''' </summary>
    Private Sub AutoGenerateSpecificToolStripMenuItem_Click(sender As Object, e As EventArgs, Optional ByVal s As String = "") Handles AutoGenerateSpecificToolStripMenuItem.Click
        'This menu command brings up a different form that we can use to select the desired tag.
        Dim Tag As String = s
        Dim STS As SpecificTagSelector

        If Tag = "" Then
            STS = New SpecificTagSelector()
            Dim DR As DialogResult = STS.Display()

            If DR = DialogResult.OK Then
                Tag = STS.SelectedTag
            End If

            STS.Dispose()
        End If

        ' Example: Tag "DATASOURCE::Plant::VALUENAME::X" gives S1 "Plant::VALUENAME::X" and DSName
        ' "Plant". Removing the name and "VALUENAME::" leaves "::X", and dropping the first two
        ' characters leaves TagValue "X".
        If Tag <> "" Then
            'Tag should look something like this.
            ' DATASOURCE::" + DS._Name + "::" + "VALUENAME::" + tagString = type::index::field
            Dim S1 As String = Tag.Replace("DATASOURCE::", "")
            Dim DSName As String = S1.Substring(0, S1.IndexOf("::"))
            Dim TagValue As String = S1.Replace(DSName, "").Replace("VALUENAME::", "")
            TagValue = TagValue.Remove(0, 2)

            Dim DS As DataSource = DataSourceManager.getInstance.DataSources.Item(DSName)
            Select Case DS.Type
                Case DataSource.SourceType.DSE2_5
                    ' Takes the text after the last colon. For example, "...::NotificationBlock3"
                    ' gives "NotificationBlock3", which is matched against the name column of the
                    ' lookup's FIELD table.
                    Dim IdBlockName As String = Tag.Remove(0, Tag.LastIndexOf(":") + 1)
                    Dim IPLookupDataset As DataSet
                    Dim IPLookupRows() As DataRow

                    ' Downloads only when this source's lookup is not yet cached. The URL is built
                    ' from the DSE2_5 source's own host and port.
                    If Not FileDic.Keys.Contains(DSName & "_idlookups") Then
                        Try
                            Dim MSSQLDS As DataSourceDSE2_5 = DS
                            Dim Client As New Net.WebClient()
                            Dim FilePath As String = "/beltador/data/IdLookups.xml"
                            Dim FileData() As Byte = Client.DownloadData(New Uri("http://" & MSSQLDS.DSEHost & ":" & MSSQLDS.DSEPort & FilePath))
                            Dim IdLookupsSet As New DataSet
                            ' ReadXml infers tables from the file. The code below expects a FIELD
                            ' table with name and LIST_Id columns and an ITEM table with LIST_Id,
                            ' value and display columns.
                            IdLookupsSet.ReadXml(New IO.StreamReader(New IO.MemoryStream(FileData)))
                            FileDic.Add(DSName & "_idlookups", IdLookupsSet)
                        Catch ex As Exception
                            MsgBox("Failed to Auto-Generate Rule")
                            Exit Sub
                        End Try
                    End If

                    IPLookupDataset = FileDic.Item(DSName + "_idlookups")
                    ' Single quotes are doubled because they delimit string literals in a
                    ' DataTable.Select filter.
                    IPLookupRows = IPLookupDataset.Tables.Item("FIELD").Select("name = '" & IdBlockName.Replace("'", "''") & "'")

                    ' A matching FIELD row marks an alarm-type tag: one rule is added per ITEM row
                    ' sharing its LIST_Id. For example, an item with value 3 and display
                    ' "Overheat" yields the expression "<Tag> = 3".
                    If IPLookupRows.Count > 0 Then
                        For Each R As DataRow In IPLookupRows
                            Dim ListId As String = R.Item("LIST_Id")
                            Dim Items() As DataRow = IPLookupDataset.Tables.Item("ITEM").Select("LIST_Id = '" & ListId.Replace("'", "''") & "'")
                            For Each I As DataRow In Items
                                Dim NewRule As New DrameLixRule("Auto-Rule for " & DSName & " - " & IdBlockName & " with Message " & I.Item("display"), Tag & " = " & I.Item("value"), True, ("Auto-Rule Triggered on Tag '" & Tag & "' With Value '" & I.Item("value") & "' and Message '" & I.Item("display") & "."), "", True)
                                NewRule.Description = "Auto Generated Rule for the tag: " + Tag + ". We determined this was an 'Alarm Type' tag, so multiple rules were generated for each of it's potential values." & vbCrLf & "The value for this Rule as Generated is: " & I.Item("value") & " which means " & I.Item("display") & ". If you do not want a message about this alarm simply uncheck the box next to 'Enable'."
                                NewRule.BasicOptionType = DrameLixRule.BasicRuleOptions.None
                                DataSourceManager.getInstance.AddRule(NewRule)
                            Next
                        Next
                    Else
                        Dim NewRule As New DrameLixRule("Auto-Rule for " & DSName & " - " & IdBlockName & " as Range", "OR(" & Tag & " < %%Good Minimum%%," & Tag & " > %%Good Maximum%%)", True, "Auto-Rule Triggered on Tag '" & Tag & "' With Value '%%" & Tag & "%%' which is outside the valid range '%%Good Minimum%%' and '%%Good Maximum%%'.", "", True)
                        NewRule.Description = "Auto Generated rule for the tag: " & Tag & ". We determined this was a 'Range Type' tag, as such the range in which the rule will trigger needs to be modified inside the 'Advanced Rule Form'. By Default this rule triggers when the value in the tag is below 0 or above 1000."
                        NewRule.BasicOptionType = DrameLixRule.BasicRuleOptions.Replacement
                        NewRule.BasicOptionValue = "Replacement:Good Minimum:0:Good Maximum:1000"
                        DataSourceManager.getInstance.AddRule(NewRule)
                    End If

                Case DataSource.SourceType.MSSQL
                    Dim IPLookupDataset As DataSet
                    Dim IPLookupRows() As DataRow
                    If Not FileDic.Keys.Contains(DSName & "_idlookups") Then
                        Try
                            Dim MSSQLDS As DataSourceMSSQL = DS
                            Dim Client As New Net.WebClient()
                            Dim FilePath As String = "/beltador/data/IdLookups.xml"

                            ' The lookup host comes from the connection string. For example,
                            ' "Server=db01;Database=x" splits on ';', the item starting with
                            ' SERVER= matches case-insensitively, and ServerName becomes "DB01".
                            ' If several items match, the last one wins. The port is fixed at 80.
                            Dim ConArr() As String = MSSQLDS.ConnectionString.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim ServerName As String = ""

                            For Each item In ConArr
                                If item.ToUpper.StartsWith("SERVER=") Then
                                    ServerName = item.ToUpper.Replace("SERVER=", "")
                                End If
                            Next

                            Dim FileData() As Byte = Client.DownloadData(New Uri("http://" & ServerName & ":80" & FilePath))
                            Dim IdLookupsSet As New DataSet
                            IdLookupsSet.ReadXml(New IO.StreamReader(New IO.MemoryStream(FileData)))
                            FileDic.Add(DSName & "_idlookups", IdLookupsSet)

                        Catch ex As Exception
                            MsgBox("Failed to Auto-Generate Rule")
                            Exit Sub
                        End Try
                    End If
                    'FORMAT::"DATASOURCE::" + datasource_name + "::VALUENAME::TABLE::" + tablename + "::ROW::" + rowString + "::FIELD::" + fieldname

                    Dim GridBlockName As String = Tag.Remove(0, (Tag.LastIndexOf(":") + 1))

                    'Now that we need to extract the field name from the tag lets just turn it into %%ReplaceRow%%

                    Dim sb As New StringBuilder
                    sb.Append("DATASOURCE::")
                    sb.Append(DSName)
                    sb.Append("::VALUENAME::")
                    sb.Append("TABLE::")

                    ' Expects TagValue in the form TABLE::t::ROW::r::FIELD::f. With fewer than six
                    ' parts the indexing throws, and this is outside the Try. Example:
                    ' "TABLE::Alarms::ROW::LAST1::FIELD::State" gives table "Alarms" and field
                    ' "State".
                    Dim tArr() As String = Split(TagValue, "::")
                    Dim tablename As String = tArr(1)
                    Dim rowString As String = tArr(3)
                    Dim fieldString As String = tArr(5)
                    Dim tString As String = ""

                    sb.Append(tablename)
                    ' The row part is replaced by the %%ReplaceRow%% placeholder, giving for
                    ' example
                    ' "DATASOURCE::Plant::VALUENAME::TABLE::Alarms::ROW::%%ReplaceRow%%::FIELD::State".
                    ' All rules built below use this path, while their messages keep the original
                    ' Tag.
                    sb.Append("::ROW::%%ReplaceRow%%::FIELD::")
                    sb.Append(fieldString)
                    tString = sb.ToString()

                    IPLookupDataset = FileDic.Item(DSName + "_idlookups")
                    IPLookupRows = IPLookupDataset.Tables.Item("FIELD").Select("name = '" & GridBlockName.Replace("'", "''") & "'")

                    If IPLookupRows.Count > 0 Then
                        For Each R As DataRow In IPLookupRows
                            Dim ListId As String = R.Item("LIST_Id")
                            Dim Items() As DataRow = IPLookupDataset.Tables.Item("ITEM").Select("LIST_Id = '" & ListId.Replace("'", "''") & "'")
                            For Each I As DataRow In Items
                                Dim NewRule As New DrameLixRule("Auto-Rule for " & DSName & " - " & GridBlockName & " with Message " & I.Item("display"), tString & " = " & I.Item("value"), True, "Auto-Rule Triggered on Tag '" & Tag & "' With Value '" & I.Item("value") & "' and Message '" & I.Item("display") & ".", "", True)
                                NewRule.Description = "Auto Generated Rule for the tag: " + Tag + ". We determined this was an 'Alarm Type' tag, so multiple rules were generated for each of it's potential values." & vbCrLf & "The value for this Rule as Generated is: " & I.Item("value") & " which means " & I.Item("display") & ". If you do not want a message about this alarm simply uncheck the box next to 'Enable'."
                                ' In this branch every generated rule, whether alarm or range,
                                ' gets the Number_Out_Of_Number option with the value
                                ' "NumberOutOfNumber:1:10".
                                NewRule.BasicOptionType = DrameLixRule.BasicRuleOptions.Number_Out_Of_Number
                                NewRule.BasicOptionValue = "NumberOutOfNumber:1:10"
                                DataSourceManager.getInstance.AddRule(NewRule)
                            Next
                        Next
                    Else
                        ' Here the range bounds are written directly into the expression as 0 and
                        ' 1000, not as placeholders.
                        Dim NewRule As New DrameLixRule("Auto-Rule for " & DSName & " - " & GridBlockName & " as Range", "OR(" & tString & " < 0," & tString & " > 1000)", True, "Auto-Rule Triggered on Tag '" & Tag & "' With Value '%%" & Tag & "%%' which is outside the valid range '%%Good Minimum%%' and '%%Good Maximum%%'.", "", True)
                        NewRule.Description = "Auto Generated rule for the tag: " & Tag & ". We determined this was a 'Range Type' tag, as such the range in which the rule will trigger needs to be modified inside the 'Advanced Rule Form'. By Default this rule triggers when the value in the tag is below 0 or above 1000."
                        NewRule.BasicOptionType = DrameLixRule.BasicRuleOptions.Number_Out_Of_Number
                        NewRule.BasicOptionValue = "NumberOutOfNumber:1:10"
                        DataSourceManager.getInstance.AddRule(NewRule)
                    End If

                ' DSE3 sources only get a message box. No rule is added, but the form is still
                ' rebuilt below.
                Case DataSource.SourceType.DSE3
                    MsgBox("Add support for DSE3 - jdoe")
            End Select
        End If

        ' Rebuilds after every attempt that gets past the download step, so new rules appear at
        ' once. When AutoGenerateAll drives this method, that means one rebuild per generated tag.
        UpdateForm()
    End Sub

    ''' <summary>
    ''' Walks every data source. DSE2_5 value keys containing "NotificationBlock" go straight to the
    ''' specific handler. For MSSQL sources, paths are collected first and then handed over one by
    ''' one. A failed lookup download skips only that source, because Exit Select lets the For Each
    ''' continue with the next source.
    ''' </summary>
    Private Sub AutoGenerateAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoGenerateAllToolStripMenuItem.Click

        For Each DS As DataSource In DataSourceManager.getInstance.DataSources
            Select Case DS.Type
                Case DataSource.SourceType.DSE2_5
                    Dim MSDS As DataSourceDSE2_5 = DS
                    For Each Key In MSDS.GetAllValues.Keys
                        If Key.Contains("NotificationBlock") Then
                            AutoGenerateSpecificToolStripMenuItem_Click(Nothing, Nothing, Key)
                        End If
                    Next

                Case DataSource.SourceType.MSSQL
                    Dim MSDS As DataSourceMSSQL = DS
                    Dim IPLookupDataset As DataSet
                    Dim IPLookupRows() As DataRow

                    If Not FileDic.Keys.Contains(MSDS.Name & "_idlookups") Then
                        Try
                            Dim Client As New Net.WebClient()
                            Dim FilePath As String = "/beltador/data/IdLookups.xml"

                            Dim ConArr() As String = MSDS.ConnectionString.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim ServerName As String = ""

                            For Each item In ConArr
                                If item.ToUpper.StartsWith("SERVER=") Then
                                    ServerName = item.ToUpper.Replace("SERVER=", "")
                                End If
                            Next

                            Dim FileData() As Byte = Client.DownloadData(New Uri("http://" & ServerName & ":80" & FilePath))
                            Dim IdLookupsSet As New DataSet
                            IdLookupsSet.ReadXml(New IO.StreamReader(New IO.MemoryStream(FileData)))
                            FileDic.Add(MSDS.Name & "_idlookups", IdLookupsSet)
                        Catch ex As Exception
                            MsgBox("Failed to Generate Rules for " & MSDS.Name & "")
                            Exit Select
                        End Try
                    End If

                    IPLookupDataset = FileDic.Item(MSDS.Name & "_idlookups")

                    Dim GridPathList As New HashSet(Of String)
                    For Each Key In MSDS.GetAllValues.Keys
                        ' Each value key is expected as TABLE::t::ROW::r::FIELD::f. The row part
                        ' is dropped, and "LAST1" is written in its place in the path built below.
                        Dim tArr() As String = Split(Key, "::")
                        Dim tablename As String = tArr(1)
                        Dim rowString As String = tArr(3)
                        Dim fieldString As String = tArr(5)

                        Dim sb As New StringBuilder
                        sb.Append("DATASOURCE::")
                        sb.Append(MSDS.Name)
                        sb.Append("::VALUENAME::")
                        sb.Append("TABLE::")
                        sb.Append(tablename)
                        sb.Append("::ROW::LAST1::FIELD::")
                        sb.Append(fieldString)

                        ' Only fields whose name appears in the lookup's FIELD table are
                        ' collected. Any other field produces no rule at all here, unlike a manual
                        ' pick, which would fall back to a range rule.
                        IPLookupRows = IPLookupDataset.Tables.Item("FIELD").Select("name = '" & fieldString.Replace("'", "''") & "'")

                        ' The HashSet collapses keys that differ only by row. For example, rows 1
                        ' and 2 of table Alarms, field State, both become the single path
                        ' "DATASOURCE::<source>::VALUENAME::TABLE::Alarms::ROW::LAST1::FIELD::State".
                        If Not GridPathList.Contains(sb.ToString) AndAlso IPLookupRows.Length > 0 Then
                            GridPathList.Add(sb.ToString)
                        End If
                    Next

                    For Each V In GridPathList
                        AutoGenerateSpecificToolStripMenuItem_Click(Nothing, Nothing, V)
                    Next


                Case DataSource.SourceType.DSE3
                    MsgBox("Add support for DSE3 - jdoe")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds from the manager's current rules before showing again, so edits made in the
    ''' advanced form appear here.
    ''' </summary>
    Private Sub AdvancedForm_closing(sender As Object, e As EventArgs)
        UpdateForm()
        Show()
    End Sub
End Class
