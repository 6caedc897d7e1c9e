' Hosts a documentation control for one station's host and port in a window, shown either
' modelessly or modally, and loads its data once the window is shown. The constructor subscribes
' to the control's note-edit request, which opens a note dialog; closing that dialog without
' cancelling sends the edited note back to the control on a thread-pool worker. SetHost must run
' before Shown fires.
Imports System.ComponentModel
Imports System.Threading
Imports MeldeNor
Imports DorsaTia
Imports WelriVio

Public Class Documentation
    Private NoteForm As DocumentationNoteDialog

    Public Sub DisplayForm(myStation As DataservSystem)
        DisplayForm(myStation.IP, myStation.ListenPort, myStation.Display)
    End Sub

    Public Sub DisplayForm(sHost As String, sPort As String, Optional sHostDescription As String = "")
        Text = Text & sHostDescription & " (" & sHost & ":" & sPort & ")"

        ' CInt throws if sPort is not numeric.
        WpF_BeltadorDocumentationControl1.SetHost(sHost, CInt(sPort))
        WpF_BeltadorDocumentationControl1.ParentForm = Me
        ' Marshals Show onto the UI thread when called from another thread.
        If InvokeRequired Then
            Invoke(Sub()
                       Show()
                   End Sub)
        Else
            Show()
        End If
    End Sub

    Public Sub DisplayDialog(sHost As String, sPort As String, Optional sHostDescription As String = "")
        Text = Text & sHostDescription & " (" & sHost & ":" & sPort & ")"

        WpF_BeltadorDocumentationControl1.SetHost(sHost, CInt(sPort))
        If InvokeRequired Then
            Invoke(Sub()
                       ShowDialog()
                   End Sub)
        Else
            ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Loading waits for Shown, so the host set by DisplayForm or DisplayDialog is already in
    ''' place.
    ''' </summary>
    Private Sub HandleLoad(obj As Object, e As EventArgs) Handles Me.Shown
        WpF_BeltadorDocumentationControl1.Load_Data()
    End Sub

    Private Sub HandleSize(obj As Object, e As EventArgs) Handles ElementHost1.Resize
        ' Keeps the form's client area matched to the hosted element.
        ClientSize = ElementHost1.Size
    End Sub


#Region " Edit Notes "
    Private Sub OpenNoteUpdate(filename As String, notes As String)
        ' A new dialog per request; the field lets NoteFormClose close it.
        NoteForm = New DocumentationNoteDialog
        NoteForm.WpF_BeltadorDocumentationNoteUpdate1.Filename = filename
        NoteForm.WpF_BeltadorDocumentationNoteUpdate1.TextBoxText = notes
        NoteForm.StartPosition = FormStartPosition.CenterParent
        AddHandler NoteForm.WpF_BeltadorDocumentationNoteUpdate1.WantsToClose, AddressOf NoteFormClose
        NoteForm.ShowDialog()
    End Sub

    Private Sub NoteFormClose(sender As WPF_BeltadorDocumentationNoteUpdate, bCancel As Boolean)
        NoteForm.Close()
        If Not bCancel Then
            ' The update runs off the UI thread after the dialog closes.
            ThreadPool.QueueUserWorkItem(
                        Sub()
                            WpF_BeltadorDocumentationControl1.UpdateNote(sender.Filename, sender.TextBoxText)
                        End Sub)
        End If
    End Sub

#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        AddHandler WpF_BeltadorDocumentationControl1.OpenNoteUpdateDialog, AddressOf OpenNoteUpdate

    End Sub

End Class
