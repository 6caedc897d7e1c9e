''' <summary>
''' Edits a lookup list's source row (path and its two parameters); the path is offered from the
''' tags of Tag.xml in DataPath.
''' </summary>
Public Class Tools_ExtendedTagPicker
    Inherits DetailRowForm

    Public Event SourceTagsAccepted(ByVal sender As Object, ByVal dr As DataRow, ByVal newSource As Boolean)

    Private ReadOnly bNewSource As Boolean

    Public Property DataPath As String

    Public Sub New(ByVal newSource As Boolean)
        bNewSource = newSource
    End Sub

    Public Sub InitDialog(ByVal dr As DataRow)
        Row = dr
        Text = "Lookup Source"
        SetChoices("path", Globals.TagSources(DataPath))
        ShowDialog()
    End Sub

    Protected Overrides Sub OnSaved()
        RaiseEvent SourceTagsAccepted(Me, Row, bNewSource)
    End Sub
End Class
