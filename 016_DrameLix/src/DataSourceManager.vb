' Holds the process-wide set of data sources, rules and aliases, and evaluates rules on a
' background thread. The thread wakes every 250 ms and runs Evaluate over a cloned snapshot of the
' rules; rules that fire send mail through BeltadorMailManager. Changes to cRules happen under
' RulesLock, and updates are written back to the stored rule found by name, not to the snapshot.
' The Load methods merge configuration DataSets into this state, and Save writes it back as three
' DataSets. LoadRemote and Kill manage replacing the singleton: the old instance's thread is
' stopped and its sources are closed before a new one is created.
Imports System.Data
Imports System.Collections.Generic
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Net.Security
Imports System.Threading

Public Class DataSourceManager
    ''' <summary>
    ''' ThreadLoop evaluates only while both this and Enabled are true.
    ''' </summary>
    Dim runEval As Boolean = True
    Dim cDataSources As New DataSourceCollection
    Dim cRules As New DrameLixRuleCollection
    ''' <summary>
    ''' Its string object serves as the monitor for cRules; Rules takes its clone while holding it.
    ''' </summary>
    Dim RulesLock As String = "RulesLock"

    Dim EvaluationThread As Threading.Thread

    ''' <summary>
    ''' Checked once per ThreadLoop pass, so Kill waits for the current evaluation and sleep to
    ''' finish.
    ''' </summary>
    Dim bKill As Boolean = False

    Public Enabled As Boolean = True
    Public isRemote As Boolean = False
    Public remoteHost As String = ""
    Public remotePort As String = ""


#Region "Singleton"
    Private Shared chInstance As DataSourceManager = Nothing
    Private Shared ReadOnly _lock As New Object()
    ''' <summary>
    ''' Creating the instance also starts the evaluation thread and installs the certificate
    ''' callback for the whole process.
    ''' </summary>
    Public Shared Function getInstance() As DataSourceManager
        SyncLock (_lock)
            If chInstance Is Nothing Then
                chInstance = New DataSourceManager()
            End If
            Return chInstance
        End SyncLock
    End Function

    ''' <summary>
    ''' Only reports whether an instance exists; unlike getInstance, it never creates one.
    ''' </summary>
    Public Shared Function Exists() As Boolean
        Return Not chInstance Is Nothing
    End Function

    ''' <summary>
    ''' Keeps the current instance only if it is already remote with the same host and port. In any
    ''' other case, for example a local instance, the old one is killed and replaced. The
    ''' replacement is built with the normal constructor, so its evaluation thread runs.
    ''' </summary>
    Public Shared Sub LoadRemote(ByVal shost As String, ByVal sport As String)
        SyncLock (_lock)
            If Not (chInstance Is Nothing) Then
                If Not chInstance.isRemote OrElse Not chInstance.remoteHost.Equals(shost) OrElse Not chInstance.remotePort.Equals(sport) Then
                    chInstance.Kill()
                    chInstance = Nothing
                End If
            End If

            If chInstance Is Nothing Then
                chInstance = New DataSourceManager()
                chInstance.isRemote = True
                chInstance.remoteHost = shost
                chInstance.remotePort = sport
            End If
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' A clone lets callers iterate while the thread adds, removes or updates rules.
    ''' </summary>
    Public ReadOnly Property Rules() As DrameLixRuleCollection
        Get
            SyncLock (RulesLock)
                Dim ret As DrameLixRuleCollection = DirectCast(cRules.Clone, DrameLixRuleCollection)
                Monitor.Pulse(RulesLock)
                Return ret
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property DataSources() As DataSourceCollection
        Get
            Return cDataSources
        End Get
    End Property

#Region "Constructors"
    Protected Sub New()

        ' ServicePointManager is process-wide, so this applies to every HTTPS request the process
        ' makes. A certificate passes only when there are no SSL policy errors.
        Net.ServicePointManager.ServerCertificateValidationCallback = New Net.Security.RemoteCertificateValidationCallback(AddressOf customCertValidation)

        EvaluationThread = New Threading.Thread(AddressOf ThreadLoop)
        ' A background thread does not keep the process alive on exit.
        EvaluationThread.IsBackground = True

        EvaluationThread.Start()
    End Sub

    ''' <summary>
    ''' Does not start the evaluation thread or set the certificate callback.
    ''' </summary>
    Protected Sub New(ByVal host As String, ByVal port As String)
        Enabled = False
        Me.remoteHost = host
        Me.remotePort = port
    End Sub
#End Region

    ''' <summary>
    ''' Each row is built according to its Type column; rows of other types are skipped. Failures
    ''' are logged per row so the remaining rows still load. When a main form exists, sources beyond
    ''' its allowed count are dropped: with a limit of 2 and 2 already loaded, later rows are
    ''' ignored.
    ''' </summary>
    Public Sub LoadSources(ByVal datasourceset As DataSet)
        If datasourceset.Tables.Contains("DataSource") Then
            For Each dr As DataRow In datasourceset.Tables("DataSource").Rows
                Try
                    Dim ndatasource As DataSource = Nothing
                    Select Case CType(dr("Type"), SourceType)
                        Case SourceType.DSE2_5
                            ndatasource = New DataSourceDSE2_5
                            ndatasource.Load(dr)
                        Case SourceType.MSSQL
                            ndatasource = New DataSourceMSSQL
                            ndatasource.Load(dr)
                        Case SourceType.DSE3
                            ndatasource = New DataSourceDSE3
                            ndatasource.Load(dr)
                    End Select


                    'determine if allowed to add data source
                    If (Not ndatasource Is Nothing) Then
                        If (DrameLix_Info.getInstance().MainForm Is Nothing) Then
                            DataSources.Add(ndatasource)
                        Else

                            If DataSources.Count < DrameLix_Info.getInstance().MainForm.NumberofAllowedDatasources Then
                                DataSources.Add(ndatasource)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    DrameLix_Info.getInstance.LogEvent("Data source could not be loaded: " & ex.Message, DrameLix_Info.LogLevel.ErrorEvent, False)
                End Try
            Next

            If ((Not (DrameLix_Info.getInstance().MainForm) Is Nothing)) Then
                DrameLix_Info.getInstance().MainForm.UpdateDisplay()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges by rule name. Existing rules are updated, new ones are added, and stored rules with
    ''' no matching row are removed. Each use of Rules takes a fresh clone.
    ''' </summary>
    Public Sub LoadRules(ByVal ruleset As DataSet)
        If ruleset.Tables.Contains("DrameLixRule") Then
            For Each dr As DataRow In ruleset.Tables("DrameLixRule").Rows
                Dim nrule As DrameLixRule = Rules.Item(dr("Name"))

                If nrule Is Nothing Then
                    nrule = New DrameLixRule(dr)
                    AddRule(nrule)
                Else
                    Me.UpdateRule(nrule, dr)
                End If
            Next

            'now remove old ones
            For x As Integer = (Rules.Count - 1) To 0 Step -1
                ' Single quotes are doubled for the Select filter: a name such as Tank's level
                ' becomes 'Tank''s level'.
                If (ruleset.Tables("DrameLixRule").Select(String.Format("Name='{0}'", Rules(x).Name.Replace("'", "''"))).Length = 0) Then
                    RemoveRule(Rules(x))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks the rule up again in cRules, so the stored rule is changed rather than a clone.
    ''' </summary>
    Private Sub UpdateRule(ByVal rule As DrameLixRule, ByVal rulerow As DataRow)
        SyncLock (RulesLock)
            rule = cRules.Item(rule.Name)
            If Not (rule Is Nothing) Then
                If (Not rule.Rule.Equals(rulerow("Rule"))) Then
                    rule.Rule = rulerow("Rule")
                    ' Marking it as last true stops a one-shot rule from firing right away on the
                    ' new text; it must evaluate false once first.
                    rule.LastEvaluation = True
                End If

                ' Applies the row's other fields to the stored rule.
                rule.Load(rulerow)
            End If

            Monitor.Pulse(RulesLock)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Adds or overwrites entries only; aliases missing from the set are kept.
    ''' </summary>
    Public Sub LoadAliases(ByVal aliases As DataSet)
        If aliases.Tables.Contains("KVP") Then
            For Each dr As DataRow In aliases.Tables("KVP").Rows
                Me.AddAlias(CStr(dr("key")), CStr(dr("value")))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first rule's table is used as is, and later rules contribute only their first row. Every
    ''' rule's Save must therefore produce the same columns. Sources use Merge, which adds any
    ''' columns a different source type brings. With no rules or sources, that DataSet gets no
    ''' table.
    ''' </summary>
    Public Sub Save()
        Dim DataSourceData As New DataSet("Sources")
        Dim RuleData As New DataSet("Rules")
        Dim KeyValueData As New DataSet("Aliases")

        Dim dtRules As DataTable = Nothing

        For Each r As DrameLixRule In cRules
            Dim dt As DataTable = r.Save

            If (dtRules Is Nothing) Then
                dtRules = dt
            Else
                dtRules.ImportRow(dt.Rows(0))
            End If
        Next

        If Not dtRules Is Nothing Then
            RuleData.Tables.Add(dtRules)
        End If

        Dim dtDataSource As DataTable = Nothing

        For Each ds As DataSource In DataSources
            Dim dt As DataTable = ds.Save

            If dtDataSource Is Nothing Then
                dtDataSource = dt
            Else
                dtDataSource.Merge(dt)
            End If
        Next

        If Not dtDataSource Is Nothing Then
            DataSourceData.Tables.Add(dtDataSource)
        End If

        Dim dtAlias As New DataTable("KVP")
        dtAlias.Columns.Add("key")
        dtAlias.Columns.Add("value")

        For Each a As KeyValuePair(Of String, String) In Aliases
            Dim dr As DataRow = dtAlias.NewRow

            dr.SetField(Of String)("key", a.Key)
            dr.SetField(Of String)("value", a.Value)

            dtAlias.Rows.Add(dr)
        Next

        If Not dtAlias Is Nothing Then
            KeyValueData.Tables.Add(dtAlias)
        End If


        Call frmDrameLix.SaveConfiguration("Rules", RuleData)
        Call frmDrameLix.SaveConfiguration("DataSources", DataSourceData)
        Call frmDrameLix.SaveConfiguration("Aliases", KeyValueData)

        If (Not (DrameLix_Info.getInstance().MainForm) Is Nothing) Then
            DrameLix_Info.getInstance().MainForm.UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Passes are at least 250 ms apart, plus however long Evaluate takes.
    ''' </summary>
    Public Sub ThreadLoop()
        While Not bKill

            If Enabled And runEval Then
                Evaluate()
            End If

            System.Threading.Thread.Sleep(250)
        End While
    End Sub

    Public Sub RunEvaluation()
    End Sub


    ''' <summary>
    ''' Pulses RulesLock repeatedly until the thread ends, then closes every source, which stops
    ''' DSE3 read timers.
    ''' </summary>
    Public Sub Kill()
        bKill = True

        While (EvaluationThread.IsAlive())
            SyncLock (RulesLock)
                Monitor.Pulse(RulesLock)
            End SyncLock
        End While

        For Each ds As DataSource In DataSources
            ds.Close()
        Next
    End Sub

#Region "Rules"
    Public Sub AddRule(ByVal nRule As DrameLixRule)
        SyncLock (RulesLock)
            cRules.Add(nRule)
            Monitor.Pulse(RulesLock)
        End SyncLock
    End Sub

    Public Sub RemoveRule(ByVal sRule As String)
        SyncLock (RulesLock)
            cRules.Remove(sRule)
            Monitor.Pulse(RulesLock)
        End SyncLock
    End Sub

    Public Sub RemoveRule(ByVal oRule As DrameLixRule)
        SyncLock (RulesLock)
            cRules.Remove(oRule.Name)
            Monitor.Pulse(RulesLock)
        End SyncLock
    End Sub
#End Region

#Region "Evaluate"
    ''' <summary>
    ''' Works through a snapshot. Results are recorded only when the parser's ValidateRun reports a
    ''' valid run. Any exception disables the stored rule and logs at Severe level, so a failing
    ''' rule stays off until it is re-enabled.
    ''' </summary>
    Protected Sub Evaluate()
        For Each r As DrameLixRule In Rules
            Try
                If r.Enabled Then
                    ' If no case below matches, CBool on this plain object throws once it is
                    ' reached, and the Catch disables the rule.
                    Dim bResults As Object = New Object
                    Dim regexp As New RegularExpression

                    'resolve rule
                    Select Case r.BasicOptionType
                        Case DrameLixRule.BasicRuleOptions.None
                            bResults = regexp.Parse(r.Rule, Nothing)
                        Case DrameLixRule.BasicRuleOptions.Number_Out_Of_Number
                            bResults = EvaluateNumberOutOfNumber(r, regexp)
                        Case DrameLixRule.BasicRuleOptions.Replacement
                            bResults = EvaluateReplacement(r, regexp)
                    End Select

                    If regexp.ValidateRun Then
                        ' A non-one-shot rule fires on every true pass, roughly every 250 ms. A
                        ' one-shot rule fires only on a change from false to true: the sequence
                        ' false, true, true fires once.
                        If ((CBool(bResults) AndAlso r.OneShot AndAlso Not (r.LastEvaluation)) OrElse (CBool(bResults) AndAlso Not (r.OneShot))) Then
                            DrameLix_Info.getInstance.LogEvent("Rule Triggered on: " & r.Name & " ( " & r.Rule & " )", DrameLix_Info.LogLevel.Notification, False)

                            'Send Mail
                            Dim sSubject As String = BeltadorMailManager.getInstance.DefaultSubjectBase.Replace("%%RuleName%%", r.Name)

                            'parse subject
                            sSubject = (New RegularExpression).ParseInserts(sSubject)

                            Dim sRuleHeader As String = "Rule: " & r.Name & vbNewLine
                            ' Local time, 24-hour clock.
                            Dim sTimeHeader As String = "Triggered On: " & "Date: " & Date.Now.ToString("yyyy-MM-dd") & " Time: " & Date.Now.ToString("HH:mm:ss") & vbNewLine & vbNewLine

                            Dim sMessage As String = r.Message

                            'if replacement then insert the replacement values into the message
                            Try
                                If r.BasicOptionType = DrameLixRule.BasicRuleOptions.Replacement Then
                                    ' Fields split on ':' with empties dropped. Index 0 is skipped
                                    ' and the rest pair up as (1,2), (3,4) and so on: "R:Tank:T1"
                                    ' replaces %%Tank%% with T1. A trailing unpaired field is
                                    ' ignored, and unlike EvaluateReplacement, nothing is trimmed.
                                    Dim saReplace As String() = r.BasicOptionValue.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
                                    For xReplace As Integer = 2 To saReplace.Length - 1 Step 2
                                        sMessage = sMessage.Replace("%%" & saReplace(xReplace - 1) & "%%", saReplace(xReplace))
                                    Next
                                End If

                                'Parse the Message for inserts
                                sMessage = "Message: " & vbNewLine & vbNewLine & (New RegularExpression).ParseInserts(sMessage)
                            Catch ex1 As Exception
                                ' The mail is still sent, with this error text in place of the
                                ' message.
                                sMessage = "Message could not be parsed because of an error in the the insert of: " & vbNewLine & vbTab & r.Message & vbNewLine & vbNewLine
                                DrameLix_Info.getInstance.LogEvent(sMessage, DrameLix_Info.LogLevel.ErrorEvent, False)
                            End Try

                            'Setup Footer Notes
                            Dim sFooter As String
                            Try
                                sFooter = vbNewLine & (New RegularExpression).ParseInserts(BeltadorMailManager.getInstance.DefaultFooterBase) & vbNewLine & vbNewLine
                            Catch ex2 As Exception
                                sFooter = "Message could not be parsed because of an error in the the insert of: " & vbNewLine & vbTab & r.Message & vbNewLine & vbNewLine
                                DrameLix_Info.getInstance.LogEvent(sFooter, DrameLix_Info.LogLevel.ErrorEvent, False)
                            End Try

                            Dim sBody As String = sRuleHeader & sTimeHeader & sMessage & sFooter
                            ' An unknown server name is logged and no mail is sent. LastEvaluation
                            ' is still stored, so a one-shot rule does not retry.
                            Dim dms As DataservMail = BeltadorMailManager.getInstance.GetMailServer(r.MailServer)

                            If dms Is Nothing Then
                                DrameLix_Info.getInstance.LogEvent(r.MailServer & " is Nothing.", DrameLix_Info.LogLevel.Notification, False)
                            Else
                                dms.SendMessage(r.WhoToNotify, sSubject, sBody)
                            End If
                        End If

                        SyncLock (RulesLock)
                            ' Written through cRules by name. If the rule was removed after the
                            ' snapshot, this throws and the Catch below finds Nothing.
                            cRules(r.Name).LastEvaluation = CBool(bResults)
                            Monitor.Pulse(RulesLock)
                        End SyncLock
                    End If
                End If
            Catch ex As Exception
                SyncLock (RulesLock)
                    If Not cRules(r.Name) Is Nothing Then
                        cRules(r.Name).Enabled = False
                    End If
                    Monitor.Pulse(RulesLock)
                End SyncLock
                DrameLix_Info.getInstance.LogEvent(ex.Message & vbNewLine & ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Uses the same pairing as the message replacement, but trims both sides: "x: Tank : T1"
    ''' replaces %%Tank%% with T1 before parsing.
    ''' </summary>
    Private Function EvaluateReplacement(ByVal rule As DrameLixRule, ByRef regexp As RegularExpression) As Boolean
        Dim saReplace As String() = rule.BasicOptionValue.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim sRule As String = rule.Rule

        For x As Integer = 2 To saReplace.Length - 1 Step 2
            sRule = sRule.Replace("%%" & saReplace(x - 1).Trim & "%%", saReplace(x).Trim)
        Next

        Return CBool(regexp.Parse(sRule, Nothing))
    End Function

    ''' <summary>
    ''' Field 1 is the required count and field 2 the upper index. "N:2:3" parses LAST0 to LAST3,
    ''' four runs, and is true if at least 2 of them succeed. With fewer than three fields this
    ''' throws, which disables the rule. The parser is shared by reference, so ValidateRun reflects
    ''' these runs.
    ''' </summary>
    Private Function EvaluateNumberOutOfNumber(ByVal rule As DrameLixRule, ByRef regexp As RegularExpression) As Boolean
        Dim saNumberOutOfNumber As String()
        Dim saOriginal As String
        Dim xTrueCount As Integer = 0
        Dim xMaxCount As Integer

        saOriginal = rule.BasicOptionValue
        saNumberOutOfNumber = saOriginal.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)

        xMaxCount = CInt(saNumberOutOfNumber(2))
        Dim sRule As String

        For x As Integer = 0 To xMaxCount
            sRule = rule.Rule

            sRule = sRule.Replace("%%ReplaceRow%%", "LAST" & x)

            If (CBool(regexp.Parse(sRule, Nothing))) Then
                xTrueCount += 1
            End If
        Next

        Return (xTrueCount >= CInt(saNumberOutOfNumber(1)))
    End Function

    ''' <summary>
    ''' Clears every stored LastEvaluation, so one-shot rules that are currently true fire again on
    ''' the next pass.
    ''' </summary>
    Public Sub ResetAllRuleOneShots()
        For Each r As DrameLixRule In Rules
            SyncLock (RulesLock)
                cRules(r.Name).LastEvaluation = False
                Monitor.Pulse(RulesLock)
            End SyncLock
        Next
    End Sub
#End Region

    Private Shared Function customCertValidation(ByVal sender As Object, ByVal cert As X509Certificate, ByVal chain As X509Chain, ByVal errors As SslPolicyErrors) As Boolean
        Return errors = SslPolicyErrors.None
    End Function

    ' keep track of aliases here
#Region "Aliases"
    Dim Aliases As New Dictionary(Of String, String)
    Public ReadOnly Property AliasDictionary() As Dictionary(Of String, String)
        Get
            Return Aliases
        End Get
    End Property
    ''' <summary>
    ''' Upsert: an existing key gets the new value.
    ''' </summary>
    Public Sub AddAlias(ByVal key As String, ByVal value As String)
        If Not Aliases.Keys.Contains(key) Then
            Aliases.Add(key, value)
        Else
            Aliases(key) = value
        End If
    End Sub
    ''' <summary>
    ''' A key match wins. Otherwise the first key whose value equals s is removed; only one entry
    ''' goes even if several share that value.
    ''' </summary>
    Public Sub RemoveAlias(ByVal s As String)
        If Aliases.Keys.Contains(s) Then
            Aliases.Remove(s)
        ElseIf Aliases.Values.Contains(s) Then
            Dim remove_key As String = Nothing
            For Each key As String In Aliases.Keys
                If Aliases(key) = s Then
                    remove_key = key
                    Exit For
                End If
            Next

            If Not remove_key Is Nothing Then
                Aliases.Remove(remove_key)
            End If
        End If
    End Sub
    Public Function ContainsAlias(ByVal s As String) As Boolean
        Return Aliases.ContainsKey(s)
    End Function
    ''' <summary>
    ''' Returns the literal "[Nothing]" when the key is absent.
    ''' </summary>
    Public Function GetAlias(ByVal s As String) As String
        If ContainsAlias(s) Then
            Return Aliases(s)
        End If
        Return "[Nothing]"
    End Function
#End Region
End Class
