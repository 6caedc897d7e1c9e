Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading

Public Class RecipeRevisionNotes
    Public Event CommentsAccepted(sender As Object, sComments As String)

    Public Sub ShowWithUser(sUserName As String)
        lblUserName.Content = sUserName
        Me.Show()
    End Sub

    ''' <summary>
    ''' Shows the window for sUserName and waits, keeping messages flowing so the window stays
    ''' usable, until comments are accepted (the window then closes) or the window is closed.
    ''' Returns the accepted comments, or "" when the window was closed without any, which
    ''' cancels the change.
    ''' </summary>
    Public Function AskComments(sUserName As String) As String
        Dim sComments As String = ""
        Dim bNotesClosed As Boolean = False
        AddHandler CommentsAccepted, Sub(sender As Object, sAccepted As String)
                                         sComments = sAccepted
                                         Me.Close()
                                     End Sub
        AddHandler Closed, Sub(sender As Object, e As EventArgs) bNotesClosed = True
        ShowWithUser(sUserName)
        Do While sComments = "" AndAlso Not bNotesClosed
            DoEvents()
        Loop
        Return sComments
    End Function

    Private Sub DoEvents()
        Dim frame As New DispatcherFrame()
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(AddressOf ExitFrame), frame)
        Dispatcher.PushFrame(frame)
    End Sub

    Private Function ExitFrame(ByVal f As Object) As Object
        CType(f, DispatcherFrame).Continue = False
        Return Nothing
    End Function

    Private Sub button_Click(sender As Object, e As RoutedEventArgs) Handles button.Click
        Dim sNotes As String = txtNotes.Text
        ' Empty notes raise no event, but whitespace-only text is still sent. The window is not
        ' closed here.
        If Not (sNotes = "") Then
            RaiseEvent CommentsAccepted(Me, sNotes)
        End If
    End Sub
End Class
