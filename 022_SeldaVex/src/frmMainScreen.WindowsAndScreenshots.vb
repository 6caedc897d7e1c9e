' Part of the main form that opens the auxiliary windows (recipes, environment, ID lookups,
' diagnostics, designers), takes screenshots, keeps the login menu items in step with the
' logged-in user, reloads environment items and rebuilds the customization menu items. Engine data
' is fetched over HTTP from the form's host and port fields. The recipe and environment launchers
' fall back to localhost and 19336 when those fields are empty, while the ID lookup, diagnostics
' and key component paths use the fields or the connection handler's values as they stand.
' Screenshots come three ways: a user-chosen save of the screen area under the form, a single
' overwritten automatic file per screen guarded by ScreenShotLock, and a PrintWindow capture
' pushed back to the engine on request. State shared across calls includes SecurityPreviousUser,
' eicEnvironmentItemCollection and customizationMenuItems, each of which is compared against,
' cleared or replaced on the next call rather than rebuilt from scratch.
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports AlveZa
Imports BeltadorMessaging
Imports BeltadorScanning
Imports JumpListHelpers
Imports BeltadorLog
Imports MibeNix
Imports Oracle.ManagedDataAccess.Types
Imports DataservAnalytics
Imports PriveTra

Partial Public Class frmMainScreen
    Inherits JumpListMainFormBase



#Region "Form Launchers"
    ''' <summary>
    ''' Fetches the recipe list from the engine and picks a path by how many recipes are left once
    ''' hidden ones are dropped. No recipes shows a warning, one recipe opens directly, and more
    ''' than one opens a selector. Returns True unless the fetch or deserialization throws, in which
    ''' case it shows the error and returns False.
    ''' </summary>
    Private Function ShowRecipeWindow()
        Analytics.Instance.Form("View Recipes")
        Cursor = Cursors.WaitCursor
        Dim ds As New DataSet


        Try
            ' The schema defines a Response table with a typed ObjectData column, so the table and
            ' column lookups below find them by name even before any data is read.
            ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

            ds.ReadBeltadorEngineXML("http://" & If(host = "", "localhost", host) & ":" & If(port = "", "19336", port) & "/GETRECIPES")
            ' Only the first Response row is used. If the engine returns no rows, Rows(0) throws
            ' and the outer Catch reports it.
            Dim Recipes As LanvoVo.RecipeCollection = AlveZa.Global.Functions.DeserializeFromBase64(ds.Tables("Response").Rows(0).Item("ObjectData"))

            Dim RecipeNames As New List(Of String)


            ' Walking backwards lets RemoveAt drop an item without shifting the indexes still to
            ' be visited. It also fills RecipeNames in reverse: for A, B and C with B hidden, the
            ' names come out as C, A.
            For RD As Integer = Recipes.Count - 1 To 0 Step -1
                If Recipes.Item(RD).ShowToUser = False Then
                    Recipes.RemoveAt(RD)

                Else
                    RecipeNames.Add(Recipes.Item(RD).Name)
                End If
            Next

            ' Counts are taken after hidden recipes were removed, so a system whose recipes are
            ' all hidden lands in the zero branch.
            If Recipes.Count = 1 Then
                'Load Recipe (in RecipeSelected: a method that names the recipe form's type is not compiled under
                ' Mono, where its WPF host does not load, so this one must not name it)
                Try
                    RecipeSelected(Recipes.Item(0).Name)
                Catch ex As Exception
                    Dim MD As New BeltadorMessaging.MessageDisplay($"Failed to Open Recipe Form: {ex.Message}", $"{ex.StackTrace}", BeltadorMessaging.Theme.Themes.Error, ButtonType.Okay)
                End Try


                Cursor = Cursors.Default
            ElseIf Recipes.Count > 1 Then
                'Show Selector
                Dim RecipeSelector As New BelvaZa.frmRecipeSelector(RecipeNames)
                ' The selector raises Recipe_Selected with a chosen name, which goes through the
                ' same RecipeSelected path as the single-recipe case.
                AddHandler RecipeSelector.Recipe_Selected, AddressOf RecipeSelected
                RecipeSelector.StartPosition = FormStartPosition.CenterParent
                RecipeSelector.ShowDialog()
                Cursor = Cursors.Default
            ElseIf Recipes.Count = 0 Then
                Cursor = Cursors.Default
                MsgBox("This system has no recipes configured OR there are no recipes checked to display.", MsgBoxStyle.Exclamation, "System Configuration Incomplete or Invalid")
            End If
        Catch ex As Exception
            Dim MD As New BeltadorMessaging.MessageDisplay($"Could not open recipe window because '{ex.Message}'.", Theme.Themes.Error, ButtonType.Okay)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Opens the recipe form for one recipe name, passing the current user's name along. Repaints
    ''' the main screen once the form closes.
    ''' </summary>
    Private Function RecipeSelected(name As String)
        'Load Recipe
        Dim RecipeForm As New BelvaZa.Recipe
        ' The sniffer repository always comes from the localhost:19336 handler instance, whereas
        ' DisplayForm below uses the form's host and port with the same fallbacks.
        RecipeForm.SnifferRepo = DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo
        RecipeForm.StartPosition = FormStartPosition.CenterScreen
        ' Hooked so the main screen repaints over the area the recipe form covered once it closes.
        AddHandler RecipeForm.FormClosed, AddressOf KillArtifacts
        RecipeForm.DisplayForm(If(host = "", "localhost", host), If(port = "", "19336", port), name, TormeMex.SecurityManager.getInstance.LoggedInUserName)
    End Function

    ''' <summary>
    ''' Lets pending window messages run first, then refreshes the display panel, the screen object
    ''' and the form itself, so stale pixels left by a closed form are redrawn.
    ''' </summary>
    Private Sub KillArtifacts(sender As Object, e As System.EventArgs)
        Windows.Forms.Application.DoEvents()
        doMainScreen.DisplayPanel.Refresh()
        doMainScreen.Refresh()
        Refresh()
    End Sub

    ''' <summary>
    ''' Any failure while showing the environment form is reported in a message box and goes no
    ''' further.
    ''' </summary>
    Private Sub ShowEnvironmentWindow()
        Dim Environment As New BelvaZa.Environment
        Try
            Environment.TopMost = True
            Environment.StartPosition = FormStartPosition.CenterScreen
            Environment.DisplayForm(If(host = "", "localhost", host), If(port = "", "19336", port), False)
        Catch ex As Exception
            Dim MD As New BeltadorMessaging.MessageDisplay("Failed to retrieve Environment data: ", ex.Message, BeltadorMessaging.Theme.Themes.Error, ButtonType.Okay)
        End Try
    End Sub

    Private Sub ShowIDLookupWindow()
        ' Unlike the recipe and environment launchers, host and port are used here without
        ' fallbacks, so empty fields produce a URL with no host or port.
        Dim ENGINE_CONFIG_PATH As String = "HTTP://" & host & ":" & port & "/" & "%%SPECIAL::CONFIGURATIONDATAPATH%%"

        Dim View As New DataSet
        Try

            ' The schema gives the lookup file a LOOKUPLIST with one UNKNOWNSTATE, one SOURCE and
            ' any number of ITEM entries. isDefault defaults to false and isSubmitable to true
            ' when absent.
            View.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' The file name is appended straight after the configuration path token, so the token
            ' has to expand to a path ending in a separator.
            View.ReadXml(ENGINE_CONFIG_PATH & "IDLookups.xml")
            Dim lookupForm As New Form
            With lookupForm
                .MdiParent = Me
                .StartPosition = FormStartPosition.CenterParent
                .Show()
            End With

        Catch ex As Exception
            ' A failed read is recorded with the file handler and also shown to the user.
            FileHandler.getInstance.FileFailure("IDLookups.xml", ex.Message)
            Dim MD As New BeltadorMessaging.MessageDisplay("Failed to load remote ID Lookup file: ", ex.Message, BeltadorMessaging.Theme.Themes.Error, ButtonType.Okay)
        End Try
    End Sub


#End Region

#Region "Screenshots"

    ''' <summary>
    ''' Each time the main form is activated, the forms it owns are raised above it, so owned
    ''' windows are not left hidden behind it.
    ''' </summary>
    Private Sub frmMainScreen_Activate(o As Object, e As EventArgs) Handles Me.Activated

        Dim forms As Form() = Me.OwnedForms
        For Each frm As Form In forms
            frm.BringToFront()
        Next frm
    End Sub

    Private Sub ScreenshotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScreenshotToolStripMenuItem.Click
        ' The bitmap is sized from Bounds, which includes the window frame, and is filled from the
        ' screen pixels at the form's position. Anything overlapping the form on screen is
        ' captured too.
        Dim screenshot As New Bitmap(Bounds.Width, Bounds.Height)
        Dim g As Graphics = Graphics.FromImage(screenshot)

        g.CopyFromScreen(Left, Top, 0, 0, screenshot.Size)

        ' With DefaultExt set, a name typed without an extension is saved with .bmp.
        SaveFileDialog1.DefaultExt = ".bmp"
        ' The folder is resolved from the current working directory, whereas the automatic capture
        ' below uses the application's base directory, so the two can differ.
        Dim Rpath As String = Path.GetFullPath(
            Path.Combine(Directory.GetCurrentDirectory(), "Screenshots")
        )
        If Not Directory.Exists(Rpath) Then
            Directory.CreateDirectory(Rpath)
        End If

        SaveFileDialog1.InitialDirectory = Rpath

        SaveFileDialog1.RestoreDirectory = True
        ' hh is a 12-hour clock, so a capture of screen Main at 13:05:09 is proposed as
        ' Main_yyyy-MM-dd_01-05-09 and cannot be told apart from one taken at 1:05 AM.
        SaveFileDialog1.FileName = Me.CurrentScreen & "_" & Now.ToString("yyyy-MM-dd_hh-mm-ss")


        Dim ans As DialogResult = SaveFileDialog1.ShowDialog()

        If ans = Windows.Forms.DialogResult.OK Then
            ' The analytics event is recorded only when the user confirms the save.
            Analytics.Instance.Form("Screenshot")
            ' save the screenshot to the path and file selected
            screenshot.Save(Path.GetFullPath(SaveFileDialog1.FileName))
            Dim MD As New BeltadorMessaging.MessageDisplay("Screenshot Saved.", Theme.Themes.Success, ButtonType.Okay)
        End If
    End Sub

    'Used to automatically save screenshot when screen changes are made
    Public Sub ForceSaveScreenShotOnScreenChange()
        'identifies object used for thread locks, this ensures that
        'screenshots are taken and saved in a sequential manner.
        If Monitor.TryEnter(ScreenShotLock) Then
            ' Any failure while capturing or saving is swallowed, and the Finally still releases
            ' the lock.
            Try
                Dim screenshot_tmp_path As String = ""
                Dim screenshot_tmp_filename As String = ""
                ' Every call writes to the same file name per screen, so only the latest capture
                ' of each screen is kept.
                Using bmpScreenshot As New Bitmap(Bounds.Width, Bounds.Height)
                    'Creates graphics object from the bitmap object.
                    Using screenGraphics As Graphics = Graphics.FromImage(bmpScreenshot)
                        'Gets the frmMainScreen image from the screen and writes it to the memory image.
                        screenGraphics.CopyFromScreen(Location, Nothing, Size)
                    End Using
                    'gets file path of formmainscreen
                    screenshot_tmp_path = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Screenshots"))
                    'gets file name of formmainscreen
                    screenshot_tmp_filename = Path.GetFileNameWithoutExtension(CurrentScreen) & ".bmp"
                    'If directory does not exist, it is created.
                    If Not Directory.Exists(screenshot_tmp_path) Then
                        ' CreateDirectory runs only when the folder is missing, so later captures
                        ' reuse it.
                        Directory.CreateDirectory(screenshot_tmp_path)
                    End If
                    'saves bitmap to location
                    bmpScreenshot.Save(Path.Combine(screenshot_tmp_path, screenshot_tmp_filename))
                End Using
            Catch ex As Exception

            Finally
                ' Exit runs only on the path where TryEnter succeeded. A call that arrives while
                ' another capture holds the lock is skipped rather than queued.
                Monitor.Exit(ScreenShotLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Captures the main window, saves it as a PNG in the temp folder, and sends it to the engine
    ''' as a reply to RequestMessage. Upload failures are logged as a system message, and every
    ''' other failure is swallowed.
    ''' </summary>
    Public Sub ResponseToScreenShotRequest(ByVal RequestMessage As String)
        Try
            'Determine screenshot of active window then save it
            Dim activeWindowHandle As IntPtr
            ' The request may arrive on a non-UI thread, so the handle is read on the UI thread
            ' through Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() activeWindowHandle = Me.Handle)
            Else
                activeWindowHandle = Me.Handle
            End If
            ' A new GUID per request keeps concurrent requests from overwriting each other's temp
            ' file.
            Dim fpath As String = Path.Combine(Path.GetTempPath(), $"{Guid.NewGuid().ToString()}.png")
            ' Uses the one-argument PrintWindow below, which asks the window to draw itself, so
            ' the capture does not depend on what covers it on screen.
            Using ScreenShot As Bitmap = PrintWindow(activeWindowHandle)
                ScreenShot.Save($"{fpath}", Imaging.ImageFormat.Png)
            End Using

            'Upload screenshot to local file server so it can be used by requesting site.
            Try
                Dim File As New BeltaDorFile(fpath)
                Dim datafile As New DataSet
                ' These local host and port shadow the form's fields and always come from the
                ' localhost:19336 handler instance.
                Dim host As String = DSEConnectionHandler.getInstance("localhost", 19336).Host
                Dim port As Integer = DSEConnectionHandler.getInstance("localhost", 19336).Port
                ' The request text is placed in the query string unchanged, followed by the Base64
                ' serialization of the file object.
                datafile.ReadBeltadorEngineXML(host, port, $"/RespondScreenRequest?OriginalRequest={RequestMessage}&File=" & AlveZa.Global.Functions.SerializeToBase64(File))
            Catch ex As Exception
                TagHandler.GetInstance.SystemMessage("Failed to Push File '" & fpath & "', Ex: " & ex.Message & " @ ResponseToScreenShotRequest")
            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Makes a 32-bit ARGB bitmap the size of the window and has the window paint into it through
    ''' its device context.
    ''' </summary>
    Private Shared Function PrintWindow(hwnd As IntPtr) As Bitmap
        Dim windowRect As Rectangle
        ' GetWindowRect fills left, top, right and bottom, which land in the Rectangle's X, Y,
        ' Width and Height.
        GetWindowRect(hwnd, windowRect)

        Dim bmp As Bitmap
        ' Because of that mapping, Width - X is right minus left. A window from x=100 to x=900
        ' gives an 800-pixel-wide bitmap, and the height is found the same way.
        bmp = New Bitmap(windowRect.Width - windowRect.X, windowRect.Height - windowRect.Y, Imaging.PixelFormat.Format32bppArgb)
        Using bmpGraphics As Graphics = Graphics.FromImage(bmp)
            Dim hdc As IntPtr = bmpGraphics.GetHdc()
            ' The three-argument call is the Win32 PrintWindow, with flag 0. The HDC is released
            ' before the Graphics object is disposed.
            PrintWindow(hwnd, hdc, 0)
            bmpGraphics.ReleaseHdc(hdc)
        End Using
        Return bmp
    End Function

#End Region

    ''' <summary>
    ''' The request to show the engine is sent first, then the UI thread sleeps one second, then the
    ''' HMI is closed.
    ''' </summary>
    Private Sub ShowBeltadorEngineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowBeltadorEngineToolStripMenuItem.Click
        Analytics.Instance.Form("View Engine")
        DSEConnectionHandler.Write("GET /TOGGLEVISIBILITY?ForceShow=TRUE")
        Threading.Thread.Sleep(1000)
        Me.CloseHMI()

    End Sub

    Private Async Sub StartACycleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartACycleToolStripMenuItem.Click
        ' Ixnetor mode takes precedence over BUDHA mode, and only the Ixnetor path is awaited.
        If IxnetorMode Then
            ' IxnetorRequestStartCycleNew runs synchronously and returns an already completed
            ' task, so the Await resumes at once.
            Await IxnetorRequestStartCycleNew()
        Else
            If BUDHAMode Then
                RequestForStartCycleNew()
            Else
                RequestForStartCycle()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Site integrations that start cycles their own way; this program sets up neither, so a cycle is
    ''' started through the Start a Cycle window.
    ''' </summary>
    Private IxnetorMode As Boolean = False
    Private BUDHAMode As Boolean = False

    ''' <summary>
    ''' All three start paths end in RequestForStartCycle, which in turn calls the Can Run This
    ''' Model menu handler directly.
    ''' </summary>
    Private Function IxnetorRequestStartCycleNew() As Task
        RequestForStartCycle()
        Return Task.CompletedTask
    End Function

    Private Sub RequestForStartCycleNew()
        RequestForStartCycle()
    End Sub

    Private Sub RequestForStartCycle()
        CanRunThisModelToolStripMenuItem_Click(Me, EventArgs.Empty)
    End Sub


    Private Sub TestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestToolStripMenuItem.Click
        ' Host and port are passed as the form's fields, without the localhost fallbacks used
        ' elsewhere.
        Dim keyComponentDialog As New BelvaZa.KeyComponent
        keyComponentDialog.DisplayDialog(host, port)

    End Sub


    Private Sub ViewDocumentationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewDocumentationToolStripMenuItem.Click
        ShowDocumentationWindow()
    End Sub

    ''' <summary>
    ''' Reads the PLC list from the engine's configuration path and opens the diagnostics form with
    ''' it. If the read fails, it records the failure and shows nothing.
    ''' </summary>
    Private Sub mnuDiagnostics_Click(sender As Object, e As EventArgs) Handles mnuDiagnostics.Click
        Analytics.Instance.Form("View Diagnostics")
        Dim SystemDiagnostics As New AlveZa.GlobalDiagnostics

        Dim ds As New DataSet

        ' The schema defines one PLC table with name, type, driver type and IP columns.
        ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        Try
            ds.ReadXml($"http://{host}:{port}/%%SPECIAL::CONFIGURATIONDATAPATH%%PLC.xml")
        Catch ex As Exception
            FileHandler.getInstance.FileFailure("PLC.xml", ex.Message)
            Return
        End Try

        ' Port is passed before Host, and both come from the connection handler rather than the
        ' form's fields.
        SystemDiagnostics.DisplayForm(ds, DSEConnectionHandler.Port, DSEConnectionHandler.Host)
    End Sub

    Private Async Sub mnuKeyComponent_Click(sender As Object, e As EventArgs) Handles mnuKeyComponent.Click


    End Sub

    ''' <summary>
    ''' Only records the login analytics event.
    ''' </summary>
    Private Async Sub LoginToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoginToolStripMenuItem.Click

        Analytics.Instance.Form("Log In")

    End Sub

    Private Sub LogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogoutToolStripMenuItem.Click
        SecurityManager.Logout(Me)
    End Sub


    ''' <summary>
    ''' Hands the work to the thread pool so the caller returns at once. The work then marshals back
    ''' to the UI thread.
    ''' </summary>
    Private Sub LoggedInUserChanged()
        Threading.ThreadPool.QueueUserWorkItem(Sub() ProcessLoginUserChanged())

    End Sub

    Private Sub ProcessLoginUserChanged()
        ' BeginInvoke needs a window handle, so a notification that arrives before the handle
        ' exists is dropped.
        If Not Me.IsHandleCreated Then Return
        Me.BeginInvoke(Sub()
                           ' Menus are rebuilt only when the user actually changed. An empty
                           ' SecurityPreviousUser forces the first update, and repeat
                           ' notifications for the same user do nothing.
                           If String.IsNullOrEmpty(SecurityPreviousUser) OrElse Not SecurityManager.LoggedInUserName.Equals(SecurityPreviousUser) Then

                               SecurityPreviousUser = SecurityManager.LoggedInUserName

                               ' The text "No User Logged In" is the logged-out value. Any other
                               ' name enables Logout and shows that name on it.
                               If (SecurityManager.LoggedInUserName = "No User Logged In") Then
                                   LoginToolStripMenuItem.Enabled = True
                                   LogoutToolStripMenuItem.Enabled = False
                                   LogoutToolStripMenuItem.Text = "Logout"
                               Else
                                   LoginToolStripMenuItem.Enabled = False
                                   LogoutToolStripMenuItem.Enabled = True
                                   LogoutToolStripMenuItem.Text = "Logout " & SecurityManager.LoggedInUserName
                               End If

                               ' The Change Screen menu is rebuilt for each new user.
                               PopulateChangeScreenMenuItems()
                           End If
                       End Sub)
    End Sub


    Private Async Sub mnuReprints_Click(sender As Object, e As EventArgs) Handles mnuReprints.Click

    End Sub

    Private Sub CreateInputControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateInputControlsToolStripMenuItem.Click
        ' Shown with this form as owner, so the Activated handler above keeps the designer in
        ' front of the main form.
        FormHandler.getInstance.InputDesigner.Show(Me)
    End Sub

    Private Sub CreateOutputControlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateOutputControlsToolStripMenuItem.Click
        FormHandler.getInstance.OutputDesigner.Show(Me)
    End Sub

    Private Sub RequestHMIFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RequestHMIFilesToolStripMenuItem.Click
        ' The HMI files are requested only when the host/port dialog returns OK.
        If FormHandler.getInstance.HostPortRequestForm.DisplayDialog(DSEConnectionHandler.Host, DSEConnectionHandler.Port, Me) = DialogResult.OK Then
            FileHandler.getInstance.RequestAllHMIFiles()
        End If
    End Sub


#Region "ENVIRONMENT"
    ''' <summary>
    ''' Rebuilds eicEnvironmentItemCollection from ENVIRONMENT.xml in the active file path. If the
    ''' file handler has no such file, it first writes an empty one with the schema.
    ''' </summary>
    Public Sub ReprocessEnvironmentItems()
        Dim dsFile As AlveZa.BeltaDorFile = FileHandler.GetFile("ENVIRONMENT.xml")
        Dim FilePath As String = Path.Combine(FileHandler.ACTIVE_FILE_PATH, "ENVIRONMENT.xml")
        If dsFile Is Nothing Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ds.WriteXml(FilePath)
            ' The created file is given a fixed old write time, not the current time.
            File.SetLastWriteTime(FilePath, New DateTime(2000, 1, 1))
        End If

        Dim dsEnvironment As New DataSet
        dsEnvironment.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        Try
            ' If the read fails, the failure is recorded and the method returns with the
            ' collection left as it was.
            dsEnvironment.ReadXml(FilePath)
        Catch ex As Exception
            FileHandler.getInstance.FileFailure("ENVIRONMENT.xml", ex.Message)
            Return
        End Try

        ' The existing collection object is cleared and reused rather than replaced, so anything
        ' holding a reference to it sees the new items.
        If eicEnvironmentItemCollection Is Nothing Then
            eicEnvironmentItemCollection = New CalveVelItemCollection
        Else
            eicEnvironmentItemCollection.Clear()
        End If
        ' The table exists through the schema even with no items, so an empty file just yields an
        ' empty collection.
        For Each itemRow As DataRow In dsEnvironment.Tables("ENVIRONMENTITEM").Rows
            Try
                ' A row whose item constructor throws is skipped, so the collection can hold fewer
                ' items than the file has rows.
                eicEnvironmentItemCollection.Add(New CalveVelItem(itemRow))
            Catch ex As Exception

            End Try

        Next

    End Sub


#End Region


#Region "Quick access Menu Items"

    ''' <summary>
    ''' Reloads the quick access items, and runs again each time a Run This Model window closes.
    ''' </summary>
    Public Async Sub ReprocessRunThisModel_QuickAccess()
        LoadQuickAccessItems()
    End Sub

    Private Async Sub ProcessQuickAccessRunThisModel_Click(sender As ToolStripMenuItem, e As EventArgs)

    End Sub

    Private Sub RunThisModel_Closed(sender As Object, e As System.EventArgs)
        ReprocessRunThisModel_QuickAccess()
    End Sub

#End Region

    Private Sub HandleCreateCircuitPanelMenuItemClick(sender As System.Windows.Forms.ToolStripMenuItem, e As System.EventArgs) Handles CreateCircuitPanelToolStripMenuItem.Click
        ' Opened modally, so the main form waits until the designer closes.
        FormHandler.getInstance.CircuitPanelDesigner.ShowDialog()
    End Sub

    ''' <summary>
    ''' Public entry point for rebuilding the customization menu items.
    ''' </summary>
    Public Sub ReprocessCustomizations()
        GenerateCustomizationMainFormMenuItems()
    End Sub

    ''' <summary>
    ''' Holds only the items that GenerateCustomizationMainFormMenuItems added, so its removal loop
    ''' never touches menu items created elsewhere.
    ''' </summary>
    Private customizationMenuItems As New List(Of ToolStripItem)

    ''' <summary>
    ''' Each enabled customization key appends one top-level item to the end of the menu strip. The
    ''' key strings must match the customization names exactly. The items made by an earlier call
    ''' (at start, then on each Customizations.xml update) are taken off first.
    ''' </summary>
    Private Sub GenerateCustomizationMainFormMenuItems()
        For Each made In customizationMenuItems
            MainMenuStrip.Items.Remove(made)
        Next
        customizationMenuItems.Clear()

        ' Items are appended in the order these checks run, so this one comes first when several
        ' are enabled.
        If CustomizationHandler.IsEnabled("BrineNex_RunBottleUtility_MenuItem") Then
            Dim fakeMenuItem As New ToolStripMenuItem
            fakeMenuItem.Text = "Run Bottle Shot Utility"
            AddHandler fakeMenuItem.Click, AddressOf BrineNex_RunBottleUtility_MenuItem_Click
            customizationMenuItems.Add(fakeMenuItem)
        End If

        If CustomizationHandler.IsEnabled("OptionCodes") Then
            Dim fakeMenuItem As New FontAwesome.Sharp.IconMenuItem
            ' The new item is stored in a form field so other code can reach the current instance
            ' after each rebuild.
            OptionCodeByPass_MenuItem = fakeMenuItem
            fakeMenuItem.Text = "Manual Option Code Entry"
            AddHandler fakeMenuItem.Click, AddressOf OptionCodeByPass_MenuItem_MenuItem_Click
            customizationMenuItems.Add(fakeMenuItem)
        End If

        If CustomizationHandler.IsEnabled("GalneLia") Then
            Dim fakeMenuItem As New FontAwesome.Sharp.IconMenuItem
            SolleRix_MenuItem = fakeMenuItem
            fakeMenuItem.Text = "Northwind Fixture Creator"
            AddHandler fakeMenuItem.Click, AddressOf SolleRix_MenuItem_MenuItem_Click
            customizationMenuItems.Add(fakeMenuItem)
        End If

        ' Only the QUANOTO parent is tracked; its Pilot Run child is removed along with it on the
        ' next rebuild.
        If CustomizationHandler.IsEnabled("QUANOTO - DLL Interface") Then
            Dim fakeTopLevelMenuItem As New ToolStripMenuItem
            fakeTopLevelMenuItem.Text = "QUANOTO"
            Dim fakeMenuItem As New FontAwesome.Sharp.IconMenuItem
            QUANOTO_PilotMode_MenuItem = fakeMenuItem
            fakeMenuItem.Text = "Pilot Run"
            AddHandler fakeMenuItem.Click, AddressOf QUANOTO_PilotMode_MenuItem_MenuItem_Click
            fakeTopLevelMenuItem.DropDownItems.Add(fakeMenuItem)
            customizationMenuItems.Add(fakeTopLevelMenuItem)
        End If
        ' Added in one AddRange after all checks, so nothing is added when no customization is
        ' enabled.
        MainMenuStrip.Items.AddRange(customizationMenuItems.ToArray())
    End Sub

    Private Sub BrineNex_RunBottleUtility_MenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' Starts whatever the customization's CustomData names, as a file or command passed to
        ' Process.Start.
        Process.Start(CustomizationHandler.GetCustomization("BrineNex_RunBottleUtility_MenuItem").CustomData)
    End Sub

End Class
