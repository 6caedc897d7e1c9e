' Edits a DisplayStateCollection in a modal dialog that shows one coloured MatteTile per state.
' DisplayForm takes the collection and PopulateStateListView rebuilds the tiles in StatePanel.
' Clicking a tile copies that state's fields into the text boxes and records the tile in lastTile.
' Save replaces the collection entry at lastTile's panel index with a new DisplayState built from
' those text boxes. Context menu items on a tile change its colours or hide flag, or add and
' remove states, and the tiles are then rebuilt or reselected so their outlines match the states.
Imports MeldeNor.HMI

Public Class frmStateDialog
    ''' <summary>
    ''' Hands back the same collection object that DisplayForm received. Changes made directly on
    ''' its states, such as the propagate buttons and colour picks, reach the caller without Save.
    ''' </summary>
    Public ReadOnly Property ResultDisplayStateCollection As DisplayStateCollection
        Get
            Return cStateCollection
        End Get
    End Property

    Private cStateCollection As DisplayStateCollection = New DisplayStateCollection()
    ''' <summary>
    ''' Used as the watch tag of every state built by DisplayStateFromCurrent.
    ''' </summary>
    Private cWatchTag As String = ""
    ''' <summary>
    ''' The tile whose state fills the text boxes. Save uses its position in StatePanel as the
    ''' collection index, so tile order must follow collection order.
    ''' </summary>
    Private lastTile As MatteTile

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Me.DoubleBuffered = True
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The collection is assigned before the tiles are built. lastTile is cleared because the tiles
    ''' it could point to are disposed during the rebuild.
    ''' </summary>
    Public Function DisplayForm(ByVal dsc As DisplayStateCollection) As System.Windows.Forms.DialogResult
        StatePanel.VerticalScroll.Visible = False
        cStateCollection = dsc
        lastTile = Nothing
        PopulateStateListView()
        HandleLoad()
        Me.CenterToParent()
        Return Me.ShowDialog
    End Function

    ''' <summary>
    ''' Also runs on Shown and at the end of every rebuild. It selects the first tile, or blanks the
    ''' editors when the collection is empty.
    ''' </summary>
    Private Sub HandleLoad() Handles Me.Shown
        If StatePanel.Controls.Count > 0 Then
            Tile_Click(StatePanel.Controls(0), EventArgs.Empty)
        Else
            ClearCurrentState()
        End If
    End Sub

    Private Sub PopulateStateListView()

        ' Old tiles are disposed before new ones are added. Tiles are then added in the
        ' collection's enumeration order, which is the order Save's index lookup relies on.
        DisposeChildren(StatePanel)

        For Each state As DisplayState In cStateCollection
            Dim tile As New MatteTile
            tile.InnerText = state.StateName
            tile.Width = 150
            tile.Height = 120
            tile.BackColor = state.Background
            tile.ForeColor = state.Foreground
            tile.Margin = New Padding(5)
            tile.Tag = state
            tile.ContextMenuStrip = ContextMenuStrip1
            ' A fuchsia outline marks states that hide the element. Tile_Click applies the same
            ' rule again when it resets outlines.
            If state.HidesElement Then
                tile.OutlineColor = Color.Fuchsia
                tile.Invalidate()
            End If
            AddHandler tile.Click, AddressOf Tile_Click
            StatePanel.Controls.Add(tile)
        Next
        ' Every rebuild ends by selecting the first tile. After Save, Add, Remove or a hide
        ' toggle, the selection therefore returns to the first tile rather than the edited one.
        HandleLoad()
    End Sub

    ''' <summary>
    ''' The selected tile gets a black outline, or fuchsia if its state hides the element. Every
    ''' other tile gets an outline in its own background colour, so that outline blends into the
    ''' tile.
    ''' </summary>
    Private Sub Tile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is MatteTile Then
            Dim tile As MatteTile = sender
            lastTile = tile
            tile.OutlineColor = Color.Black
            If CType(tile.Tag, DisplayState).HidesElement Then tile.OutlineColor = Color.Fuchsia
            Dim state As DisplayState = tile.Tag
            StateNameTextBox.Text = state.StateName
            StateTriggerValueTextBox.Text = state.WatchValue
            DisplayTextTextBox.Text = state.DisplayText
            StateWriteTagTextBox.Text = state.WriteTag
            StateWriteValueTextBox.Text = state.WriteValue

        End If

        ' This loop runs even when sender is not a MatteTile, and in that case every tile is
        ' reset.
        For Each ctrl As Control In StatePanel.Controls
            If TypeOf ctrl Is MatteTile Then
                Dim tile As MatteTile = ctrl
                If tile IsNot sender Then
                    Dim state As DisplayState = tile.Tag
                    tile.OutlineColor = state.Background
                    If state.HidesElement Then tile.OutlineColor = Color.Fuchsia
                    tile.Invalidate()
                End If
            End If
        Next
    End Sub

    Private Sub ClearCurrentState()
        StateNameTextBox.Text = ""
        StateTriggerValueTextBox.Text = ""
        DisplayTextTextBox.Text = ""
        StateWriteTagTextBox.Text = ""
        StateWriteValueTextBox.Text = ""
    End Sub
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' Example: if the third tile is selected, IndexOf returns 2 and cStateCollection(2) is
        ' replaced by the new state.
        If lastTile IsNot Nothing AndAlso StatePanel.Controls.Contains(lastTile) Then
            Dim tileIndex As Integer = StatePanel.Controls.IndexOf(lastTile)
            cStateCollection(tileIndex) = DisplayStateFromCurrent()
            lastTile.Tag = cStateCollection(tileIndex)
            PopulateStateListView()
        End If
    End Sub
    Private Function DisplayStateFromCurrent() As DisplayState
        ' The hide flag is taken from the selected tile's state and is False when no tile is
        ' selected. Colours are written as ARGB integer strings, for example Color.Red gives
        ' "-65536". They become Nothing when there is no tile, because of the ?. operator.
        Dim HidesElement As Object = If(lastTile Is Nothing, False, lastTile.Tag.HidesElement)
        Return New DisplayState(StateNameTextBox.Text, cWatchTag, StateTriggerValueTextBox.Text, _
                                DisplayTextTextBox.Text, StateWriteTagTextBox.Text, StateWriteValueTextBox.Text, _
                                lastTile?.BackColor.ToArgb.ToString, lastTile?.ForeColor.ToArgb.ToString, HidesElement)
    End Function

    ''' <summary>
    ''' Writes the current display text into every state in place. It does not save the other edited
    ''' fields or rebuild the tiles.
    ''' </summary>
    Private Sub PropogateDisplayTextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropogateDisplayTextButton.Click
        For Each d In cStateCollection
            d.DisplayText = DisplayTextTextBox.Text
        Next
    End Sub

    Private Sub PropogateWriteTagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropogateWriteTagButton.Click
        For Each d In cStateCollection
            d.WriteTag = StateWriteTagTextBox.Text
        Next
    End Sub

    ''' <summary>
    ''' The tile is the one the context menu opened on. On OK, both the tile and its state are
    ''' updated directly, so no Save is needed. The tile is then reselected to refresh the text
    ''' boxes and outlines. The colour dialog is disposed whether or not OK was chosen.
    ''' </summary>
    Private Sub BackgroundColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackgroundColorToolStripMenuItem.Click
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = sender
            If TypeOf mi.Owner Is ContextMenuStrip AndAlso TypeOf CType(mi.Owner, ContextMenuStrip).SourceControl Is MatteTile Then
                Dim c = CType(mi.Owner, ContextMenuStrip).SourceControl
                Dim ds As DisplayState = c.Tag
                Dim clrdlg As New ColorSelector
                clrdlg.Color = ds.Background
                If clrdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    c.BackColor = clrdlg.Color
                    ds.Background = clrdlg.Color
                    Tile_Click(c, EventArgs.Empty)
                End If
                clrdlg.Dispose()
            End If
        End If
    End Sub

    Private Sub ForegroundColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForegroundColorToolStripMenuItem.Click
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = sender
            If TypeOf mi.Owner Is ContextMenuStrip AndAlso TypeOf CType(mi.Owner, ContextMenuStrip).SourceControl Is MatteTile Then
                Dim c = CType(mi.Owner, ContextMenuStrip).SourceControl
                ' Making this tile lastTile means a later Save writes to this tile's entry.
                lastTile = c
                Dim ds As DisplayState = c.Tag
                Dim clrdlg As New ColorSelector
                clrdlg.Color = ds.Foreground
                If clrdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    c.ForeColor = clrdlg.Color
                    ds.Foreground = clrdlg.Color
                    Tile_Click(c, EventArgs.Empty)
                End If
                clrdlg.Dispose()
            End If
        End If
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        ' The new state copies the text boxes and the selected tile's colours and hide flag, with
        ' its name set to "New State". It is appended, so its tile appears last.
        Dim d As DisplayState = DisplayStateFromCurrent()
        d.StateName = "New State"
        cStateCollection.Add(d)
        PopulateStateListView()
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = sender
            If TypeOf mi.Owner Is ContextMenuStrip AndAlso TypeOf CType(mi.Owner, ContextMenuStrip).SourceControl Is MatteTile Then
                Dim c = CType(mi.Owner, ContextMenuStrip).SourceControl
                Dim ds As DisplayState = c.Tag
                ' The state is removed by reference. The rebuild then selects the first remaining
                ' tile, or clears the editors if none remain.
                cStateCollection.Remove(ds)
                PopulateStateListView()
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        NegotiateParseTextEditor(StateNameTextBox)
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        NegotiateParseTextEditor(StateTriggerValueTextBox)
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        NegotiateParseTextEditor(DisplayTextTextBox)
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        NegotiateParseTextEditor(StateWriteTagTextBox)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        NegotiateParseTextEditor(StateWriteValueTextBox)
    End Sub

    ''' <summary>
    ''' Loads the text into the ParseTextSelector shared through FormHandler and shows it modally
    ''' with this form as owner. The text box is written back only on OK, so Cancel leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub NegotiateParseTextEditor(ByVal t As TextBox)
        FormHandler.getInstance.ParseTextSelector.InputText.Text = t.Text
        If FormHandler.getInstance.ParseTextSelector.DisplayDialog(Me) = Windows.Forms.DialogResult.OK Then
            t.Text = FormHandler.getInstance.ParseTextSelector.InputText.Text
        End If
    End Sub

    ''' <summary>
    ''' Copies the menu item's Checked value into the tile's state. It then rebuilds the tiles so
    ''' the fuchsia outline appears or disappears.
    ''' </summary>
    Private Sub HideElementToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideElementToolStripMenuItem.Click
        If TypeOf sender Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = sender
            If TypeOf mi.Owner Is ContextMenuStrip Then
                Dim c = CType(mi.Owner, ContextMenuStrip).SourceControl
                If TypeOf c Is MatteTile Then
                    Dim ds As DisplayState = c.Tag
                    ds.HidesElement = HideElementToolStripMenuItem.Checked
                    PopulateStateListView()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Right-clicking a tile that is not selected selects it first, so the text boxes and lastTile
    ''' follow it. The hide item's check mark is then set from that tile's state.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If TypeOf sender Is ContextMenuStrip Then
            Dim itm As Object = sender.SourceControl
            If TypeOf itm Is MatteTile Then
                If itm IsNot lastTile Then Tile_Click(itm, EventArgs.Empty)
                Dim ds As DisplayState = itm.Tag
                HideElementToolStripMenuItem.Checked = ds.HidesElement
            End If
        End If

    End Sub
End Class
