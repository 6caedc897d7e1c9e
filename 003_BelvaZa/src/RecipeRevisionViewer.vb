''' <summary>
''' Lists the recipe revisions the engine logged (its RecipeRevision table), newest first. It is
''' opened with the engine's configuration path, "http://host:port/%%SPECIAL::CONFIGURATIONDATAPATH%%".
''' </summary>
Public Class RecipeRevisionViewer
    Inherits System.Windows.Forms.Form

    Private sEngineUrl As String

    Friend WithEvents dgRevisions As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                              .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}

    Public Sub New(ByVal sConfigurationUrl As String)
        ' The server part of the path, e.g. "HTTP://localhost:19336/".
        sEngineUrl = sConfigurationUrl.Substring(0, sConfigurationUrl.IndexOf("/", sConfigurationUrl.IndexOf("//") + 2) + 1)
        Controls.Add(dgRevisions)
        ClientSize = New Size(900, 500)
        Text = "Recipe Revisions"
    End Sub

    Private Sub LoadRevisions(sender As Object, e As EventArgs) Handles Me.Load
        Dim sMessage As String = ""
        Dim ds As DataSet = AlveZa.Global.Functions.GetTableDataFromDataservEngine(sEngineUrl & "GetData?Table=RecipeRevision&SortField=RevDate&SortDirection=DESC", sMessage)
        If ds Is Nothing Then
            Dim md As New BeltadorMessaging.MessageDisplay("Could not load recipe revisions", sMessage, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        Else
            dgRevisions.DataSource = ds.Tables(0)
        End If
    End Sub
End Class
