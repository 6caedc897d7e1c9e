' An operator-ID entry box for a display panel. Text typed or scanned into the box becomes the
' pending ID and restarts the login clock. The ID is checked when focus leaves the box, when OPID
' is read, and once a minute in shift mode. The check applies the validation set in the tags
' (regex, SQL query or plugin call) and then the logout policy (shift end times or idle minutes).
' A failed check shows one warning prompt at a time, gated by bPromptIsShown. Save and Create
' carry the layout, colors and font through a one-row table shaped by CreationFields.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Text
Imports Newtonsoft.Json
Imports System.IO
Imports AlveZa
Public Class BeltadorOperatorBox
    Inherits DisplayObject

#Region "Properties"

    ''' <summary>
    ''' Shown when no operator is logged in; written by Logout and Create, and after a timeout.
    ''' </summary>
    Private Const DEFAULT_TEXT As String = "NULL"
    Private lastCheckTime As Date = Date.MinValue
    ''' <summary>
    ''' Set on every text change other than the validated ID; it is the starting point for both
    ''' logout modes, and it stays Date.MinValue until the first change.
    ''' </summary>
    Private LoginSubmitTime As Date
    Private LoginTimeoutTime As Date
    ''' <summary>
    ''' Created only in shift mode while the login is still valid; its Elapsed handler may run off
    ''' the UI thread, which is why changeText marshals with BeginInvoke.
    ''' </summary>
    Private ShiftLogoutTimer As System.Timers.Timer
    Private LogoutTimes As Dictionary(Of String, Date)
    ''' <summary>
    ''' ScannedOPID holds the raw text as entered; ResultOPID holds the ID after validation, which
    ''' QUERY or PLUGIN may replace, and it is what the box shows once valid.
    ''' </summary>
    Private ScannedOPID As String = ""
    Private ResultOPID As String = ""

    ''' <summary>
    ''' Keeps this box to one open prompt at a time; ValidationPrompt_Closed clears it.
    ''' </summary>
    Private bPromptIsShown As Boolean = False

    ''' <summary>
    ''' Reading the getter runs full validation, so it can show a prompt or reset the box, and it
    ''' returns an empty string on any failure; the setter goes through changeText.
    ''' </summary>
    Public Property OPID() As String
        Get
            If ValidateOPID() = False Then Return String.Empty
            Return tbOP.Text
        End Get
        Set(ByVal str As String)
            changeText(str)
        End Set
    End Property

    ''' <summary>
    ''' On a disposed control this does nothing; off the UI thread the change is queued with
    ''' BeginInvoke, so it may not have happened yet when this returns.
    ''' </summary>
    Private Sub changeText(ByVal str As String)
        If Me.IsDisposed OrElse Me.tbOP Is Nothing Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(Sub() tbOP.Text = str)
        Else
            tbOP.Text = str
        End If
    End Sub

    ''' <summary>
    ''' The getter reads the label's font, and Save persists that font, while the setter applies the
    ''' new font to both the label and the box.
    ''' </summary>
    Public Overrides Property TextFont As Font
        Get
            Return opLabel.Font
        End Get
        Set(value As Font)
            opLabel.Font = value
            tbOP.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Both IDs are cleared first, so the TextChanged raised by the reset does not match ResultOPID
    ''' and records DEFAULT_TEXT as the new scanned ID before ValidateOPID runs against it.
    ''' </summary>
    Public Sub Logout()
        ScannedOPID = ""
        ResultOPID = ""

        changeText(DEFAULT_TEXT)
        ValidateOPID()
    End Sub

    ''' <summary>
    ''' A match with ResultOPID is ignored (case-insensitive), so showing the validated ID, e.g.
    ''' ResultOPID "ab12" with box text "AB12", keeps ScannedOPID and the login clock unchanged; any
    ''' other text counts as a new login.
    ''' </summary>
    Private Sub tbtext_changed(ByVal sender As Object, ByVal e As EventArgs) Handles tbOP.TextChanged
        If tbOP.Text.Equals(ResultOPID, StringComparison.CurrentCultureIgnoreCase) Then
            Return
        End If

        ScannedOPID = tbOP.Text
        LoginSubmitTime = Now
    End Sub

#End Region

#Region "Shared Code"

    ''' <summary>
    ''' Fills row 0 of the CreationFields table; GetChildIndex requires this control to already sit
    ''' in its parent's DisplayPanel, and the font is stored as family name, style flags and size in
    ''' points.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim values As DataTable = CreationFields()

        values.Rows(0).SetField(Of String)("controltype", "BeltadorOperatorBox")
        values.Rows(0).SetField(Of String)("name", Name)
        values.Rows(0).SetField(Of String)("parent", ParentDisplayObject.Name)
        values.Rows(0).SetField(Of Integer)("x", Location.X)
        values.Rows(0).SetField(Of Integer)("y", Location.Y)
        values.Rows(0).SetField(Of Integer)("zorder", ParentDisplayObject.DisplayPanel.Controls.GetChildIndex(Me))
        values.Rows(0).SetField(Of Integer)("width", Width)
        values.Rows(0).SetField(Of Integer)("height", Height)
        values.Rows(0).SetField(Of Boolean)("InFront", InFront)
        values.Rows(0).SetField(Of Integer)("backgroundcolor", BackgroundColor.ToArgb)
        values.Rows(0).SetField(Of Integer)("foregroundcolor", ForegroundColor.ToArgb)
        values.Rows(0).SetField(Of Boolean)("takeparentcolors", TakeParentColors)
        values.Rows(0).SetField(Of String)("font_family", opLabel.Font.FontFamily.Name)
        values.Rows(0).SetField(Of Integer)("font_style", opLabel.Font.Style)
        values.Rows(0).SetField(Of Single)("font_size", opLabel.Font.Size)
        values.Rows(0).SetField(Of Integer)("borderstyle", DisplayBorderStyle)
        values.Rows(0).SetField(Of String)("StyleName", StyleName)
        Return values
    End Function

    ''' <summary>
    ''' Reads back the columns Save writes, converting them late-bound; StyleName starts as the
    ''' controltype value and is replaced only when the StyleName column holds a value.
    ''' </summary>
    Public Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As BeltadorOperatorBox = New BeltadorOperatorBox
        newControl.StyleName = values.Rows(0).Item("controltype")
        newControl.Name = values.Rows(0).Item("name")
        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item("parent"))
        newControl.Location = New Point(values.Rows(0).Item("x"), values.Rows(0).Item("y"))
        newControl.ZOrder = values.Rows(0).Item("zorder")
        newControl.Width = values.Rows(0).Item("width")
        newControl.Height = values.Rows(0).Item("height")
        newControl.InFront = values.Rows(0).Item("InFront")
        newControl.GetDisplayPanel.BackColor = Color.FromArgb(values.Rows(0).Item("backgroundcolor"))
        newControl.GetDisplayPanel.ForeColor = Color.FromArgb(values.Rows(0).Item("foregroundcolor"))
        newControl.TakeParentColors = values.Rows(0).Item("takeparentcolors")
        newControl.DisplayBorderStyle = values.Rows(0).Item("borderstyle")

        If Not IsDBNull(values.Rows(0).Item("StyleName")) Then
            newControl.StyleName = values.Rows(0).Item("StyleName")
        End If

        ' The font is rebuilt only when all three font columns exist and are non-null; otherwise
        ' the font set up at construction stays.
        If values.Columns.Contains("font_family") AndAlso
            values.Columns.Contains("font_size") AndAlso
            values.Columns.Contains("font_style") AndAlso
            Not IsDBNull(values.Rows(0).Item("font_family")) AndAlso
            Not IsDBNull(values.Rows(0).Item("font_size")) AndAlso
            Not IsDBNull(values.Rows(0).Item("font_style")) Then

            Dim newFont As New Font(values.Rows(0).Item("font_family").ToString, CSng(values.Rows(0).Item("font_size")), CType(CInt(values.Rows(0).Item("font_style")), FontStyle))
            newControl.TextFont = newFont
        End If

        ' ValidateOPID is skipped while Parent is Nothing, so this assignment shows the
        ' placeholder without prompting.
        newControl.OPID = DEFAULT_TEXT

        Return newControl
    End Function

    ''' <summary>
    ''' Columns are added without a type, so they hold strings, and Create converts them back; the
    ''' single row is the placeholder layout, with font size rounded to a whole number (8.25 becomes
    ''' 8).
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim blank As DataTable = New DataTable("DisplayObject")
        blank.Columns.Add("controltype")
        blank.Columns.Add("name")
        blank.Columns.Add("parent")
        blank.Columns.Add("x")
        blank.Columns.Add("y")
        blank.Columns.Add("zorder")
        blank.Columns.Add("width")
        blank.Columns.Add("height")
        blank.Columns.Add("InFront")
        blank.Columns.Add("backgroundcolor")
        blank.Columns.Add("foregroundcolor")
        blank.Columns.Add("takeparentcolors")
        blank.Columns.Add("borderstyle")
        blank.Columns.Add("font_family")
        blank.Columns.Add("font_style")
        blank.Columns.Add("font_size")
        blank.Columns.Add("StyleName")

        blank.Rows.Add("BeltadorOperatorBox", "shouldhavethis", "needthistoo", 1, 1, 0, 200, 100, True, Control.DefaultBackColor.ToArgb, Control.DefaultForeColor.ToArgb, False, 2, Control.DefaultFont.FontFamily.ToString, CInt(Control.DefaultFont.Style), CInt(Control.DefaultFont.Size), "BeltadorOperatorBox")

        Return blank
    End Function

    ''' <summary>
    ''' After the clipboard and add-control items are removed, the Font item and a separator go in
    ''' at indexes 7 and 8, so the base menu must still hold at least seven items.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        mnuContext.Items.Remove(Me.AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(Me.CutStripMenuItem)
        mnuContext.Items.Remove(Me.CopyToolStripMenuItem)
        mnuContext.Items.Remove(Me.PasteToolStripMenuItem)
        mnuContext.Items.Remove(Me.ToolStripSeparator2)
        mnuContext.Items.Remove(Me.ToolStripSeparator4)

        ' Because the click handler uses Handles, assigning this field attaches
        ' mnuFontToolStripMenuItem_Clicked to the new item.
        mnuFontToolStripMenuItem = New ToolStripMenuItem
        mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
        mnuFontToolStripMenuItem.Text = "Font"
        mnuContext.Items.Insert(7, mnuFontToolStripMenuItem)
        mnuContext.Items.Insert(8, New ToolStripSeparator())
    End Sub

    Protected dlgFont As System.Windows.Forms.FontDialog = New System.Windows.Forms.FontDialog

    ''' <summary>
    ''' The dialog opens on the current font, and only OK applies the choice, to both the label and
    ''' the box.
    ''' </summary>
    Private Sub mnuFontToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuFontToolStripMenuItem.Click
        dlgFont.Font = TextFont
        Dim dResult As DialogResult = dlgFont.ShowDialog
        If dResult = Windows.Forms.DialogResult.OK Then
            Me.TextFont = dlgFont.Font
        End If
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Shift with any key but Enter passes through, so shift-selection keeps working. Up and Down
    ''' move the caret exactly as Left and Right do, clamped to 0..Length, so a caret at 0 stays at
    ''' 0 on Up. Enter moves focus to ScannerBox, which raises Leave and so runs ValidateOPID.
    ''' </summary>
    Public Sub tbOP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbOP.KeyDown
        If e.Shift AndAlso e.KeyCode <> Keys.Enter Then Return
        Select Case e.KeyCode
            Case Keys.Up
                If tbOP.SelectionStart - 1 >= 0 Then tbOP.SelectionStart = tbOP.SelectionStart - 1
            Case Keys.Down
                If tbOP.SelectionStart + 1 <= tbOP.Text.Length Then tbOP.SelectionStart = tbOP.SelectionStart + 1
            Case Keys.Left
                If tbOP.SelectionStart - 1 >= 0 Then tbOP.SelectionStart = tbOP.SelectionStart - 1
            Case Keys.Right
                If tbOP.SelectionStart + 1 <= tbOP.Text.Length Then tbOP.SelectionStart = tbOP.SelectionStart + 1
            Case Keys.Enter
                ControlHandler.GetInstance.ScannerBox.Focus()
            Case Else
                Return
        End Select
        ' Only the keys above are marked handled, and KeyPress still runs, so typed characters
        ' still reach the box.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The flag is cleared as soon as the prompt closes; refocusing waits 1.5 s on a pool thread,
    ''' then runs on the UI thread through Invoke and selects the box again for the next scan.
    ''' </summary>
    Public Sub ValidationPrompt_Closed(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsDisposed AndAlso tbOP IsNot Nothing Then
            ThreadPool.QueueUserWorkItem(
                Sub()
                    Thread.Sleep(1500)
                    Me.Invoke(
                        Sub()
                            tbOP.Focus()

                            Me.ActiveControl = tbOP
                            tbOP.Select()
                        End Sub
                    )
                End Sub
            )
        End If

        bPromptIsShown = False
    End Sub

    ''' <summary>
    ''' Without a parent (for example while Create builds the control) this returns True without
    ''' checking. CheckValidation runs first and rewrites ResultOPID by reference. A rejected ID
    ''' prompts and returns False, leaving the box text as typed. An accepted ID is displayed as
    ''' ResultOPID, which TextChanged ignores.
    ''' </summary>
    Public Function ValidateOPID() As Boolean
        If Me.Parent Is Nothing Then Return True
        Dim result As Boolean
        result = CheckValidation(ScannedOPID, ResultOPID)
        If result = False Then
            If bPromptIsShown = False Then
                Dim prompt As PromptForm = New PromptForm()
                AddHandler prompt.FormClosed, AddressOf ValidationPrompt_Closed
                prompt.StartPosition = FormStartPosition.CenterParent
                bPromptIsShown = True
                Dim promptResult = prompt.ShowPrompt("'" & ScannedOPID & "' is not a valid Operator ID.", "Invalid Operator", PromptForm.PromptType.OK, PromptForm.PromptThemes.Warning).Result
            End If
            Return False
        Else

            changeText(ResultOPID)
        End If

        ' The logout policy is checked only for an ID that passed validation.
        Dim timeout_result As Boolean = CheckTimeOut()

        If timeout_result = False Then

            If bPromptIsShown = False Then
                Dim prompt As PromptForm = New PromptForm()
                AddHandler prompt.FormClosed, AddressOf ValidationPrompt_Closed
                prompt.StartPosition = FormStartPosition.CenterParent
                bPromptIsShown = True
                Dim promptResult = prompt.ShowPrompt("'" & ScannedOPID & "' Operator Login Has Timed Out, Please Resubmit Login.", "Operator Timeout", PromptForm.PromptType.OK, PromptForm.PromptThemes.Warning).Result
            End If

            ' With ResultOPID cleared, resetting the text raises TextChanged, so DEFAULT_TEXT
            ' becomes the scanned ID and the submit time is restamped.
            ResultOPID = ""
            changeText(DEFAULT_TEXT)
            Return False
        End If

        ' Both checks have passed by this point, so this is always True.
        Return result And timeout_result
    End Function

    Public Sub tbOP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOP.Leave
        ValidateOPID()
    End Sub

    ''' <summary>
    ''' Selects all text on entry so the next scan replaces the old ID; the selection runs 20 ms
    ''' later on the UI thread via BeginInvoke.
    ''' </summary>
    Private Sub tbOP_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOP.Enter
        ThreadPool.QueueUserWorkItem(
            Sub()
                Thread.Sleep(20)
                If tbOP.InvokeRequired Then
                    tbOP.BeginInvoke(Sub()
                                         tbOP.SelectionStart = 0
                                         tbOP.SelectionLength = tbOP.Text.Length
                                     End Sub)
                Else
                    tbOP.SelectionStart = 0
                    tbOP.SelectionLength = tbOP.Text.Length
                End If
            End Sub
        )
    End Sub

    Public Sub New()
        InitializeComponent()
        bPasteable = False
    End Sub

    Private Sub GetEnvironmentOperatorSettings()


    End Sub

    ''' <summary>
    ''' Reads the logout type and info tags. A missing type or "1" means no policy, and any type
    ''' other than "2" or "3" also returns True. A missing info value is logged but processing
    ''' continues, so the resulting exception is caught below and the result stays True.
    ''' </summary>
    Private Function CheckTimeOut() As Boolean
        Dim result As Boolean = True

        Dim tagName As String = "TAGGROUP::Beltador Environment Items::TAG::OPIDLogoutType"
        Dim logoutType As String = CStr(TagHandler.GetInstance.GetValueForTag(tagName))

        Dim infoTagName As String = "TAGGROUP::Beltador Environment Items::TAG::OPIDLogoutInfo"
        Dim loginInfo As String = CStr(TagHandler.GetInstance.GetValueForTag(infoTagName))

        If logoutType Is Nothing OrElse logoutType.Equals("1") Then Return True

        If loginInfo Is Nothing Then
            DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("OPIDLogoutType is True, but OPIDLogoutInfo is Not Set Correctly.", 87)
        End If

        If logoutType = "2" Then 'Shift Logout Type

            Try
                ' Info is a comma list of H:MM times, and the earliest next occurrence after login
                ' wins. Example: login at 13:30 with "6:00,14:00,22:00" gives 06:00 tomorrow,
                ' 14:00 today and 22:00 today. The earliest is 14:00, so checks from 14:00 on
                ' fail.
                Dim times As String() = loginInfo.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim earliestLogoutTime As Date = Date.MaxValue

                For Each LogoutTime In times
                    Dim nextLogout As Date = NextLogoutTime(LogoutTime, LoginSubmitTime)
                    Dim diff As TimeSpan = LoginSubmitTime - nextLogout
                    If earliestLogoutTime.Ticks > nextLogout.Ticks Then earliestLogoutTime = nextLogout
                Next

                Dim check = (Now - earliestLogoutTime)

                If check.Ticks >= 0 Then result = False

                ' While the login is valid, a 60 s timer reruns ValidateOPID so an idle operator
                ' is still logged out at shift end; once expired, the timer is stopped and
                ' disposed, and a later valid check recreates it.
                If result Then
                    'Start Shift Logout Timer in case this op sits logged in
                    If ShiftLogoutTimer Is Nothing Then
                        ShiftLogoutTimer = New System.Timers.Timer(60000)
                        AddHandler ShiftLogoutTimer.Elapsed, New System.Timers.ElapsedEventHandler(Sub(sender As Object, args As System.Timers.ElapsedEventArgs) ValidateOPID())
                    End If
                    If ShiftLogoutTimer.Enabled = False Then
                        ShiftLogoutTimer.Start()
                    End If
                Else
                    If Not ShiftLogoutTimer Is Nothing Then
                        ShiftLogoutTimer.Stop()
                        ShiftLogoutTimer.Dispose()
                        ShiftLogoutTimer = Nothing
                    End If
                End If

            Catch ex As Exception
                ' Errors are logged at Info level and leave result True, so a bad shift list does
                ' not log the operator out.
                Log.GetInstance.AddLogItem("OPID Shift Logout Issue.", LogItem.BeltadorEvents.Checkpoint, ex.Message, ex.StackTrace, LogLevel.Info)
            End Try

        ElseIf logoutType = "3" Then 'Timeout
            ' Info is a number of minutes counted from the later of the login and the scanner
            ' box's last accepted scan; AddMinutes receives the string through late-bound
            ' conversion.
            Try
                'Check for scanner timeout condition
                Dim scannerLoginTime As Date
                If Not ControlHandler.GetInstance.ScannerBox Is Nothing AndAlso ControlHandler.GetInstance.ScannerBox.LastAcceptedTime <> DateTime.MinValue Then
                    If Me.LoginSubmitTime.Ticks < ControlHandler.GetInstance.ScannerBox.LastAcceptedTime.Ticks Then 'Not Login Time
                        ' Example: login 09:00, last accepted scan 09:20, info "15": expiry 09:35,
                        ' so checks from 09:35 on fail.
                        scannerLoginTime = ControlHandler.GetInstance.ScannerBox.LastAcceptedTime.AddMinutes(loginInfo)
                    Else
                        scannerLoginTime = Me.LoginSubmitTime.AddMinutes(loginInfo)
                    End If
                Else
                    scannerLoginTime = Me.LoginSubmitTime.AddMinutes(loginInfo)
                End If

                If (Now - scannerLoginTime).Ticks >= 0 Then result = False
            Catch ex As Exception
                Log.GetInstance.AddLogItem("OPID Timeout Logout Issue.", LogItem.BeltadorEvents.Checkpoint, ex.Message, ex.StackTrace, LogLevel.Info)
            End Try

        End If


        Return result
    End Function

    ''' <summary>
    ''' ResultOPID starts as the supplied ID. Only an enabled tag of "-1" or "True" turns validation
    ''' on; a missing or other value returns True. The parameter is split on its first colon only,
    ''' so "REGEX:^\d{2}:\d{3}$" keeps its colon in the pattern. An unknown TYPE falls through to
    ''' True.
    ''' </summary>
    Public Shared Function CheckValidation(ByVal SuppliedOPID As String, Optional ByRef ResultOPID As String = "") As Boolean
        Dim res As Boolean = True
        ResultOPID = SuppliedOPID

        Dim enabledTagName As String = "TAGGROUP::Beltador Environment Items::TAG::EnableOPIDValidation"
        Dim parameterTagName As String = "TAGGROUP::Beltador Environment Items::TAG::OPIDValidationParameter"
        Dim connectionstringTagName As String = "TAGGROUP::Beltador Environment Items::TAG::OPIDValidationConnectionString"

        Dim enabled As String = CStr(TagHandler.GetInstance.GetValueForTag(enabledTagName))
        If enabled Is Nothing Then Return True

        If enabled.Equals("-1") OrElse enabled.Equals("True") Then
            Dim opParam As String = CStr(TagHandler.GetInstance.GetValueForTag(parameterTagName))
            If opParam Is Nothing OrElse opParam.Trim.Equals("") Then
                DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("EnableOPIDValidation is True, but OPIDValidationParameter is Not Set Correctly.", 87)
                Return False
            End If

            'OPIDValidationParameter should have a TYPE: like REGEX: or QUERY:
            Dim ptype As String = ""
            Dim parm As String = ""
            Dim opresult() As String = opParam.Split({":"c}, 2)
            If opresult.Length <> 2 Then
                DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("EnableOPIDValidation is True, but OPIDValidationParameter is Not Set Correctly, likely missing a TYPE definition at the start like 'REGEX:'", 87)
                Return False
            End If
            ptype = opresult(0)
            parm = opresult(1)


            If ptype.Equals("REGEX", StringComparison.CurrentCultureIgnoreCase) Then
                ' Match is unanchored and case-insensitive, so the pattern need only match
                ' somewhere in the ID unless it carries its own anchors.
                Dim m = Regex.Match(SuppliedOPID, parm, RegexOptions.IgnoreCase)
                If Not m.Success Then res = False

            ElseIf ptype.Equals("QUERY", StringComparison.CurrentCultureIgnoreCase) OrElse ptype.Equals("ONQUERY", StringComparison.CurrentCultureIgnoreCase) Then
                ' The parameter text runs as the SQL command against the connection-string tag;
                ' Fill opens and closes the connection, and any failure is logged and ends in
                ' False.
                Dim connString As String = CStr(TagHandler.GetInstance.GetValueForTag(connectionstringTagName))

                If connString Is Nothing OrElse String.IsNullOrEmpty(connString) Then
                    DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("EnableOPIDValidation is True, but OPIDValidationParameter is Not Set Correctly.", 87)
                    Return False
                End If

                Dim dsResult As DataSet = New DataSet
                Using conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(connString)
                    Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
                    cmd.Connection = conn
                    cmd.CommandText = parm
                    cmd.CommandType = CommandType.Text
                    Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmd)
                    Try

                        da.Fill(dsResult)
                    Catch ex As Exception
                        DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("QUERY OPID Validation Failed To Execute Query. Query: '" & parm & "' Message: '" & ex.Message & "'.", 87)
                        dsResult = Nothing
                    End Try
                End Using

                If dsResult Is Nothing OrElse dsResult.Tables.Count <= 0 Then
                    DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync("QUERY OPID Validation, Query Result was Nothing or Had No Data. Query: '" & parm & "'", 87)
                    Return False
                End If

                ' The first returned table is filtered on its OPID column with single quotes
                ' doubled for the DataTable expression, so O'Neil becomes 'O''Neil'; QUERY then
                ' takes the ResultOPID column of the first match, while ONQUERY keeps the supplied
                ' ID.
                Dim results() As DataRow = dsResult.Tables(0).Select("OPID = '" & If(SuppliedOPID, "").Replace("'", "''") & "'")

                If results.Count <= 0 Then
                    Return False
                End If

                If Not ptype.Equals("ONQUERY", StringComparison.CurrentCultureIgnoreCase) Then
                    ResultOPID = CStr(results(0).Item("ResultOPID"))
                End If

            ElseIf ptype.Equals("PLUGIN", StringComparison.CurrentCultureIgnoreCase) Then
                ' The engine's host and port form an HTTP GET whose XML reply is read into the
                ' table defined by the schema loaded first.
                Dim uri As String = $"http://{DSEConnectionHandler.getInstance("localhost", 19336).Host}:{DSEConnectionHandler.getInstance("localhost", 19336).Port}/ValidateOperatorByPlugin?Operator={SuppliedOPID}&PluginName={parm}"

                Dim ds As DataSet = New DataSet()
                Try
                    ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                    ds.ReadXml(uri.Replace(" ", "%20"))
                    ' Status 1 means the plugin answered; ObjectData is "bool,operator" split on
                    ' commas, and an empty operator part compares equal to Nothing in VB, so the
                    ' supplied ID is kept. Any exception, including a missing second part, returns
                    ' False.
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        Dim jsonResponse As String() = ds.Tables(0).Rows(0).Item("ObjectData").ToString.Split(","c)
                        Dim vresult As Boolean = Convert.ToBoolean(jsonResponse(0))
                        Dim overrideOperator As String = jsonResponse(1).ToString()
                        ResultOPID = IIf(overrideOperator <> Nothing, overrideOperator, SuppliedOPID)
                        Return vresult
                    Else
                        Return False
                    End If

                Catch ex As Exception
                    Return False
                End Try

            End If
        End If

        Return res

    End Function

    ''' <summary>
    ''' Resets the box to the placeholder and shows the shift-ended notice only when no other prompt
    ''' from this box is open.
    ''' </summary>
    Private Sub LogoutOPID()
        changeText(DEFAULT_TEXT)

        If bPromptIsShown = False Then
            Dim prompt As PromptForm = New PromptForm()

            bPromptIsShown = True
            Dim promptResult = prompt.ShowPrompt("Shift Has Ended. You Are Required To Scan Your Badge Into the Operator Box Before The Next Unit Can Be Processed.", "Shift Ended", PromptForm.PromptType.OK, PromptForm.PromptThemes.Info).Result
        End If
    End Sub

    ''' <summary>
    ''' Returns the next occurrence of an H:MM time strictly after FromTime; a string without that
    ''' shape yields a 1980 date, which is then the earliest and makes CheckTimeOut treat the shift
    ''' as over.
    ''' </summary>
    Private Function NextLogoutTime(ByVal s As String, Optional ByVal FromTime As Date = #12:00:00 AM#) As DateTime
        ' The pattern is unanchored, so it only needs a digit-colon-two-digit run somewhere in the
        ' string.
        If Not Regex.IsMatch(s.Trim, "(\d|\d\d):(\d\d)") Then

            Return New Date(1980, 1, 1)
        End If
        Dim baseTime As Date
        ' The default argument equals Date.MinValue, so an omitted time or an unset
        ' LoginSubmitTime both count from Now.
        If FromTime = Date.MinValue Then
            baseTime = Now
        Else
            baseTime = FromTime
        End If

        Dim results() As String = s.Split({":"c}, StringSplitOptions.RemoveEmptyEntries)
        ' Values wrap, so "25:75" becomes 1:15; parsing through CDbl accepts leading zeros such as
        ' "07".
        Dim hr = CInt(CDbl(results(0)) Mod 24)
        Dim min = CInt(CDbl(results(1)) Mod 60)

        Dim result As Date = New Date(baseTime.Year, baseTime.Month, baseTime.Day, hr, min, 0)

        Dim check = (baseTime - result)

        ' A time at or before the base rolls to the next day: from 14:00, "14:00" gives 14:00
        ' tomorrow.
        If check.Ticks >= 0 Then
            result = result.AddDays(1)
        End If

        Return result
    End Function

#End Region

End Class
