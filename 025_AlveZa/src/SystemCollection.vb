' A WinForms editor for the rows of a DataSet's "SYSTEM" table, each shown as a coloured tile in
' systemsPanel. DisplayForm must run first: it stores the dataset and an untouched copy, wraps
' each row in a DataservSystem, builds the tiles and shows the form. Clicking a tile loads its row
' into the detail controls, and edits there are written back to both the row and the system object
' before the tiles are rebuilt. Unsaved changes are found by comparing the XML of the dataset with
' that of the copy, and a successful save raises System_Collection_Accepted.
Imports System.IO
Imports MeldeNor.HMI
Imports AlveZa.Global
Imports DorsaTia

Public Class SystemCollection

#Region "Declarations"

    Private dsSystems As DataSet
    ''' <summary>
    ''' Snapshot of the last saved state. Every change check compares its GetXml with that of
    ''' dsSystems, and it is replaced only after a write succeeds.
    ''' </summary>
    Private dsSystems_Original As DataSet
    Private sDataPath As String
    ''' <summary>
    ''' Set while SetSystemDetails fills the controls, so the TextChanged events it triggers are
    ''' ignored by SetSystemValues.
    ''' </summary>
    Private bFormChanging As Boolean = False

    Private sFileName As String
    Private xamlFile As String
    Public Event System_Collection_Accepted(sender As Object, dsSystems As DataSet, sDataPath As String, sFileName As String)
    ''' <summary>
    ''' Kept in the same order as the tiles in systemsPanel, because PopulateView adds one tile per
    ''' entry in list order; mnuDeleteSystem_Click relies on the two indexes matching.
    ''' </summary>
    Private Property SystemList As New List(Of DataservSystem)
    ''' <summary>
    ''' Selected tile, whose Tag holds its DataservSystem. It is looked up again after every
    ''' rebuild, because the old tiles are disposed.
    ''' </summary>
    Private Property LastSelected As MatteTile
    Public Property MnuAddSystemProperty As ToolStripMenuItem
        Get
            Return _mnuAddSystem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            _mnuAddSystem = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Order matters here: the snapshot has to exist before any edits, and the systems have to
    ''' exist before PopulateView can build their tiles.
    ''' </summary>
    Public Sub DisplayForm(dsSys As DataSet, sDataPath As String, sFileName As String, xamlFile As String)
        Me.sFileName = sFileName

        ' Store the dataset passed in
        dsSystems = dsSys
        ' Copy duplicates both the structure and the data, so later edits to dsSystems leave the
        ' snapshot as it was.
        dsSystems_Original = dsSystems.Copy

        ' Store data path
        Me.sDataPath = sDataPath
        Me.xamlFile = xamlFile

        FillSystemList()

        PopulateView()
        ' Show the interface.
        Show()
    End Sub

    Private Sub SystemCollection_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'If something has changed on the form, ask the user if he/she would like to save
        If Not dsSystems.GetXml = dsSystems_Original.GetXml Then
            ' Yes saves and closes (a failed save keeps the form open), No closes without saving, and
            ' Cancel keeps the form open.
            Dim response As MsgBoxResult = MsgBox("System information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            'Save the changes and close the form
            If response = MsgBoxResult.Yes Then
                SaveSystems()
                ' SaveSystems returns without refreshing the snapshot when the write throws, so
                ' the XML still differs and the close is cancelled.
                If Not dsSystems.GetXml = dsSystems_Original.GetXml Then e.Cancel = True
            ElseIf response = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "Functions/Procedures"

    Private Sub SaveSystems()
        Dim bDataChanged As Boolean = False

        ' An unchanged dataset writes nothing and raises no event.
        If Not dsSystems.GetXml = dsSystems_Original.GetXml Then
            bDataChanged = True

            'Save new system dsTemplates back to file system
            Try
                WriteDatasetWithBackup(sDataPath, sFileName, dsSystems, dsSystems_Original)
            Catch ex As Exception
                ' Exit Sub skips both the snapshot refresh and the event, leaving the form in its
                ' unsaved state.
                MsgBox("Operation Aborted, Error saving System Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                Exit Sub
            End Try

            'The save is complete, now make this dataset the beginning state
            dsSystems_Original = dsSystems.Copy
        End If

        ' Only reached as true after the write succeeded.
        If bDataChanged Then
            'Fire the accepted event
            RaiseEvent System_Collection_Accepted(Me, dsSystems, sDataPath, sFileName)
        End If
    End Sub

    ''' <summary>
    ''' Builds one DataservSystem per row in row order, and the online-state handler is attached
    ''' exactly once when each object is created.
    ''' </summary>
    Private Sub FillSystemList()
        SystemList.Clear()
        For Each row As DataRow In dsSystems.Tables("SYSTEM").Rows
            Dim oSystem As New DataservSystem(row, True)
            AddHandler oSystem.OnlineStateChanged, AddressOf System_OnlineStateChanged
            SystemList.Add(oSystem)
        Next
    End Sub

    ''' <summary>
    ''' Attached once to each system when it is created; recolours the tile now showing it.
    ''' </summary>
    Private Sub System_OnlineStateChanged(sender As Object, e As OnlineStateChangedEventArgs)
        ' Tiles are matched by reference to their Tag, so the tile that currently shows this
        ' system is found even after rebuilds.
        Dim oSystem As DataservSystem = CType(sender, DataservSystem)
        For Each ctl As Control In systemsPanel.Controls
            If ctl.Tag Is oSystem Then
                Dim shownTile As MatteTile = CType(ctl, MatteTile)
                shownTile.BackColor = If(e.NewState, Color.SeaGreen, Color.IndianRed)
                ' A black outline marks the selected tile and is kept. Every other tile gets its
                ' new back colour darkened by 0.1.
                shownTile.OutlineColor = If(shownTile.OutlineColor = Color.Black, Color.Black, If(e.NewState, Color.SeaGreen.Darken(0.1F), Color.IndianRed.Darken(0.1F)))
                shownTile.Text = If(e.NewState, $"V{oSystem.AssemblyVersion}", "Offline")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles when names, displays, serials, etc., have their values changed and we
    ''' have to update the datarow accoridngly.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetSystemValues(sender As Object, e As EventArgs) Handles txtDisplay.TextChanged, txtSIQSerial.TextChanged, txtHostName.TextChanged, txtIP.TextChanged, txtPort.TextChanged, cboType.SelectedIndexChanged
        If Not bFormChanging Then
            ' LastSelected.Tag is typed Object, so DataRow is resolved late-bound on the
            ' DataservSystem stored there.
            If SystemList.Count > 0 AndAlso LastSelected IsNot Nothing Then
                Dim Row As DataRow = LastSelected.Tag.DataRow
                Row("Display") = txtDisplay.Text
                Row("SIQSerial") = txtSIQSerial.Text
                Row("HostName") = txtHostName.Text
                Row("IP") = txtIP.Text
                Row("ListenPort") = txtPort.Text
                ' cboType must have a selected item here, or ToString fails on Nothing.
                Row("SystemType") = cboType.SelectedItem.ToString
                Row("Line") = ""

                Dim System As DataservSystem = LastSelected.Tag
                ' HostName reads back the IP when it is empty, so the connection is compared as the
                ' system reads it, before and after the new values are set.
                Dim sOldConnection() As String = {System.HostName, System.IP, System.ListenPort}


                'Set properties
                System.Display = Row("Display")
                ' Only the display and connection fields are copied onto the object; the serial
                ' and type are kept only in the row.
                System.HostName = Row("HostName")
                System.IP = Row("IP")
                System.ListenPort = Row("ListenPort")

                ' SequenceEqual compares element by element. For example, changing ListenPort from
                ' 19336 to 19337 restarts polling, while changing only Display does not.
                If Not sOldConnection.SequenceEqual({System.HostName, System.IP, System.ListenPort}) Then
                    'we need to update the connection
                    System.HaltPolling()
                    System.BeginPolling()
                End If

                ' The rebuild shows the new display name, and the selection is restored by
                ' matching the same DataservSystem.
                PopulateView()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected row into the detail controls. The combo box takes the first item whose
    ''' text equals SystemType, and keeps its earlier selection if no item matches.
    ''' </summary>
    Private Sub SetSystemDetails()
        bFormChanging = True
        Dim row As DataRow = LastSelected.Tag.DataRow
        If Not row Is Nothing Then
            'Text boxes
            txtDisplay.Enabled = True
            txtDisplay.Text = row("Display")
            txtSIQSerial.Enabled = True
            txtSIQSerial.Text = row("SIQSerial")
            txtHostName.Enabled = True
            txtHostName.Text = row("HostName")
            txtIP.Enabled = True
            txtIP.Text = row("IP")
            txtPort.Enabled = True
            txtPort.Text = row("ListenPort")
            'Combo Boxes
            cboType.Enabled = True
            For index = 0 To cboType.Items.Count - 1
                If cboType.Items(index).ToString = row("SystemType") Then
                    cboType.SelectedIndex = index
                    Exit For
                End If
            Next

            bFormChanging = False
        End If
    End Sub

    ''' <summary>
    ''' Used when there are no tiles. The combo box is disabled but keeps its selection.
    ''' </summary>
    Private Sub DisableSystemDetails()
        ' Textboxes
        txtDisplay.Text = ""
        txtDisplay.Enabled = False
        txtSIQSerial.Text = ""
        txtSIQSerial.Enabled = False
        txtHostName.Text = ""
        txtHostName.Enabled = False
        txtIP.Text = ""
        txtIP.Enabled = False
        txtPort.Text = ""
        txtPort.Enabled = False

        'Combo Boxes
        cboType.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs on Shown and also at the end of every PopulateView. It reselects the last tile, or the
    ''' first tile if none was selected.
    ''' </summary>
    Private Sub HandleLoad() Handles MyBase.Shown
        If systemsPanel.Controls.Count > 0 Then
            ' Passing the existing selection back through Tile_Click reapplies the outlines and
            ' reloads the details with bFormChanging set, so SetSystemValues is not re-entered.
            Tile_Click(If(LastSelected Is Nothing, systemsPanel.Controls(0), LastSelected), EventArgs.Empty)
        Else
            DisableSystemDetails()
        End If

        Try
            ' XamlWarning is shown when the file text lacks "chkSister". Any read error is
            ' swallowed and leaves the warning as it was.
            Dim xaml As String = File.ReadAllText(xamlFile)
            XamlWarning.Visible = xaml.Contains("chkSister") = False
        Catch

        End Try
    End Sub

    Private Sub PopulateView()

        'Remember the scroll bar's position
        Dim i As Integer = systemsPanel.VerticalScroll.Value

        ' The selection is remembered by its system object rather than by its tile, because the
        ' tiles are about to be disposed.
        Dim selectedSystem As Object = If(LastSelected Is Nothing, Nothing, LastSelected.Tag)

        'Clear the systems panel
        Dim oldTiles(systemsPanel.Controls.Count - 1) As Control
        ' The controls are copied out first because Clear empties the collection, and the old
        ' tiles still have to be disposed afterwards.
        systemsPanel.Controls.CopyTo(oldTiles, 0)
        systemsPanel.Controls.Clear()
        For Each oldTile As Control In oldTiles
            oldTile.Dispose()
        Next

        For Each System As DataservSystem In SystemList
            Dim Tile As New MatteTile With {.InnerText = System.Display}
            With Tile
                .Text = If(System.Online, $"V{System.AssemblyVersion}", "Offline")
                .Width = systemsPanel.Width - 30
                ' Fits about five tiles in the panel's height. For example, a 500 pixel panel
                ' gives 500 / 5 - 20 = 80 pixel tiles.
                .Height = (systemsPanel.Height / 5) - 20
                .BackColor = If(System.Online, Color.SeaGreen, Color.IndianRed)
                .ForeColor = Color.WhiteSmoke
                .Margin = New Padding(5)
                .Tag = System
                .ContextMenuStrip = mnuSystem
            End With
            AddHandler Tile.Click, AddressOf Tile_Click
            systemsPanel.Controls.Add(Tile)
        Next

        LastSelected = Nothing
        If selectedSystem IsNot Nothing Then
            For Each ctl As Control In systemsPanel.Controls
                If ctl.Tag Is selectedSystem Then LastSelected = CType(ctl, MatteTile)
            Next
        End If

        If LastSelected IsNot Nothing Then
            LastSelected.OutlineColor = Color.Black
        End If

        ' Restores the scroll position recorded before the rebuild.
        systemsPanel.VerticalScroll.Value = i

        HandleLoad()
    End Sub

    ''' <summary>
    ''' A sender that is not a MatteTile changes no selection but still resets the outlines of all
    ''' tiles.
    ''' </summary>
    Private Sub Tile_Click(sender As Object, e As EventArgs)
        If TypeOf sender Is MatteTile Then
            Dim tile As MatteTile = CType(sender, MatteTile)
            LastSelected = tile
            tile.OutlineColor = Color.Black
            tile.Invalidate()
            SetSystemDetails()
        End If

        For Each ctl As Control In systemsPanel.Controls
            If TypeOf ctl Is MatteTile Then
                Dim menuTile As MatteTile = CType(ctl, MatteTile)
                If menuTile IsNot sender Then
                    ' Each unselected tile gets an outline 0.1 darker than its own back colour.
                    menuTile.OutlineColor = menuTile.BackColor.Darken(0.1F)
                    menuTile.Invalidate()
                End If
            End If
        Next
    End Sub

    Private Sub mnuDeleteSystem_Click(sender As Object, e As EventArgs) Handles mnuDeleteSystem.Click
        Dim mnu = TryCast(sender, ToolStripMenuItem)
        If mnu IsNot Nothing AndAlso TypeOf mnu.Owner Is ContextMenuStrip Then

            ' SourceControl is the tile whose context menu was opened, so its system's row is the
            ' one removed.
            Dim ctl = CType(mnu.Owner, ContextMenuStrip).SourceControl
            Dim deletedTile As MatteTile = CType(ctl, MatteTile)
            Dim Row As DataRow = deletedTile.Tag.DataRow
            dsSystems.Tables("SYSTEM").Rows.Remove(Row)
            ' The tile's panel index equals its SystemList index, which is how the matching system
            ' is dropped.
            Dim selectIndex As Integer = systemsPanel.Controls.IndexOf(deletedTile)
            If selectIndex >= 0 AndAlso selectIndex < SystemList.Count Then
                systemsPanel.Controls.RemoveAt(selectIndex)
                SystemList.RemoveAt(selectIndex)
                PopulateView()
            End If
        End If
    End Sub

    Private Sub mnuAddSystem_Click(sender As Object, e As EventArgs) Handles mnuAddSystem.Click
        ' Adds a row with placeholder values and a fresh GUID, wraps it like FillSystemList does,
        ' and rebuilds the tiles. The current selection stays unchanged.
        Dim NewRow As DataRow = dsSystems.Tables("SYSTEM").NewRow
        NewRow("Display") = "New System"
        NewRow("SIQSerial") = "1016XXX"
        NewRow("HostName") = "s1016XXX"
        NewRow("IP") = ""
        NewRow("ListenPort") = "19336"
        NewRow("SystemType") = "Refrigerant Charger"
        NewRow("Line") = ""
        NewRow("GUID") = Guid.NewGuid.ToString()
        dsSystems.Tables("SYSTEM").Rows.Add(NewRow)
        Dim oSystem As New DataservSystem(NewRow, True)
        AddHandler oSystem.OnlineStateChanged, AddressOf System_OnlineStateChanged
        SystemList.Add(oSystem)
        PopulateView()
    End Sub

    Private Sub SetMaxHeight() Handles Me.Resize
        ' Limits the panel to half the form's width.
        systemsPanel.MaximumSize = New Size(Me.Width / 2, Me.Height)
    End Sub
#End Region

    Private Sub SystemCollection_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Passes the form's title to the shared analytics instance when the form loads.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
    End Sub
End Class
