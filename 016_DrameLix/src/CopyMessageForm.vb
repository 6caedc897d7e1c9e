' Shows a text in a resizable message window, lets the user copy it to the clipboard, and closes
' on Done. SetLabelText fills the label and then resizes the form and moves both buttons around
' the label. The form centres itself on the main window held by the DrameLix_Info singleton, once
' in the constructor and again on Load.
Imports System.Drawing
Imports System.Windows.Forms

Public Class CopyMessageForm

    Private Sub CopyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyBtn.Click
        Clipboard.SetText(Me.Label1.Text)
    End Sub

    Private Sub DoneBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneBtn.Click
        Me.Close()
    End Sub

    Public Sub SetLabelText(ByVal str As String)
        If Label1.InvokeRequired Then
            ' Invoke re-runs this method on the label's own thread, so the resizing branch only
            ' ever runs there.
            Label1.Invoke(Sub() SetLabelText(str))
        Else
            Label1.Text = str
            Me.Width = Label1.Width + 35
            ' The height is label height + 12 gap + button height + 48. For example, a 100-pixel
            ' label and 23-pixel buttons give 183.
            Me.Height = Label1.Height + 12 + CopyBtn.Height + 48
            Me.CopyBtn.Location = New System.Drawing.Point(CopyBtn.Location.X, Label1.Location.Y + Label1.Height + 12)
            ' Done keeps a 35-pixel margin from the right edge of the resized form, and both
            ' buttons sit 12 pixels below the label.
            Me.DoneBtn.Location = New System.Drawing.Point(Me.Width - (DoneBtn.Width + 35), Label1.Location.Y + Label1.Height + 12)
        End If
    End Sub

    Private Sub On_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.StartPosition = FormStartPosition.Manual
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            ' Load centres again with the size at that moment, so a SetLabelText call before
            ' showing is taken into account.
            Me.Location = New Point(DrameLix_Info.getInstance().MainForm.Location.X + (DrameLix_Info.getInstance().MainForm.Width / 2) - (Me.Width / 2), DrameLix_Info.getInstance().MainForm.Location.Y + (DrameLix_Info.getInstance().MainForm.Height / 2) - (Me.Height / 2))
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.StartPosition = FormStartPosition.Manual
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Location = New Point(DrameLix_Info.getInstance().MainForm.Location.X + (DrameLix_Info.getInstance().MainForm.Width / 2) - (Me.Width / 2), DrameLix_Info.getInstance().MainForm.Location.Y + (DrameLix_Info.getInstance().MainForm.Height / 2) - (Me.Height / 2))
        End If
    End Sub
End Class
