Imports System.ComponentModel
Imports System.Windows.Data
Imports WelriVio

Public Class AdminFileUpload
    Private _datapath As String
    Private _afucvm As AdminFileUploadViewModel
    Private _afuv As AdminFileUploadView
    Private Shared _Showing As Boolean = False

    Public Sub New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Shared ReadOnly Property Showing As Boolean
        Get
            Return _Showing
        End Get
    End Property

    Public Property Datapath As String
        Set(value As String)
            _datapath = value
        End Set
        Get
            Return _datapath
        End Get
    End Property

    Private Sub AdminFileUpload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _afucvm = New AdminFileUploadViewModel()
        _afucvm.Datapath = Datapath
        BindingOperations.EnableCollectionSynchronization(_afucvm.Configurations, _afucvm.ConfigurationsLock)
        _afuv = New AdminFileUploadView()
        _afuv.DataContext = _afucvm
        Me.ElementHost1.Child = _afuv
        AddHandler _afucvm.CloseRequested, AddressOf CloseRequested
        AddHandler Me.FormClosing, AddressOf AdminFileUpload_Closing
        _Showing = True
    End Sub

    Private Sub CloseRequested()
        Try
            Me.Invoke(Sub() Me.Close())
        Catch ex As Exception
            'This is just in case the ViewModel is trying to close the form after the it is disposed.
        End Try
    End Sub

    Private Sub AdminFileUpload_Closing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
        If _afucvm IsNot Nothing Then
            Dim canclose As Boolean

            canclose = _afucvm.OnClosing()
            e.Cancel = Not canclose 'Cancel is the opposite of CanClose
        End If
        If Not e.Cancel Then _Showing = False
    End Sub
End Class
