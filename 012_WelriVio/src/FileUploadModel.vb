' Holds bindable state for sending files to a remote service at Host and Port: the request that
' names a target folder, the files already in that folder, the files staged for upload, and the
' errors met so far. Setting OriginalRequest starts a listing of the target folder, which fills
' ExistingFiles on a worker thread. UploadAllStagedFiles sends each staged file in its own task,
' drops the ones the service accepts, then lists the folder again. SendAcknowledge then writes the
' accepted count to the request's acknowledge tag. The three public lock objects guard the
' collections that worker threads change.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class FileUploadModel
    Implements INotifyPropertyChanged

    Private _Host As String
    Private _Port As String
    Private _ExistingFiles As New ObservableCollection(Of String)
    ''' <summary>
    ''' Taken by the listing task around each Clear and Add on _ExistingFiles; other code touching
    ''' that collection should take the same lock.
    ''' </summary>
    Public ExistingFilesLock As New Object
    ''' <summary>
    ''' Supplies RootPath and StorageKey, joined with a backslash into the remote folder path, and
    ''' AcknowledgeTag. Listing, upload and acknowledge all read it, so it must be set before any of
    ''' them runs.
    ''' </summary>
    Private _OriginalRequest As AlveZa.Global.Models.FileUploadRequest = Nothing
    Private _UploadFiles As New ObservableCollection(Of String)
    ''' <summary>
    ''' Guards the snapshot taken in UploadAllStagedFiles and the removals and count increments done
    ''' by the upload tasks.
    ''' </summary>
    Public UploadFilesLock As New Object
    Private _RefreshingExistingFiles As Boolean = False
    Private _UploadingFiles As Boolean = False
    ''' <summary>
    ''' Only ever incremented, once per file the service accepts, and never reset here, so it totals
    ''' across every upload pass.
    ''' </summary>
    Private _UploadedFilesCount As Integer = 0
    Private _ReportedErrors As New ObservableCollection(Of String)
    ''' <summary>
    ''' Guards every Add to ReportedErrors made from worker threads.
    ''' </summary>
    Public ReportedErrorsLock As New Object

    Public Property OriginalRequest As AlveZa.Global.Models.FileUploadRequest
        Get
            Return Me._OriginalRequest
        End Get
        Set(value As AlveZa.Global.Models.FileUploadRequest)
            ' The notification is what starts a new folder listing through
            ' Handler_PropertyChanged; assigning the field directly would skip it.
            Me._OriginalRequest = value
            Me.NotifyPropertyChanged("OriginalRequest")
        End Set
    End Property

    Public Property ExistingFiles As ObservableCollection(Of String)
        Get
            Return Me._ExistingFiles
        End Get
        Set(value As ObservableCollection(Of String))
            Me._ExistingFiles = value
            Me.NotifyPropertyChanged("ExistingFiles")
        End Set
    End Property

    Public Property Host As String
        Get
            Return Me._Host
        End Get
        Set(ByVal value As String)
            Me._Host = value
            Me.NotifyPropertyChanged("Host")
        End Set
    End Property

    Public Property Port As String
        Get
            Return Me._Port
        End Get
        Set(ByVal value As String)
            Me._Port = value
            Me.NotifyPropertyChanged("Port")
        End Set
    End Property

    Public Property UploadFiles As ObservableCollection(Of String)
        Get
            Return Me._UploadFiles
        End Get
        Set(value As ObservableCollection(Of String))
            Me._UploadFiles = value
            Me.NotifyPropertyChanged("UploadFiles")
        End Set
    End Property

    Public Property RefreshingExistingFiles As Boolean
        Get
            Return Me._RefreshingExistingFiles
        End Get
        Set(value As Boolean)
            Me._RefreshingExistingFiles = value
            Me.NotifyPropertyChanged("RefreshingExistingFiles")
        End Set
    End Property

    Public Property UploadingFiles As Boolean
        Get
            Return Me._UploadingFiles
        End Get
        Set(value As Boolean)
            Me._UploadingFiles = value
            Me.NotifyPropertyChanged("UploadingFiles")
        End Set
    End Property

    Public Property UploadedFilesCount As Integer
        Get
            Return Me._UploadedFilesCount
        End Get
        Set(value As Integer)
            Me._UploadedFilesCount = value
            Me.NotifyPropertyChanged("UploadedFilesCount")
        End Set
    End Property

    Public Property ReportedErrors As ObservableCollection(Of String)
        Get
            Return Me._ReportedErrors
        End Get
        Set(value As ObservableCollection(Of String))
            Me._ReportedErrors = value
            Me.NotifyPropertyChanged("ReportedErrors")
        End Set
    End Property

    Public Sub New()
        ' The model listens to its own notifications so that changing OriginalRequest can trigger
        ' a refresh.
        AddHandler Me.PropertyChanged, AddressOf Handler_PropertyChanged
    End Sub

    Private Sub Handler_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If e IsNot Nothing Then
            Select Case e.PropertyName
                ' The returned task is not awaited, so the setter returns while the listing still
                ' runs, and its failures reach only ReportedErrors.
                Case "OriginalRequest"
                    Me.Request_ExistingFiles()
            End Select
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(prop As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
    End Sub

    ''' <summary>
    ''' Raises RefreshingExistingFiles around the whole request. With RootPath "D:\Store" and
    ''' StorageKey "A17" it sends PATH=D:\Store\A17, and it keeps the result only when a "Response"
    ''' table has a first row whose ResponseStatus equals "1".
    ''' </summary>
    Private Async Function Request_ExistingFiles() As Task
        Me.RefreshingExistingFiles = True
        Await Task.Run(Sub()
                           Try
                               SyncLock Me.ExistingFilesLock
                                   ' The list is cleared before the request, so it stays empty
                                   ' when the request throws or returns another status.
                                   Me._ExistingFiles.Clear()
                               End SyncLock
                               Dim ResultData As New DataSet
                               ResultData.ReadBeltadorEngineXML(Me.Host, Me.Port, $"GET /GetDirectory?PATH={Me.OriginalRequest.RootPath}\{Me.OriginalRequest.StorageKey}", 0)
                               If ResultData.Tables.Contains("Response") AndAlso ResultData.Tables("Response").Rows.Count > 0 AndAlso ResultData.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                                   ' ObjectData is decoded from base64 into the file collection
                                   ' whose names fill the list.
                                   Dim Files As AlveZa.BeltadorFileCollection = AlveZa.Global.Functions.DeserializeFromBase64(ResultData.Tables("Response").Rows(0).Item("ObjectData"))
                                   For Each FFile As AlveZa.BeltaDorFile In Files
                                       ' The lock is taken per item, so a reader can see a partly
                                       ' filled list between adds.
                                       SyncLock Me.ExistingFilesLock
                                           Me._ExistingFiles.Add(FFile.Name)
                                       End SyncLock
                                   Next
                               End If
                           Catch ex As Exception
                               SyncLock Me.ReportedErrorsLock
                                   Me.ReportedErrors.Add($"Request Error: {ex.Message}")
                               End SyncLock
                           End Try
                       End Sub)
        ' Reached even after an error, because the Catch sits inside the worker delegate.
        Me.RefreshingExistingFiles = False
    End Function

    ''' <summary>
    ''' Async Sub, so callers cannot await it; they follow UploadingFiles and then
    ''' RefreshingExistingFiles instead.
    ''' </summary>
    Public Async Sub UploadAllStagedFiles()
        Dim TmpUploadFiles As String()
        ' Working on a copy lets upload tasks remove entries from UploadFiles while this loop
        ' still walks the paths.
        SyncLock Me.UploadFilesLock
            TmpUploadFiles = Me.UploadFiles.ToArray
        End SyncLock
        Dim UploadTasks As New List(Of Task)
        Me.UploadingFiles = True
        For Each UploadFile As String In TmpUploadFiles
            ' All uploads start at once, one task per staged path, with no limit on how many run
            ' together.
            UploadTasks.Add(Me.Execute_UploadFile(UploadFile))
        Next
        Await Task.WhenAll(UploadTasks)
        Me.UploadingFiles = False
        ' The listing runs only after every upload has finished, so it shows the folder after this
        ' pass.
        Await Me.Request_ExistingFiles
    End Sub

    ''' <summary>
    ''' Wraps the local path in a file object, serializes it to base64 and sends it as the File
    ''' query value with the same folder path the listing uses.
    ''' </summary>
    Private Async Function Execute_UploadFile(fullpath As String) As Task
        Await Task.Run(Sub()
                           Try
                               Dim ResultData As New DataSet
                               Dim File As New AlveZa.BeltaDorFile(fullpath)
                               Dim RequestString As String = $"GET /PutFile?File={AlveZa.Global.Functions.SerializeToBase64(File)}&PATH={Me.OriginalRequest.RootPath}\{Me.OriginalRequest.StorageKey}"
                               ResultData.ReadBeltadorEngineXML(Me.Host, Me.Port, RequestString, 0)
                               If ResultData.Tables.Contains("Response") AndAlso ResultData.Tables("Response").Rows.Count > 0 Then
                                   If ResultData.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                                       SyncLock Me.UploadFilesLock
                                           ' Remove drops only the first matching entry, so a path
                                           ' staged twice is uploaded twice and removed once per
                                           ' success.
                                           Me.UploadFiles.Remove(fullpath)
                                           Me.UploadedFilesCount += 1
                                       End SyncLock
                                   Else
                                       SyncLock Me.ReportedErrorsLock
                                           Me.ReportedErrors.Add($"Upload Error: {ResultData.Tables("Response").Rows(0).Item("ObjectData")}")
                                       End SyncLock
                                   End If
                               End If
                           Catch ex As Exception
                               SyncLock Me.ReportedErrorsLock
                                   Me.ReportedErrors.Add($"Upload Error: {ex.Message}")
                               End SyncLock
                           End Try
                       End Sub)
    End Function

    ''' <summary>
    ''' Sends -1 when nothing was accepted, else the count: three accepted files write 3, none write
    ''' -1.
    ''' </summary>
    Public Async Function SendAcknowledge() As Task(Of Boolean)
        Dim NumberOfFilesUploaded As Integer = -1
        If Me.UploadedFilesCount > 0 Then
            NumberOfFilesUploaded = Me.UploadedFilesCount
        End If
        ' The Integer passes into Execute_WriteTag's String parameter, so it travels as text.
        Return Await Me.Execute_WriteTag(Me.OriginalRequest.AcknowledgeTag, NumberOfFilesUploaded).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' A null or empty tag sends nothing and returns True. Otherwise a tag AckTag with value 3
    ''' becomes GET /WRITE?WRITESTYLE=KEYPAIR&amp;AckTag=3.
    ''' </summary>
    Private Async Function Execute_WriteTag(tagname As String, value As String) As Task(Of Boolean)
        Return Await Task.Run(Function() As Boolean
                                  Dim SuccessValue As Boolean = True
                                  Try
                                      If Not String.IsNullOrEmpty(tagname) Then
                                          Dim ResultData As New DataSet
                                          Dim RequestString As String = $"GET /WRITE?WRITESTYLE=KEYPAIR&{tagname}={value}"
                                          ResultData.ReadBeltadorEngineXML(Me.Host, Me.Port, RequestString, 0)
                                          ' A reply with no Response row keeps SuccessValue at
                                          ' True; only a status other than "1" or an exception
                                          ' yields False.
                                          If ResultData.Tables.Contains("Response") AndAlso ResultData.Tables("Response").Rows.Count > 0 Then
                                              If ResultData.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                                                  SuccessValue = True
                                              Else
                                                  SyncLock Me.ReportedErrorsLock
                                                      Me.ReportedErrors.Add($"Response Error: {ResultData.Tables("Response").Rows(0).Item("ObjectData")}")
                                                  End SyncLock
                                                  SuccessValue = False
                                              End If
                                          End If
                                      End If
                                  Catch ex As Exception
                                      SuccessValue = False
                                      SyncLock Me.ReportedErrorsLock
                                          Me.ReportedErrors.Add($"Response Error: {ex.Message}")
                                      End SyncLock

                                  End Try
                                  Return SuccessValue
                              End Function).ConfigureAwait(False)
    End Function

End Class
