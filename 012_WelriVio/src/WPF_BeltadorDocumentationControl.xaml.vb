' Lists the documents in a remote documentation folder, keeps downloaded copies in a local cache
' folder for each host and port, and shows a note for each file taken from a remote Notes.xml.
' Call SetHost first, then Load_Data. Load_Data runs RefreshDirectoryList on a worker thread, and
' that method builds BeltadorDocumentObject rows on the UI thread and binds them to the grid.
' Downloading, opening, deleting, uploading and editing notes all go through the same host and
' port, and most of them finish by raising RequestRefresh, which reloads the list. Progress
' messages are queued to the dispatcher, so any thread can post them.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports BeltadorData
Imports AlveZa
Imports WelriVio.modWPFGlobals

Public Class WPF_BeltadorDocumentationControl
    Inherits UserControl

#Region "Variable Declarations"
    ''' <summary>
    ''' The port and host build every request URL and also the local cache folder name; SetHost
    ''' replaces both.
    ''' </summary>
    Private iPort As Integer = 19336
    Private sHost As String = "localhost"
    ''' <summary>
    ''' The path is sent to the server exactly as written, placeholder token included; this code
    ''' never expands it.
    ''' </summary>
    Private RemoteDocumentDirectory As String = "%%SPECIAL::CONFIGURATIONDATAPATH%%Documentation\"
    ''' <summary>
    ''' This is built once from RemoteDocumentDirectory when the field is initialised, so it stays
    ''' correct only while that directory is never reassigned.
    ''' </summary>
    Private NoteFilePath As String = RemoteDocumentDirectory & "Notes.xml"
    Private ReadOnly Property LocalDocumentDirectory As String
        Get
            ' Reads sHost and iPort on every call, so a SetHost call moves the cache too. For
            ' example, "localhost" and 19336 give a folder segment "localhost_19336".
            Return AppDomain.CurrentDomain.BaseDirectory & "\Files\" & sHost & "_" & iPort & "\Documentation\"
        End Get
    End Property
    ''' <summary>
    ''' Holds the local cache files keyed by file name. It is rebuilt on each refresh and compared
    ''' against the remote listing to pick Download or Open.
    ''' </summary>
    Private LocalDirFiles As New Dictionary(Of String, BeltadorFileInfo)
    Private sLabelText As String = "Documentation"
    ''' <summary>
    ''' This list instance is bound to the grid. It is only cleared and refilled inside the
    ''' dispatcher call in RefreshDirectoryList.
    ''' </summary>
    Private files As New List(Of BeltadorDocumentObject)
    ''' <summary>
    ''' Holds the notes table. Nothing means it has not been loaded yet, and GetNotesForFile then
    ''' downloads it.
    ''' </summary>
    Private NoteDS As DataSet = Nothing
    ''' <summary>
    ''' Caches one icon bitmap per extension for the lifetime of the control, so the temporary file
    ''' for an extension is created only once.
    ''' </summary>
    Private IconDict As New Dictionary(Of String, Bitmap)
#End Region

    ''' <summary>
    ''' One row in the documentation grid. Only LocalOlder raises change notifications; changes to
    ''' the other properties show only after Me_RefreshScreen rebinds the grid.
    ''' </summary>
    Public Class BeltadorDocumentObject
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Private bsIcon As BitmapSource
        Private sNotes As String
        Private sName As String
        Private sFullPath As String
        Private sExtention As String
        ''' <summary>
        ''' Starts True, so a remote file with no local copy, or an older one, shows "Download".
        ''' </summary>
        Private bLocalOlder As Boolean = True

        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Checks if a property already matches a desired value.  Sets the property and
        ''' notifies listeners only when necessary.
        ''' </summary>
        Protected Function SetField(Of T)(ByRef field As T, ByVal value As T,
    <CallerMemberName> Optional ByVal propertyName As String = Nothing) As Boolean
            ' When the value is unchanged it returns False and raises no event.
            If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
            field = value
            OnPropertyChanged(propertyName)
            Return True
        End Function

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal value As String)
                sName = value
            End Set
        End Property

        Public Property LocalOlder As Boolean
            Get
                Return bLocalOlder
            End Get
            Set(ByVal value As Boolean)
                ' Notifies "ButtonText" instead of "LocalOlder", because the bound button caption
                ' is what depends on this flag.
                SetField(bLocalOlder, value, "ButtonText")
            End Set
        End Property

        Public ReadOnly Property ButtonText As String
            Get
                If bLocalOlder Then
                    Return "Download"
                Else
                    Return "Open"
                End If
            End Get
        End Property

        Public Property FullPath() As String
            Get
                Return sFullPath
            End Get
            Set(ByVal value As String)
                sFullPath = value
            End Set
        End Property

        Public Property Extention() As String
            Get
                Return sExtention
            End Get
            Set(ByVal value As String)
                sExtention = value
            End Set
        End Property

        Public Property Notes() As String
            Get
                Return sNotes
            End Get
            Set(ByVal value As String)
                sNotes = value
            End Set
        End Property

        Public Property Icon() As BitmapSource
            Get
                Return bsIcon
            End Get
            Set(ByVal value As BitmapSource)
                bsIcon = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Also relabels the control. Both the remote URLs and LocalDocumentDirectory read these
    ''' fields, so call this before Load_Data.
    ''' </summary>
    Public Sub SetHost(ByVal h As String, ByVal p As Integer)
        sHost = h
        iPort = p
        LabelText = sHost
    End Sub

    ''' <summary>
    ''' Sets and gets the Label Text
    ''' </summary>
    Public Property LabelText() As String
        Get
            Return sLabelText
        End Get
        Set(ByVal value As String)
            ' The setter stores the prefixed text, so setting "srv" makes the getter return
            ' "Documentation for srv".
            sLabelText = "Documentation for " & value
            DocumentationLabel.Content = sLabelText
        End Set
    End Property

    ''' <summary>
    ''' This form is a standalone control, but many functions from the main form
    ''' need to be accessed via parent form functions. This sets and gets the
    ''' parent form so it can be accessed.
    ''' </summary>
    Public Property ParentForm() As Windows.Forms.Form
        Get
            ' This form is passed to the permission check in Button_Click_1.
            Return pForm
        End Get
        Set(ByVal value As Windows.Forms.Form)
            pForm = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Runs off the UI thread, from Load_Data or from a RequestRefresh handler. It fetches the
    ''' remote listing and reads the local cache on the calling thread, and only touches the bound
    ''' list inside Dispatcher.Invoke.
    ''' </summary>
    Private Sub RefreshDirectoryList()
        ' Clearing the notes here makes the first GetNotesForFile call below download Notes.xml
        ' again, so edits made elsewhere appear.
        NoteDS = Nothing
        'Get Directory Info
        Dim ResponseDS As New DataSet
        UpdateProgressBar("Requesting Directory Info...", 10)
        Dim DirectoryInfoURI As String = "http://" & sHost & ":" & iPort & "/GETDIRECTORYINFO?PATH=" & RemoteDocumentDirectory
        ' Loading the envelope schema first fixes the Response columns and their types before the
        ' XML arrives. ReadXml below then fetches the listing from the URL.
        ResponseDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ResponseDS.ReadXml(DirectoryInfoURI)
        ' The directory listing is a Base64 payload in the ObjectData column of the first row of
        ' the first table.
        Dim ResponseFileInfo As BeltadorDirectoryInfo = [Global].Functions.DeserializeFromBase64(ResponseDS.Tables(0).Rows(0).Item("OBJECTDATA"))
        Dim localDirectoryInfo As New BeltadorDirectoryInfo(LocalDocumentDirectory, False)
        LocalDirFiles = New Dictionary(Of String, BeltadorFileInfo)
        If localDirectoryInfo.GetFiles IsNot Nothing Then
            For Each lFile As BeltadorFileInfo In localDirectoryInfo.GetFiles
                ' Dictionary.Add throws if two local files have the same name.
                LocalDirFiles.Add(lFile.Name, lFile)
            Next
        End If

        UpdateProgressBar("Populating Directory Info...", 10)
        Try
            ' Invoke blocks until the lambda finishes on the UI thread. An exception thrown inside
            ' it is rethrown here and shown by the Catch below.
            DocumentationDataGrid.Dispatcher.Invoke(
            Sub()
                files.Clear()
                For Each lf As BeltadorFileInfo In ResponseFileInfo.GetFiles
                    ' Notes.xml holds the per-file notes, not a document, so it is skipped
                    ' whatever its letter case.
                    If lf.Name.ToUpper <> "Notes.xml".ToUpper Then
                        Dim ddo As New BeltadorDocumentObject
                        ddo.FullPath = lf.FullName
                        ddo.Extention = lf.Extension
                        ddo.Name = lf.Name
                        ddo.Icon = ConvertBitmapToBitmapSource(GetIcon(lf.Extension))
                        ' Inside the Invoke, the first call here downloads the notes on the UI
                        ' thread.
                        ddo.Notes = GetNotesForFile(lf.Name)
                        If LocalDirFiles.Keys.Contains(lf.Name) Then
                            Dim localwrite As Date = LocalDirFiles(lf.Name).LastWriteTime
                            Dim remotewrite As Date = lf.LastWriteTime
                            ' Example: a local copy at 10:00:05 and a remote file at 10:00:00
                            ' gives +5 s, so the row shows Open. Equal times also give Open. A
                            ' local copy at 09:59:00 gives a negative value, so the row stays at
                            ' Download.
                            Dim timediff As TimeSpan = localwrite.Subtract(remotewrite)
                            If Not timediff.TotalSeconds < 0 Then
                                ddo.LocalOlder = False
                            End If
                        End If

                        files.Add(ddo)
                    End If
                Next
                ' Raised inside the Invoke, so Me_RefreshScreen rebinds the grid on the UI thread
                ' after the list is complete.
                RaiseEvent RefreshScreen()
            End Sub)
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
        UpdateProgressBar("Directory Info Finished Loading", 10, True)
    End Sub

    Private Sub Me_RefreshScreen() Handles Me.RefreshScreen
        ' List(Of T) sends no change notifications, so ItemsSource is cleared first to force the
        ' grid to re-read the same list instance.
        DocumentationDataGrid.ItemsSource = Nothing
        DocumentationDataGrid.ItemsSource = files
    End Sub

    ''' <summary>
    ''' Gets the shell's icon for an extension by writing an empty temporary file with that
    ''' extension and reading its associated icon. The result is cached in IconDict.
    ''' </summary>
    Private Function GetIcon(ByVal sExtension As String) As System.Drawing.Bitmap
        Dim iIcon As Icon = System.Drawing.SystemIcons.WinLogo
        Dim bmpIcon As Bitmap = Nothing
        If IconDict.Keys.Contains(sExtension) Then
            bmpIcon = IconDict(sExtension)
        Else
            If Not Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "Garbage\") Then
                Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "Garbage")
            End If
            Dim CreatedFile As String = AppDomain.CurrentDomain.BaseDirectory & "Garbage\TempFile." & sExtension
            System.IO.File.WriteAllText(CreatedFile, "")
            bmpIcon = System.Drawing.Icon.ExtractAssociatedIcon(CreatedFile).ToBitmap
            IconDict.Add(sExtension, bmpIcon)
            'Clean Up
            System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                              System.Threading.Thread.Sleep(3000)
                                                              Try
                                                                  File.Delete(CreatedFile)
                                                              Catch
                                                              End Try
                                                          End Sub)
        End If

        Return bmpIcon
    End Function

    ''' <summary>
    ''' Wraps a GDI bitmap handle as a WPF BitmapSource at the bitmap's own size.
    ''' </summary>
    Private Function ConvertBitmapToSource(ByVal source As Bitmap) As Object
        Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(source.GetHbitmap(), IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
    End Function

    ''' <summary>
    ''' Returns an empty string when the notes have no Notes table, which happens when the download
    ''' status was not success, or when no row matches. Otherwise it returns the first match.
    ''' </summary>
    Private Function GetNotesForFile(ByVal sFileName As String) As String
        Dim sNote As String = ""
        If NoteDS Is Nothing Then
            NoteDS = New DataSet
            PopulateNoteDS()
        End If
        If Not NoteDS.Tables.Contains("Notes") Then Return sNote
        ' Single quotes are doubled for the DataTable filter syntax. For example, it's.pdf becomes
        ' FileName='it''s.pdf'.
        Dim results() As DataRow = NoteDS.Tables("Notes").Select("FileName='" & Replace(sFileName, "'", "''") & "'")
        If results.Length Then
            sNote = results(0).Item("Note").ToString
        End If
        Return sNote
    End Function

    ''' <summary>
    ''' Downloads Notes.xml through the GetFile endpoint. The reply envelope carries a Base64
    ''' BeltaDorFile whose bytes are the notes XML. If the status is anything other than 1, NoteDS
    ''' is left with no tables.
    ''' </summary>
    Private Sub PopulateNoteDS()
        Dim wc As New WebClient
        UpdateProgressBar("Requesting Note Info...", 10)
        Dim bsFileStream() As Byte = wc.DownloadData("http://" & sHost & ":" & iPort & "/GetFile?Path=" & NoteFilePath)
        'convert it to a string, by reading it to a memory stream
        Dim ds As New DataSet
        ds.ReadXml(New StreamReader(New MemoryStream(bsFileStream)))
        Dim iReturnCode As Double = ds.Tables("Response").Rows(0).Item("ResponseStatus").ToString
        If iReturnCode = 1 Then 'Success
            Dim serialstring As String = ds.Tables("Response").Rows(0).Item("ObjectData")
            Dim remoteFile As BeltaDorFile = [Global].Functions.DeserializeFromBase64(serialstring)
            ' The schema creates the Notes table with FileName and Note string columns, so the
            ' table exists even when the file has no rows.
            NoteDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""NewDataSet"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Notes"">          <xs:complexType>            <xs:sequence>              <xs:element name=""FileName"" type=""xs:string"" />              <xs:element name=""Note"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            NoteDS.ReadXml(New MemoryStream(remoteFile.FileBytes))
        End If
        UpdateProgressBar("Retrieved Note Info...", 10)
    End Sub

    ''' <summary>
    ''' Downloads first when the local copy is missing or older, then opens it. A failed download
    ''' leaves LocalOlder True, so nothing is opened. Everything runs on the UI thread.
    ''' </summary>
    Private Sub DownloadOpenDocument(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim docobj As BeltadorDocumentObject = DocumentationDataGrid.SelectedItem
        If docobj Is Nothing Then Exit Sub
        If docobj.LocalOlder Then
            If DownloadRemoteFile(docobj.Name) Then
                docobj.LocalOlder = False
            End If
        End If
        If Not docobj.LocalOlder Then
            OpenLocalFile(docobj.Name)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only after the file is written into the cache folder; WriteAllBytes overwrites
    ''' an older copy. The new local write time is normally later than the remote one, so the next
    ''' refresh shows Open.
    ''' </summary>
    Private Function DownloadRemoteFile(ByVal remotefilename As String) As Boolean
        Dim wc As New WebClient
        UpdateProgressBar("Requesting File: " & remotefilename & " ...", 10)
        Dim bsFileStream() As Byte = wc.DownloadData("http://" & sHost & ":" & iPort & "/GetFile?Path=" & RemoteDocumentDirectory & remotefilename)
        'convert it to a string, by reading it to a memory stream
        Dim ds As New DataSet
        ds.ReadXml(New StreamReader(New MemoryStream(bsFileStream)))
        Dim iReturnCode As String = ds.Tables("Response").Rows(0).Item("ResponseStatus").ToString
        UpdateProgressBar("Recieved Response for File: " & remotefilename & " ...", 10)
        If iReturnCode = 1 Then 'Success
            Dim serialstring As String = ds.Tables("Response").Rows(0).Item("ObjectData")
            Dim remoteFile As BeltaDorFile = [Global].Functions.DeserializeFromBase64(serialstring)
            UpdateProgressBar("Saving File: " & remotefilename & " Locally...", 10)
            File.WriteAllBytes(Path.Combine(LocalDocumentDirectory, remotefilename), remoteFile.FileBytes)
            UpdateProgressBar("File: " & remotefilename & " Successfully Saved.", 10, True)
        Else
            ' On failure it looks for characters that are special in XML, to give a more specific
            ' message.
            If HasEscapeCharacters(remotefilename) Then
                UpdateProgressBar($"File contains invalid character, one of: {"'"}   {"&"}   {">"}   {"<"}   {ControlChars.Quote}", 10, True)
            Else
                UpdateProgressBar("Failed to retrive File: " & remotefilename & " ...", 10, True)
            End If
            Return False
        End If
        Return True
    End Function

    Private Function HasEscapeCharacters(ByVal file As String) As Boolean
        ' Example: "a&b.pdf" has '&' at index 1, so the result is True.
        Return file.IndexOfAny({"'"c, "&"c, ">"c, "<"c, ControlChars.Quote}) >= 0
    End Function

    Private Sub OpenLocalFile(ByVal localfilename As String)
        UpdateProgressBar("Opening File: " & localfilename & " ...", 10)
        ' Opens the cached file with its associated application. Passing -1 below moves the bar
        ' back by one.
        Process.Start(IO.Path.Combine(LocalDocumentDirectory, localfilename))
        UpdateProgressBar("File  Opened Successfully.", -1)
    End Sub

    Public Event RefreshScreen()
    ''' <summary>
    ''' Private so that only this control raises it. It is raised from pool threads, and its handler
    ''' runs on the raising thread.
    ''' </summary>
    Private Event RequestRefresh()

    ''' <summary>
    ''' Can be called from any thread without blocking. The bar is capped at 100, for example 95
    ''' plus 10 gives 100, and done resets it to 0 after the text is set.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal message As String, ByVal increase As Integer, Optional ByVal done As Boolean = False)
        ProgressBarGrid.Dispatcher.InvokeAsync(
        Sub()
            MyProgressText.Text = message
            MyProgressBar.Maximum = 100
            If MyProgressBar.Value + increase >= 100 Then
                MyProgressBar.Value = 100
            Else
                MyProgressBar.Value += increase
            End If
            If done Then MyProgressBar.Value = 0
        End Sub)
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        'Open Note Edit Box
        Dim docobj As BeltadorDocumentObject = DocumentationDataGrid.SelectedItem
        If docobj Is Nothing Then Exit Sub
        ' Passes the selected file name and its current note to listeners. UpdateNote accepts the
        ' edited text back.
        RaiseEvent OpenNoteUpdateDialog(docobj.Name, docobj.Notes)
    End Sub

    Public Event OpenNoteUpdateDialog(ByVal filename As String, ByVal currentnotes As String)
    Public Event OpenDocumentationUpdateDialog()
    Private pForm As Windows.Forms.Form = Nothing
    ''' <summary>
    ''' Updates the first matching note row or adds a new one, creating the dataset and table schema
    ''' if needed. It then writes the whole set to the local Notes.xml and uploads it, which also
    ''' triggers a refresh.
    ''' </summary>
    Public Sub UpdateNote(ByVal filename As String, ByVal fullnote As String)
        Dim results() As DataRow = Nothing
        ' Tables("Notes") returns Nothing when the table is absent, so both checks are needed
        ' before Select.
        If NoteDS IsNot Nothing AndAlso NoteDS.Tables("Notes") IsNot Nothing Then
            results = NoteDS.Tables("Notes").Select("FileName='" & Replace(filename, "'", "''") & "'")
        End If
        If results IsNot Nothing AndAlso results.Length Then
            results(0).SetField("Note", fullnote)
        Else
            If NoteDS Is Nothing Then NoteDS = New DataSet
            If Not NoteDS.Tables.Contains("Notes") Then
                NoteDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""NewDataSet"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Notes"">          <xs:complexType>            <xs:sequence>              <xs:element name=""FileName"" type=""xs:string"" />              <xs:element name=""Note"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            End If
            ' Reached when there is no existing row, or when the notes were never loaded.
            Dim nr As DataRow = NoteDS.Tables("Notes").NewRow
            nr.SetField("FileName", filename)
            nr.SetField("Note", fullnote)
            NoteDS.Tables("Notes").Rows.Add(nr)
        End If
        Dim notefile As String = Path.Combine(LocalDocumentDirectory, "Notes.xml")
        NoteDS.WriteXml(notefile)
        PushDocumentFile(notefile)
    End Sub

    ''' <summary>
    ''' Sends RemoveFile on a pool thread. A reply without an exception triggers a refresh; any
    ''' exception only shows a failure message.
    ''' </summary>
    Private Sub DeleteSelected(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim docobj As BeltadorDocumentObject = DocumentationDataGrid.SelectedItem
        If docobj Is Nothing Then Exit Sub
        ' docobj is captured by the lambda, so the deletion uses the row selected at click time.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                          Try
                                                              Dim wc As New WebClient
                                                              Dim bsFileStream() As Byte = wc.DownloadData("http://" & sHost & ":" & iPort & "/RemoveFile?PATH=" & RemoteDocumentDirectory & docobj.Name)
                                                              'convert it to a string, by reading it to a memory stream
                                                              Dim ds As New DataSet
                                                              ds.ReadXml(New StreamReader(New MemoryStream(bsFileStream)))
                                                              Dim iReturnCode As Double = ds.Tables("Response").Rows(0).Item("ResponseStatus").ToString
                                                              RaiseEvent RequestRefresh()
                                                          Catch ex As Exception
                                                              UpdateProgressBar("Failed to remove File: " & docobj.Name & " ...", 10, True)
                                                          End Try
                                                      End Sub)
    End Sub

    ''' <summary>
    ''' Each selected file is uploaded on its own pool work item. Uploads can run at the same time,
    ''' and each one triggers its own refresh.
    ''' </summary>
    Private Sub PromptUploadNewDocument(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        ofd.Multiselect = True
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each filestring As String In ofd.FileNames
                ' Copies the loop value so each lambda holds its own path.
                Dim f As String = filestring
                System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                                  PushDocumentFile(f)
                                                              End Sub)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Serializes the whole file to Base64, puts it in the query of a GET request line written
    ''' directly to a TCP socket, then reads until the reply parses as XML. It always closes the
    ''' client and raises RequestRefresh, even after a failure.
    ''' </summary>
    Private Sub PushDocumentFile(ByVal path As String)
        Dim Response As String
        Dim TC As TcpClient = Nothing
        Try
            UpdateProgressBar("Opening Connection to Upload File...", 10)
            Dim wc As New WebClient
            Dim DocStr As String = [Global].Functions.SerializeToBase64(New BeltaDorFile(path))
            TC = New TcpClient(sHost, iPort)
            UpdateProgressBar("Connection Opened Successfully...", 10)
            Dim ns As NetworkStream = TC.GetStream
            UpdateProgressBar("Building Command to Upload File...", 10)
            ' The request line is "GET", the escaped path with the file data and target directory,
            ' a space, and two CRLFs.
            Dim CommandString As String = "GET " & [Global].Functions.DataservEscapeUriString("/PutFile?File=" & DocStr & "&Path=" & RemoteDocumentDirectory) & " " & vbCrLf & vbCrLf
            UpdateProgressBar("Converting to Byte Array...", 10)
            Dim WriteBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(CommandString)
            UpdateProgressBar("Writing File to Remote...", 10)
            ns.Write(WriteBytes, 0, WriteBytes.Length)
            UpdateProgressBar("Finished Writing to Remote...", 10)
            ' In VB the upper bound is 1300000, so the buffer holds 1,300,001 bytes.
            Dim ResponseBytes(1300000) As Byte
            Dim responsesize As Integer = 0
            Dim ResponseDS As New DataSet
            Do
                ' Appends each read after the bytes already received, so Response is always the
                ' whole reply so far.
                Dim bytesread As Integer = ns.Read(ResponseBytes, responsesize, ResponseBytes.Length - responsesize)
                responsesize += bytesread
                Response = System.Text.Encoding.UTF8.GetString(ResponseBytes, 0, responsesize)
                Try
                    ResponseDS = New DataSet
                    ResponseDS.ReadXml(New StringReader(Response))
                    Exit Do
                Catch xex As System.Xml.XmlException When bytesread > 0 AndAlso responsesize < ResponseBytes.Length
                End Try
            Loop
            ' Status 1 means success. Any other value is reported as a failure and shown in a
            ' message box.
            Dim iResponseStatus As Double = ResponseDS.Tables("Response").Rows(0).Item("ResponseStatus").ToString
            If iResponseStatus = 1 Then
                UpdateProgressBar("Upload Successful.", 10, True)
            Else
                UpdateProgressBar("Upload Failed, Please Try Again.", 10, True)
                MsgBox("Upload Failed, Please Try Again.", MsgBoxStyle.Critical)
            End If
            ns.Close()
        Catch ex As Exception
            UpdateProgressBar("Upload Failed!", 10, True)
        Finally
            If TC IsNot Nothing Then TC.Close()
        End Try
        RaiseEvent RequestRefresh()
    End Sub

    ''' <summary>
    ''' Runs RefreshDirectoryList on the thread that raised the event and shows any error, so a
    ''' failure on a pool thread does not escape unhandled.
    ''' </summary>
    Private Sub HandleRequestRefresh() Handles Me.RequestRefresh
        Try
            RefreshDirectoryList()
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the cache folder before listing it, then runs the refresh on a worker thread so the
    ''' UI stays responsive. Call it after SetHost.
    ''' </summary>
    Public Async Sub Load_Data()
        If Not Directory.Exists(LocalDocumentDirectory) Then
            Directory.CreateDirectory(LocalDocumentDirectory)
        End If
        Try
            Await Task.Run(AddressOf RefreshDirectoryList)
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
    End Sub

    Private Async Sub Button_Click_1(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Points the shared SecurityManager instance at this control's host and port in remote
        ' mode before asking for permission.
        Dim sm As TormeMex.SecurityManager = TormeMex.SecurityManager.getInstance()
        sm.RemoteHost = sHost
        sm.RemotePort = iPort
        sm.Mode = TormeMex.SecurityManager.Location_Mode.Remote
        ' With "UpdateDocumentation" permission, the upload button and the grid column at index 4
        ' become visible. Nothing here hides them again.
        If Await MeldeNor.LoginScreen.HasPermissions("UpdateDocumentation", pForm) Then
            UploadButton.Visibility = System.Windows.Visibility.Visible
            DocumentationDataGrid.Columns(4).Visibility = System.Windows.Visibility.Visible
        End If
    End Sub
End Class
