Imports System.Windows
Imports System.Windows.Controls

Public Class RecipeRevisionNotes
    Public Event CommentsAccepted(sender As Object, sComments As String)

    Public Sub ShowWithUser(sUserName As String)
        lblUserName.Content = sUserName
        Me.Show()
    End Sub
    Private Sub button_Click(sender As Object, e As RoutedEventArgs) Handles button.Click
        Dim sNotes As String = txtNotes.Text
        ' Empty notes raise no event, but whitespace-only text is still sent. The window is not
        ' closed here.
        If Not (sNotes = "") Then
            RaiseEvent CommentsAccepted(Me, sNotes)
        End If
    End Sub
End Class
