Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReadDisplayObject
    Inherits SeldaVex.DisplayObject

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing AndAlso components IsNot Nothing) Then
                components.Dispose()
            End If
            If disposing AndAlso dTagMap IsNot Nothing Then
                If Monitor.TryEnter(updateLock) Then
                    Try
                        dTagMap.Clear()
                        dTagMap = Nothing
                    Catch ex As Exception

                    Finally
                        Monitor.Exit(updateLock)
                    End Try
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThisToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.BackColor = System.Drawing.Color.LightSteelBlue
        '
        'ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem
        '
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem.Name = "ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem"
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem.Size = New System.Drawing.Size(296, 22)
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem.Text = "This should only be on ReadDisplayObject"
        '
        'ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1
        '
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1.Name = "ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1"
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1.Size = New System.Drawing.Size(296, 22)
        Me.ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1.Text = "This should only be on ReadDisplayObject"
        '
        'ThisToolStripMenuItem
        '
        Me.ThisToolStripMenuItem.Name = "ThisToolStripMenuItem"
        Me.ThisToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ThisToolStripMenuItem.Text = "this"
        '
        'ThisToolStripMenuItem1
        '
        Me.ThisToolStripMenuItem1.Name = "ThisToolStripMenuItem1"
        Me.ThisToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.ThisToolStripMenuItem1.Text = "this"
        '
        'ReadDisplayObject
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "ReadDisplayObject"
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ThisShouldOnlyBeOnReadDisplayObjectToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ThisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ThisToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents mnuTagPickerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuStyle As ToolStripMenuItem
End Class
