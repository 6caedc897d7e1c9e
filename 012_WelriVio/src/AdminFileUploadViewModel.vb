' Edits a list of file-upload configurations held in a DataSet. Setting Datapath raises
' PropertyChanged, and the class's own handler then calls LoadData. LoadData reads the dataset on
' a pool thread, keeps a copy as a snapshot and refills Configurations. Commands add and remove
' entries under a shared lock. When the window closes, OnClosing calls SaveData, which rebuilds
' the table from the collection. It writes only if the XML differs from the snapshot, sending the
' data either to a remote engine over HTTP or to a local file with a backup.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports AlveZa
Imports AlveZa.Communications
Imports AlveZa.Global
Imports AlveZa.Global.Models
Imports Newtonsoft.Json

Public Class AdminFileUploadViewModel
    Implements INotifyPropertyChanged
    Implements IClosableViewModel 'Ability to Close Window when Saving on Close

    Private _datapath As String = ""
    ''' <summary>
    ''' Public lock guarding Configurations; every add, remove, clear and the save loop take it,
    ''' since LoadData fills the collection on a pool thread.
    ''' </summary>
    Public ConfigurationsLock As New Object
    Private _Configurations As New ObservableCollection(Of FileUploadConfiguration)
    Private _SelectedItem As FileUploadConfiguration
    Private _dsFileUploadConfiguration As DataSet = Nothing
    ''' <summary>
    ''' Dataset as last loaded or saved; SaveData compares XML against it to skip writing when
    ''' nothing changed, and replaces it after a successful write.
    ''' </summary>
    Private _dsFileUploadConfiguration_Original As DataSet = Nothing
    Private _addConfigCommand As ICommand
    Private _removeConfigCommand As ICommand

    ''' <summary>
    ''' RelayCommand passes the command parameter to the handlers; for removal that parameter is the
    ''' configuration to drop.
    ''' </summary>
    Public Sub New()
        'Create Commands
        Dim addAction As Action(Of Object) = AddressOf AddConfigCommand_Execute
        AddConfigCommand = New RelayCommand(addAction)
        Dim removeAction As Action(Of Object) = AddressOf RemoveConfigCommand_Execute
        RemoveConfigCommand = New RelayCommand(removeAction)
    End Sub

    Public Property Datapath As String
        Get
            Return _datapath
        End Get
        Set(value As String)
            _datapath = value
            NotifyPropertyChanged("Datapath")
        End Set
    End Property

    Public ReadOnly Property Configurations As ObservableCollection(Of FileUploadConfiguration)
        Get
            Return _Configurations
        End Get
    End Property

    Public Property SelectedItem As FileUploadConfiguration
        Get
            Return _SelectedItem
        End Get
        Set(value As FileUploadConfiguration)
            _SelectedItem = value
            NotifyPropertyChanged("SelectedItem")
        End Set
    End Property

    Public Property AddConfigCommand As ICommand
        Get
            Return _addConfigCommand
        End Get
        Set(value As ICommand)
            _addConfigCommand = value
        End Set
    End Property

    Public Property RemoveConfigCommand As ICommand
        Get
            Return _removeConfigCommand
        End Get
        Set(value As ICommand)
            _removeConfigCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the FileUploadConfig table from the collection, then writes only if its XML differs
    ''' from the snapshot. Paths starting with HTTP go to the remote engine; all others use the
    ''' local write-with-backup helper.
    ''' </summary>
    Private Sub SaveData()
        'Save off data object values
        _dsFileUploadConfiguration.Tables("FileUploadConfig").Rows.Clear()
        SyncLock ConfigurationsLock
            For Each Config In Configurations
                Dim row As DataRow = Config.ToDataRow()
                Dim clonerow As DataRow = _dsFileUploadConfiguration.Tables("FileUploadConfig").NewRow()
                ' Values are copied into a new row of this table because a row built by ToDataRow
                ' belongs to another table and cannot be added here.
                clonerow.ItemArray = row.ItemArray.Clone
                _dsFileUploadConfiguration.Tables("FileUploadConfig").Rows.Add(clonerow)
            Next Config
        End SyncLock

        'Save data object
        If _dsFileUploadConfiguration.GetXml() <> _dsFileUploadConfiguration_Original.GetXml() Then
            If Datapath.ToUpper.StartsWith("HTTP") Then
                Dim dsURI As Uri = New Uri(Datapath)
                Dim ipAddress As String = dsURI.Host
                ' With no explicit port the Uri reports the scheme default, such as 80 for http;
                ' the integer is converted to a string.
                Dim port As String = dsURI.Port

                ' The dataset is written to a temp file, wrapped as a server file under the
                ' configuration name, and sent Base64-serialized in the PutFile query.
                Dim sTempFile As String = System.IO.Path.GetTempFileName()
                _dsFileUploadConfiguration.WriteXml(sTempFile)
                Dim ServerFile As New AlveZa.BeltaDorFile(sTempFile)
                ServerFile.Name = AlveZa.Files.FILEUPLOADCONFIGURATION

                Dim dsResponse As New DataSet
                Try
                    dsResponse.ReadBeltadorEngineXML(ipAddress, port, "PutFile?File=" & Functions.SerializeToBase64(ServerFile), 0)
                    ' A ResponseStatus of 1 in the first row counts as success; any other value
                    ' shows ObjectData and leaves the snapshot unchanged, so the next save tries
                    ' again.
                    If dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        _dsFileUploadConfiguration_Original = _dsFileUploadConfiguration.Copy
                    Else
                        MsgBox("Failed to write Backup Configuration: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Backup Configuration: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whether or not the upload worked, and a failed delete
                ' is ignored.
                Try
                    File.Delete(sTempFile)
                Catch ex As Exception

                End Try
            Else
                Try
                    'Try to write the configuration
                    Functions.WriteDatasetWithBackup(Datapath, Files.FILEUPLOADCONFIGURATION, _dsFileUploadConfiguration, _dsFileUploadConfiguration_Original)
                Catch ex As Exception
                    ' Exit Sub skips the snapshot copy below, so a failed write is retried on the
                    ' next save.
                    MsgBox("Operation Aborted, Error Saving Backup Configuration: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                _dsFileUploadConfiguration_Original = _dsFileUploadConfiguration.Copy
            End If
        End If
    End Sub

    Private Sub AddConfig()
        Dim newItem As New FileUploadConfiguration()
        ' The GUID suffix keeps each new Name distinct, while Display stays "NewUpload".
        newItem.Name = String.Format("NewUpload-{0}", Guid.NewGuid.ToString())
        newItem.Display = "NewUpload"
        SyncLock ConfigurationsLock
            Configurations.Add(newItem)
        End SyncLock
        ' Raises SelectedItem change so a bound view can show the new entry.
        SelectedItem = newItem
    End Sub

    Private Sub RemoveConfig(config As FileUploadConfiguration)
        SyncLock ConfigurationsLock
            Configurations.Remove(config)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The setter raises the event even for an unchanged value, so any assignment to Datapath
    ''' reloads.
    ''' </summary>
    Private Sub Handle_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        Select Case e?.PropertyName
            Case "Datapath"
                LoadData()
        End Select
    End Sub

    Private Sub AddConfigCommand_Execute()
        AddConfig()
    End Sub

    ''' <summary>
    ''' A null parameter, as when nothing is selected, is ignored.
    ''' </summary>
    Private Sub RemoveConfigCommand_Execute(config As FileUploadConfiguration)
        If config IsNot Nothing Then
            RemoveConfig(config)
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event CloseRequested As IClosableViewModel.CloseRequestedEventHandler Implements IClosableViewModel.CloseRequested

    Private Sub NotifyPropertyChanged(prop As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(prop))
    End Sub

    ''' <summary>
    ''' Returns False only when SaveData throws; its own write failures are reported by message
    ''' boxes and do not throw.
    ''' </summary>
    Public Function OnClosing() As Boolean Implements IClosableViewModel.OnClosing
        Dim result = True
        Try
            SaveData()
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Async Sub so the Datapath setter is not blocked; clears the collection, then adds one
    ''' configuration per table row.
    ''' </summary>
    Private Async Sub LoadData()
        Await Task.Run(Sub()
                           Try
                               _dsFileUploadConfiguration = AlveZa.Files.ReadDataSet(AlveZa.Files.FILEUPLOADCONFIGURATION, AlveZa.Files.GetSchema(AlveZa.Files.FILEUPLOADCONFIGURATION), Datapath)
                               _dsFileUploadConfiguration_Original = _dsFileUploadConfiguration.Copy
                               SyncLock ConfigurationsLock
                                   Configurations.Clear()
                               End SyncLock
                               For Each item As DataRow In _dsFileUploadConfiguration.Tables("FileUploadConfig").Rows
                                   SyncLock ConfigurationsLock
                                       Configurations.Add(New FileUploadConfiguration(item))
                                   End SyncLock
                               Next
                           Catch ex As Exception
                               ' Load failures are caught here instead of escaping the Async Sub;
                               ' the collection may be left partly filled.
                               Dim mdTemp As New BeltadorMessaging.MessageDisplay(String.Format("Error Loading Data. Message: {0}", ex.Message), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                           End Try
                       End Sub)
    End Sub
End Class
