' Shows a modal or non-blocking prompt with one of four button panels, records the closing answer
' in result and user, and raises PromptClosed before closing. ShowPrompt sets the message and
' moves every panel to the Yes/No panel's position. It shows only the panel matching the
' PromptType, stores that type in etype, then shows the form, on the main screen's UI thread when
' called from another thread. The plain button handlers close at once. The two login buttons
' consult etype and, for password variants, check the typed credentials for a permission on a
' background task while EnableWaiting covers the panel with a blurred grayscale snapshot.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports BeltadorCommunications
Imports MeldeNor
Imports TorveTro
Imports BeltadorLog
Imports BeltadorMessaging
Imports TormeMex

Public Class frmPrompt

    ''' <summary>
    ''' Raised by every button handler just before Close, after result and user are set, so callers
    ''' of a non-blocking prompt can read the answer when it fires.
    ''' </summary>
    Public Event PromptClosed(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Starts as Cancel, so closing the form without pressing a button leaves Cancel as the answer.
    ''' </summary>
    Public result As DialogResult = DialogResult.Cancel
    ''' <summary>
    ''' Holds "Not Required" when no credential check is made, otherwise the typed username, even
    ''' when that check fails.
    ''' </summary>
    Public user As String = ""
    Public usermessage As String = ""
    ''' <summary>
    ''' Kept from the last ShowPrompt call so the login button handlers know which side needs a
    ''' password.
    ''' </summary>
    Private etype As PromptType = PromptType.Ok

    Public data As Object

    ''' <summary>
    ''' The three Password variants all use the login panel; the prefix marks which button, Yes, No
    ''' or both, needs credentials holding the matching permission before it may close the prompt.
    ''' </summary>
    Public Enum PromptType
        Ok_Cancel = 1
        Ok = 2
        Yes_No = 3
        PasswordYes_No = 4
        Yes_PasswordNo = 5
        PasswordYes_PasswordNo = 6
    End Enum

    ''' <summary>
    ''' Returns result after the dialog closes when blocking; with UnBlocking True it returns at
    ''' once with the value held before any answer (Cancel on a new form), so PromptClosed must
    ''' supply the real answer.
    ''' </summary>
    Public Overloads Function ShowPrompt(ByVal message As String, Optional type As PromptType = PromptType.Ok_Cancel, Optional UnBlocking As Boolean = False) As DialogResult

        If Me.InvokeRequired Then
            Me.BeginInvoke(Sub()
                               PromptLabel.Text = message
                           End Sub)
        Else
            PromptLabel.Text = message
        End If
        ' The panels share one spot so whichever is made visible appears in the same place.
        OkPanel.Location = YesNoPanel.Location
        OkCancelPanel.Location = YesNoPanel.Location
        LoginPanel.Location = YesNoPanel.Location

        OkCancelPanel.Visible = False
        YesNoPanel.Visible = False
        OkPanel.Visible = False
        LoginPanel.Visible = False
        etype = type

        Select Case type
            Case PromptType.Ok
                OkPanel.Visible = True
            Case PromptType.Ok_Cancel
                OkCancelPanel.Visible = True
            Case PromptType.Yes_No
                YesNoPanel.Visible = True
            Case PromptType.PasswordYes_No, PromptType.Yes_PasswordNo, PromptType.PasswordYes_PasswordNo
                LoginPanel.Visible = True
        End Select
        Me.TopMost = True

        'New threading thing used to prevent cross threading errors.
        Try
            If frmMainScreen.getInstance().InvokeRequired Then
                ' Invoke runs the lambda on the main screen's thread with this form passed in as
                ' f, and waits for it, so a ShowDialog here also keeps the calling thread blocked
                ' until the prompt closes.
                frmMainScreen.getInstance().Invoke(Sub(f As Form)
                                                       f.StartPosition = FormStartPosition.CenterScreen
                                                       If UnBlocking Then
                                                           f.Show()
                                                       Else
                                                           f.ShowDialog()
                                                       End If
                                                   End Sub, Me)
            Else
                Me.StartPosition = FormStartPosition.CenterScreen
                If UnBlocking Then
                    Me.Show()
                Else
                    Me.ShowDialog()
                End If
            End If
        Catch ex As Exception
            ' On any failure to show, the error is logged and result is returned unchanged.
            DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync(String.Format("Could not spawn requested prompt. EX: {0}, stack {1}", ex.Message, ex.StackTrace), 125)
            Dim display As New BeltadorMessaging.MessageDisplay("Notification Could Not Be Shown, Please Check Tag Viewer and Log for Information.",
                                                                BeltadorMessaging.Theme.Themes.Error,
                                                                BeltadorMessaging.ButtonType.Okay,
                                                                Nothing)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Each plain handler sets user and result before raising PromptClosed and closing, so both
    ''' event handlers and a blocked ShowPrompt see the final answer.
    ''' </summary>
    Private Sub OkButtonClick(sender As System.Object, e As System.EventArgs) Handles OkButton1.Click, OkButton2.Click
        user = "Not Required"
        result = DialogResult.OK
        RaiseEvent PromptClosed(Me, Nothing)
        Me.Close()
    End Sub

    Private Sub CancelButtonClick(sender As System.Object, e As System.EventArgs) Handles CanelButton.Click
        user = "Not Required"
        result = DialogResult.Cancel
        RaiseEvent PromptClosed(Me, Nothing)
        Me.Close()
    End Sub

    Private Sub YesButtonClick(sender As System.Object, e As System.EventArgs) Handles YesButton.Click
        user = "Not Required"
        result = DialogResult.Yes
        RaiseEvent PromptClosed(Me, Nothing)
        Me.Close()
    End Sub

    Private Sub NoButtonClick(sender As System.Object, e As System.EventArgs) Handles NoButton.Click
        user = "Not Required"
        result = DialogResult.No
        RaiseEvent PromptClosed(Me, Nothing)
        Me.Close()
    End Sub

    Private Sub EnableWaiting(IsWaiting As Boolean)

        If IsWaiting Then
            ' Snapshots the panel with its child controls drawn in, so the blurred copy looks like
            ' the frozen form.
            Dim bgr As New System.Drawing.Bitmap(Me.LoginPanel.Width, Me.LoginPanel.Height)
            Me.LoginPanel.DrawToBitmap(bgr, Me.LoginPanel.ClientRectangle)

            GraphicsGlobal.MakeGrayScale(bgr)
            Dim gauss As GaussianBlur

            gauss = New GaussianBlur(bgr)
            Dim src As System.Drawing.Bitmap = bgr
            bgr = gauss.Process(5)
            ' Process may return a new bitmap; the snapshot is disposed only in that case, so the
            ' displayed image is never a disposed one.
            If src IsNot bgr Then src.Dispose()

            ' Hiding the children leaves only the image visible and stops input while the check
            ' runs.
            For Each temp As Control In Me.LoginPanel.Controls
                temp.Visible = False
            Next
            Me.LoginPanel.BackgroundImage = bgr
        Else
            ' The image is detached before disposal so the panel never paints a disposed bitmap.
            Dim oldImage As Image = Me.LoginPanel.BackgroundImage
            Me.LoginPanel.BackgroundImage = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
            For Each temp As Control In Me.LoginPanel.Controls
                temp.Visible = True
            Next
            ' Restoring every control also shows the error label, so it is hidden again when it
            ' has no message.
            If Me.LoginErrorLabel.Text.Equals(String.Empty) Then
                Me.LoginErrorLabel.Visible = False
            End If
        End If
    End Sub

    Private Async Sub LoginYesButton_Click(sender As Object, e As EventArgs) Handles LoginYesBtn.Click
        Me.LoginErrorLabel.Text = String.Empty

        If etype = PromptType.PasswordYes_No OrElse etype = PromptType.PasswordYes_PasswordNo Then
            EnableWaiting(True)
            ' Credentials are copied on the UI thread before Task.Run, because WinForms controls
            ' should be read only from their own thread.
            Dim uname As String = Me.LoginUsernameTB.Text
            Dim pwd As String = Me.LoginPasswordTB.Text
            ' The check runs off the UI thread; the await resumes on the UI thread, so the control
            ' updates below are allowed.
            Dim rst As Boolean = Await Task.Run(Function() SecurityManager.getInstance().CheckUserPermissions_NoPersistence(uname, pwd, "CanAcceptPasswordPrompts"))
            user = Me.LoginUsernameTB.Text
            If rst = True Then
                result = DialogResult.Yes
                RaiseEvent PromptClosed(Me, Nothing)
                Me.Close()
            Else
                Me.LoginErrorLabel.Text = "Supplied User Cannot Accept This Prompt."
            End If

            ' Runs on both outcomes: after a failure it restores the inputs with the error shown
            ' so the user can retry.
            EnableWaiting(False)

        Else
            ' With Yes_No or Yes_PasswordNo, Yes closes at once with user set to "Not Required".
            user = "Not Required"
            result = DialogResult.Yes
            RaiseEvent PromptClosed(Me, Nothing)
            Me.Close()
        End If
    End Sub

    Private Async Sub LoginNoButton_Click(sender As Object, e As EventArgs) Handles LoginNoBtn.Click
        Me.LoginErrorLabel.Text = String.Empty

        ' Mirrors the Yes handler: No needs CanCancelPasswordPrompts only for Yes_PasswordNo and
        ' PasswordYes_PasswordNo.
        If etype = PromptType.Yes_PasswordNo OrElse etype = PromptType.PasswordYes_PasswordNo Then
            EnableWaiting(True)
            Dim uname As String = Me.LoginUsernameTB.Text
            Dim pwd As String = Me.LoginPasswordTB.Text
            Dim rst As Boolean = Await Task.Run(Function() SecurityManager.getInstance().CheckUserPermissions_NoPersistence(uname, pwd, "CanCancelPasswordPrompts"))
            user = Me.LoginUsernameTB.Text
            If rst = True Then
                result = DialogResult.No
                RaiseEvent PromptClosed(Me, Nothing)
                Me.Close()
            Else
                Me.LoginErrorLabel.Text = "Supplied User Cannot Accept This Prompt."
            End If

            EnableWaiting(False)

        Else
            ' With PasswordYes_No, No closes at once and needs no credentials.
            user = "Not Required"
            result = DialogResult.No
            RaiseEvent PromptClosed(Me, Nothing)
            Me.Close()
        End If

    End Sub

End Class
