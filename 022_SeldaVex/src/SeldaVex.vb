' The update handler gates a software update behind a permission check, a running-cycles tag and a
' yes/no confirmation. It then shows a marquee window and disables the main form while
' RunUpdateProcess runs on a worker task, and passes the window and result to FinishUpdate.
' FileHandler is a lazily created singleton that owns a per-connection folder tree and a cache of
' BeltaDorFile objects keyed by upper-cased name. Files from the engine pass through Process,
' which compares write times with the cached copy to replace, keep or prompt, and each replacement
' ends in FileUpdate so dependent screens and handlers reload. Local edits flow the other way
' through WriteFile and PushFile, while RequestSpecificFile pulls files over HTTP on background
' tasks and hands each response to the connection handler's packet processing.
Option Explicit On
Imports System.IO
Imports System.Threading
Imports BeltadorData
Imports AlveZa
Imports System.Net
Imports CalveVel
Imports BeltadorCommunications
Imports DSEGlobal = AlveZa.Global
Imports BeltadorMessaging
Imports MeldeNor
Imports BeltadorTag

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    ''' <summary>
    ''' Checks run in a fixed order and each returns early: permission first, then the
    ''' running-cycles tag, then the operator's confirmation, so no window is built and the form is
    ''' not disabled unless all three pass.
    ''' </summary>
    Private Async Sub StartUpdateProcess() Handles mnuApplyUpdate.Click
        Dim updateForm As Form
        Dim updateResult As String
        Dim statusLabel As Label
        Dim updateProgress As ProgressBar

        If Not Await MeldeNor.LoginScreen.HasPermissions("UpdateSoftware", Me) Then
            Return
        End If

        ' The tag's parsed value goes through CInt, so it must be numeric text; any count above
        ' zero blocks the update.
        If CInt(RegularExpression.Parse("TAGGROUP::SeldaVex::TAG::Running Cycles", Nothing)) > 0 Then
            Dim cyclesMessage As New MessageDisplay("Cannot start update process while cycles are running.", Theme.Themes.Error, ButtonType.Okay, Nothing)
            Return
        End If

        ' The confirmation is created and read in one expression; only an explicit No cancels, so
        ' any other DialogResult continues to the update.
        If (New MessageDisplay("Confirm Update", "Do you want to start the update process?", Theme.Themes.Question, ButtonType.YesNo, Nothing)).DialogResult = DialogResult.No Then
            Return
        End If

        updateForm = New Form With {.Text = "Update Process", .StartPosition = FormStartPosition.CenterScreen, .Size = New System.Drawing.Size(340, 120)}
        statusLabel = New Label With {.Text = "Update in progress, please wait...", .AutoSize = True, .Location = New System.Drawing.Point(10, 10)}
        ' Marquee style animates without a Value, so the worker never has to report progress to
        ' this bar.
        updateProgress = New ProgressBar With {.Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 30, .Size = New System.Drawing.Size(300, 20), .Location = New System.Drawing.Point(10, 40)}
        updateForm.Controls.Add(statusLabel)
        updateForm.Controls.Add(updateProgress)
        updateForm.Show()
        ' Disabled before the worker starts, so the operator cannot act on the main screen while
        ' RunUpdateProcess is running.
        Me.Enabled = False

        ' Task.Run puts RunUpdateProcess on a thread-pool thread; the Await in a WinForms handler
        ' normally resumes on the UI thread, and the Invoke branch below covers a continuation
        ' that does not.
        updateResult = Await Task.Run(Of String)(AddressOf RunUpdateProcess)

        If Me.InvokeRequired Then
            Me.Invoke(Sub() FinishUpdate(updateForm, updateResult))
        Else
            FinishUpdate(updateForm, updateResult)
        End If
    End Sub

    ''' <summary>
    ''' Flags values combine with Or; ES_CONTINUOUS is the top bit, so as an Integer it reads as a
    ''' negative number yet still combines as a flag.
    ''' </summary>
    <Flags()>
    Public Enum EXECUTION_STATE As Integer
        ES_AWAYMODE_REQUIRED = &H40
        ES_CONTINUOUS = &H80000000
        ES_DISPLAY_REQUIRED = &H2
        ES_SYSTEM_REQUIRED = &H1
    End Enum
End Class

Public Class FileHandler
    Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler


    ''' <summary>
    ''' Holds the one instance that getInstance creates on first use.
    ''' </summary>
    Private Shared fhInstance As FileHandler = Nothing

    ''' <summary>
    ''' Each engine connection gets its own folder under the application's base directory, e.g. base
    ''' "C:\App\", host "h1", port 80 gives "C:\App\Files\h1_80\".
    ''' </summary>
    Public ACTIVE_FILE_PATH As String = AppDomain.CurrentDomain.BaseDirectory & "Files\" & DSEConnectionHandler.getInstance("localhost", 19336).Host & "_" & DSEConnectionHandler.getInstance("localhost", 19336).Port & "\"
    ''' <summary>
    ''' ACTIVE_FILE_PATH already ends in a separator, so these paths contain a doubled one;
    ''' PathInFolder runs them through Path.GetFullPath, which collapses it.
    ''' </summary>
    Public BACKUP_FILE_PATH As String = ACTIVE_FILE_PATH & "\Backup\"
    Public REMOTE_FILE_PATH As String = ACTIVE_FILE_PATH & "\Remote\"
    Public LOG_FILE_PATH As String = ACTIVE_FILE_PATH & "\LOG\"


    ' Each requested file is processed on its own download task: the cache takes concurrent adds.
    Private loadedfiles As IDictionary(Of String, BeltaDorFile) = New Concurrent.ConcurrentDictionary(Of String, BeltaDorFile)

    Public LoadedFilesLock As Object = (New Object)

    ''' <summary>
    ''' Names fetched by RequestAllHMIFiles, in this order; AddFileToRefreshList extends the list at
    ''' run time.
    ''' </summary>
    Public RefreshFileList As List(Of String) = New List(Of String) From {"SCREEN.XML",
                                                                           "HMI_Settings.xml",
                                                                           "ScannerConfig.xml",
                                                                           "Tag.xml",
                                                                           "TagGroup.xml",
                                                                           "ManualOperation.xml",
                                                                           "IdLookups.xml",
                                                                           "SERVICESCREEN.xml",
                                                                           "BELTADORTABLEANNOTATIONS.XML",
                                                                           "Customizations.xml",
                                                                           "AnalogCalibration.xml",
                                                                           "ENVIRONMENT.xml",
                                                                           "FluidCalibration.xml"}

    ''' <summary>
    ''' The first call runs the constructor, which creates the folders and fills the cache from disk
    ''' before the instance is returned.
    ''' </summary>
    Public Shared Function getInstance() As FileHandler
        If (fhInstance Is Nothing) Then
            fhInstance = New FileHandler()
        End If
        Return fhInstance
    End Function

    ''' <summary>
    ''' True only when the active folder was missing at construction; Process then lets an incoming
    ''' file replace a cached one even when it is not newer.
    ''' </summary>
    Private _firstRun As Boolean = False
    ''' <summary>
    ''' Folders are created before LoadFiles so that enumerating the active folder cannot fail on a
    ''' missing directory.
    ''' </summary>
    Protected Sub New()

        If Not Directory.Exists(ACTIVE_FILE_PATH) Then
            _firstRun = True
            Directory.CreateDirectory(ACTIVE_FILE_PATH)
        End If

        If Not Directory.Exists(BACKUP_FILE_PATH) Then
            Directory.CreateDirectory(BACKUP_FILE_PATH)
        End If

        If Not Directory.Exists(REMOTE_FILE_PATH) Then
            Directory.CreateDirectory(REMOTE_FILE_PATH)
        End If

        If Not Directory.Exists(LOG_FILE_PATH) Then
            Directory.CreateDirectory(LOG_FILE_PATH)
        End If

        LoadFiles()

    End Sub

    ''' <summary>
    ''' Reads only top-level files of the active folder, so the Backup, Remote and LOG subfolders
    ''' stay out of the cache. The suffix test is case-sensitive, so "A.TXT" is not skipped. Keys
    ''' are upper-cased names, and a second file mapping to the same key makes Add throw; that throw
    ''' is logged at Info and the loop continues.
    ''' </summary>
    Private Sub LoadFiles()
        For Each fn In Directory.GetFiles(ACTIVE_FILE_PATH)
            If fn.EndsWith(".txt") OrElse fn.EndsWith(".csv") OrElse fn.EndsWith(".xlsx") Then
                Continue For
            End If

            Dim f As New BeltaDorFile(fn)
            Try
                loadedfiles.Add(f.Name.ToUpper(), f)
            Catch ex As Exception
                Log.GetInstance.AddLogItem($"Could not open '{fn}'.", LogItem.BeltadorEvents.FileOperationFailed, ex.Message, ex.StackTrace, LogLevel.Info)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The cached copy's LastWriteTime decides the outcome. Cached 10:00 and incoming 10:05 with
    ''' 200 bytes: the old copy goes to Backup and the new one becomes active. Incoming 10:05 with
    ''' 40 bytes and equal times both leave things unchanged unless this is a first run. Incoming
    ''' 09:55 asks the operator.
    ''' </summary>
    Public Sub Process(file As AlveZa.BeltaDorFile) Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.Process

        If file IsNot Nothing Then
            Try
                ' All three paths are resolved first, so a name that escapes its folder throws
                ' before anything is saved; the Catch below reports it.
                Dim activePath = PathInFolder(ACTIVE_FILE_PATH, file.Name)
                Dim backupPath = PathInFolder(BACKUP_FILE_PATH, file.Name)
                Dim remotePath = PathInFolder(REMOTE_FILE_PATH, file.Name)

                If loadedfiles.Keys.Contains(file.Name.ToUpper()) Then
                    Dim oldFile = loadedfiles(file.Name.ToUpper())

                    ' Files of 60 bytes or less are never taken as newer content here and fall
                    ' through to the Else branch.
                    If oldFile.LastWriteTime < file.LastWriteTime AndAlso file.Length > 60 Then
                        'New File in Remote is Newer and Has Content Push to HMI File System Move existing file to BACKUP
                        loadedfiles(file.Name.ToUpper()).Save(backupPath)

                        ' Same key as the other lookups; the second ToUpper changes nothing.
                        loadedfiles(file.Name.ToUpper().ToUpper()) = file

                        file.Save(activePath)
                        FileUpdate(file.Name.ToUpper())
                    Else
                        'New File in Remote is Different but is not newer then what was previously delivered maybe work offline from this sync.
                        If _firstRun Then
                            loadedfiles(file.Name.ToUpper()) = file
                            file.Save(activePath)
                            FileUpdate(file.Name.ToUpper())
                        ElseIf oldFile.LastWriteTime > file.LastWriteTime Then
                            'The Existing File is Newer than What Remote Expects to Have purge Remote Files

                            Dim frmw As New frmLocalFilePrompt
                            ' ContinueLocal_NoPush only stores the incoming copy in Remote,
                            ' leaving the cache and active file alone. PullRemote repeats the
                            ' newer-file path. ContinueLocal_WithPush sends the cached copy to the
                            ' engine on a background task. Any other result does nothing.
                            Select Case frmw.ShowPrompt($"{file.Name} local version newer than file from BeltaDorEngine.")
                                Case frmLocalFilePrompt.FilePromptResult.ContinueLocal_NoPush
                                    file.Save(remotePath)
                                Case frmLocalFilePrompt.FilePromptResult.PullRemote
                                    'Purge Local File Changes in Favor of the "Newer" file in Remote by pushing the Local File to Backup
                                    oldFile.Save(backupPath)
                                    loadedfiles(file.Name.ToUpper()) = file

                                    file.Save(activePath)
                                    FileUpdate(file.Name.ToUpper())
                                Case frmLocalFilePrompt.FilePromptResult.ContinueLocal_WithPush
                                    PushFile(oldFile)
                            End Select

                        End If
                    End If
                Else
                    'New File in Remote Add To LoadFiles
                    loadedfiles.Add(file.Name.ToUpper(), file)
                    file.Save(activePath)
                    FileUpdate(file.Name.ToUpper())
                End If
            Catch ex As Exception
                ' Failures surface both as an on-screen system message and as a log entry, and the
                ' method returns normally.
                TagHandler.GetInstance().SystemMessage($"Could not process file '{file.Name}'. With Message '{ex.Message}' @ File Handler Process.")
                Log.GetInstance.AddLogItem($"Could not process file '{file.Name}'.", LogItem.BeltadorEvents.FileOperationFailed, ex.Message, ex.StackTrace, LogLevel.Info)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Resolves name inside folder and rejects anything that lands outside it. With folder "C:\A\",
    ''' "B.xml" gives "C:\A\B.xml", while "..\x.xml" resolves to "C:\x.xml" and throws. The trailing
    ''' separator on baseFull keeps a sibling such as "C:\AB\" from passing the prefix test. Folder
    ''' is joined with &amp;, so it must already end in a separator, as all four path fields do.
    ''' </summary>
    Private Shared Function PathInFolder(folder As String, name As String) As String
        Dim baseFull = Path.GetFullPath(folder)
        If Not baseFull.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            baseFull &= Path.DirectorySeparatorChar
        End If
        Dim full = Path.GetFullPath(folder & name)
        If Not full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException($"File name '{name}' is outside of '{folder}'.")
        End If
        Return full
    End Function

    ''' <summary>
    ''' Files are processed one at a time on the caller's thread, so a prompt raised for one file
    ''' holds up the rest.
    ''' </summary>
    Public Sub Process(dir As AlveZa.BeltadorFileCollection) Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.Process
        For Each file As AlveZa.BeltaDorFile In dir
            Process(file)
        Next
    End Sub


    ''' <summary>
    ''' Checks the cache first, then the active folder on disk, caching what it finds. It returns
    ''' Nothing when the file is in neither place. Upper-casing the key makes lookups ignore the
    ''' caller's casing.
    ''' </summary>
    Public Function GetFile(name As String) As BeltaDorFile Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.GetFile

        If Not loadedfiles.Keys.Contains(name.ToUpper()) Then
            'Wasn't Found in Loaded Files; Try In Active Files.
            If File.Exists(Path.Combine(ACTIVE_FILE_PATH, name)) Then
                Dim f As New BeltaDorFile(Path.Combine(ACTIVE_FILE_PATH, name))
                loadedfiles.Add(name.ToUpper(), f)
            Else
                Return Nothing
            End If
        End If

        Return loadedfiles(name.ToUpper())
    End Function

    ''' <summary>
    ''' The engine log call is started without waiting for it. The file is requested again only when
    ''' the operator answers Yes, so a file that keeps failing is not refetched without consent.
    ''' </summary>
    Public Sub FileFailure(name As String, cause As String)
        ' Log
        Dim msg = $"HMI Failed to Process File Correctly, Local File was '{name}' Failure was '{cause}'."
        DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync(msg, LogItem.BeltadorEvents.FileOperationFailed)

        Dim preventSyncLoop = New PromptForm
        Dim syncLoopPrompt = preventSyncLoop.ShowPrompt($"Failed to Process File '{name}'.{vbNewLine}Would you like to try and pull the Engine Version?.", "File Processing Failure", PromptForm.PromptType.Yes_No, PromptForm.PromptThemes.Warning)
        If syncLoopPrompt.Result = DialogResult.Yes Then
            RequestSpecificFile(name)
        End If
    End Sub

    Public Sub RequestAllHMIFiles() Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.RequestAllHMIFiles

        ' Each request starts its own task, so downloads run concurrently and can finish in any
        ' order.
        For Each filename In RefreshFileList
            RequestSpecificFile(filename)
        Next

    End Sub

    ''' <summary>
    ''' The file is fetched with a GET whose Path query is the engine's configuration-data token
    ''' followed by name. The whole response string goes to the connection handler as a packet.
    ''' Errors here only reach the system message, not the log.
    ''' </summary>
    Public Sub RequestSpecificFile(name As String) Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.RequestSpecificFile
        'Create Thread 
        Dim dothis As New Task(Sub()
                                   Using WC As New WebClient() With {.Encoding = System.Text.Encoding.UTF8}
                                       Try
                                           Dim uri As New Uri(System.Uri.EscapeUriString($"http://{DSEConnectionHandler.getInstance("localhost", 19336).Host}:{DSEConnectionHandler.getInstance("localhost", 19336).Port}/GetFile?Path=%%SPECIAL::CONFIGURATIONDATAPATH%%{name}"))
                                           Dim result As String = WC.DownloadString(uri)
                                           DSEConnectionHandler.getInstance("localhost", 19336).ProcessRecievedPacket(result)
                                       Catch ex As Exception
                                           TagHandler.GetInstance.SystemMessage($"Failed to Retrieve File '{name}', Ex: {ex.Message} @ File Handler Request File.")
                                       End Try
                                   End Using
                               End Sub)
        'Start Thread
        dothis.Start()
    End Sub


    ''' <summary>
    ''' The key is the upper-cased, trimmed name, and a name not in the cache is ignored silently.
    ''' The whole file is serialized to Base64 and sent in the PutFile query string, and the
    ''' engine's reply is processed as a packet.
    ''' </summary>
    Public Sub PushFile(name As String)
        If loadedfiles.Keys.Contains(name.ToUpper.Trim) Then
            ' During exit the push runs inline, because thread-pool tasks are background work that
            ' ends with the process and could be cut off.
            If frmMainScreen.getInstance.ExitCalled Then
                Try
                    Dim xmlLocalFileData As New DataSet
                    xmlLocalFileData.ReadBeltadorEngineXML(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port,
                                                          $"/PutFile?File={DSEGlobal.Functions.SerializeToBase64(loadedfiles(name.ToUpper().Trim))}", 0)

                    DSEConnectionHandler.getInstance("localhost", 19336).ProcessRecievedPacket(xmlLocalFileData.GetXml)
                Catch ex As Exception
                    TagHandler.GetInstance.SystemMessage($"Failed to Push File '{name}', Ex: {ex.Message} @ File Handler Push File.")
                End Try
            Else
                Dim dothis As New Task(Sub()
                                           Try
                                               Dim xmlLocalFileData As New DataSet
                                               xmlLocalFileData.ReadBeltadorEngineXML(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port,
                                                                                      $"/PutFile?File={DSEGlobal.Functions.SerializeToBase64(loadedfiles(name.ToUpper().Trim))}", 0)

                                               DSEConnectionHandler.getInstance("localhost", 19336).ProcessRecievedPacket(xmlLocalFileData.GetXml)

                                           Catch ex As Exception
                                               TagHandler.GetInstance.SystemMessage($"Failed to Push File '{name}', Ex: {ex.Message} @ File Handler Push File.")
                                           End Try
                                       End Sub)

                dothis.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pushes the given object rather than the cached entry, and always does so on a background
    ''' task.
    ''' </summary>
    Public Sub PushFile(file As BeltaDorFile)
        Dim dothis As New Task(Sub()
                                   Try
                                       Dim xmlLocalFileData As New DataSet
                                       xmlLocalFileData.ReadBeltadorEngineXML(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port,
                                                                              $"/PutFile?File={DSEGlobal.Functions.SerializeToBase64(file)}", 0)

                                       DSEConnectionHandler.getInstance("localhost", 19336).ProcessRecievedPacket(xmlLocalFileData.GetXml)

                                   Catch ex As Exception
                                       TagHandler.GetInstance.SystemMessage($"Failed to Push File '{file.Name}', Ex: {ex.Message} @ File Handler Push File.")
                                   End Try
                               End Sub)
        dothis.Start()
    End Sub


    ''' <summary>
    ''' Starts one concurrent push task per cached file.
    ''' </summary>
    Public Sub PushAllFiles()
        For Each f In loadedfiles.Values
            PushFile(f)
        Next
    End Sub

    ''' <summary>
    ''' Steps run in order: resolve both paths, back up the cached version, write, reset the write
    ''' time, re-cache from disk, then push. A bad name therefore throws before any file is touched.
    ''' </summary>
    Public Sub WriteFile(filename As String, content As String) Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.WriteFile
        Dim activePath = PathInFolder(ACTIVE_FILE_PATH, filename)
        Dim backupPath = PathInFolder(BACKUP_FILE_PATH, filename)
        'Backup Current File
        If loadedfiles.Keys.Contains(filename.ToUpper) Then
            loadedfiles(filename.ToUpper).Save(backupPath)
        End If
        'Write New Content
        File.WriteAllText(activePath, content)
        ' The engine's copy gets this time through File.SetLastWriteTime (BeltaDorFile.Save), which
        ' under Mono keeps whole microseconds only: the local copy's time is set the same way, so a
        ' restart finds both equal.
        File.SetLastWriteTimeUtc(activePath, File.GetLastWriteTimeUtc(activePath))
        'Reload 
        If Not loadedfiles.Keys.Contains(filename.ToUpper) Then
            ' Building the entry from disk makes the cached LastWriteTime match the written file,
            ' which Process later compares against incoming copies.
            loadedfiles.Add(filename.ToUpper, New BeltaDorFile(activePath))
        Else
            loadedfiles(filename.ToUpper) = New BeltaDorFile(activePath)
        End If

        Try
            PushFile(filename.ToUpper)
        Catch ex As Exception
            TagHandler.GetInstance().SystemMessage($"Could not push file '{filename}'. With Message '{ex.Message}' @ File Handler Write File.")
            Log.GetInstance.AddLogItem($"Could not push file '{filename}'.", LogItem.BeltadorEvents.FileOperationFailed, ex.Message, ex.StackTrace, LogLevel.Info)
        End Try

    End Sub
    ''' <summary>
    ''' Same steps and order as the text overload, writing raw bytes instead.
    ''' </summary>
    Public Sub WriteFile(filename As String, content As Byte()) Implements MeldeNor.SnifferTests.Ui.Utilities.IFileHandler.WriteFile
        Dim activePath = PathInFolder(ACTIVE_FILE_PATH, filename)
        Dim backupPath = PathInFolder(BACKUP_FILE_PATH, filename)
        'Backup Current File
        If loadedfiles.Keys.Contains(filename.ToUpper) Then
            loadedfiles(filename.ToUpper).Save(backupPath)
        End If
        'Write New Content
        File.WriteAllBytes(activePath, content)
        ' Same write-time reset as the text overload, so the local and engine copies compare
        ' equal.
        File.SetLastWriteTimeUtc(activePath, File.GetLastWriteTimeUtc(activePath))
        'Reload 
        If Not loadedfiles.Keys.Contains(filename.ToUpper) Then
            loadedfiles.Add(filename.ToUpper, New BeltaDorFile(activePath))
        Else
            loadedfiles(filename.ToUpper) = New BeltaDorFile(activePath)
        End If
        Try
            PushFile(filename.ToUpper)
        Catch ex As Exception
            TagHandler.GetInstance().SystemMessage($"Could not push file '{filename}'. With Message '{ex.Message}' @ File Handler Write File.")
            Log.GetInstance.AddLogItem($"Could not push file '{filename}'.", LogItem.BeltadorEvents.FileOperationFailed, ex.Message, ex.StackTrace, LogLevel.Info)
        End Try
    End Sub

    ''' <summary>
    ''' Callers pass upper-cased names, and the Case labels are upper-cased literals, so matching
    ''' ignores case. CurrentScreen is re-assigned when the updated file is the one on display, but
    ''' only once ManualOperationHandler reports Ready. Any exception goes to FileFailure, which may
    ''' prompt the operator to pull the engine copy.
    ''' </summary>
    Private Sub FileUpdate(name As String)
        'Active File Update Has Been Verified Do the Latest Write / Delivery
        Try
            Dim currScreen = frmMainScreen.getInstance.CurrentScreen.ToUpper
            If name.ToUpper = currScreen AndAlso ManualOperationHandler.getInstance().Ready Then
                frmMainScreen.getInstance.CurrentScreen = name
            End If

            Select Case name.ToUpper
                Case "ScannerConfig.xml".ToUpper
                    TagHandler.GetInstance().ScannerConfigChanged = True
                Case "ManualOperation.xml".ToUpper, "IdLookups.xml".ToUpper
                    ManualOperationHandler.getInstance().LoadFiles()

                    If ManualOperationHandler.getInstance().Ready Then
                        frmMainScreen.getInstance.CurrentScreen = frmMainScreen.getInstance.CurrentScreen
                    End If
                Case "HMI_Settings.xml".ToUpper
                    Dim Settings = New DataSet
                    ' Reads the copy Process has just cached; if the data has no "HMISettings"
                    ' table, Tables returns Nothing and that is passed on.
                    Settings.ReadXml(New MemoryStream(GetFile(name).FileBytes))
                    frmMainScreen.getInstance.LoadHMISettings(Settings.Tables("HMISettings"))
                Case "Customizations.xml".ToUpper
                    frmMainScreen.getInstance.ReprocessCustomizations()
                Case "AnalogCalibration.xml".ToUpper
                    frmMainScreen.getInstance.ReprocessAnalogCalibration()
                Case "FluidCalibration.xml".ToUpper
                    frmMainScreen.getInstance.ReprocessFluidCalibration()
                Case "ENVIRONMENT.xml".ToUpper
                    frmMainScreen.getInstance.ReprocessEnvironmentItems()
                Case "BELTADORTABLEANNOTATIONS.XML".ToUpper
                    frmMainScreen.getInstance.ReprocessTableAnnotations()
            End Select
        Catch ex As Exception
            ' getInstance returns this same singleton, so the call runs on the current instance.
            FileHandler.getInstance.FileFailure(name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Duplicates are detected ignoring case under the current culture, and the first spelling
    ''' added is the one kept.
    ''' </summary>
    Public Sub AddFileToRefreshList(name As String)
        If Not RefreshFileList.Contains(name, StringComparer.CurrentCultureIgnoreCase) Then
            RefreshFileList.Add(name)
        End If
    End Sub
End Class
