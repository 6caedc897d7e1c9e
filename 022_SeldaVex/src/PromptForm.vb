' Shows a modal, themed prompt whose buttons come from the name of a PromptType value. For the
' Password types it also collects a user name and password, which must pass the
' CanAcceptPasswordPrompts permission check before that answer closes the form. ShowPrompt
' switches to the main screen's thread when needed, applies colors through PromptForeColor and
' PromptBackColor, builds and places the buttons, then calls ShowDialog. Two-button clicks go
' through GetResult, which turns the caption into a DialogResult, stores it in result, raises
' PromptClosed and closes the form. CreateParams, CheckAeroEnabled and WndProc choose how the
' window frame is drawn, depending on whether desktop composition is on.
Imports System.Windows.Forms
Imports TormeMex

Imports System.Runtime.InteropServices
Public Class PromptForm


    ''' <summary>
    ''' ShowPrompt uses Primary as the fore color, which also fills the title bar, and Secondary as
    ''' the back color.
    ''' </summary>
    Public Class PromptTheme
        Public Primary As Color
        Public Secondary As Color
        Public Icon As Bitmap
        Public Sub New(primary As Color, secondary As Color, icon As Bitmap)
            Me.Primary = primary
            Me.Secondary = secondary
            Me.Icon = icon
        End Sub
    End Class
    Public Class PromptThemes
        ''' <summary>
        ''' These shared instances are reused by every prompt, so changing a field on one changes it
        ''' for all later prompts.
        ''' </summary>
        Public Shared Warning As New PromptTheme(Color.Firebrick, Color.LightGray, My.Resources.excl)
        Public Shared Caution As New PromptTheme(Color.Wheat, Color.LightGray, My.Resources.warning)
        Public Shared Info As New PromptTheme(Color.RoyalBlue, Color.LightGray, My.Resources.info)
        Public Shared Good As New PromptTheme(Color.SeaGreen, Color.LightGray, My.Resources.check)

    End Class
    ''' <summary>
    ''' Prevents font smoothing in .NET
    ''' </summary>
    Public Class AliasedLabel
        Inherits Label
        ''' <summary>
        ''' The chosen hint is put on the Graphics before the base class paints, so it decides how
        ''' this control's text is drawn.
        ''' </summary>
        Public Property TextRenderingHint As Drawing.Text.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            pe.Graphics.TextRenderingHint = Me.TextRenderingHint
            MyBase.OnPaint(pe)
        End Sub
    End Class

    Public Class AliasedButton
        Inherits Button
        Public Property TextRenderingHint As Drawing.Text.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            pe.Graphics.TextRenderingHint = Me.TextRenderingHint
            MyBase.OnPaint(pe)
        End Sub
    End Class

    Public Class AliasedTextBox
        Inherits TextBox
        Public Property TextRenderingHint As Drawing.Text.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            pe.Graphics.TextRenderingHint = Me.TextRenderingHint
            MyBase.OnPaint(pe)
        End Sub
    End Class

    Public Class AliasedPictureBox
        Inherits PictureBox
        Public Property TextRenderingHint As Drawing.Text.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            ' Stretch mode is set again on every paint, so any SizeMode set elsewhere is
            ' overridden once the box draws.
            Me.SizeMode = PictureBoxSizeMode.StretchImage
            pe.Graphics.TextRenderingHint = Me.TextRenderingHint
            pe.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            MyBase.OnPaint(pe)
        End Sub
    End Class

    Public Class NativeStructs
        ''' <summary>
        ''' DwmExtendFrameIntoClientArea reads these four integers in this order, so reordering the
        ''' fields changes which edge each value applies to.
        ''' </summary>
        Public Structure MARGINS
            Public leftWidth As Integer
            Public rightWidth As Integer
            Public topHeight As Integer
            Public bottomHeight As Integer
        End Structure
    End Class

    Public Class NativeMethods

        <DllImport("dwmapi")>
        Public Shared Function DwmExtendFrameIntoClientArea(hWnd As IntPtr, ByRef pMarInset As NativeStructs.MARGINS) As Integer : End Function

        <DllImport("dwmapi")>
        Friend Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer : End Function

        <DllImport("dwmapi.dll")>
        Public Shared Function DwmIsCompositionEnabled(ByRef pfEnabled As Integer) As Integer : End Function

    End Class

    Public Class NativeConstants
        Public Const CS_DROPSHADOW As Integer = &H20000
        Public Const WM_NCPAINT As Integer = &H85
    End Class

    ''' <summary>
    ''' It is raised only from GetResult, just before Close, so the single OK button of
    ''' PromptType.OK never raises it.
    ''' </summary>
    Public Event PromptClosed(sender As Object, e As EventArgs)

    ''' <summary>
    ''' The fore color recolors text in the three panels, skipping text boxes so input stays
    ''' readable. It also becomes the background of the icon and the title bar.
    ''' </summary>
    Public Property PromptForeColor As Object
        Get
            Return _pfc
        End Get
        Set(value As Object)
            _pfc = value
            Dim ctrls() As Panel = {LoginPanel, ButtonPanel, PromptPanel}
            For Each p In ctrls
                For Each ctrl As Control In p.Controls
                    If ctrl.GetType IsNot GetType(AliasedTextBox) Then ctrl.ForeColor = value
                Next
                p.ForeColor = value
            Next
            IconBox.BackColor = value
            TitleLabel.BackColor = value
            TitlePanel.BackColor = value

        End Set
    End Property

    ''' <summary>
    ''' The back color is set on every panel child. Text boxes are then lightened from it, the title
    ''' text is forced to WhiteSmoke, and the form background matches.
    ''' </summary>
    Public Property PromptBackColor As Object
        Get
            Return _pbc
        End Get
        Set(value As Object)
            _pbc = value
            Dim ctrls() As Panel = {LoginPanel, ButtonPanel, PromptPanel}
            For Each p In ctrls
                For Each ctrl As Control In p.Controls
                    ctrl.BackColor = value
                    If ctrl.GetType Is GetType(AliasedTextBox) Then ctrl.BackColor = ControlPaint.LightLight(ctrl.BackColor)
                Next
                p.BackColor = value
            Next
            TitleLabel.ForeColor = Color.WhiteSmoke
            TitlePanel.ForeColor = value
            Me.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' These match the fallbacks ShowPrompt uses when no color is given.
    ''' </summary>
    Private _pfc As Object = Color.FromArgb(70, 70, 70)
    Private _pbc As Object = SystemColors.ScrollBar
    Public data As Object
    ''' <summary>
    ''' This starts as Cancel and changes only when GetResult parses a caption or OkButtonClicked
    ''' runs, so closing the form any other way leaves Cancel.
    ''' </summary>
    Public result As DialogResult = Windows.Forms.DialogResult.Cancel
    ''' <summary>
    ''' This is filled from the user box whenever credentials are checked, even when the check later
    ''' fails.
    ''' </summary>
    Public user As String = ""
    Public currentType As PromptType
    Private aeroEnabled As Boolean

    ''' <summary>
    ''' CreateParams is read while the window handle is being created, so calling CheckAeroEnabled
    ''' here sets aeroEnabled before WndProc handles any frame painting. Without composition, the
    ''' class drop shadow is used instead.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            CheckAeroEnabled()

            Dim cp As CreateParams = MyBase.CreateParams
            If (Not aeroEnabled) Then
                cp.ClassStyle = cp.ClassStyle Or NativeConstants.CS_DROPSHADOW
                Return cp
            Else
                Return cp
            End If
        End Get
    End Property

    ''' <summary>
    ''' The message is always passed on to the base handler after the frame has been adjusted.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case NativeConstants.WM_NCPAINT
                Dim val = 2
                If aeroEnabled Then
                    ' When composition is on, each non-client paint sets DWM attribute 2 to value
                    ' 2 (a 4-byte integer) and extends the frame one pixel into the left edge.
                    ' Both return codes are ignored.
                    NativeMethods.DwmSetWindowAttribute(Handle, 2, val, 4)
                    Dim margins As New NativeStructs.MARGINS With {.bottomHeight = 0, .leftWidth = 1, .rightWidth = 0, .topHeight = 0}
                    NativeMethods.DwmExtendFrameIntoClientArea(Handle, margins)
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Composition counts as on only when the OS major version is 6 or higher and
    ''' DwmIsCompositionEnabled writes 1.
    ''' </summary>
    Private Sub CheckAeroEnabled()
        If (Environment.OSVersion.Version.Major >= 6) Then
            Dim enabled As Integer = 0
            Try
                NativeMethods.DwmIsCompositionEnabled(enabled)
            Catch ex As DllNotFoundException
                ' No dwmapi (Mono on Linux, whose kernel version may pass the check above): no composition.
            End Try
            ' If the call fails and leaves enabled untouched, it is still 0, so composition is
            ' treated as off.
            aeroEnabled = (enabled = 1)
        Else
            aeroEnabled = False
        End If
    End Sub


    Private Async Function GetResult(btn As System.Windows.Forms.Button) As Task(Of DialogResult)
        Dim answer = btn.Text
        ' Credentials are checked for the answer that follows "Password" in the type name, or for
        ' either answer when the type is PasswordYes_PasswordNo.
        If LoginPanel.Visible AndAlso ((answer = "Yes" AndAlso currentType <> PromptType.Yes_PasswordNo) OrElse (answer = "No" AndAlso currentType <> PromptType.PasswordYes_No)) Then
            ' The user field is taken before validation, so it holds the typed name even when the
            ' prompt stays open. Returning None leaves the dialog open for another try.
            user = UserText.Text
            If String.IsNullOrEmpty(UserText.Text) Then
                UserText.Focus()
                Return DialogResult.None
            ElseIf String.IsNullOrEmpty(PasswordText.Text) Then
                PasswordText.Focus()
                Return DialogResult.None
            Else

                Dim uname As String = UserText.Text
                Dim pwd As String = PasswordText.Text
                ' The check runs on a thread-pool thread. The local copies make the lambda read
                ' the values taken at click time, not the live text boxes.
                Dim permissionCheck As Task(Of Boolean) = Task.Run(Function() SecurityManager.getInstance.CheckUserPermissions_NoPersistence(uname, pwd, "CanAcceptPasswordPrompts"))
                ' Hiding the buttons while the check is awaited prevents a second click from
                ' starting another check.
                ButtonPanel.Visible = False
                PromptMessage.ForeColor = _pfc
                PromptMessage.Text = "Exchanging with Beltador Engine -- Please Wait."
                ' This local exists only in this block, so the later TryParse writes the form's
                ' result field, not this Boolean.
                Dim result As Boolean = Await permissionCheck
                ButtonPanel.Visible = True
                If result Then
                    PromptMessage.ForeColor = _pfc
                    PromptMessage.Text = "Login Success -- Window will automatically close."
                Else
                    PromptMessage.Text = $"User: '{user}' does not have permissions to proceed."
                    PromptMessage.ForeColor = Color.Red
                    Return DialogResult.None
                End If

            End If
        End If

        ' Parsing uses the button caption, so captions must match DialogResult names. For example,
        ' "Yes" gives Yes and "Cancel" gives Cancel; a caption that does not parse returns None
        ' and the form stays open.
        If System.Enum.TryParse(Of DialogResult)(answer, result) Then
            RaiseEvent PromptClosed(Me, Nothing)
            Me.Close()
            Return result
        End If
        Return DialogResult.None
    End Function
    ''' <summary>
    ''' The member names double as button captions: the part before and after the underscore labels
    ''' buttons A and B, and a "Password" prefix marks the answer that needs credentials.
    ''' </summary>
    Public Enum PromptType
        OK_Cancel = 1
        OK = 2
        Yes_No = 3
        PasswordYes_No = 4
        Yes_PasswordNo = 5
        PasswordYes_PasswordNo = 6
    End Enum

    Public Async Function ShowPrompt(message As String, type As PromptType, theme As PromptTheme) As Task(Of DialogResult)
        Return Await ShowPrompt(message, type, theme.Primary, theme.Secondary, theme.Icon, "Input Required")
    End Function
    Public Async Function ShowPrompt(message As String, title As String, type As PromptType, theme As PromptTheme) As Task(Of DialogResult)
        Return Await ShowPrompt(message, type, theme.Primary, theme.Secondary, theme.Icon, title)
    End Function

    ''' <summary>
    ''' A color left as Nothing equals the empty Color, which selects the same defaults as the
    ''' backing fields.
    ''' </summary>
    Public Async Function ShowPrompt(message As String, Optional type As PromptType = PromptType.OK_Cancel, Optional fore As Color = Nothing, Optional back As Color = Nothing, Optional icon As Image = Nothing, Optional title As String = "Input Required") As Task(Of DialogResult)
        If frmMainScreen.getInstance.InvokeRequired Then
            ' This re-enters ShowPrompt on frmMainScreen's UI thread, so the form is built and
            ' shown there.
            Return Await frmMainScreen.getInstance.Invoke(Function() Me.ShowPrompt(message, type, fore, back, icon, title))
        Else
            Me.currentType = type
            Me.PromptForeColor = If(fore = Nothing, Color.FromArgb(70, 70, 70), fore)
            Me.PromptBackColor = If(back = Nothing, SystemColors.ScrollBar, back)
            Me.PromptMessage.Text = message
            Me.IconBox.Image = icon
            Me.TitleLabel.Text = title
            Dim t As String = type.ToString()
            ' Without a Password type, the button panel moves up into the login panel's place and
            ' the form shrinks to the title, message and button panels stacked together.
            If Not t.Contains("Password") Then 'hide login stuff
                Me.ButtonPanel.Location = Me.LoginPanel.Location
                Me.LoginPanel.Visible = False
                Me.Size = New Size(Me.ButtonPanel.Width, Me.ButtonPanel.Height + Me.TitlePanel.Height + Me.PromptPanel.Height)
            Else
                ' Removing the prefix turns "PasswordYes_No" into "Yes_No", so the captions become
                ' Yes and No.
                t = t.Replace("Password", "")
            End If
            ' Each button is a third of the panel wide and two-thirds of it high. With a 300×60
            ' panel, that gives wd 100 and hi 40.
            Dim wd = Me.ButtonPanel.Width / 3
            Dim hi = Me.ButtonPanel.Height / 1.5F
            If type = PromptType.OK Then
                Dim OkButton As New PromptForm.AliasedButton()
                OkButton.Text = "Ok"
                OkButton.Size = New Size(wd, hi)
                OkButton.Font = Me.PromptMessage.Font
                ' The OK button is centered: with 300×60 it lands at (150-50, 30-20) = (100, 10).
                ' The divisions give Doubles, which are converted to Integers.
                OkButton.Location = New System.Drawing.Point((Me.ButtonPanel.Width / 2) - (wd / 2), (Me.ButtonPanel.Height / 2) - (hi / 2))
                AddHandler OkButton.Click, AddressOf Me.OkButtonClicked
                Me.AcceptButton = OkButton
                Me.ButtonPanel.Controls.Add(OkButton)
            Else
                Dim captions = t.Split("_"c)
                Dim ButtonA As New PromptForm.AliasedButton()
                Dim ButtonB As New PromptForm.AliasedButton()
                ButtonA.Text = captions(0)
                ButtonA.Size = New Size(wd, hi)
                ButtonA.Font = Me.PromptMessage.Font
                ' Button A is centered at one third of the width and button B at two thirds. With
                ' width 300 and wd 100, A's left edge is 50 and B's is 150.
                ButtonA.Location = New System.Drawing.Point((Me.ButtonPanel.Width / 3) - (wd / 2), (Me.ButtonPanel.Height / 2) - (hi / 2))
                AddHandler ButtonA.Click, AddressOf ButtonAClicked
                Me.AcceptButton = ButtonA
                ButtonB.Text = captions(1)
                ButtonB.Size = New Size(wd, hi)
                ButtonB.Font = Me.PromptMessage.Font
                ButtonB.Location = New System.Drawing.Point((2 * Me.ButtonPanel.Width / 3) - (wd / 2), (Me.ButtonPanel.Height / 2) - (hi / 2))
                AddHandler ButtonB.Click, AddressOf ButtonBClicked

                Me.ButtonPanel.Controls.AddRange({ButtonA, ButtonB})
            End If

            Me.StartPosition = FormStartPosition.CenterScreen
            ' The Async signature wraps a synchronous call: ShowDialog blocks until the form
            ' closes and returns the form's final DialogResult.
            Return Me.ShowDialog()
        End If
    End Function

    ''' <summary>
    ''' Both handlers assign what GetResult returns. A None result keeps a modal form open, so
    ''' failed validation does not dismiss the prompt.
    ''' </summary>
    Private Async Sub ButtonAClicked(sender As Object, e As EventArgs)
        Me.DialogResult = Await Me.GetResult(sender)
    End Sub

    Private Async Sub ButtonBClicked(sender As Object, e As EventArgs)
        Me.DialogResult = Await Me.GetResult(sender)
    End Sub
    ''' <summary>
    ''' The single OK button skips GetResult, so no credentials are checked and PromptClosed is not
    ''' raised.
    ''' </summary>
    Private Sub OkButtonClicked(sender As Object, e As EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.result = Windows.Forms.DialogResult.OK
    End Sub
End Class
