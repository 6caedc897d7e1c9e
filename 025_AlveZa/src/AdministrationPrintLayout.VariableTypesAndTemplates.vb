' Handles the editing actions of the print layout administration form: shifting every text item of
' the selected layout vertically, blocking arrow keys while controls are captured, opening the
' mapping editor, grid settings and grid painting, setting a variable's type, and picking a
' generated template. All of it works on the form's dsPrintLayout dataset. List view items carry
' their DataRow in Tag, and display controls carry their row in Tag, which is how data and screen
' positions are kept in step. ControlHandler holds the grid size and draw flag that the paint
' routine reads and the timer repaints. The template picker builds each candidate on a copy of the
' dataset and replaces dsPrintLayout only when the user selects one.
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing
Imports System.Data.SqlClient
Imports SeldaVex
Imports BeltadorGlobal
Imports MeldeNor
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports TorveTro

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the offset to the "y" of every TEXT row of the selected layout and moves the matching
    ''' display control by the same amount, so data and display stay aligned; with y = -5, a row at
    ''' 40 becomes 35 and its control's Top drops by 5 pixels. Nothing happens unless exactly one
    ''' layout is selected.
    ''' </summary>
    Private Sub MoveAllText(y As Integer)
        If lvLayouts.SelectedItems.Count <> 1 Then Return

        For Each row As DataRow In dsPrintLayout.Tables("TEXT").Rows
            ' Rows belong to the layout when their LAYOUT_Id equals that of the DataRow stored in
            ' the selected item's Tag.
            If row("LAYOUT_Id") = CType(lvLayouts.SelectedItems(0).Tag, DataRow)("LAYOUT_Id") Then
                row("y") += y

                'some reason text items in display artifacts do not have the table deferred to for the row.
                For Each c As Control In doLayout.GetDisplayPanel.Controls
                    ' Controls are matched by reference to the row, and the search stops at the
                    ' first match, so at most one control moves per row.
                    If c.Tag Is row Then
                        c.Top += y
                        Exit For
                    End If
                Next

            End If
        Next

    End Sub


    ''' <summary>
    ''' Shared by the three list views. While ControlHandler reports any captured control, arrow
    ''' keys are marked handled, so the list view does not act on them.
    ''' </summary>
    Private Sub lvLayouts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvLayouts.KeyDown, lvLabels.KeyDown, lvBarcodes.KeyDown

        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                Try
                    If ControlHandler.GetCaptureControlList.Count > 0 Then
                        e.Handled = True
                    End If
                Catch ex As Exception
                    ' A failure while reading the capture list is shown with its stack trace
                    ' instead of escaping the key handler.
                    MsgBox(ex.Message & Environment.NewLine & ex.StackTrace)
                End Try
        End Select

    End Sub
    Private Sub mnuPrintMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintMapping.Click
        ' The mapping editor works on this form's mapping dataset; once it saves, the mapping
        ' submenu is rebuilt from it.
        Dim frmMapping As New AdministrationPrintMapping With {.DataPath = sDataPath, .PrintMappingDataset = dsPrintMapping}
        ' The submenu is cleared before it is rebuilt, so old entries are not kept beside the new
        ' ones.
        AddHandler frmMapping.PrintMapping_Dataset_Accepted, Sub(o, ds, sPath)
                                                                 mnuPrintMapping.DropDownItems.Clear()
                                                                 AppendMappingMenus()
                                                             End Sub
        ' The editor is shown modeless, so this form stays usable, and the handler runs each time
        ' the editor raises the event.
        frmMapping.Show()
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        Try
            ' Convert.ToInt32 rounds the decimal to the nearest even integer, for example 2.5
            ' becomes 2. Any failure while setting the size is ignored.
            ControlHandler.GetInstance.GridSize = Convert.ToInt32(NumericUpDown1.Value)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ControlHandler.GetInstance.DrawGrid = CheckBox1.Checked
    End Sub

    Private Sub Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If ControlHandler.DrawGrid Then
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            ' Lines are spaced GridSize pixels apart. With a panel width of 205 and a grid of 10,
            ' the loop bound is 20.5, so i runs 0 to 20 and draws 21 columns at x = 0 through 200.
            Dim iGridSize As Integer = ControlHandler.GridSize

            Using pDark As New Pen(Brushes.DarkSlateBlue, 1)

            'draw the columns
            For i As Double = 0 To CType(doLayout.DisplayPanel.Width / iGridSize, Double)
                g.DrawLine(pDark, New Point(i * iGridSize, 0), New Point(i * iGridSize, doLayout.DisplayPanel.Height))
            Next

            'draw the rows
            For i As Double = 0 To CType(doLayout.DisplayPanel.Height / iGridSize, Double)
                g.DrawLine(pDark, New Point(0, i * iGridSize), New Point(doLayout.DisplayPanel.Width, i * iGridSize))
            Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' On each tick the display panel is repainted; the null-conditional skips this while doLayout
    ''' is Nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        doLayout?.DisplayPanel.Refresh()

    End Sub


    ''' <summary>
    ''' Signature for handlers that receive an accepted layout dataset together with its data path.
    ''' </summary>
    Public Delegate Sub PrintLayout_Dataset_AcceptedEventHandler(ByVal sender As Object, ByVal dsPrintLayout As DataSet, ByVal sDataPath As String)

    ''' <summary>
    ''' Ticks the type item whose Text equals the selected variable's stored "type" and unticks all
    ''' others, so item texts must match the stored strings exactly.
    ''' </summary>
    Private Sub TypeToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles TypeToolStripMenuItem.DropDownOpening
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim sType As Object = CType(lvVariables.SelectedItems(0).Tag, DataRow)("type")

        For i As Integer = 0 To TypeToolStripMenuItem.DropDownItems.Count - 1
            Dim tsType As ToolStripMenuItem = TypeToolStripMenuItem.DropDownItems(i)
            tsType.Checked = (tsType.Text = sType)
        Next

    End Sub

    ''' <summary>
    ''' This and the four handlers below follow one pattern: write the type into the row held in
    ''' Tag, then replace subitem 1 so the second column shows the new value.
    ''' </summary>
    Private Sub NormalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NormalToolStripMenuItem.Click
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvVariables.SelectedItems(0).Tag
        dr("type") = "Normal"
        lvVariables.SelectedItems(0).SubItems(1) = New ListViewItem.ListViewSubItem() With {.Text = dr("type")}

    End Sub
    Private Sub DateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DateToolStripMenuItem.Click
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvVariables.SelectedItems(0).Tag
        dr("type") = "Date"
        lvVariables.SelectedItems(0).SubItems(1) = New ListViewItem.ListViewSubItem() With {.Text = dr("type")}

    End Sub

    Private Sub TitleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TitleToolStripMenuItem.Click
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvVariables.SelectedItems(0).Tag
        dr("type") = "Title"
        lvVariables.SelectedItems(0).SubItems(1) = New ListViewItem.ListViewSubItem() With {.Text = dr("type")}

    End Sub

    Private Sub SerialToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SerialToolStripMenuItem.Click
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvVariables.SelectedItems(0).Tag
        dr("type") = "Serial"
        lvVariables.SelectedItems(0).SubItems(1) = New ListViewItem.ListViewSubItem() With {.Text = dr("type")}

    End Sub

    Private Sub ModelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModelToolStripMenuItem.Click
        If lvVariables.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvVariables.SelectedItems(0).Tag
        dr("type") = "Model"
        lvVariables.SelectedItems(0).SubItems(1) = New ListViewItem.ListViewSubItem() With {.Text = dr("type")}

    End Sub

    ''' <summary>
    ''' Offers each template as a tab. A tab lists the missing types when the layout's variables
    ''' lack any type the template requires; otherwise it shows a rendered preview of the template
    ''' applied to a copy of the dataset.
    ''' </summary>
    Private Sub cmdTemplates_Click(sender As Object, e As EventArgs) Handles cmdTemplates.Click
        If lvLayouts.SelectedItems.Count = 0 Then
            MessageBox.Show("Select a layout!")
            Return
        End If

        Dim iLayoutId As Integer = CType(lvLayouts.SelectedItems(0).Tag, DataRow)("LAYOUT_Id")
        Dim drLayout As DataRow = dsPrintLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & iLayoutId.ToString).FirstOrDefault
        ' The position is kept so the same layout can be reselected after FillLayouts; this relies
        ' on lvLayouts listing layouts in LAYOUT table order.
        Dim idxLayout As Integer = dsPrintLayout.Tables("LAYOUT").Rows.IndexOf(drLayout)
        Dim dResult As Object = Nothing
        Dim templates As Object() = {New GridTemplate(), New SummaryTemplate()}

        ' The preview window is the layout size in inches times dpi, plus a 100 pixel margin; for
        ' example, a width of 4 at 200 dpi gives 900 pixels.
        Dim frmPreview As New Form With {
            .Width = (drLayout("width") * drLayout("dpi")) + 100,
            .Height = (drLayout("height") * drLayout("dpi")) + 100
        }

        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}

        For Each gt As IPrintTemplate In templates
            Dim tp As New TabPage(gt.Name)
            Dim pnl As New Panel With {.Dock = DockStyle.Fill}

            Dim Variables As DataRow() = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & iLayoutId)
            ' Collects each required type that no VARIABLE row of this layout has. Required
            ' {"Serial","Model"} with only a Serial variable yields ["Model"].
            Dim Required = gt.RequiredTypes.Where(Function(req)
                                                      Return Variables.Where(Function(dr)
                                                                                 Return dr("type") = req
                                                                             End Function).FirstOrDefault Is Nothing
                                                  End Function).ToList

            If Required.Any Then
                Dim lbl As New Label With {
                .Dock = DockStyle.Fill,
                .TextAlign = System.Drawing.ContentAlignment.MiddleCenter,
                .Font = New Font("Arial", 48),
                .Text = $"Missing Required Type(s): {String.Join(", ", Required)}"
            }
                pnl.Controls.Add(lbl)
            Else

                ' Each template works on its own copy, so building previews never alters
                ' dsPrintLayout; a copy is kept only if its Select button is clicked.
                Dim tmpLayout As DataSet = dsPrintLayout.Copy
                If gt.GenerateLayout(tmpLayout, iLayoutId) Then

                    Dim dr As DataRow = tmpLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & iLayoutId.ToString).FirstOrDefault

                    ' Continue For skips adding this tab, so a template whose copy lost the layout
                    ' row shows no tab at all.
                    If dr Is Nothing Then Continue For

                    Dim dl As New TorveTro.BeltadorPrintLayout(dr)
                    dl.Variables.ApplySampleText()
                    Dim bm = dl.Render
                    Dim lblRequires As New Label With {
                       .Dock = DockStyle.Top,
                       .Text = $"Requires: {String.Join(", ", gt.RequiredTypes)}"
                   }
                    Dim pc As New PictureBox With {
                        .Image = bm,
                        .Dock = DockStyle.Fill
                    }
                    Dim btn As New Button With {
                        .Text = "Select",
                        .Dock = DockStyle.Bottom
                    }
                    ' The lambda captures this template's copy; clicking stores it as the result
                    ' and closes the dialog.
                    AddHandler btn.Click, Sub(o, args)
                                              dResult = tmpLayout
                                              frmPreview.Close()
                                          End Sub
                    pnl.Controls.Add(lblRequires)

                    pnl.Controls.Add(pc)
                    pnl.Controls.Add(btn)

                End If
            End If

            tp.Controls.Add(pnl)
            tabs.TabPages.Add(tp)
        Next

        frmPreview.Controls.Add(tabs)
        ' ShowDialog blocks until the window closes. Closing it without Select leaves dResult
        ' Nothing, and nothing changes.
        frmPreview.ShowDialog()
        frmPreview.Dispose()

        If dResult Is Nothing Then Return

        ' The chosen copy replaces the whole dataset, after which the list is refilled and the
        ' earlier layout is reselected by index.
        dsPrintLayout = dResult

        FillLayouts()

        lvLayouts.Items(idxLayout).Selected = True

    End Sub

End Class
