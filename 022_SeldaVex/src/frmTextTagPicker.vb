' A modal dialog for editing a text string and inserting tag placeholders of the form %%tag%% at
' the caret. DisplayDialog fills the tag list from the given object's TagMap before showing the
' dialog, so the load handler sees the filled list. A value set through DisplayText seeds the text
' box, and reading DisplayText afterwards returns the edited text.
Imports MibeNix

Public Class frmTextTagPicker

    Private sText As String
    Public Property DisplayText() As String
        Get
            ' The getter reads from the text box, so it returns the user's edits rather than only
            ' the value that was set.
            sText = tbText.Text
            Return sText
        End Get
        Set(ByVal value As String)
            sText = value
        End Set
    End Property

    Public Function DisplayDialog(ByVal rdo As ReadDisplayObject) As System.Windows.Forms.DialogResult

        tbText.Text = sText

        lbTags.Items.Clear()
        For Each kvp As KeyValuePair(Of String, Object) In rdo.TagMap
            Dim alias_ = TagHandler.GetInstance().GetAliasForTag(kvp.Key)
            lbTags.Items.Add(New ListViewItem(New String() {kvp.Key, CStr(alias_)}))
        Next
        If (lbTags.Items.Count > 0) Then
            lbTags.Items(0).Selected = True
        End If

        For Each lvc In lbTags.Columns
            ' A width of -1 sizes each column to its longest item.
            lvc.Width = -1
        Next

        Return Me.ShowDialog

    End Function

    Private Sub Me_OnLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If tbText.Text = "<Default Text>" Then
            tbText.Text = ""
            ' With exactly one tag, for example the key Name, the box is prefilled with %%Name%%.
            If lbTags.Items.Count = 1 Then
                tbText.Text = "%%" & lbTags.Items(0).Text & "%%"
            End If
        End If

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If lbTags.SelectedItems.Count = 0 Then Return
        Dim placeholder As String = "%%" & lbTags.SelectedItems(0).Text & "%%"
        Dim index As Integer = tbText.SelectionStart
        tbText.Text = tbText.Text.Insert(index, placeholder)
        ' Moves the caret past the inserted text: inserting %%A%% at index 3 leaves the caret at
        ' 8.
        tbText.SelectionStart = index + placeholder.Length
        tbText.Focus()
        tbText.ScrollToCaret()
    End Sub

    Public Sub New()
        InitializeComponent()
        tbText.WordWrap = False
    End Sub

    Private Sub Me_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        tbText.SelectAll()
        tbText.Focus()
        tbText.Select()
    End Sub

    Private Sub OpenExpressionDesignerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenExpressionDesignerToolStripMenuItem.Click

        Dim ed As New ExpressionDesigner(Me.tbText.Text, Function(expr As String) RegularExpression.Parse(expr, Nothing))

        ed.Show()

    End Sub
End Class
