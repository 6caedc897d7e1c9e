''' <summary>
''' Panel with double buffering turned on whose right-click menu acts on its BackgroundImage. The
''' menu can save the image as a BMP file, copy it to the clipboard as a bitmap, or open a copy in
''' an ImagePrint form under the same MDI parent as the panel's form.
''' </summary>
Public Class BufferedPanel

    Public Sub New()
        MyBase.New()

        'This call is required by the Control Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.DoubleBuffered = True

    End Sub

    Private Sub BufferedPanel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        If e.Button = MouseButtons.Right Then
            mnuPopUp.Show(Me, e.Location)
        End If
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Dim drSave As DialogResult = dlgSave.ShowDialog
        ' The file is written in BMP format whatever extension the dialog returns; Cancel and
        ' other results do nothing.
        If drSave = DialogResult.OK Or drSave = DialogResult.Yes Then Me.BackgroundImage.Save(dlgSave.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Dim dobjCopy As New DataObject
        dobjCopy.SetData(DataFormats.Bitmap, True, Me.BackgroundImage)
        Clipboard.SetDataObject(dobjCopy)
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Dim ipPrint As New ImagePrint
        ' The panel's direct parent must be a Form, or this cast throws.
        ipPrint.MdiParent = CType(Me.Parent, Form).MdiParent
        ipPrint.DisplayForm(New Bitmap(Me.BackgroundImage))
    End Sub

End Class
