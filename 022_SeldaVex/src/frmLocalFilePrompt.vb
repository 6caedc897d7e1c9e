''' <summary>
''' Modal prompt that displays a message and returns which of three buttons closed it: each button
''' handler records its choice in a shared field and closes the form, and ShowPrompt returns that
''' field once the dialog ends.
''' </summary>
Public Class frmLocalFilePrompt



    Public Enum FilePromptResult
        ContinueLocal_NoPush
        PullRemote
        ContinueLocal_WithPush
    End Enum

    ''' <summary>
    ''' Starts as ContinueLocal_NoPush, the enum's zero value, so closing the form without a button
    ''' returns that choice.
    ''' </summary>
    Dim result As FilePromptResult


    Private Sub btnContinueWithoutPush_Click(sender As Object, e As EventArgs) Handles btnContinueWithoutPush.Click
        result = FilePromptResult.ContinueLocal_NoPush
        Me.Close()
    End Sub

    Private Sub btnRevertToDSEFiles_Click(sender As Object, e As EventArgs) Handles btnRevertToDSEFiles.Click
        result = FilePromptResult.PullRemote
        Me.Close()
    End Sub

    Private Sub btnPushCurrentToDSE_Click(sender As Object, e As EventArgs) Handles btnPushCurrentToDSE.Click
        result = FilePromptResult.ContinueLocal_WithPush
        Me.Close()
    End Sub

    Public Function ShowPrompt(msg As String) As FilePromptResult

        Me.lMessageText.Text = msg
        Me.TopMost = True
        Me.CenterToScreen()
        ' Blocks until a button handler calls Close, so result is already set when the next line
        ' reads it.
        Me.ShowDialog()
        Return result
    End Function

End Class
