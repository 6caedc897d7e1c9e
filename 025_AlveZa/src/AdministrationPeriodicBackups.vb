' Edits three fixed periodic backup schedules, daily, weekly and monthly, each kept as a row in
' the first table of a dataset read with Files.ReadDataSet and matched by its BACKUP_NAME. Setting
' DataPath, which the constructor does, runs LoadData to fill the checkbox, path box and keep
' count for each schedule, and saves a copy of the set as a baseline. When the form closes, unless
' Cancel was pressed, SaveData copies the controls back into rows. It writes only if the set's XML
' now differs from the baseline: to a remote engine through PutFile when DataPath starts with
' HTTP, otherwise through WriteDatasetWithBackup. The checkbox handlers enable or disable each
' schedule's controls, and the browse buttons open a folder picker only for local data paths.
Imports System.ComponentModel
Imports DataservAnalytics
Public Class AdministrationPeriodicBackups
    ''' <summary>
    ''' Backing field for DataPath; the property setter reloads the data whenever it changes.
    ''' </summary>
    Private _sDataPath As String = ""
    ''' <summary>
    ''' Working set that the controls are copied into by SaveData and that gets written out.
    ''' </summary>
    Private dsPeriodicBackups As DataSet
    ''' <summary>
    ''' Baseline taken after each load and each successful write; SaveData compares XML against it
    ''' to decide whether anything needs writing, and the local write also receives it.
    ''' </summary>
    Private dsPeriodicBackups_Original As DataSet
    ''' <summary>
    ''' Set only by the Cancel button; FormClosing checks it, so every other way of closing,
    ''' including OK and the window's close box, saves.
    ''' </summary>
    Private bCancelClicked As Boolean = False

    ''' <summary>
    ''' Reading this property has no side effects, but every assignment reloads the form from the
    ''' new location.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return _sDataPath
        End Get
        Set(ByVal value As String)
            ' The field has to be assigned before LoadData runs, because LoadData reads the path
            ' back through this property.
            _sDataPath = value
            LoadData()
        End Set
    End Property

    ''' <summary>
    ''' The controls are disabled before DataPath triggers the load. LoadData checks a box only for
    ''' a schedule that exists, and that fires CheckedChanged to enable its controls. Setting an
    ''' already unchecked box to False raises no event, so without these lines missing schedules
    ''' would be left enabled.
    ''' </summary>
    Public Sub New(path As String)

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DailyBackupPathTB.Enabled = False
        Me.DailyToKeepUD.Enabled = False
        Me.DailyBackupPathBrowseButton.Enabled = False

        Me.MonthlyBackupPathTB.Enabled = False
        Me.MonthlyToKeepUD.Enabled = False
        Me.MonthlyBackupPathBrowseButton.Enabled = False

        Me.WeeklyBackupPathTB.Enabled = False
        Me.WeeklyToKeepUD.Enabled = False
        Me.WeeklyBackupPathBrowseButton.Enabled = False

        Me.DataPath = path
    End Sub
    Private Sub LoadData()
        Try
            ' Every control below is filled from this set; if the read throws, the Catch runs and
            ' the controls keep whatever state they already had.
            Me.dsPeriodicBackups = Files.ReadDataSet(Files.PERIODICSYSTEMBACKUPS, Files.GetSchema(Files.PERIODICSYSTEMBACKUPS), DataPath)
            ' The baseline copy is taken before any edits, so SaveData finds a difference only for
            ' changes the user made.
            Me.dsPeriodicBackups_Original = Me.dsPeriodicBackups.Copy
            ' A schedule counts as enabled only when exactly one row carries its name; zero
            ' matches, or two or more, leave the box unchecked and the path and count untouched.
            Dim aEnabledb() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedDaily'")
            If aEnabledb.Count = 1 Then
                ' Checking the box raises DailyBackupEnabledCB_CheckedChanged, which enables the
                ' path box, count and browse button.
                Me.DailyBackupEnabledCB.Checked = True
                Me.DailyBackupPathTB.Text = aEnabledb.First.Item("BACKUP_STORAGE_PATH")
                ' NumericUpDown throws when the stored value is outside its range (Minimum 1,
                ' default Maximum 100), so the range is widened to hold the stored value.
                Me.DailyToKeepUD.Minimum = Math.Min(Me.DailyToKeepUD.Minimum, CDec(aEnabledb.First.Item("NUMBER_TO_KEEP")))
                ' For example, a stored count of 150 first raises Maximum to 150 so that the
                ' assignment below is accepted; a stored 0 lowers Minimum to 0 in the line above.
                Me.DailyToKeepUD.Maximum = Math.Max(Me.DailyToKeepUD.Maximum, CDec(aEnabledb.First.Item("NUMBER_TO_KEEP")))
                ' Value receives the row's Object field, which is converted to Decimal at run
                ' time.
                Me.DailyToKeepUD.Value = aEnabledb.First.Item("NUMBER_TO_KEEP")
            Else
                Me.DailyBackupEnabledCB.Checked = False
            End If

            ' Same lookup and range widening for the weekly schedule.
            Dim aEnabled() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedWeekly'")
            If aEnabled.Count = 1 Then
                Me.WeeklyBackupEnabledCB.Checked = True
                Me.WeeklyBackupPathTB.Text = aEnabled.First.Item("BACKUP_STORAGE_PATH")
                Me.WeeklyToKeepUD.Minimum = Math.Min(Me.WeeklyToKeepUD.Minimum, CDec(aEnabled.First.Item("NUMBER_TO_KEEP")))
                Me.WeeklyToKeepUD.Maximum = Math.Max(Me.WeeklyToKeepUD.Maximum, CDec(aEnabled.First.Item("NUMBER_TO_KEEP")))
                Me.WeeklyToKeepUD.Value = aEnabled.First.Item("NUMBER_TO_KEEP")
            Else
                Me.WeeklyBackupEnabledCB.Checked = False
            End If
            ' Same lookup and range widening for the monthly schedule.
            Dim aEnabledm() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedMonthly'")
            If aEnabledm.Count = 1 Then
                Me.MonthlyBackupEnabledCB.Checked = True
                Me.MonthlyBackupPathTB.Text = aEnabledm.First.Item("BACKUP_STORAGE_PATH")
                Me.MonthlyToKeepUD.Minimum = Math.Min(Me.MonthlyToKeepUD.Minimum, CDec(aEnabledm.First.Item("NUMBER_TO_KEEP")))
                Me.MonthlyToKeepUD.Maximum = Math.Max(Me.MonthlyToKeepUD.Maximum, CDec(aEnabledm.First.Item("NUMBER_TO_KEEP")))
                Me.MonthlyToKeepUD.Value = aEnabledm.First.Item("NUMBER_TO_KEEP")
            Else
                Me.MonthlyBackupEnabledCB.Checked = False
            End If

        Catch ex As Exception
            ' The error is only reported; any schedule filled before the failure keeps its loaded
            ' values.
            Dim mc As New BeltadorMessaging.MessageDisplay(String.Format("Error Loading Data. Message: {0}", ex.Message), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reconciles each schedule in turn. A checked box updates the single matching row or adds a
    ''' new one, and an unchecked box removes the single matching row. Then the set is written only
    ''' when it differs from the baseline.
    ''' </summary>
    Private Sub SaveData()
        Dim AdailyExisting() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedDaily'")
        If Me.DailyBackupEnabledCB.Checked Then
            Dim sDailyPath = Me.DailyBackupPathTB.Text
            ' A surrounding pair of quotes, as left by pasting a copied path, is stripped one end
            ' at a time, so "C:\Backups" in quotes becomes C:\Backups; a quote on only one side is
            ' still removed.
            If sDailyPath.StartsWith("""") Then
                sDailyPath = sDailyPath.Substring(1, sDailyPath.Length - 1)
            End If
            If sDailyPath.EndsWith("""") Then
                sDailyPath = sDailyPath.Substring(0, sDailyPath.Length - 1)
            End If
            ' Each character that GetInvalidPathChars reports becomes an underscore through Split
            ' and Join. For example, C:\Bk, a tab, then up becomes C:\Bk_up.
            If sDailyPath.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then
                sDailyPath = String.Join("_", sDailyPath.Split(IO.Path.GetInvalidPathChars))
            End If
            ' Updating in place keeps the row's existing BACKUP_GUID.
            If AdailyExisting.Count = 1 Then
                AdailyExisting(0).SetField("BACKUP_STORAGE_PATH", sDailyPath)
                ' NumericUpDown.Value is a Decimal, so NUMBER_TO_KEEP is stored from a Decimal.
                AdailyExisting(0).SetField("NUMBER_TO_KEEP", Me.DailyToKeepUD.Value)
                ' The interval is fixed per schedule: 1 day here, 7 for weekly and 30 for monthly.
                AdailyExisting(0).SetField("PERIOD_DAYS", 1)
                AdailyExisting(0).SetField("BACKUP_NAME", "SystemDefinedDaily")
            Else
                Dim nr As DataRow = Me.dsPeriodicBackups.Tables(0).NewRow
                nr.SetField("BACKUP_STORAGE_PATH", sDailyPath)
                nr.SetField("NUMBER_TO_KEEP", Me.DailyToKeepUD.Value)
                nr.SetField("PERIOD_DAYS", 1)
                nr.SetField("BACKUP_NAME", "SystemDefinedDaily")
                ' A fresh GUID is created only when a row is added.
                nr.SetField("BACKUP_GUID", Guid.NewGuid.ToString)
                Me.dsPeriodicBackups.Tables(0).Rows.Add(nr)
            End If
        ElseIf Not Me.DailyBackupEnabledCB.Checked AndAlso AdailyExisting.Count = 1 Then
            Me.dsPeriodicBackups.Tables(0).Rows.Remove(AdailyExisting(0))
        End If

        '"Weekly" Removal Function
        Dim AWeeklyExisting() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedWeekly'")
        If Me.WeeklyBackupEnabledCB.Checked Then
            Dim sWeeklyPath = Me.WeeklyBackupPathTB.Text
            If sWeeklyPath.StartsWith("""") Then
                sWeeklyPath = sWeeklyPath.Substring(1, sWeeklyPath.Length - 1)
            End If
            If sWeeklyPath.EndsWith("""") Then
                sWeeklyPath = sWeeklyPath.Substring(0, sWeeklyPath.Length - 1)
            End If
            If sWeeklyPath.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then
                sWeeklyPath = String.Join("_", sWeeklyPath.Split(IO.Path.GetInvalidPathChars))
            End If

            If AWeeklyExisting.Count = 1 Then
                AWeeklyExisting(0).SetField("BACKUP_STORAGE_PATH", sWeeklyPath)
                AWeeklyExisting(0).SetField("NUMBER_TO_KEEP", Me.WeeklyToKeepUD.Value)
                AWeeklyExisting(0).SetField("PERIOD_DAYS", 7)
                AWeeklyExisting(0).SetField("BACKUP_NAME", "SystemDefinedWeekly")
            Else
                Dim nr As DataRow = Me.dsPeriodicBackups.Tables(0).NewRow
                nr.SetField("BACKUP_STORAGE_PATH", sWeeklyPath)
                nr.SetField("NUMBER_TO_KEEP", Me.WeeklyToKeepUD.Value)
                nr.SetField("PERIOD_DAYS", 7)
                nr.SetField("BACKUP_NAME", "SystemDefinedWeekly")
                nr.SetField("BACKUP_GUID", Guid.NewGuid.ToString)
                Me.dsPeriodicBackups.Tables(0).Rows.Add(nr)
            End If
        ElseIf Not Me.WeeklyBackupEnabledCB.Checked AndAlso AWeeklyExisting.Count = 1 Then
            Me.dsPeriodicBackups.Tables(0).Rows.Remove(AWeeklyExisting(0))
        End If

        '"Monthly" Removal Function
        Dim AMonthlyExisting() As DataRow = Me.dsPeriodicBackups.Tables(0).Select("BACKUP_NAME = 'SystemDefinedMonthly'")
        ' The monthly schedule follows the same steps with PERIOD_DAYS set to 30.
        If Me.MonthlyBackupEnabledCB.Checked Then
            Dim sMonthlyPath = Me.MonthlyBackupPathTB.Text
            If sMonthlyPath.StartsWith("""") Then
                sMonthlyPath = sMonthlyPath.Substring(1, sMonthlyPath.Length - 1)
            End If
            If sMonthlyPath.EndsWith("""") Then
                sMonthlyPath = sMonthlyPath.Substring(0, sMonthlyPath.Length - 1)
            End If
            If sMonthlyPath.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then
                sMonthlyPath = String.Join("_", sMonthlyPath.Split(IO.Path.GetInvalidPathChars))
            End If
            If AMonthlyExisting.Count = 1 Then
                AMonthlyExisting(0).SetField("BACKUP_STORAGE_PATH", sMonthlyPath)
                AMonthlyExisting(0).SetField("NUMBER_TO_KEEP", Me.MonthlyToKeepUD.Value)
                AMonthlyExisting(0).SetField("PERIOD_DAYS", 30)
                AMonthlyExisting(0).SetField("BACKUP_NAME", "SystemDefinedMonthly")
            Else
                Dim nr As DataRow = Me.dsPeriodicBackups.Tables(0).NewRow
                nr.SetField("BACKUP_STORAGE_PATH", sMonthlyPath)
                nr.SetField("NUMBER_TO_KEEP", Me.MonthlyToKeepUD.Value)
                nr.SetField("PERIOD_DAYS", 30)
                nr.SetField("BACKUP_NAME", "SystemDefinedMonthly")
                nr.SetField("BACKUP_GUID", Guid.NewGuid.ToString)
                Me.dsPeriodicBackups.Tables(0).Rows.Add(nr)
            End If
        ElseIf Not Me.MonthlyBackupEnabledCB.Checked AndAlso AMonthlyExisting.Count = 1 Then
            Me.dsPeriodicBackups.Tables(0).Rows.Remove(AMonthlyExisting(0))
        End If

        ' Rewriting a row with identical values leaves its XML unchanged, so closing with OK and
        ' no edits writes nothing.
        If Me.dsPeriodicBackups.GetXml <> Me.dsPeriodicBackups_Original.GetXml Then
            ' The upper-cased prefix test matches both http and https data paths.
            If Me.DataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New Uri(DataPath)
                Dim host As String = uri.Host
                ' Uri.Port supplies the scheme's default port when the path names none; the string
                ' is converted back with CInt for the call.
                Dim port As String = uri.Port
                ' The set is written to a temporary file, wrapped in a BeltaDorFile named after
                ' PERIODICSYSTEMBACKUPS, and sent base64-encoded in the PutFile query.
                Dim path = IO.Path.GetTempFileName
                Me.dsPeriodicBackups.WriteXml(path)
                Dim sf As New BeltaDorFile(path)
                sf.Name = Files.PERIODICSYSTEMBACKUPS
                Dim ds As New DataSet
                Try
                    ds.ReadBeltadorEngineXML(host, CInt(port), "PutFile?File=" & [Global].Functions.SerializeToBase64(sf), 0)
                    ' A ResponseStatus of 1 in the reply's first row means success, and only then
                    ' is the baseline refreshed; otherwise the reply's ObjectData is shown.
                    If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        Me.dsPeriodicBackups_Original = Me.dsPeriodicBackups.Copy
                    Else
                        MsgBox("Failed to write Backup Configuration: " & ds.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Backup Configuration: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temporary file is deleted whether or not the send worked, and a failed
                ' delete is ignored.
                Try
                    IO.File.Delete(path)
                Catch ex As Exception
                End Try
                ' Returns here so a remote configuration never reaches the local write below.
                Exit Sub
            End If

            Try
                [Global].Functions.WriteDatasetWithBackup(Me.DataPath, Files.PERIODICSYSTEMBACKUPS, Me.dsPeriodicBackups, Me.dsPeriodicBackups_Original)
            Catch ex As Exception
                ' The baseline is left as it was, and the form still closes because FormClosing
                ' does not cancel on failure.
                MsgBox("Operation Aborted, Error Saving Backup Configuration: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
            ' Refreshing the baseline means a later SaveData with no further edits finds no
            ' difference.
            Me.dsPeriodicBackups_Original = Me.dsPeriodicBackups.Copy
        End If

    End Sub

    ''' <summary>
    ''' Saving is not done here; Close raises FormClosing, which calls SaveData.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' The flag must be set before Close so that FormClosing sees it and skips saving.
        Me.bCancelClicked = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, so any close except Cancel saves, and an error while saving does not
    ''' keep the form open.
    ''' </summary>
    Private Sub AdministrationPeriodicBackups_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.bCancelClicked Then
            SaveData()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the daily path box, count and browse button enabled only while the schedule is
    ''' checked; LoadData relies on this when it checks the box.
    ''' </summary>
    Private Sub DailyBackupEnabledCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DailyBackupEnabledCB.CheckedChanged
        If Me.DailyBackupEnabledCB.Checked Then
            Me.DailyBackupPathTB.Enabled = True
            Me.DailyToKeepUD.Enabled = True
            Me.DailyBackupPathBrowseButton.Enabled = True
        Else
            Me.DailyBackupPathTB.Enabled = False
            Me.DailyToKeepUD.Enabled = False
            Me.DailyBackupPathBrowseButton.Enabled = False
        End If
    End Sub

    Private Sub weeklyBackupEnabledCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WeeklyBackupEnabledCB.CheckedChanged
        If Me.WeeklyBackupEnabledCB.Checked Then
            Me.WeeklyBackupPathTB.Enabled = True
            Me.WeeklyToKeepUD.Enabled = True
            Me.WeeklyBackupPathBrowseButton.Enabled = True
        Else
            Me.WeeklyBackupPathTB.Enabled = False
            Me.WeeklyToKeepUD.Enabled = False
            Me.WeeklyBackupPathBrowseButton.Enabled = False
        End If
    End Sub

    Private Sub monthlyBackupEnabledCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MonthlyBackupEnabledCB.CheckedChanged
        If Me.MonthlyBackupEnabledCB.Checked Then
            Me.MonthlyBackupPathTB.Enabled = True
            Me.MonthlyToKeepUD.Enabled = True
            Me.MonthlyBackupPathBrowseButton.Enabled = True
        Else
            Me.MonthlyBackupPathTB.Enabled = False
            Me.MonthlyToKeepUD.Enabled = False
            Me.MonthlyBackupPathBrowseButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Remote data paths are refused before the dialog appears. The start folder is the box's text
    ''' only when it is non-empty and passes the Uri check, otherwise the working data directory,
    ''' and the box is overwritten only when the user confirms with OK.
    ''' </summary>
    Private Sub DailyBackupPathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DailyBackupPathBrowseButton.Click
        Dim fbd As New System.Windows.Forms.FolderBrowserDialog
        If Me.DataPath.ToUpper.StartsWith("HTTP") Then
            Dim mc As New BeltadorMessaging.MessageDisplay("Working remotely, browsing is not supported.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If
        If Not String.IsNullOrEmpty(Me.DailyBackupPathTB.Text) AndAlso Uri.IsWellFormedUriString(Me.DailyBackupPathTB.Text, UriKind.RelativeOrAbsolute) Then
            fbd.SelectedPath = Me.DailyBackupPathTB.Text
        Else
            fbd.SelectedPath = [Global].Functions.GetWorkingDataDirectory
        End If
        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.DailyBackupPathTB.Text = fbd.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Same folder selection as the daily button, writing into the weekly path box.
    ''' </summary>
    Private Sub weeklyBackupPathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeeklyBackupPathBrowseButton.Click
        Dim fbd As New System.Windows.Forms.FolderBrowserDialog
        If Me.DataPath.ToUpper.StartsWith("HTTP") Then
            Dim mc As New BeltadorMessaging.MessageDisplay("Working remotely, browsing is not supported.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If
        If Not String.IsNullOrEmpty(Me.WeeklyBackupPathTB.Text) AndAlso Uri.IsWellFormedUriString(Me.WeeklyBackupPathTB.Text, UriKind.RelativeOrAbsolute) Then
            fbd.SelectedPath = Me.WeeklyBackupPathTB.Text
        Else
            fbd.SelectedPath = [Global].Functions.GetWorkingDataDirectory
        End If
        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.WeeklyBackupPathTB.Text = fbd.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Same folder selection as the daily button, writing into the monthly path box.
    ''' </summary>
    Private Sub monthlyBackupPathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthlyBackupPathBrowseButton.Click
        Dim fbd As New System.Windows.Forms.FolderBrowserDialog
        If Me.DataPath.ToUpper.StartsWith("HTTP") Then
            Dim mc As New BeltadorMessaging.MessageDisplay("Working remotely, browsing is not supported.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If
        If Not String.IsNullOrEmpty(Me.MonthlyBackupPathTB.Text) AndAlso Uri.IsWellFormedUriString(Me.MonthlyBackupPathTB.Text, UriKind.RelativeOrAbsolute) Then
            fbd.SelectedPath = Me.MonthlyBackupPathTB.Text
        Else
            fbd.SelectedPath = [Global].Functions.GetWorkingDataDirectory
        End If
        If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.MonthlyBackupPathTB.Text = fbd.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Reports the form's title to Analytics.Instance.Form each time the form loads.
    ''' </summary>
    Private Sub AdministrationPeriodicBackups_Load(sender As Object, e As EventArgs) Handles Me.Load
        Analytics.Instance.Form(Me.Text)
    End Sub
End Class
