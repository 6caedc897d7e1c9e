' Connects the upload window's commands to a shared FileUploadModel. Dropped files, dialog picks
' and removals all edit the model's UploadFiles list under UploadFilesLock, and Upload asks the
' model to send every staged file. Browse asks the view to show a dialog, and the view's
' FilesFromUser_Selected event comes back through the WithEvents field into the same add path.
' OnClosing offers to upload pending files first. While uploads run it returns False and starts a
' poll that raises CloseRequested once the model reports they have finished; otherwise it returns
' the model's acknowledge result.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Public Class FileUploadViewModel
    Implements INotifyPropertyChanged, IClosableViewModel
    Private _fum As FileUploadModel
    ''' <summary>
    ''' WithEvents is what lets the Handles clause below subscribe to this view's selection event.
    ''' </summary>
    Private WithEvents _fuv As FileUploadView

    Private _DropCommand, _DragCommand As ICommand
    Private _BrowseClickCommand As ICommand
    Private _UploadClickCommand As ICommand
    Private _DoneClickCommand As ICommand
    Private _RemoveFileToUpload As ICommand
    ''' <summary>
    ''' The model is assigned through its property so PropertyChanged fires. Every command is
    ''' created here, so bindings must read them after construction.
    ''' </summary>
    Public Sub New(ByVal fum As FileUploadModel, ByVal fuv As FileUploadView)
        FileUploadModel = fum
        _fuv = fuv

        File_Drop = New RelayCommand(AddressOf DropCommand_Execute)
        File_Drag = New RelayCommand(AddressOf DragCommand_Execute)
        BrowseClickCommand = New RelayCommand(AddressOf BrowseClickCommand_Execute)
        UploadClickCommand = New RelayCommand(AddressOf UploadClickCommand_Execute)
        DoneClickCommand = New RelayCommand(AddressOf DoneClickCommand_Execute)
        RemoveFileToUpload = New RelayCommand(AddressOf RemoveFileToUpload_Execute)

    End Sub

    Public Property File_Drop As ICommand
        Get
            Return _DropCommand
        End Get
        Set(value As ICommand)
            _DropCommand = value
        End Set
    End Property

    Public Property File_Drag As ICommand
        Get
            Return _DragCommand
        End Get
        Set(value As ICommand)
            _DragCommand = value
        End Set
    End Property

    Public Property BrowseClickCommand As ICommand
        Get
            Return _BrowseClickCommand
        End Get
        Set(value As ICommand)
            _BrowseClickCommand = value
        End Set
    End Property

    Public Property FileUploadModel As FileUploadModel
        Get
            Return _fum
        End Get
        Set(value As FileUploadModel)
            _fum = value
            NotifyPropertyChanged("FileUploadModel")
        End Set
    End Property

    Public Property UploadClickCommand As ICommand
        Get
            Return _UploadClickCommand
        End Get
        Set(value As ICommand)
            _UploadClickCommand = value
        End Set
    End Property

    Public Property DoneClickCommand As ICommand
        Get
            Return _DoneClickCommand
        End Get
        Set(value As ICommand)
            _DoneClickCommand = value
        End Set
    End Property

    Public Property RemoveFileToUpload As ICommand
        Get
            Return _RemoveFileToUpload
        End Get
        Set(value As ICommand)
            _RemoveFileToUpload = value
        End Set
    End Property

    Private Sub DropCommand_Execute(ByVal args As DragEventArgs)

        ' FileDrop data is an array of paths, and TryCast gives Nothing for drops that carry no
        ' files, so those drops are ignored.
        Dim dropped As String() = TryCast(args.Data.GetData(Forms.DataFormats.FileDrop, False), String())
        If dropped IsNot Nothing Then
            AddFilestoUploadCollection(dropped)
        End If


    End Sub

    ''' <summary>
    ''' Raised only after the user confirms the dialog.
    ''' </summary>
    Private Sub FilesFromUser_Selected_Handler(files() As String) Handles _fuv.FilesFromUser_Selected
        AddFilestoUploadCollection(files)
    End Sub

    Private Sub DragCommand_Execute()
        Forms.MessageBox.Show("Drag")
    End Sub

    Private Sub BrowseClickCommand_Execute()
        ' Throws if the model's OriginalRequest is Nothing.
        _fuv.GetFilesFromUser(_fum.OriginalRequest.DefaultBrowsePath)
    End Sub

    Private Sub UploadClickCommand_Execute()
        _fum.UploadAllStagedFiles()
    End Sub

    ''' <summary>
    ''' The lock is taken once per file, so other threads may interleave between the adds.
    ''' </summary>
    Private Sub AddFilestoUploadCollection(ByVal files() As String)
        For Each fle In files
            SyncLock _fum.UploadFilesLock
                _fum.UploadFiles.Add(fle)
            End SyncLock
        Next
    End Sub

    Private Sub RemoveFilestoUploadCollection(ByVal files() As String)

        For Each fle In files
            SyncLock _fum.UploadFilesLock
                _fum.UploadFiles.Remove(fle)
            End SyncLock
        Next
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(ByVal prop As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
    End Sub

    Public Event CloseRequested() Implements IClosableViewModel.CloseRequested

    Private Async Sub DoneClickCommand_Execute()
        'This is called when we are done with the upload window and when we can exit.
        RaiseEvent CloseRequested()
    End Sub

    ''' <summary>
    ''' Wraps the single name in an array to reuse the batch remover.
    ''' </summary>
    Private Async Sub RemoveFileToUpload_Execute(ByVal filename As String)
        RemoveFilestoUploadCollection({filename})
    End Sub

    Public Function OnClosing() As Boolean Implements IClosableViewModel.OnClosing
        Dim HasFiles As Boolean = False
        ' Only the count is read under the lock, so the prompt below runs without holding it.
        SyncLock _fum.UploadFilesLock
            If _fum.UploadFiles.Count > 0 Then
                HasFiles = True

            End If
        End SyncLock
        If HasFiles Then
            Dim md As New BeltadorMessaging.MessageDisplay("There are pending uploads, would you like to upload before exiting?", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.YesNo, Nothing)
            If md.DialogResult = Forms.DialogResult.Yes Then
                _fum.UploadAllStagedFiles()
            End If
        End If

        ' Checked after the optional upload above, so uploads just started by the prompt also
        ' delay the close.
        If _fum.UploadingFiles Then
            'If we are uploading files then wait until all the files uploads are completed or have come back with EU=Yes
            'Return False for now so the app waits for the response
            'Trigger the close by using an await
            Task.Run(Async Function()
                         While _fum.UploadingFiles
                             Await Task.Delay(250)
                         End While
                         'Trigger the CLose as we have completed the uploading
                         RaiseEvent CloseRequested()
                     End Function)
            ' False keeps the window open for now; the poll above raises CloseRequested when the
            ' uploads stop.
            Return False
        Else
            ' .Result blocks the closing thread until the acknowledge task completes, and its
            ' Boolean decides the close.
            Return _fum.SendAcknowledge().Result
        End If
    End Function

End Class
