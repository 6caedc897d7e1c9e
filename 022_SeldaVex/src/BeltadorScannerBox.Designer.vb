<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeltadorScannerBox
    Inherits ReadDisplayObject

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try

            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
            If disposing Then

                If TextEntryPanelList IsNot Nothing Then
                    For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
                        entryPanel.Dispose()
                    Next
                    TextEntryPanelList.Clear()
                    TextEntryPanelList = Nothing
                End If

                fDisplayFont = Nothing
                eState = ScannerBoxStates.Disabled
                previousState = ScannerBoxStates.Disabled

                If dlgFont IsNot Nothing Then
                    dlgFont.Dispose()
                    dlgFont = Nothing
                End If

                If mnuFontToolStripMenuItem IsNot Nothing Then
                    mnuFontToolStripMenuItem.Dispose()
                    mnuFontToolStripMenuItem = Nothing
                End If
                If AcceptWaitTimer IsNot Nothing Then
                    AcceptWaitTimer.Stop()
                    AcceptWaitTimer.Dispose()
                    AcceptWaitTimer = Nothing
                End If

                If MessageLabel IsNot Nothing Then
                    DisplayPanel.Controls.Remove(MessageLabel)
                    MessageLabel.Dispose()
                    MessageLabel = Nothing
                End If

                If mnuFocusTestToolStripMenuItem IsNot Nothing Then
                    mnuFocusTestToolStripMenuItem.Dispose()
                    mnuFocusTestToolStripMenuItem = Nothing
                End If

                If FocusTimer IsNot Nothing Then
                    FocusTimer.Stop()
                    FocusTimer.Dispose()
                    FocusTimer = Nothing
                End If

                RemoveHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf UpdateValues
            End If

        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DisplayPanel
        '
        Me.DisplayPanel.Size = New System.Drawing.Size(903, 175)
        '
        'BeltadorScannerBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Name = "BeltadorScannerBox"
        Me.Size = New System.Drawing.Size(903, 175)
        Me.Controls.SetChildIndex(Me.DisplayPanel, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
