''' <summary>
''' The login prompt of a permission check: user name and password, logged in through the SecurityManager
''' (session, user lookup, password, the permission asked for). DisplayForm returns whether it logged in a
''' user who holds the permission.
''' </summary>
Public Class frmLoginLocal
    Inherits Form

    ''' <summary>
    ''' DisplayForm sets this before the dialog opens, and LoginButton_Click reads it when the user
    ''' tries to log in.
    ''' </summary>
    Private sPermission As String = ""
    Friend WithEvents UsernameTB As New TextBox With {.Name = "UsernameTB", .Location = New Point(90, 40), .Width = 180}
    Friend WithEvents PasswordTB As New TextBox With {.Name = "PasswordTB", .Location = New Point(90, 70), .Width = 180, .UseSystemPasswordChar = True}
    Friend WithEvents LoginButton As New Button With {.Name = "LoginButton", .Text = "Login", .Location = New Point(114, 105)}
    ''' <summary>
    ''' Because its DialogResult is Cancel, clicking it (or pressing Escape, as the CancelButton)
    ''' closes the modal dialog, and DisplayForm returns False.
    ''' </summary>
    Friend WithEvents CancelLoginButton As New Button With {.Name = "CancelLoginButton", .Text = "Cancel", .Location = New Point(195, 105), .DialogResult = DialogResult.Cancel}
    Friend MessageLabel As New Label With {.Name = "MessageLabel", .Location = New Point(12, 10), .Size = New Size(260, 26)}

    Public Sub New()
        Text = "Login"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(284, 140)
        Controls.AddRange({MessageLabel,
                           New Label With {.Text = "Username:", .Location = New Point(12, 43), .AutoSize = True}, UsernameTB,
                           New Label With {.Text = "Password:", .Location = New Point(12, 73), .AutoSize = True}, PasswordTB,
                           LoginButton, CancelLoginButton})
        AcceptButton = LoginButton
        CancelButton = CancelLoginButton
    End Sub

    Public Function DisplayForm(permission As String, form As Form) As Boolean
        sPermission = permission
        MessageLabel.Text = "Log in with the permission '" & permission & "'."
        Dim result As DialogResult
        ' ShowDialog must run on the thread that owns the owner form, so from another thread the
        ' call goes through Invoke and its boxed result is converted back.
        If form IsNot Nothing AndAlso form.InvokeRequired Then
            result = CType(form.Invoke(Function() ShowDialog(form)), DialogResult)
        ElseIf form IsNot Nothing Then
            result = ShowDialog(form)
        Else
            result = ShowDialog()
        End If
        ' Only LoginButton_Click sets OK, so closing the window or cancelling returns False.
        Return result = DialogResult.OK
    End Function

    ''' <summary>
    ''' The session is checked first, then the name and password, then the permission. A failure at
    ''' any step leaves the dialog open with the reason shown, so the user can try again.
    ''' </summary>
    Private Sub LoginButton_Click(sender As Object, e As EventArgs) Handles LoginButton.Click
        Dim sm As SecurityManager = SecurityManager.getInstance()
        Dim sr As SecurityManager.SessionResponse = sm.StartSecureSession(UsernameTB.Text, PasswordTB.Text)
        ' Only a local session or a successful remote one goes on; any other response code shows
        ' the manager's message.
        If sr.ResponseCode <> SecurityManager.SessionTypes.Local AndAlso sr.ResponseCode <> SecurityManager.SessionTypes.Remote_Successful Then
            MessageLabel.Text = sr.ResponseMessage
            Return
        End If

        ' An unknown name (GetUser returning Nothing) shows the same message as a wrong password.
        Dim user As BeltadorUser = sm.GetUser(UsernameTB.Text)
        If user Is Nothing OrElse user.IsValidLogin(UsernameTB.Text, PasswordTB.Text) = False Then
            MessageLabel.Text = "Incorrect Username or Password."
        ElseIf user.ChallengePermissions(sPermission) = False Then
            MessageLabel.Text = "User does not have the ability to '" & sPermission & "'."
        Else
            ' Setting DialogResult closes the modal dialog, and DisplayForm then returns True.
            sm.SetLoggedInUser(user)
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
