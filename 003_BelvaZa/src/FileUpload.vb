''' <summary>
''' Hosts a WPF file-upload view inside this Windows Forms window through ElementHost1. On load it
''' builds the model, gives it the host, port and request passed to the constructor, then joins the
''' view and view-model and shows the view. Closing works both ways: the view-model's CloseRequested
''' event closes the form, and each form close first asks the view-model's OnClosing whether to go
''' ahead. A shared Showing flag is set on load and cleared only when a close is not cancelled.
''' </summary>
Public Class FileUpload
    Private _fum As WelriVio.FileUploadModel = Nothing
    Private _fuv As WelriVio.FileUploadView = Nothing
    Private _fuvm As WelriVio.FileUploadViewModel = Nothing

    Private _host As String = "localhost"
    Private _port As String = "19336"

    Private _originalrequest As AlveZa.Global.Models.FileUploadRequest


    Public Sub New(host As String, port As String, request As AlveZa.Global.Models.FileUploadRequest)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _host = host
        _port = port
        _originalrequest = request

    End Sub

    ''' <summary>
    ''' For a request the local engine sends (022's upload prompt): host and port keep their defaults.
    ''' </summary>
    Public Sub New(request As AlveZa.Global.Models.FileUploadRequest)
        InitializeComponent()
        _originalrequest = request
    End Sub

    Private Shared _Showing As Boolean = False
    Public Shared ReadOnly Property Showing As Boolean
        Get
            Return _Showing
        End Get
    End Property

    Private Sub FileUpload_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _fum = New WelriVio.FileUploadModel()

        ' Lets WPF bindings read these collections while other threads change them, as long as
        ' those threads hold the matching lock object; this is set up before the view is created.
        System.Windows.Data.BindingOperations.EnableCollectionSynchronization(_fum.ExistingFiles, _fum.ExistingFilesLock)
        System.Windows.Data.BindingOperations.EnableCollectionSynchronization(_fum.UploadFiles, _fum.UploadFilesLock)
        System.Windows.Data.BindingOperations.EnableCollectionSynchronization(_fum.ReportedErrors, _fum.ReportedErrorsLock)

        _fum.Host = _host
        _fum.Port = _port

        _fum.OriginalRequest = _originalrequest

        _fuv = New WelriVio.FileUploadView()
        _fuvm = New WelriVio.FileUploadViewModel(_fum, _fuv)

        _fuv.DataContext = _fuvm
        Me.ElementHost1.Child = _fuv

        AddHandler _fuvm.CloseRequested, AddressOf CloseRequested

        AddHandler Me.FormClosing, AddressOf FileUpload_Closing

        _Showing = True

    End Sub

    Private Sub CloseRequested()
        Try
            ' Invoke runs Close on the form's UI thread whichever thread raised CloseRequested;
            ' any exception from it is caught and dropped.
            Me.Invoke(New MethodInvoker(
              Sub()
                  Me.Close()
              End Sub))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FileUpload_Closing(sender As Object, e As FormClosingEventArgs)

        If (_fuvm IsNot Nothing) Then
            Dim approved As Boolean = _fuvm.OnClosing()
            ' A False result from OnClosing cancels the close and leaves Showing True; with no
            ' view-model, the close goes ahead.
            e.Cancel = Not approved
        End If

        If Not e.Cancel Then _Showing = False

    End Sub

End Class
