<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BeltadorShapedStateDisplay
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Appropriately dispose of this object
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not Me.seperator1 Is Nothing Then
                    Me.seperator1.Dispose()
                    Me.seperator1 = Nothing
                End If

                If Not Me.seperator2 Is Nothing Then
                    Me.seperator2.Dispose()
                    Me.seperator2 = Nothing
                End If

                If Not Me.mnuShapeWidthToolStripMenuItem Is Nothing Then
                    Me.mnuShapeWidthToolStripMenuItem.Dispose()
                    Me.mnuShapeWidthToolStripMenuItem = Nothing
                End If

                If Not Me.mnuDisplayShapeToolStripMenuItem Is Nothing Then
                    For i As Integer = Me.mnuDisplayShapeToolStripMenuItem.DropDownItems.Count - 1 To 0 Step -1
                        If TypeOf Me.mnuDisplayShapeToolStripMenuItem.DropDownItems(i) Is ToolStripMenuItem Then
                            With CType(mnuDisplayShapeToolStripMenuItem.DropDownItems(i), System.Windows.Forms.ToolStripMenuItem)
                                RemoveHandler .Click, ShapeClickHandler
                                .Dispose()
                            End With
                        End If
                    Next
                    mnuDisplayShapeToolStripMenuItem.DropDownItems.Clear()

                    RemoveHandler mnuDisplayShapeToolStripMenuItem.Click, ShapeWidthHandler
                    mnuDisplayShapeToolStripMenuItem.Dispose()
                    mnuDisplayShapeToolStripMenuItem = Nothing
                End If

                RemoveHandler ControlHandler.GetInstance.GetCaptureControlList.ListChanged, ListChangedHandler
            End If

            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    End Sub
End Class
