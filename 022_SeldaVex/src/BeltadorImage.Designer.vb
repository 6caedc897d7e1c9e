<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorImage
    Inherits SeldaVex.ReadDisplayObject

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing AndAlso components IsNot Nothing) Then
                components.Dispose()
            End If
            If disposing Then
                Dim i As Integer = DisplayPanel.Controls.Count
                For iIndex As Integer = i - 1 To 0 Step -1
                    If DisplayPanel.Controls(iIndex).Name.Contains("Picture") Then
                        Dim c As Control = DisplayPanel.Controls(iIndex)
                        DisplayPanel.Controls.Remove(c)
                        c.Dispose()
                    End If
                Next
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
