''' <summary>
''' Edits a FlexGraph's settings (title, fonts, colours, axes, series) in place; the caller re-plots
''' the graph once the dialog closes.
''' </summary>
Public Class GraphDesigner
    Inherits Form

    Private WithEvents pgGraph As New PropertyGrid With {.Dock = DockStyle.Fill}
    Private WithEvents cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.Text = "Graph Designer"
        Me.Size = New Size(400, 500)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.Add(pgGraph)
        Me.Controls.Add(cmdOK)
        Me.AcceptButton = cmdOK
    End Sub

    Public Property Graph As FlexGraph
        Get
            Return CType(pgGraph.SelectedObject, FlexGraph)
        End Get
        Set(ByVal value As FlexGraph)
            pgGraph.SelectedObject = value
        End Set
    End Property
End Class
