Imports System.Runtime.InteropServices

Module Helpers

    <DllImport("user32.dll")>
    Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean : End Function
    Public Sub Suspend(control As System.Windows.Forms.Control)
        ' Mono has no LockWindowUpdate: there the recolouring just runs unlocked.
        Try : LockWindowUpdate(control.Handle) : Catch ex As EntryPointNotFoundException : End Try
    End Sub

    Public Sub [Resume](control As System.Windows.Forms.Control)
        ' Passing zero unlocks the single window Windows allows to be locked at once.
        Try : LockWindowUpdate(IntPtr.Zero) : Catch ex As EntryPointNotFoundException : End Try
    End Sub

    ''' <summary>Disposes every child control; a disposed control leaves its parent's collection.</summary>
    Public Sub DisposeChildren(control As System.Windows.Forms.Control)
        Do While control.Controls.Count > 0
            control.Controls(0).Dispose()
        Loop
    End Sub

    ''' <summary>
    ''' Opens the colour selector on start and passes the chosen colour to apply on OK; the selector
    ''' is disposed either way.
    ''' </summary>
    Public Sub PickColor(start As Color, apply As Action(Of Color))
        Using selector As New MeldeNor.HMI.ColorSelector(start)
            If selector.ShowDialog() = DialogResult.OK Then apply(selector.Color)
        End Using
    End Sub

    ''' <summary>
    ''' Find/Replace of the screen editor: replaces the text in the base texts and tags of the controls
    ''' on the panel and reloads the screen from them.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Async Sub ReplaceString(panel As Panel, search As String, replace As String, createUndoState As Boolean)
        Dim handler = ControlHandler.GetInstance()
        Dim screen As DataSet = Await handler.GenerateScreenDataSet(CType(panel.Parent, DisplayObject))
        For Each table As DataTable In screen.Tables
            For Each row As DataRow In table.Rows
                For Each column As DataColumn In table.Columns
                    If (column.ColumnName.StartsWith("basetext") OrElse column.ColumnName.StartsWith("tag")) AndAlso TypeOf row(column) Is String Then
                        row(column) = CStr(row(column)).Replace(search, replace)
                    End If
                Next
            Next
        Next
        handler.LoadScreenFromDataSet(screen, True, False, createUndoState)
    End Sub

End Module
