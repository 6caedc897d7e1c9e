''' <summary>
''' The note editor Documentation opens for a file: hosts the WPF note update control, whose
''' WantsToClose event the opener handles.
''' </summary>
Public Class DocumentationNoteDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents WpF_BeltadorDocumentationNoteUpdate1 As WelriVio.WPF_BeltadorDocumentationNoteUpdate

    Public Sub New()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.WpF_BeltadorDocumentationNoteUpdate1 = New WelriVio.WPF_BeltadorDocumentationNoteUpdate()
        Me.SuspendLayout()
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Child = Me.WpF_BeltadorDocumentationNoteUpdate1
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.ElementHost1)
        Me.Name = "DocumentationNoteDialog"
        Me.Text = "Documentation Notes"
        Me.ResumeLayout(False)
    End Sub
End Class
