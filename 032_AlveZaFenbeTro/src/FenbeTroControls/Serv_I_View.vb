' Renders a grid of editable rows on the panel pnlMe. Headers are Button controls named
' "ColumnHeader_<col>", cells are text boxes or combo boxes named "Cell_<row>_<col>", and every
' later step finds a control by building that name and looking it up in pnlMe.Controls. Events
' from the column and item collections drive rendering: a column change lays out the headers, each
' item added at the end appends a row below the previous one, and clears and removals swap cells
' for placeholders or shift later rows up. A spacer header at index Columns.Count and read-only
' placeholder text boxes tagged "Holder" fill the area right of the last column and below the last
' row. Dragging within 8 pixels of a header edge resizes that column through the shared fields
' HoveringAt, RelativeX, OriginalWidth and SizingColumn, while edits flow back through
' ValidateField into each subitem's Text and InError.
#Region "Imports"
Imports System.ComponentModel
Imports System.ComponentModel.Design
#End Region
Namespace FenbeTroControls
Public Class Serv_I_View

#Region "Constructor"

    Public Sub New()

        InitializeComponent()

        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.Opaque, True)

        ' SizeScrollBar does nothing until a header named ColumnHeader_0 exists; Resize and
        ' ItemAdded call it again later.
        SizeScrollBar()

    End Sub

#End Region

    ''' <summary>
    ''' Records which edge of a header the pointer is over, as set by ColumnHover; SetSizeColumn
    ''' reads it at mouse-down, and Left means the column before the hovered header is the one
    ''' resized.
    ''' </summary>
    Private Enum HoverSide
        None = 0
        Left = 1
        Right = 2
    End Enum


    ''' <summary>
    ''' Runs on MouseLeave of a real header. Only the press and release handlers are detached here;
    ''' the MouseMove handler that performs a drag is detached by StopSizingColumn.
    ''' </summary>
    Private Sub ColumnLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ctrl As Control = CType(sender, Control)

        Me.Cursor = Cursors.Default

        RemoveHandler ctrl.MouseDown, AddressOf SetSizeColumn
        RemoveHandler ctrl.MouseUp, AddressOf StopSizingColumn


        HoveringAt = HoverSide.None

    End Sub

    ''' <summary>
    ''' Runs on every MouseMove over a real header and decides whether the pointer is in a grip zone
    ''' within 8 pixels of either edge. Example: for a header 100 wide, X from 0 to 8 counts as Left
    ''' and X from 92 up counts as Right; anything between is outside the zone.
    ''' </summary>
    Private Sub ColumnHover(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ctrl As Control = CType(sender, Control)

        If ctrl.PointToClient(MousePosition).X <= 8 Or _
        ctrl.PointToClient(MousePosition).X >= ctrl.Width - 8 Then

            ' A grip on the left edge of ColumnHeader_0 is recognised here, but it gets no cursor
            ' or handlers because no column lies to its left.
            If ctrl.PointToClient(MousePosition).X <= 8 Then

                HoveringAt = HoverSide.Left
            Else

                HoveringAt = HoverSide.Right

            End If

            'The sender is the control itself because it is the control being hovered over
            If HoveringAt = HoverSide.Left And sender.name = "ColumnHeader_0" Then
                'do not draw cursor

            Else
                Me.Cursor = Cursors.SizeWE

                ' Each handler is removed before it is added because MouseMove fires repeatedly,
                ' and each AddHandler would otherwise subscribe the same handler again.
                RemoveHandler ctrl.MouseDown, AddressOf SetSizeColumn
                RemoveHandler ctrl.MouseUp, AddressOf StopSizingColumn
                AddHandler ctrl.MouseDown, AddressOf SetSizeColumn
                AddHandler ctrl.MouseUp, AddressOf StopSizingColumn

            End If
        ElseIf CType(e, MouseEventArgs).Button = MouseButtons.None Then
            ' During a drag the pointer may leave the grip zone; the release handler stays so
            ' the release still ends the resize.

            Me.Cursor = Cursors.Default

            RemoveHandler ctrl.MouseDown, AddressOf SetSizeColumn
            RemoveHandler ctrl.MouseUp, AddressOf StopSizingColumn


            HoveringAt = HoverSide.None

        End If

    End Sub

    ''' <summary>
    ''' Runs on MouseMove of the pressed header while a drag is active. RelativeX and MousePosition
    ''' are both screen coordinates, so the new width is the width at mouse-down plus the pointer's
    ''' horizontal travel. Example: OriginalWidth 100, pressed at X 500, now at 530 gives a
    ''' difference of -30 and a width of 130; moving to 380 gives -20, which is clamped to 5.
    ''' </summary>
    Private Sub SizeColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim iDifference As Integer
        Dim iNewWidth As Integer

        iDifference = RelativeX - MousePosition.X

        iNewWidth = OriginalWidth - iDifference
        If iNewWidth < 5 Then
            pnlMe.Controls("ColumnHeader_" + SizingColumn).Width = 5
        Else
            pnlMe.Controls("ColumnHeader_" + SizingColumn).Width = iNewWidth
        End If

        'Size items in the column the user is sizing
        SizeItems()

        'Move all the other columns in the view
        MoveOtherColumns()

    End Sub

    ''' <summary>
    ''' Copies the width of header SizingColumn onto that column's cells from row 0 upward,
    ''' placeholders included, since they share the naming. A missing row name returns Nothing from
    ''' the lookup, the property access throws, and the catch leaves the loop, so the walk ends at
    ''' the first gap in row numbers.
    ''' </summary>
    Private Sub SizeItems()

        Dim iRow As Integer
        iRow = 0

01:     Do While True
            With pnlMe.Controls
                Try
                    If .Item("Cell_" + (iRow).ToString + "_" + SizingColumn).Width _
                    <> .Item("ColumnHeader_" + SizingColumn).Width Then
                        .Item("Cell_" + (iRow).ToString + "_" + SizingColumn).Width _
                        = .Item("ColumnHeader_" + SizingColumn).Width
                    End If
                    iRow += 1
                Catch ex As Exception
                    GoTo 10
                End Try
            End With
        Loop
10:
    End Sub
    ''' <summary>
    ''' Restacks every column after SizingColumn so each header starts at the previous header's
    ''' Right, then moves that column's cells to the same Left, stopping at the first missing row.
    ''' Example: if column 1 sits at Left 100 and is widened to 130, column 2 moves to Left 230 and
    ''' column 3 follows column 2's new Right. When SizingColumn is the last real column, the loop
    ''' runs zero times and only the spacer moves.
    ''' </summary>
    Private Sub MoveOtherColumns()

        Dim i As Integer
        Dim iRight As Integer
        Dim y As Integer

        For i = CType(Me.SizingColumn, Integer) + 1 To Me.Columns.Count - 1
            iRight = Me.pnlMe.Controls("ColumnHeader_" + (i - 1).ToString).Right
            Me.pnlMe.Controls("ColumnHeader_" + i.ToString).Left = iRight
            y = 0
03:         Do While True
                With pnlMe.Controls
                    Try
                        .Item("Cell_" + (y).ToString + "_" + i.ToString).Left = iRight
                        y += 1
                    Catch ex As Exception
                        GoTo 02
                    End Try
                End With
            Loop
02:
        Next

        'Move space holders
        MoveSpaceHolders()

    End Sub
    ''' <summary>
    ''' Keeps the spacer column, whose header is at index Columns.Count, flush with the last real
    ''' header and stretched to the panel's right edge. Example: panel width 500 and last real
    ''' header Right 430 give a spacer Left of 430 and Width 70. Its cells get the same Left and
    ''' Width row by row until a row name is missing.
    ''' </summary>
    Private Sub MoveSpaceHolders()

        Dim ColHead As Control
        Dim itm As Integer

        ColHead = pnlMe.Controls("ColumnHeader_" + Me.Columns.Count.ToString)

        If ColHead Is Nothing Then
            Exit Sub
        End If
        ColHead.Left = pnlMe.Controls("ColumnHeader_" + (Columns.Count - 1).ToString).Right
        ColHead.Width = pnlMe.Width - ColHead.Left

        itm = 0
04:     Do While True
            With pnlMe
                Try
                    .Controls("Cell_" + itm.ToString + "_" + Me.Columns.Count.ToString).Left = ColHead.Left
                    .Controls("Cell_" + itm.ToString + "_" + Me.Columns.Count.ToString).Width = ColHead.Width
                    itm += 1
                Catch ex As Exception
                    Exit Do
                End Try
            End With
        Loop
    End Sub


    ''' <summary>
    ''' Attached to a header's MouseUp by ColumnHover; detaching MouseMove here ends the drag, so
    ''' later pointer moves no longer resize the column.
    ''' </summary>
    Private Sub StopSizingColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim ctrl As Control = CType(sender, Control)
        RemoveHandler ctrl.MouseMove, AddressOf SizeColumn

    End Sub

    ''' <summary>
    ''' Attached to a header's MouseDown while the pointer is in a grip zone. It takes the column
    ''' index from the text after the first underscore; Mid is 1-based, hence IndexOf plus 2.
    ''' Example: "ColumnHeader_3" has its underscore at index 12, so Mid starts at 14 and yields
    ''' "3"; a Left grip then makes it 2, so the column before the hovered header is resized.
    ''' </summary>
    Private Sub SetSizeColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim iColumn As Integer = Mid(sender.Name, sender.Name.ToString.IndexOf("_") + 2, sender.name.ToString.Length - sender.Name.ToString.IndexOf("_"))


        If HoveringAt = HoverSide.Left Then
            iColumn -= 1
        End If

        ' These three values are the drag's starting state that SizeColumn measures against;
        ' SizingColumn is also overwritten by AddColumnSpacer.
        SizingColumn = iColumn.ToString
        RelativeX = MousePosition.X
        OriginalWidth = pnlMe.Controls("ColumnHeader_" + SizingColumn).Width

        AddHandler CType(sender, Control).MouseMove, AddressOf SizeColumn

    End Sub

    ''' <summary>
    ''' HoveringAt is written by ColumnHover and ColumnLeave and read by SetSizeColumn. RelativeX is
    ''' a screen X coordinate. SizingColumn holds a column index as text because it is concatenated
    ''' straight into control names.
    ''' </summary>
    Private HoveringAt As HoverSide = HoverSide.None
    Private RelativeX As Integer = 0
    Private OriginalWidth As Integer = 0
    Private SizingColumn As String = ""

    Public Sub AutoResizeAllColumns()


    End Sub

    ''' <summary>
    ''' Gets the collection of objects selected in current view
    ''' </summary>
    Public ReadOnly Property SelectedItems() As Serv_I_View_ItemCollection
        Get
            ' Holds references to entries of Items; CellSelected keeps it in step with the
            ' highlighted rows.
            Return mySelectedItems
        End Get
    End Property

    ''' <summary>
    ''' Gets the collection of columns contained by the current view
    ''' </summary>
    Public ReadOnly Property Columns() As Serv_I_View_ColumnCollection
        Get
            Return myColumns
        End Get
    End Property

    ''' <summary>
    ''' Gets the collection of items being displayed in the current view
    ''' </summary>
    Public ReadOnly Property Items() As Serv_I_View_ItemCollection
        Get
            Return myItems
        End Get
    End Property

    Private bUpdating As Boolean = False

#Region " My Collection "

    ''' <summary>
    ''' WithEvents lets the Handles clauses below react to the column and item collections' events.
    ''' </summary>
    Private WithEvents myColumns As New Serv_I_View_ColumnCollection
    Private WithEvents myItems As New Serv_I_View_ItemCollection
    Private WithEvents mySelectedItems As New Serv_I_View_ItemCollection

#End Region

    Private yScroll As Integer = 0
    Private xScroll As Integer = 0

    ''' <summary>
    ''' Distance the first row has been scrolled up, set in vScroll_Scroll from the top of Cell_0_0
    ''' relative to the height of ColumnHeader_0; CheckScroll adds it back to measure the full
    ''' content height. Example: header height 23 and Cell_0_0 at Top -77 give 100.
    ''' </summary>
    Private iOffsetVertical As Integer = 0
    Private iOffsetHorizontal As Integer = 0

#Region "Verical Scroll Bar"
    Private iLastScrollValue As Integer
    Private Sub vScroll_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vScroll.Scroll
        'Determine ctrl.distance Scrolled
        Dim iYScrollValue As Integer

        ' Cells are moved by the change since the last event, not to an absolute position, so iLastScrollValue
        ' must keep pace with vScroll.Value. Example: a value going from 10 to 25 moves every cell
        ' up 15. Header buttons are not moved, so they stay at the top.
        iYScrollValue = vScroll.Value - iLastScrollValue
        iLastScrollValue = vScroll.Value

        Dim ctrl As Control
        For Each ctrl In pnlMe.Controls
            If TypeOf (ctrl) Is Serv_I_View_TextBox _
            Or TypeOf (ctrl) Is System.Windows.Forms.ComboBox _
            Or TypeOf (ctrl) Is Serv_I_View_ComboBox Then
                ctrl.Top -= iYScrollValue
            End If
        Next

        ' Recomputed after the cells move so CheckScroll sees the current offset.
        iOffsetVertical = pnlMe.Controls("ColumnHeader_0").Height - pnlMe.Controls("Cell_0_0").Top

    End Sub

#End Region

#Region "View Subroutines"

    ''' <summary>
    ''' Runs whenever the control is resized. It places the scroll bar, recomputes the bar's range,
    ''' refits the spacer column to the new width, and adds placeholder rows if the panel now
    ''' reaches below the last row.
    ''' </summary>
    Private Sub Serv_I_View_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SizeScrollBar()
        CheckScroll()
        CheckWidths()
        CheckBottom()

    End Sub

    ''' <summary>
    ''' Measures how tall the rows would be unscrolled: the bottom of the last row's first cell,
    ''' plus iOffsetVertical, plus one header height. The bar is shown only while that exceeds the
    ''' panel height. Example: panel height 300 and a measured height of 500 give Maximum 191, the
    ''' overflow of 200 less 9. If the last row or first header cannot be found, including when
    ''' Items is empty and the name becomes Cell_-1_0, the catch leaves the bar untouched.
    ''' </summary>
    Private Sub CheckScroll()

        Dim iHeight As Integer = 0
        Dim iNoScrollHeight As Integer = 0

        Try
            iHeight = pnlMe.Height
            iNoScrollHeight = pnlMe.Controls("Cell_" + (Me.Items.Count - 1).ToString + "_0").Bottom + iOffsetVertical + pnlMe.Controls("ColumnHeader_0").Height

        Catch ex As Exception

            Exit Sub
        Finally

        End Try

        If iNoScrollHeight > iHeight Then
            If Me.vScroll.Visible = False Then
                Me.vScroll.Visible = True
            End If

            Me.vScroll.Minimum = 0
            Me.vScroll.Maximum = iNoScrollHeight - iHeight - 9

        Else
            If Me.vScroll.Visible Then
                Me.vScroll.Visible = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' When the last row ends above the panel's bottom, FillVerticalSpace is called for headers 0,
    ''' 1, 2 and on until a header name is missing, which includes the spacer header since it uses
    ''' the same naming. A missing header arrives as Nothing, reading its Bottom throws, and the
    ''' inner catch ends the walk; the outer catch covers an empty Items collection.
    ''' </summary>
    Private Sub CheckBottom()

        'This subroutine fills the area that is below the last item but visible
        Dim i As Integer

        Try
            If pnlMe.Controls("Cell_" + (Items.Count - 1).ToString + "_0").Bottom < pnlMe.Height - 1 Then

                i = 0

                Do While True
                    Try
                        Dim ctrlHeader As Control

                        ctrlHeader = pnlMe.Controls("ColumnHeader_" + i.ToString)

                        FillVerticalSpace(CType(ctrlHeader, System.Windows.Forms.Button), i)

                        i += 1
                    Catch ex As Exception
                        Exit Do
                    End Try
                Loop

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Compares the right edge of the last real header with the panel's width and, when they
    ''' differ, creates or repositions the spacer there. AddColumnSpacer sizes the spacer from the
    ''' control's Width, but MoveSpaceHolders runs after it and resizes the spacer to the panel's
    ''' width, so the panel width is the one that remains.
    ''' </summary>
    Private Sub CheckWidths()
        If Columns.Count = 0 Then
            Exit Sub
        End If

        Dim wGridRight As Integer = pnlMe.Width
        Dim wColRight As Integer = pnlMe.Controls("ColumnHeader_" + (Columns.Count - 1).ToString).Right
        If wColRight <> wGridRight Then
            AddColumnSpacer(pnlMe.Controls("ColumnHeader_" + (Columns.Count - 1).ToString).Right)
        End If

        'Move space holders
        MoveSpaceHolders()
    End Sub

    ''' <summary>
    ''' Places vScroll just below ColumnHeader_0 and 4 pixels in from the panel's right edge,
    ''' running down the rest of the panel. Example: panel height 300 and header height 23 give a
    ''' bar 273 high starting at the header's bottom.
    ''' </summary>
    Private Sub SizeScrollBar()

        If pnlMe.Controls("ColumnHeader_0") IsNot Nothing Then

            Dim iHeight As Integer = pnlMe.Height - pnlMe.Controls("ColumnHeader_0").Height
            Me.vScroll.Height = iHeight - 4
            Me.vScroll.Top = pnlMe.Controls("ColumnHeader_0").Top + pnlMe.Controls("ColumnHeader_0").Height
            Me.vScroll.Left = pnlMe.Width - vScroll.Width - 4
        End If

    End Sub

    ''' <summary>
    ''' Lays the headers out left to right from X 0, each starting where the previous one ends. It
    ''' creates any header not yet present and refreshes size and text on existing ones. Every
    ''' header then gets placeholder cells down to the panel bottom, and a spacer follows when the
    ''' headers end short of the control's width.
    ''' </summary>
    Private Sub RenderColumnHeaders()
        'Must be done before filling items

        pnlMe.SuspendLayout()

        Dim iLeft As Integer = 0
        Dim iCount As Integer = 0


        For iCount = 0 To myColumns.Count - 1
            Dim thisColumn As Serv_I_View_Column = myColumns.Item(iCount)

            Dim sHeaderName As String = "ColumnHeader_" + iCount.ToString
            Dim ctrlHeader As Button = Nothing

            If pnlMe.Controls(sHeaderName) Is Nothing Then
                ctrlHeader = New Button()
                ' Only real headers get the hover and leave handlers, so only they offer resizing;
                ' spacers made by AddColumnSpacer never receive them.
                AddHandler ctrlHeader.MouseMove, AddressOf ColumnHover
                AddHandler ctrlHeader.MouseLeave, AddressOf ColumnLeave


                ctrlHeader.Name = sHeaderName
                ctrlHeader.Size = New System.Drawing.Size(thisColumn.Width, thisColumn.Height)
                ctrlHeader.Location = New System.Drawing.Point(iLeft, 0)
                ctrlHeader.Text = thisColumn.Text
                pnlMe.Controls.Add(ctrlHeader)

            Else

                'ColumnHeader exists. If its different from our specs, update it
                ctrlHeader = CType(pnlMe.Controls(sHeaderName), Button)

                Dim szHeader As New Size(thisColumn.Width, thisColumn.Height)
                If Not ctrlHeader.Size = szHeader Then
                    ctrlHeader.Size = szHeader
                End If

                If ctrlHeader.Text <> thisColumn.Text Then
                    ctrlHeader.Text = thisColumn.Text
                End If

                ctrlHeader.Location = New System.Drawing.Point(iLeft, 0)

                ' A header still tagged "Holder" was created as the spacer. When a column takes
                ' its index, for example the spacer at index 2 after a third column is added, it
                ' becomes a real header: it gets the resize handlers and loses the tag.
                If ctrlHeader.Tag = "Holder" Then
                    AddHandler ctrlHeader.MouseMove, AddressOf ColumnHover
                    AddHandler ctrlHeader.MouseLeave, AddressOf ColumnLeave
                    ctrlHeader.Tag = ""

                End If

            End If

            FillVerticalSpace(ctrlHeader, iCount)

            iLeft += ctrlHeader.Width
            thisColumn = Nothing
        Next
        If iLeft < Me.Width Then
            AddColumnSpacer(iLeft)
        End If
        pnlMe.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Stacks 22-pixel placeholder text boxes down one column, starting at the header's Bottom and
    ''' going through rows 0, 1, 2 and on. It skips names that already exist but still advances the
    ''' expected top, and stops once a row's bottom reaches pnlMe.Height - 2 - ColHead.Bottom + 22.
    ''' Example: panel height 300 and header bottom 23 give a limit of 297; row r spans 23 + 22r to
    ''' 45 + 22r, so rows 0 to 12 are made, with row 12 ending at 309.
    ''' </summary>
    Private Sub FillVerticalSpace(ByVal ColHead As Button, ByVal iColIndex As Integer)

        Dim iRowsNeeded As Integer
        Dim iTop As Integer = ColHead.Bottom

10:     Do While True
            Dim sThisName = "Cell_" + (iRowsNeeded).ToString + "_" + iColIndex.ToString
            If pnlMe.Controls(sThisName) Is Nothing Then

                Dim tb As New Serv_I_View_TextBox
                tb.Name = sThisName
                tb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                tb.Width = ColHead.Width
                tb.Height = 22
                tb.Location = New System.Drawing.Point(ColHead.Left, iTop)
                tb.ForeColor = Color.Black
                tb.BackColor = Color.SeaShell
                ' The "Holder" tag marks the box as a placeholder that ConfigurePlainTextCell can
                ' later turn into a real cell; RenderColumnHeaders uses the same tag on headers.
                tb.Tag = "Holder"
                tb.ReadOnly = True

                pnlMe.Controls.Add(tb)
            End If
            iTop += 22
            ' For a row that already exists, that control's own Bottom is tested, so real rows in
            ' the column count toward the limit.
            If pnlMe.Controls(sThisName).Bottom >= pnlMe.Height - 2 - ColHead.Bottom + 22 Then
                Exit Do
            Else
                iRowsNeeded += 1
                GoTo 10
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Creates or moves the spacer header at index Columns.Count, starting at xPos and reaching the
    ''' control's right edge. It takes the first column's height, or the default button height when
    ''' there are no columns. A newly made spacer gets placeholder cells but no resize handlers.
    ''' Example: with 3 columns the spacer is ColumnHeader_3, and Mid of its name gives "3" for
    ''' FillVerticalSpace.
    ''' </summary>
    Private Sub AddColumnSpacer(ByVal xPos As Integer)
        Dim SpaceTillNext As Control
        'The column spacer should only occupy one column, but we should
        'create the spacer in case there are no columns present
        SpaceTillNext = pnlMe.Controls("ColumnHeader_" + Me.Columns.Count.ToString)

        If SpaceTillNext Is Nothing Then

            SpaceTillNext = New Button
            SpaceTillNext.Name = "ColumnHeader_" + Columns.Count.ToString
            SpaceTillNext.Location = New System.Drawing.Point(xPos, 0)
            SpaceTillNext.Size = New System.Drawing.Size(Width - xPos, If(myColumns.Count > 0, myColumns(0).Height, SpaceTillNext.Height))
            SpaceTillNext.Text = ""
            SpaceTillNext.Tag = "Holder"

            pnlMe.Controls.Add(SpaceTillNext)

            FillVerticalSpace(CType(SpaceTillNext, System.Windows.Forms.Button), Mid(SpaceTillNext.Name, SpaceTillNext.Name.IndexOf("_") + 2, SpaceTillNext.Name.Length - SpaceTillNext.Name.IndexOf("_")))
        Else
            SpaceTillNext.Size = New System.Drawing.Size(Width - xPos, If(myColumns.Count > 0, myColumns(0).Height, SpaceTillNext.Height))
            SpaceTillNext.Location = New System.Drawing.Point(xPos, 0)

        End If

        ' Sets SizingColumn to the index before the spacer, the last real column, so SizeItems
        ' then makes that column's cells match its header width. Example: "ColumnHeader_3" gives
        ' "3", minus 1 is 2, stored as "2"; with no columns it becomes "-1", no Cell_0_-1 exists,
        ' and SizeItems stops at once. This overwrites the drag state that SetSizeColumn uses.
        SizingColumn = CStr(Mid(SpaceTillNext.Name, SpaceTillNext.Name.IndexOf("_") + 2, SpaceTillNext.Name.Length - SpaceTillNext.Name.IndexOf("_")) - 1)

        SizeItems()
    End Sub
    ''' <summary>
    ''' Finds the row and cell by reference equality with the given item and subitem, then reloads
    ''' that cell's combo list from SubItem.ComboItems in order. Both loops stop at the first match.
    ''' </summary>
    Private Sub ComboItemsChanged(ByVal Item As Serv_I_View_Item, ByVal SubItem As Serv_I_View_Subitem)

        For x As Integer = 0 To myItems.Count - 1
            If myItems.Item(x) Is Item Then

                For z As Integer = 0 To myItems.Item(x).SubItems.Count - 1
                    If myItems.Item(x).SubItems.Item(z) Is SubItem Then
                        Dim sThisName As String = "Cell_" + x.ToString + "_" + z.ToString
                        'we have our Item index and subitem index
                        Dim cboCell As Serv_I_View_ComboBox = CType(pnlMe.Controls(sThisName), Serv_I_View_ComboBox)
                        cboCell.Items.Clear()

                        For h As Integer = 0 To SubItem.ComboItems.Count - 1
                            cboCell.Items.Add(SubItem.ComboItems(h))
                        Next
                        Exit For
                    End If
                Next

                Exit For

            End If
        Next
    End Sub

    ''' <summary>
    ''' Brings the controls of the row holding Item, found by reference, in line with its subitems.
    ''' Properties are assigned only when they differ. Assigning Text to a real text box cell raises
    ''' TextChanged, which reaches ValidateField and copies the text back into the subitem.
    ''' </summary>
    Private Sub ItemChanged(ByVal Item As Serv_I_View_Item)

        Dim iRowIndex As Integer = 0
        Dim iCellIndex As Integer = 0

        For iRowIndex = 0 To myItems.Count - 1

            If myItems.Item(iRowIndex) Is Item Then

                For iCellIndex = 0 To myItems.Item(iRowIndex).SubItems.Count - 1
                    Dim sThisName As String = "Cell_" + iRowIndex.ToString + "_" + iCellIndex.ToString
                    Dim si As Serv_I_View_Subitem = myItems.Item(iRowIndex).SubItems.Item(iCellIndex)

                    If myItems.Item(iRowIndex).SubItems(iCellIndex).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText Then


                        If True Then
                            Dim ctrlCell As Serv_I_View_TextBox = CType(pnlMe.Controls(sThisName), Serv_I_View_TextBox)
                            If ctrlCell.Text <> si.Text Then
                                ctrlCell.Text = si.Text
                            End If
                            If ctrlCell.TextAlign <> si.HorizontalAligmnent Then
                                ctrlCell.TextAlign = si.HorizontalAligmnent
                            End If
                            If ctrlCell.ReadOnly <> si.ReadOnly Then
                                ctrlCell.ReadOnly = si.ReadOnly
                            End If

                            If ctrlCell.ForeColor <> si.ForeColor Then
                                ctrlCell.ForeColor = si.ForeColor
                            End If
                            If ctrlCell.BackColor <> si.BackColor Then
                                ctrlCell.BackColor = si.BackColor
                            End If
                        End If

                    ElseIf myItems.Item(iRowIndex).SubItems(iCellIndex).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.Combo Then

                    ElseIf myItems.Item(iRowIndex).SubItems(iCellIndex).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo Then
                        ' A cell that is still a text box, whether placeholder or plain text, is
                        ' replaced by a new combo box seeded from InitialValue and the subitem's
                        ' ComboItems.
                        Dim ctrl As Control = pnlMe.Controls(sThisName)
                        If TypeOf (ctrl) Is Serv_I_View_TextBox Then
                            'delete the textbox and create a datacomboitem
                            ConfigureCell(si.InitialValue, Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo, sThisName, ctrl.Width, ctrl.Location, ctrl.ForeColor, ctrl.BackColor, si.ComboItems)
                        Else
                            Dim ctrlCell As Serv_I_View_ComboBox = CType(ctrl, Serv_I_View_ComboBox)
                            If ctrlCell.SelectedValue <> si.Text Then
                                For z As Integer = 0 To ctrlCell.Items.Count - 1
                                    ' A numeric Text is matched against each entry's Value, and
                                    ' any other text against its Display ignoring case; the first
                                    ' match is selected. Example: Text "7" selects the entry whose
                                    ' Value is 7, and "north" selects an entry displayed as
                                    ' "North". Setting SelectedIndex raises SelectedIndexChanged
                                    ' and so runs ValidateField.
                                    If IsNumeric(si.Text) = True Then
                                        If ctrlCell.Items.Item(z).Value = si.Text Then
                                            ctrlCell.SelectedIndex = z
                                            Exit For
                                        End If
                                    Else
                                        If ctrlCell.Items.Item(z).Display.toUpper = si.Text.ToUpper Then
                                            ctrlCell.SelectedIndex = z
                                            Exit For
                                        End If

                                    End If
                                Next
                            End If

                            If ctrlCell.ForeColor <> si.ForeColor Then
                                ctrlCell.ForeColor = si.ForeColor
                            End If
                            If ctrlCell.BackColor <> si.BackColor Then
                                ctrlCell.BackColor = si.BackColor
                            End If
                            ' Enabled is kept as the inverse of ReadOnly; a newly disabled combo
                            ' is painted Beige, and a newly enabled one gets the subitem's
                            ' BackColor back.
                            If ctrlCell.Enabled <> Not si.ReadOnly Then
                                ctrlCell.Enabled = Not si.ReadOnly
                                If ctrlCell.Enabled Then
                                    ctrlCell.BackColor = si.BackColor
                                Else
                                    ctrlCell.BackColor = Color.Beige
                                End If
                            End If
                        End If

                    End If
                Next
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds one named cell for the subitem's current display type, keeping the existing
    ''' control's width, location and colours, so a combo can become a text box or a text box a
    ''' combo. For a combo that already exists, ConfigureDataComboCell changes only geometry and
    ''' colours, leaving its list and selection as they were.
    ''' </summary>
    Public Sub UpdateSubItem(ByVal si As Serv_I_View_Subitem, ByVal sCellName As String)

        Dim ctrl As Control = pnlMe.Controls(sCellName)
        ConfigureCell(si.Text, si.DisplayType, sCellName, ctrl.Width, ctrl.Location, ctrl.ForeColor, ctrl.BackColor, si.ComboItems)

    End Sub
    ''' <summary>
    ''' Creates the cells for the last entry of myItems, one per column at that header's Left and
    ''' Width; ItemAdded calls it after the item is appended. A column the item has no subitem for
    ''' gets a blank plain text cell, black on white. Display type 0 becomes a plain text cell, and
    ''' DataCombo becomes a combo seeded from InitialValue. For any other display type no cell is
    ''' configured for that column.
    ''' </summary>
    Private Sub AppendRow(ByVal Item As Serv_I_View_Item)

        Dim iCell As Integer = 0
        Dim iSubItemTop As Integer = GetNextTop()
        Dim iSubItemRight As Integer = 0

        Dim sValue As String = ""
        Dim pntLocation As System.Drawing.Point = New System.Drawing.Point
        Dim iWidth As Integer = 0
        Dim sCellName As String = ""

        For iCell = 0 To myColumns.Count - 1
            Dim si As Serv_I_View_Subitem = Nothing
            Try
                ' An index past the item's subitems throws, which is caught so si stays Nothing.
                si = Item.SubItems(iCell)
            Catch ez As Exception

            End Try
            sCellName = "Cell_" + (myItems.Count - 1).ToString + "_" + iCell.ToString

            Dim ctrlHeader As Control = pnlMe.Controls("ColumnHeader_" + iCell.ToString)
            iWidth = ctrlHeader.Width
            pntLocation = New System.Drawing.Point(ctrlHeader.Left, iSubItemTop)
            iSubItemRight = pntLocation.X + iWidth
            Dim iDisplayType As Serv_I_View_Subitem.Serv_I_View_DisplayType

            If si Is Nothing Then
                sValue = ""
                iDisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText
                ConfigureCell(sValue, iDisplayType, sCellName, iWidth, pntLocation, Color.Black, Color.White)

            Else
                Dim iCellForeColor As Color = si.ForeColor
                Dim iCellBackColor As Color = si.BackColor
                If si.DisplayType = 0 Then
                    sValue = si.Text
                    iDisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText
                    ConfigureCell(sValue, iDisplayType, sCellName, iWidth, pntLocation, si.ForeColor, si.BackColor)

                ElseIf si.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo Then
                    sValue = si.InitialValue.ToString
                    iDisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo
                    ConfigureCell(sValue, iDisplayType, sCellName, iWidth, pntLocation, si.ForeColor, si.BackColor, si.ComboItems)
                End If
            End If
        Next

        ' iSubItemRight is the last real column's right edge, so the row ends with a placeholder
        ' in the spacer column. Example: control width 500 and right edge 430 give a spacer cell
        ' 70 wide at X 430.
        If iSubItemRight < Width Then
            'Dont render the space if alread does
            ConfigurePlainTextCell("", "Cell_" + (myItems.Count - 1).ToString + "_" + Columns.Count.ToString, Width - iSubItemRight, New System.Drawing.Point(iSubItemRight, iSubItemTop), Color.Black, Color.SeaShell, True)
        End If

    End Sub

    ''' <summary>
    ''' PlainText cells are built as real cells, not placeholders; any type other than PlainText or
    ''' DataCombo makes no change.
    ''' </summary>
    Private Sub ConfigureCell(ByVal Value As Object, ByVal DisplayType As Serv_I_View_Subitem.Serv_I_View_DisplayType, ByVal Name As String, _
    ByVal Width As Integer, ByVal Location As Point, ByVal ForeColor As Color, ByVal BackColor As Color, Optional ByVal ComboItems() As DataComboItem = Nothing)

        Select Case DisplayType
            Case Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText
                ConfigurePlainTextCell(Value, Name, Width, Location, ForeColor, BackColor, False)
            Case Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo
                ConfigureDataComboCell(Value, Name, Width, Location, ForeColor, BackColor, ComboItems)

        End Select

    End Sub

    ''' <summary>
    ''' Any text box under this name is removed and disposed first so the name is free for a combo
    ''' box. Only a newly made combo gets handlers, Display and Value members, its list and an
    ''' initial selection, the entry whose Value equals value. An existing combo only gets width,
    ''' location and colours.
    ''' </summary>
    Private Sub ConfigureDataComboCell(ByVal value As Object, ByVal Name As String, _
    ByVal Width As Integer, ByVal Location As Point, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal ComboItems() As DataComboItem)

        If TypeOf pnlMe.Controls(Name) Is Serv_I_View_TextBox Then
            Dim oldCell As Control = pnlMe.Controls(Name)
            pnlMe.Controls.Remove(oldCell)
            oldCell.Dispose()
        End If

        Dim ctrl As Serv_I_View_ComboBox = CType(pnlMe.Controls(Name), Serv_I_View_ComboBox)
        Dim Fresh As Boolean = False
        If ctrl Is Nothing Then
            Fresh = True
            ctrl = New Serv_I_View_ComboBox
            ' SelectedIndexChanged is attached before the initial selection below, so selecting
            ' that entry already runs ValidateField, which copies the entry's Value into the
            ' subitem's Text.
            AddHandler ctrl.SelectedIndexChanged, AddressOf ValidateField
            AddHandler ctrl.MouseUp, AddressOf CellSelected
            ctrl.Name = Name

        End If

        If Fresh Then
            ctrl.DisplayMember = "Display"
            ctrl.ValueMember = "Value"

            For n As Integer = 0 To ComboItems.Length - 1
                ctrl.Items.Add(ComboItems(n))
                If ComboItems(n).Value = value Then
                    ctrl.SelectedIndex = n
                End If
            Next
        End If

        ctrl.Width = Width
        ctrl.Location = Location
        ctrl.ForeColor = ForeColor
        ctrl.BackColor = BackColor

        If Fresh Then
            pnlMe.Controls.Add(ctrl)
            ' SendToBack puts the cell at the back of the panel's z-order, so headers draw over
            ' cells scrolled up beneath them.
            ctrl.SendToBack()
        End If

        CheckScroll()
    End Sub

    ''' <summary>
    ''' Creates or updates the text box cell with the given name, replacing a combo box there. With
    ''' bHolder True it makes or keeps a placeholder. With False it produces a real cell whose text
    ''' edits are validated and whose clicks select the row.
    ''' </summary>
    Private Sub ConfigurePlainTextCell(ByVal value As Object, ByVal Name As String, _
    ByVal Width As Integer, ByVal Location As Point, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal bHolder As Boolean)

        Dim ctrl As Control = pnlMe.Controls(Name)

        If TypeOf ctrl Is Serv_I_View_ComboBox Then
            pnlMe.Controls.Remove(ctrl)
            ctrl.Dispose()
            ctrl = Nothing
        End If

        Dim Fresh As Boolean = False

        If ctrl Is Nothing Then
            Fresh = True
            ctrl = New Serv_I_View_TextBox
            ctrl.Name = Name
            If bHolder Then ctrl.Tag = "Holder"

        End If

        ' This is where a placeholder, or a text box created fresh here, becomes a real cell.
        ' Clearing the tag means the handlers are attached only once. A text box still marked as a
        ' holder gets no handlers.
        If (ctrl.Tag = "Holder" OrElse Fresh) AndAlso bHolder = False Then
            'set the event handler
            ctrl.Tag = ""
            AddHandler ctrl.TextChanged, AddressOf ValidateField
            AddHandler ctrl.MouseUp, AddressOf CellSelected
        End If

        CType(ctrl, Serv_I_View_TextBox).BorderStyle = BorderStyle.FixedSingle
        ctrl.Width = Width
        ctrl.Height = 22
        ctrl.Location = Location
        ctrl.ForeColor = ForeColor
        ctrl.BackColor = BackColor
        ' When the text changes on a real cell, this raises TextChanged and so runs ValidateField
        ' on the new text.
        ctrl.Text = value

        If Fresh Then
            pnlMe.Controls.Add(ctrl)
            ctrl.SendToBack()
        End If

        CheckScroll()

    End Sub

    ''' <summary>
    ''' Runs on MouseUp of a real cell; placeholders have no such handler. The row index is the
    ''' second part of the name split on underscores, so "Cell_4_2" gives row 4. The clicked row is
    ''' added to SelectedItems and highlighted if it is not already there. Unless Ctrl is held,
    ''' every other selected row is then unhighlighted and removed.
    ''' </summary>
    Private Sub CellSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim asNameParts() As String = Split(sender.name, "_")
        Dim iRow As Integer = asNameParts(1)
        Dim iCell As Integer = asNameParts(2)

        'Add this item to the collection of selected items
        If ItemIsSelected(myItems(iRow)) = False Then

            mySelectedItems.Add(myItems(iRow))

            'Set highlighting on the cell
            For z As Integer = 0 To myItems(iRow).SubItems.Count - 1
                ' PlainText subitems are highlighted through their text box; other cells are
                ' highlighted only if the control is a combo box.
                If myItems(iRow).SubItems(z).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText Then
                    CType(pnlMe.Controls("Cell_" + iRow.ToString + "_" + z.ToString), Serv_I_View_TextBox).Selected = True
                ElseIf TypeOf pnlMe.Controls("Cell_" + iRow.ToString + "_" + z.ToString) Is Serv_I_View_ComboBox Then
                    CType(pnlMe.Controls("Cell_" + iRow.ToString + "_" + z.ToString), Serv_I_View_ComboBox).Selected = True
                End If

            Next

        End If

        If My.Computer.Keyboard.CtrlKeyDown = False Then

            'Remove other rows from the selected items collection
            For h As Integer = mySelectedItems.Count - 1 To 0 Step -1

                If mySelectedItems.Item(h) Is myItems(iRow) Then
                    'skip this
                Else

                    'Remove highlighting from other rows
                    Dim hRow As Integer = myItems.IndexOf(mySelectedItems.Item(h))
                    ' IndexOf is -1 when a selected item is no longer in Items; it is still
                    ' removed from the selection, only without unhighlighting.
                    If hRow > -1 Then
                        For z As Integer = 0 To myItems(hRow).SubItems.Count - 1
                            If myItems(hRow).SubItems(z).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText Then
                                CType(pnlMe.Controls("Cell_" + hRow.ToString + "_" + z.ToString), Serv_I_View_TextBox).Selected = False
                            ElseIf TypeOf pnlMe.Controls("Cell_" + hRow.ToString + "_" + z.ToString) Is Serv_I_View_ComboBox Then
                                CType(pnlMe.Controls("Cell_" + hRow.ToString + "_" + z.ToString), Serv_I_View_ComboBox).Selected = False
                            End If
                        Next
                    End If

                    'Remove from collection of selected items
                    mySelectedItems.RemoveAt(h)
                End If
            Next
        End If

    End Sub

    Private Function ItemIsSelected(ByVal itm As Serv_I_View_Item) As Boolean

        Dim bSelected As Boolean = False
        For x As Integer = 0 To mySelectedItems.Count - 1
            If mySelectedItems.Item(x) Is itm Then
                bSelected = True
                Exit For
            End If
        Next

        Return bSelected
    End Function

    ''' <summary>
    ''' Items.Count already includes the row being appended. A count of 1 means there are no earlier
    ''' rows, so the new row sits directly under ColumnHeader_0. Otherwise it starts at the bottom
    ''' of the previous row's first cell, which follows any scrolling. Example: header height 23
    ''' gives the first row Top 23 and, with 22-pixel rows, the second Top 45. An empty collection
    ''' gives -1.
    ''' </summary>
    Private Function GetNextTop() As Integer

        Dim itmCount As Integer = Items.Count
        Dim iTop As Integer

        If itmCount = 1 Then 'Columns but no items
            iTop = pnlMe.Controls("ColumnHeader_0").Height
        ElseIf itmCount > 1 Then 'Items
            iTop = pnlMe.Controls("Cell_" + (itmCount - 2).ToString + "_0").Top + pnlMe.Controls("Cell_" + (itmCount - 2).ToString + "_0").Height
        Else
            iTop = -1
        End If

        Return iTop

    End Function

    ''' <summary>
    ''' Re-runs type validation on every plain text subitem from its stored Text; unlike
    ''' ValidateField, it does not apply the DataRow range limits.
    ''' </summary>
    Public Sub ValidateAll()

        For iRow As Integer = 0 To myItems.Count - 1
            For iCell As Integer = 0 To myItems(iRow).SubItems.Count - 1
                If myItems(iRow).SubItems(iCell).DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText Then
                    CheckIsValid(myItems(iRow).SubItems(iCell))
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sets InError from whether the converter for the subitem's ValidationType accepts its Text,
    ''' and "[NULL]" in any case is accepted. Example: an Integer type gives False for "12" and
    ''' "[null]" and True for "abc". A ValidationType of Object skips the check, and any exception
    ''' leaves InError unchanged.
    ''' </summary>
    Private Sub CheckIsValid(ByVal refItem As Serv_I_View_Subitem)

        'We've got the index of our subitem...do we want to validate
        Try
            If refItem.ValidationType Is GetType(System.Object) Then
                'do nothing
            Else
                Dim thisConverter As System.ComponentModel.TypeConverter
                thisConverter = System.ComponentModel.TypeDescriptor.GetConverter(refItem.ValidationType)
                If thisConverter Is Nothing = False AndAlso thisConverter.IsValid(refItem.Text) Then
                    refItem.InError = False
                Else

                    If refItem.Text.ToUpper = "[NULL]" Then
                        refItem.InError = False

                    Else
                        refItem.InError = True
                    End If
                End If

            End If
        Catch dontCare As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles TextChanged of real text box cells and SelectedIndexChanged of combo cells. The
    ''' subitem is found from the sender's name, so "Cell_2_1" gives row 2, subitem 1; a name that
    ''' does not resolve to a subitem ends the call here.
    ''' </summary>
    Private Sub ValidateField(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sParts() As String = Split(sender.name, "_")
        Dim mItem As Serv_I_View_Subitem

        Try
            mItem = Me.Items.Item(Integer.Parse(sParts(1))).SubItems.Item(Integer.Parse(sParts(2)))
        Catch ex As Exception
            Exit Sub
        End Try

        ' For a combo, the selected entry's Value becomes the subitem's Text; with nothing
        ' selected the late-bound access throws, and the catch leaves Text as it was.
        If mItem.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo Then

            'Change the text of the Item and validate
            Try
                If Me.Items.Item(Integer.Parse(sParts(1))).SubItems.Item(Integer.Parse(sParts(2))).Text <> sender.SelectedItem.value Then
                    Me.Items.Item(Integer.Parse(sParts(1))).SubItems.Item(Integer.Parse(sParts(2))).Text = sender.SelectedItem.value
                End If

            Catch ex As Exception

            End Try

        ElseIf mItem.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.PlainText Then

            If mItem.Text <> sender.Text Then
                mItem.Text = sender.Text
            End If

            ' When ValidationType is System.Object, the edited text is not validated.
            If mItem.ValidationType IsNot GetType(System.Object) Then

                Dim thisConverter As System.ComponentModel.TypeConverter
                thisConverter = System.ComponentModel.TypeDescriptor.GetConverter(mItem.ValidationType)
                ' After the type check passes, a range check applies only when the parent's Tag is
                ' a DataRow with non-null RangeValidationMin and RangeValidationMax. Both limits
                ' and the text are converted with the same converter, and the limits themselves
                ' are allowed. Example: Integer with limits 1 and 10 gives InError True for 12 and
                ' False for 5 or 10. Any other valid value clears InError.
                If thisConverter Is Nothing = False AndAlso thisConverter.IsValid(sender.text) Then

                    'test for range
                    If mItem.Parent IsNot Nothing AndAlso TypeOf mItem.Parent.Tag Is DataRow Then
                        Dim drParent As DataRow = CType(mItem.Parent.Tag, DataRow)
                        If drParent.Table.Columns.Contains("RangeValidationMin") = True AndAlso (Not IsDBNull(drParent.Item("RangeValidationMin"))) AndAlso drParent.Table.Columns.Contains("RangeValidationMax") = True AndAlso (Not IsDBNull(drParent.Item("RangeValidationMax"))) Then

                            Dim ThisMin As Object
                            Dim thisMax As Object
                            Dim thisValue As Object

                            ThisMin = thisConverter.ConvertFromString(drParent.Item("RangeValidationMin"))
                            thisMax = thisConverter.ConvertFromString(drParent.Item("RangeValidationMax"))
                            thisValue = thisConverter.ConvertFromString(sender.text)

                            If (thisValue < ThisMin) OrElse (thisValue > thisMax) Then
                                mItem.InError = True
                            Else
                                mItem.InError = False
                            End If
                        Else
                            mItem.InError = False
                        End If
                    Else
                        mItem.InError = False
                    End If
                Else

                    ' Text that fails the type check is still accepted when it is "[NULL]" in any
                    ' case, matching CheckIsValid.
                    If mItem.Text.ToUpper = "[NULL]" Then
                        mItem.InError = False
                        Exit Sub
                    Else
                        mItem.InError = True
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Any change to the columns re-lays all headers and their placeholder cells.
    ''' </summary>
    Private Sub ColumnsChanged() Handles myColumns.ColumnsChanged
        RenderColumnHeaders()
    End Sub
    ''' <summary>
    ''' The item's events are subscribed before its row is drawn, so ItemChanged and
    ''' ComboItemsChanged run whenever the item raises them.
    ''' </summary>
    Private Sub ItemAdded(ByVal item As Serv_I_View_Item) Handles myItems.ItemAddedToEnd
        AddHandler item.ItemChanged, AddressOf ItemChanged
        AddHandler item.ComboItemsChanged, AddressOf ComboItemsChanged

        AppendRow(item)
        SizeScrollBar()
    End Sub
    ''' <summary>
    ''' Replaces every existing cell with a placeholder of the same name, width and position, last
    ''' row and column first. Each control is removed before ConfigurePlainTextCell runs, so the
    ''' name lookup finds nothing and a fresh placeholder is made instead of the old cell being
    ''' reused; the old control is disposed afterwards.
    ''' </summary>
    Private Sub WipeItems() Handles myItems.Cleared

        'Stop Rendering - Remove All Controls
        For iRow As Integer = myItems.Count - 1 To 0 Step -1
            For iCell As Integer = myItems(iRow).SubItems.Count - 1 To 0 Step -1
                Dim ctrlItem As Control = pnlMe.Controls("Cell_" + iRow.ToString + "_" + iCell.ToString)
                pnlMe.Controls.Remove(ctrlItem)
                ConfigurePlainTextCell("", ctrlItem.Name, ctrlItem.Width, ctrlItem.Location, Color.Black, Color.SeaShell, True)
                ctrlItem.Dispose()
            Next
        Next
    End Sub

    ''' <summary>
    ''' The loop bounds take myItems as already lacking the removed entry. The rows below move up
    ''' one place, taking the removed row's top and the next lower index in their names. Example:
    ''' with five rows and row 1 removed, Count is 4, so the controls for rows 2 to 4 become rows 1
    ''' to 3, and a placeholder row is then made under the freed row-4 names.
    ''' </summary>
    Private Sub ItemRemoved(ByVal iIndex As Integer) Handles myItems.ItemRemoved

        Dim iLocation As Integer = pnlMe.Controls("Cell_" + iIndex.ToString + "_" + 0.ToString).Top

        RemoveControlsForRow(iIndex, False)

        For iRow As Integer = iIndex To myItems.Count - 1
            For iCell As Integer = 0 To myColumns.Count - 1
                With pnlMe
                    ' The click handler is detached and attached again around the rename;
                    ' CellSelected reads the row from the name at click time.
                    RemoveHandler Me.pnlMe.Controls("Cell_" + (iRow + 1).ToString + "_" + iCell.ToString).MouseUp, AddressOf CellSelected
                    .Controls("Cell_" + (iRow + 1).ToString + "_" + iCell.ToString).Top = iLocation
                    .Controls("Cell_" + (iRow + 1).ToString + "_" + iCell.ToString).Name = "Cell_" + iRow.ToString + "_" + iCell.ToString
                    AddHandler Me.pnlMe.Controls("Cell_" + iRow.ToString + "_" + iCell.ToString).MouseUp, AddressOf CellSelected

                End With
            Next
            iLocation += pnlMe.Controls("Cell_" + iRow.ToString + "_" + 0.ToString).Height
        Next

        'Create space holders for any more rows

        For x As Integer = 0 To myColumns.Count - 1
            'Create new cell at new location on the end of the list
            Dim sCellNameNew As String = "Cell_" + (myItems.Count).ToString + "_" + x.ToString
            Dim iWidth As Integer = Columns.Item(x).Width
            Dim iLeft As Integer = pnlMe.Controls("ColumnHeader_" + x.ToString).Left
            Dim pntNewLocation As New System.Drawing.Point(iLeft, iLocation)

            ConfigurePlainTextCell("", sCellNameNew, iWidth, pntNewLocation, Color.Black, Color.SeaShell, True)
        Next


    End Sub
    ''' <summary>
    ''' Removes and disposes each real column's cell in a row after detaching its click handler;
    ''' with bInsertSpace True a placeholder takes its place. ItemRemoved passes False because the
    ''' rows below move up into the gap.
    ''' </summary>
    Private Sub RemoveControlsForRow(ByVal iRow As Integer, ByVal bInsertSpace As Boolean)
        For i As Integer = 0 To myColumns.Count - 1

            'remove handler
            Dim ctrlItem As Control = pnlMe.Controls("Cell_" + iRow.ToString + "_" + i.ToString)

            RemoveHandler ctrlItem.MouseUp, AddressOf CellSelected
            pnlMe.Controls.Remove(ctrlItem)
            If bInsertSpace Then
                ConfigurePlainTextCell("", ctrlItem.Name, ctrlItem.Width, ctrlItem.Location, Color.Black, Color.SeaShell, True)
            End If
            ctrlItem.Dispose()
        Next
    End Sub

#End Region

End Class
End Namespace
