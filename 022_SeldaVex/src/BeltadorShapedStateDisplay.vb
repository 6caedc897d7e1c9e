' Shows a tag-driven state as a shaped control. The watched tag's value picks a display state, and
' that state's text, colours and visibility are applied. The control's window region is cut to a
' circle or a widened line, so only that shape is drawn. DisplayShape and ShapeWidth both rebuild
' the region through ManipulateDrawRegion, which also runs on every resize, and both refresh the
' state through UpdateDisplay. UpdateDisplay also reruns when the capture control list changes,
' and it hands visibility to SetVisible, which marshals to the UI thread. Save and Create
' round-trip the control through a one-row DataTable whose columns and defaults come from
' CreationFields.
Imports System.ComponentModel
Imports System.Text
Imports System.Threading
Imports CalveVel
Imports AlveZa.Global

Partial Public Class BeltadorShapedStateDisplay
    Inherits BeltadorMultistateLabel

    ''' <summary>
    ''' Circle has the highest value, so the code tests "&lt; Circle" to mean any line shape and
    ''' "&gt;= Circle" to mean the circle.
    ''' </summary>
    Enum ShapeStyles
        <Description("Circle")>
        Circle = 5

        <Description("Horizonal Line")>
        HorizonalLine = 1

        <Description("Vertical Line")>
        VerticalLine = 2

        <Description("Negative Diagnal Line")>
        NegativeDiagnal = 3

        <Description("Positive Diagnal Line")>
        PositiveDiagnal = 4
    End Enum

    ''' <summary>
    ''' Starts at 0, which is no member: comparisons treat it as a line, but the Select in
    ''' ManipulateDrawRegion adds no figure until a shape is set.
    ''' </summary>
    Dim currentShape As ShapeStyles = CType(0, ShapeStyles)
    ''' <summary>
    ''' Pen width used to widen the path; 0 means the shape is filled rather than outlined.
    ''' </summary>
    Dim drawWidth As Integer = 0
    ''' <summary>
    ''' Guards UpdateDisplay so that overlapping calls are skipped rather than queued.
    ''' </summary>
    Dim UpdateLock As New Object
    Dim WithEvents mnuDisplayShapeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Property DisplayShape() As ShapeStyles
        Get
            Return currentShape
        End Get
        Set(ByVal value As ShapeStyles)
            currentShape = value

            ' Switching shape resets the width: lines get 6, and the circle gets 0 so it is
            ' filled. Create sets ShapeWidth after this, so a saved width overrides the reset.
            If currentShape < ShapeStyles.Circle Then
                drawWidth = 6
            Else
                drawWidth = 0
            End If

            If Not mnuAlignmentToolStripMenuItem Is Nothing Then
                Dim dropItem As ToolStripMenuItem
                ' Ticks only the drop-down entry whose Tag, set in SetupContextMenu, equals the
                ' new shape.
                For Each dropItem In mnuDisplayShapeToolStripMenuItem.DropDownItems
                    dropItem.Checked = False
                    If CInt(dropItem.Tag) = currentShape Then
                        dropItem.Checked = True
                    End If
                Next
            End If

            ' The region is rebuilt by calling the Resize handler directly with empty arguments.
            UpdateDisplay()
            ManipulateDrawRegion(Nothing, Nothing)
        End Set
    End Property

    Property ShapeWidth() As Integer
        Get
            Return Me.drawWidth
        End Get
        Set(ByVal value As Integer)
            Me.drawWidth = value

            ' Negative widths become 0, and a line is kept at least 3 wide; for example, 1 on a
            ' vertical line becomes 3, while 1 on the circle stays 1.
            If Me.drawWidth < 0 Then
                Me.drawWidth = 0
            End If

            If Me.DisplayShape < ShapeStyles.Circle AndAlso Me.drawWidth < 3 Then
                Me.drawWidth = 3
            End If

            Me.UpdateDisplay()
            Me.ManipulateDrawRegion(Nothing, Nothing)
        End Set
    End Property

    Public Sub New()
        Me.InitializeComponent()
        ' Any change to the capture control list reruns UpdateDisplay through ListChangedHandler,
        ' a field initialised before this body runs.
        AddHandler ControlHandler.GetInstance.GetCaptureControlList().ListChanged, ListChangedHandler
    End Sub

    ''' <summary>
    ''' Builds the visible area: a path for the shape is widened by drawWidth and turned into a
    ''' Region, so painting and clicks outside the shape are cut away. Runs on Resize and after
    ''' either shape property changes.
    ''' </summary>
    Private Sub ManipulateDrawRegion(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim drawRegion As Region
        Dim path As New Drawing2D.GraphicsPath()
        Dim useRect = Me.ClientRectangle

        ' Only the circle is shrunk, by half the pen width plus one on each side, so its widened
        ' outline stays inside the client area; for example, width 6 on a 100x100 control gives a
        ' 92x92 ellipse at (4,4). Lines run edge to edge across the full rectangle.
        If currentShape >= ShapeStyles.Circle Then
            useRect = Rectangle.Inflate(useRect, (drawWidth / 2) * -1 - 1, (drawWidth / 2) * -1 - 1)
        End If

        Select Case currentShape
            Case ShapeStyles.Circle
                path.AddEllipse(useRect)
            Case ShapeStyles.VerticalLine
                path.AddLine(New Point(useRect.Width / 2, 0), New Point(useRect.Width / 2, useRect.Height))
            Case ShapeStyles.HorizonalLine
                path.AddLine(New Point(0, useRect.Height / 2), New Point(useRect.Width, useRect.Height / 2))
            Case ShapeStyles.NegativeDiagnal
                path.AddLine(New Point(0, 0), New Point(useRect.Width, useRect.Height))
            Case ShapeStyles.PositiveDiagnal
                path.AddLine(New Point(0, useRect.Height), New Point(useRect.Width, 0))
        End Select

        ' With width 0 the ellipse path itself becomes the region, giving a filled disc; otherwise
        ' the path becomes a band drawWidth wide, centred on the outline or line.
        If drawWidth > 0 Then
            Using widenPen As New Pen(Brushes.Black, drawWidth)
                path.Widen(widenPen)
            End Using
        End If

        drawRegion = New Region(path)
        ' While editing, a selected control adds its selection frame to the region so the frame is
        ' not clipped away.
        If ControlHandler.GetInstance.EditMode AndAlso ControlHandler.GetInstance.GetCaptureControlList.Contains(Me) Then
            drawRegion.Union(Me.pSelectionFrame.Region)
        End If

        ' Region must be set on the UI thread, so a call from another thread is posted with
        ' BeginInvoke.
        If Me.Region Is Nothing OrElse Not Me.Region.Equals(drawRegion) Then
            ' Set our new region 
            If Me.InvokeRequired Then
                Me.BeginInvoke(Sub() Me.Region = drawRegion)
            Else
                Me.Region = drawRegion
            End If
        End If
    End Sub

    Protected Overrides Sub UpdateDisplay()
        ' TryEnter does not wait: if an update is already running, this call does nothing and its
        ' tag value is not applied.
        If Monitor.TryEnter(UpdateLock) Then
            Try
                Dim newState As DisplayState = cStates.StateFromWatchValue(TagHandler.GetInstance.GetValueForTag(sWatchTag))

                ' A value with no matching state falls back to the Default state; only when there
                ' is none is the unknown state used, with text naming the watch tag.
                If newState Is Nothing OrElse newState Is DisplayState.UnknownState Then
                    If DisplayStates.Contains("Default") Then
                        newState = DisplayStates("Default")
                    Else
                        newState = DisplayState.UnknownState
                        newState.DisplayText = "No State for Value: %%" & sWatchTag & "%%"
                    End If
                End If

                Me.currentState = newState

                ' The text is parsed on every update, as it can show tag values that change
                ' while the state stays the same.
                Me.changeText(RegularExpression.ParseDisplayText(newState.DisplayText))

                ' Colours and visibility are pushed only when the state differs from the last one
                ' applied.
                If newState.Equals(cachedState) Then
                    ' Leaving here still runs Finally, so the lock is released.
                    Exit Sub
                End If
                cachedState = newState

                ' A style defined for this state name takes precedence, so the state's own colours
                ' are applied only when no such style exists.
                If Styling.StyleManager.GetChildStyle(StyleName, currentState.StateName) Is Nothing Then
                    Me.BackgroundColor = newState.Background
                    Me.ForegroundColor = newState.Foreground
                End If

                SetVisible(Not newState.HidesElement)
            Catch ex As System.Exception

            Finally
                Monitor.Pulse(UpdateLock)
                Monitor.Exit(UpdateLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reposts itself to the UI thread when called from another thread, then applies the
    ''' visibility.
    ''' </summary>
    Private Sub SetVisible(ByVal visibility As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(Sub() SetVisible(visibility))
            Return
        End If

        ' In edit mode a hidden state keeps the control visible and paints it magenta so it can
        ' still be found and edited; hiding takes effect only outside edit mode.
        If ControlHandler.GetInstance.EditMode Then
            If Not visibility Then
                Me.Visible = True
                BackgroundColor = Color.Magenta
            End If
        Else
            Me.Visible = visibility
        End If
    End Sub

    Public Overrides Function Save() As DataTable
        ' Starts from the single default row of CreationFields and overwrites each field from the
        ' live control.
        Dim savetable As DataTable = CreationFields()

        'id will be set on the save
        savetable.Rows(0).SetField("controltype", "BeltadorShapedStateDisplay")
        savetable.Rows(0).SetField("name", Me.Name)
        savetable.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        savetable.Rows(0).SetField("x", Me.Location.X)
        savetable.Rows(0).SetField("y", Me.Location.Y)
        savetable.Rows(0).SetField("zorder", Me.ZOrder)
        savetable.Rows(0).SetField("width", Me.Width)
        savetable.Rows(0).SetField("height", Me.Height)
        savetable.Rows(0).SetField("InFront", Me.InFront)
        savetable.Rows(0).SetField("BorderStyle", CInt(Me.DisplayBorderStyle))

        'tags
        Dim sbTags As New StringBuilder
        ' Tag names are joined with a trailing separator, so tags A and B give "A;B;"; Create
        ' splits with RemoveEmptyEntries, so the trailing separator adds nothing.
        For Each akey In dTagMap.Keys.ToList
            sbTags.Append(akey & ";")
        Next
        savetable.Rows(0).SetField("tags", sbTags.ToString)
        savetable.Rows(0).SetField("tagfor_WatchTag", Me.WatchTag)

        savetable.Rows(0).SetField("displaystates", DisplayStates.Save)

        'font
        savetable.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        savetable.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        savetable.Rows(0).SetField("font_size", Me.TextFont.Size)

        'shapes
        savetable.Rows(0).SetField("Shape", CInt(currentShape))
        savetable.Rows(0).SetField("ShapeWidth", ShapeWidth)

        savetable.Rows(0).SetField("AutoSizeFont", Me.AutoSizeFont)

        Return savetable
    End Function

    Public Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As New BeltadorShapedStateDisplay
        ' Each non-null column is applied in column order, which follows CreationFields; DBNull
        ' cells leave the control's defaults in place.
        For Each acol As DataColumn In values.Columns
            If Not TypeOf values.Rows(0)(acol.ColumnName) Is DBNull Then
                Select Case acol.ColumnName
                    Case "name"
                        newControl.Name = values.Rows(0)(acol.ColumnName)
                    Case "parent"
                        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)(acol.ColumnName))
                    Case "x"
                        ' x and y arrive in separate columns, so each one keeps the other
                        ' coordinate already set.
                        newControl.Location = New Point(values.Rows(0)(acol.ColumnName), newControl.Location.Y)
                    Case "y"
                        newControl.Location = New Point(newControl.Location.X, values.Rows(0)(acol.ColumnName))
                    Case "zorder"
                        newControl.ZOrder = values.Rows(0)(acol.ColumnName)
                    Case "width"
                        newControl.Width = values.Rows(0)(acol.ColumnName)
                    Case "height"
                        newControl.Height = values.Rows(0)(acol.ColumnName)
                    Case "InFront"
                        newControl.InFront = values.Rows(0)(acol.ColumnName)
                    Case "tags"
                        For Each atag In CStr(values.Rows(0)(acol.ColumnName)).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                            newControl.AddTag(atag)
                        Next
                    Case "font_family"
                        ' The whole font is built when font_family is reached, reading font_size
                        ' and font_style from the same row whatever their column position.
                        newControl.TextFont = New Font(values.Rows(0).Item("font_family").ToString, CSng(values.Rows(0).Item("font_size")), CType(values.Rows(0).Item("font_style"), FontStyle))
                    Case "tagfor_WatchTag"
                        newControl.WatchTag = values.Rows(0)(acol.ColumnName)
                    Case "displaystates"
                        Dim states As New DisplayStateCollection
                        states.Load(values.Rows(0)(acol.ColumnName))

                        ' A Default state is added when missing, so the fallback in UpdateDisplay
                        ' always has one to use.
                        If Not states.Contains("Default") Then
                            Dim newDefault As New DisplayState("Default", "", "", "", "", "", Color.Black.ToArgb, Control.DefaultForeColor.ToArgb, False)
                            states.Add(newDefault)
                        End If

                        newControl.DisplayStates = states
                    Case "BorderStyle"
                        newControl.DisplayPanel.BorderStyle = values.Rows(0)(acol.ColumnName)
                    Case "Shape"
                        ' Shape must come before ShapeWidth, since setting the shape resets the
                        ' width; in CreationFields column order the saved width wins and is
                        ' clamped against the loaded shape, so a saved line of width 2 loads as 3.
                        newControl.DisplayShape = values.Rows(0)(acol.ColumnName)
                    Case "ShapeWidth"
                        newControl.ShapeWidth = values.Rows(0)(acol.ColumnName)
                    Case "AutoSizeFont"
                        If values.Columns.Contains("AutoSizeFont") AndAlso Not IsDBNull(values.Rows(0)("AutoSizeFont")) Then
                            newControl.AutoSizeFont = CBool(values.Rows(0)("AutoSizeFont"))
                        End If
                End Select
            End If
        Next

        Return newControl
    End Function

    Public Overrides Sub UpdateTagFields(ByVal values As DataTable)
        MyBase.UpdateTagFields(values)
        ' The old watch tag's entry is removed from dTagMap before the new tag is assigned, and
        ' the display is then refreshed against the new tag.
        dTagMap.Remove(Me.WatchTag)
        WatchTag = values.Rows(0)("tagfor_WatchTag")
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Defines the columns shared by Save and Create and adds one row of defaults.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim fields As New DataTable("DisplayObject")
        fields.Columns.Add("controltype")
        fields.Columns.Add("name")
        fields.Columns.Add("parent")
        fields.Columns.Add("x")
        fields.Columns.Add("y")
        fields.Columns.Add("zorder")
        fields.Columns.Add("width")
        fields.Columns.Add("height")
        fields.Columns.Add("InFront")
        fields.Columns.Add("BorderStyle")

        'TAG DRIVEN PROPERTIES HERE
        fields.Columns.Add("tags")

        fields.Columns.Add("tagfor_WatchTag")

        'non-GUI for changing display - this forces sub-types to define themselves in the field list
        fields.Columns.Add("displaystates")

        'Font properties for text display
        fields.Columns.Add("font_family")
        fields.Columns.Add("font_style")
        fields.Columns.Add("font_size")

        fields.Columns.Add("Shape")
        fields.Columns.Add("ShapeWidth")
        fields.Columns.Add("AutoSizeFont")

        'START OFF THE NEW ROW
        fields.Rows.Add("BeltadorShapedStateDisplay", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, 0, "", "", "[STATENAME=Default,WATCHTAG=,WATCHVALUE=,DISPLAYTEXT=,WRITETAG=,WRITEVALUE=,BACKGROUNDTAG=" & Color.Black.ToArgb & ",FOREGROUNDTAG=" & Control.DefaultForeColor.ToArgb & "]", "Arial", 1, 12, 5, 0, False)

        ' The default row, in column order, places a 100x100 control at (1,1) as a filled circle
        ' (Shape 5, ShapeWidth 0), with Bold 12 pt Arial and a single Default state with a black
        ' background.
        Return fields
    End Function

    ''' <summary>
    ''' Adds the ability to set shape
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        Me.seperator1 = New ToolStripSeparator()
        Me.seperator2 = New ToolStripSeparator()
        Me.mnuDisplayShapeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplayShapeToolStripMenuItem.Name = "mnuDisplayShapeToolStripMenuItem"
        Me.mnuDisplayShapeToolStripMenuItem.Text = "Display Shape"

        ' The fixed positions 13 to 15 assume the base menu already holds at least 13 items;
        ' Insert throws otherwise.
        Me.mnuContext.Items.Insert(13, Me.seperator1)
        Me.mnuContext.Items.Insert(14, Me.mnuDisplayShapeToolStripMenuItem)

        ' Adds one item per enum value, tagged with its shape so that Shape_Click and the
        ' DisplayShape setter can match it; the current shape starts ticked.
        For Each ashape As Integer In [Enum].GetValues(GetType(ShapeStyles))
            Dim mnu As New System.Windows.Forms.ToolStripMenuItem()
            Dim useShape As ShapeStyles = CType(ashape, ShapeStyles)
            If currentShape.Equals(useShape) Then
                mnu.Checked = True

            End If
            mnu.Name = "mnuShape_" & [Enum].GetName(GetType(ShapeStyles), useShape) & "_ToolStripMenuItem"
            mnu.Text = Functions.GetEnumDescription(useShape)
            mnu.Tag = useShape
            AddHandler mnu.Click, ShapeClickHandler
            Me.mnuDisplayShapeToolStripMenuItem.DropDownItems.Add(mnu)
        Next

        Me.mnuShapeWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShapeWidthToolStripMenuItem.Name = "mnuShapeWidthToolStripMenuItem"
        Me.mnuShapeWidthToolStripMenuItem.Text = "Shape Width"
        AddHandler Me.mnuShapeWidthToolStripMenuItem.Click, Me.ShapeWidthHandler
        Me.mnuContext.Items.Insert(15, Me.mnuShapeWidthToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Ignores the event arguments; it is held in a field so the constructor's AddHandler has a
    ''' delegate to attach.
    ''' </summary>
    Protected ListChangedHandler As System.ComponentModel.ListChangedEventHandler = Sub() UpdateDisplay()

    ''' <summary>
    ''' Last state whose colours and visibility were applied; Nothing until the first update.
    ''' </summary>
    Private cachedState As DisplayState = Nothing

    Protected mnuShapeWidthToolStripMenuItem As ToolStripMenuItem
    Protected seperator1 As ToolStripSeparator
    Protected seperator2 As ToolStripSeparator

    ''' <summary>
    ''' Shared by every shape item; the cast assumes only ToolStripMenuItems are wired to it.
    ''' </summary>
    Protected ShapeClickHandler As EventHandler = Sub(sender, e) Shape_Click(DirectCast(sender, ToolStripMenuItem), e)
    Private Sub Shape_Click(ByVal sender As ToolStripMenuItem, ByVal e As EventArgs)
        Me.DisplayShape = CType(sender.Tag, ShapeStyles)
    End Sub

    Protected ShapeWidthHandler As EventHandler = New EventHandler(AddressOf ShapeWidth_Click)
    Private Sub ShapeWidth_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim entered As String = InputBox("Shape Width", Me.Name & ": Shape Width (0 means fill, Line min is 3)", Me.ShapeWidth)
        ' A cancelled InputBox returns an empty string, and non-numeric text is ignored; a decimal
        ' such as 2.6 is rounded to 3 by CType before ShapeWidth clamps it.
        If entered <> "" AndAlso IsNumeric(entered) Then
            Me.ShapeWidth = CType(entered, Integer)
        End If
    End Sub
End Class
