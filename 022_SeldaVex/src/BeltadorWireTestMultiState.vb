' Draws a wire-test status tile from two tag values: the result tag picks the background colour
' and the preset tag picks a symbol centred in the panel (circle, vertical bar, orange-red cross,
' or nothing). The two property setters, UpdateTagFields, the Specific-mode tag picker and
' client-size changes all funnel into UpdateDisplay. UpdateDisplay throttles, takes a non-blocking
' lock, skips redraws when nothing changed and caches what it drew. Save and Create persist the
' control as a single-row DataTable shaped by CreationFields, with both tags stored in their own
' tagfor_ columns beside the generic ";"-joined tag list.
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Public Class BeltadorWireTestMultiState
    Inherits ReadDisplayObject
    Private sPresetTag As String = ""
    Private sResultTag As String = ""
    ''' <summary>
    ''' Preset codes are compared as text through CStr, so a tag value must read exactly "0", "1" or
    ''' "3"; anything else, such as "3.0" or the parse fallback, is drawn as a fault cross.
    ''' </summary>
    Private Preset_No_Test As Byte = 0
    Private Preset_Open As Byte = 1
    Private Preset_Cont As Byte = 3
    ''' <summary>
    ''' Result codes are matched the same way: "0" gives white, "3" green, "1" red, and any other
    ''' text gives yellow.
    ''' </summary>
    Private Result_Not_Tested As Byte = 0
    Private Result_Pass As Byte = 3
    Private Result_Fail As Byte = 1
    ''' <summary>
    ''' Each tag setter unregisters the old tag name from TagMap before registering the new one,
    ''' then redraws immediately.
    ''' </summary>
    Public Property PresetTag As String
        Get
            Return sPresetTag
        End Get
        Set(value As String)
            TagMap.Remove(sPresetTag)
            sPresetTag = value
            AddTag(sPresetTag)
            Me.UpdateDisplay()
        End Set
    End Property
    Public Property ResultTag As String
        Get
            Return sResultTag
        End Get
        Set(value As String)
            TagMap.Remove(sResultTag)
            sResultTag = value
            AddTag(sResultTag)
            Me.UpdateDisplay()
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        bPasteable = False
    End Sub
    ''' <summary>
    ''' Serialises drawing; a caller that finds the lock taken skips its draw rather than waiting.
    ''' </summary>
    Private drawLock As New Object
    Private lastdrawtime As DateTime
    Private _previousPresetValue = String.Empty
    Private _previousResultValue = String.Empty
    ''' <summary>
    ''' Starting width and height at Integer.MinValue means no real panel size can match, so the
    ''' first call always draws.
    ''' </summary>
    Private _previousWidth = Integer.MinValue
    Private _previousHeight = Integer.MinValue


    Protected Overrides Sub UpdateDisplay()

        If Not Me.IsHandleCreated() Then Exit Sub

        ' A call within 100 ms of the last completed draw draws nothing; the current tag values
        ' are only shown once a later call falls outside that window.
        If (Now - lastdrawtime).TotalMilliseconds < 100 Then
            Exit Sub
        End If
        ' The Finally block below also runs when the unchanged-state check exits early, so the
        ' lock is released on every path out of the Try.
        If Monitor.TryEnter(drawLock) Then
            Try
                Dim presetvalue As String = RegularExpression.Parse(sPresetTag, "-9")
                Dim resultvalue As String = RegularExpression.Parse(sResultTag, "-9")

                'if none of the values change, then don't redraw the tag
                If _previousPresetValue.Equals(presetvalue) AndAlso _previousResultValue.Equals(resultvalue) AndAlso _previousWidth = DisplayPanel.ClientRectangle.Width AndAlso _previousHeight = DisplayPanel.ClientRectangle.Height Then Exit Sub

                Dim MonitorWidth As Integer = DisplayPanel.ClientRectangle.Width
                Dim MonitorHeight As Integer = DisplayPanel.ClientRectangle.Height
                Dim oBitmapBase As New Bitmap(MonitorWidth, MonitorHeight)
                Dim g As Graphics = Graphics.FromImage(oBitmapBase)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                g.Clear(Color.Magenta) 'use magenta for the immediate background as that will be transparent later
                ' Each Clear replaces the whole bitmap, so only the colour chosen here survives
                ' over the magenta fill.
                Select Case resultvalue
                    Case CStr(Result_Not_Tested)
                        g.Clear(Color.White)
                    Case CStr(Result_Pass)
                        g.Clear(Color.Green)
                    Case CStr(Result_Fail)
                        g.Clear(Color.Red)
                    Case Else
                        g.Clear(Color.Yellow)
                End Select

                ' The symbol is a square on the shorter panel side; for a 100x60 panel it starts
                ' as 60x60.
                Dim symbolsize As New Size(IIf(oBitmapBase.Width < oBitmapBase.Height, oBitmapBase.Width, oBitmapBase.Height), IIf(oBitmapBase.Width < oBitmapBase.Height, oBitmapBase.Width, oBitmapBase.Height))
                Dim symbolRect As New RectangleF(New Point(0, 0), symbolsize)
                ' Inflate with negative amounts shrinks each side, so 20% per side removes 40%
                ' overall. For the 60x60 example, -12 on each side gives 36x36. The Integer
                ' conversion rounds, so for a 57 side, 11.4 becomes 11.
                Dim deflateWidth As Integer = -1 * (symbolRect.Width * 0.2)
                Dim deflateHeight As Integer = -1 * (symbolRect.Height * 0.2)
                symbolRect = RectangleF.Inflate(symbolRect, deflateWidth, deflateHeight)
                ' Recentres the shrunken square in the bitmap: for 100x60 and a 36x36 symbol, the
                ' location is (31.5, 11.5).
                symbolRect.Location = New PointF(oBitmapBase.Width / 2 - symbolRect.Width / 2 - 0.5, oBitmapBase.Height / 2 - symbolRect.Height / 2 - 0.5)
                Dim DrawNormal As New Pen(Color.Black, 6)
                Dim DrawError As New Pen(Color.OrangeRed, 6)
                DrawNormal.StartCap = LineCap.Round
                DrawNormal.EndCap = LineCap.Round
                DrawError.StartCap = LineCap.Round
                DrawError.EndCap = LineCap.Round
                ' Open draws a circle and continuity draws a vertical bar through the centre. Any
                ' other value, including the parse fallback, is treated as a fault and drawn as a
                ' diagonal cross.
                Select Case presetvalue
                    Case CStr(Preset_No_Test)
                        'do nothing
                    Case CStr(Preset_Open)
                        g.DrawEllipse(DrawNormal, symbolRect)
                    Case CStr(Preset_Cont)
                        g.DrawLine(DrawNormal, CType(symbolRect.Left + symbolRect.Width / 2, Single), CType(symbolRect.Top, Single), CType(symbolRect.Left + symbolRect.Width / 2, Single), CType(symbolRect.Bottom, Single))
                    Case Else 'fault
                        g.DrawLine(DrawError, CType(symbolRect.Left, Single), CType(symbolRect.Top, Single), CType(symbolRect.Right, Single), CType(symbolRect.Bottom, Single))
                        g.DrawLine(DrawError, CType(symbolRect.Left, Single), CType(symbolRect.Bottom, Single), CType(symbolRect.Right, Single), CType(symbolRect.Top, Single))
                End Select
                DrawError.Dispose()
                DrawNormal.Dispose()
                g.Dispose()

                SetBackgroundImage(oBitmapBase)
                lastdrawtime = Now
                ' Cached only after a full draw, so a failed draw is tried again with the same values.
                _previousResultValue = resultvalue
                _previousPresetValue = presetvalue
                _previousWidth = MonitorWidth
                _previousHeight = MonitorHeight
            Catch
            Finally
                Monitor.Pulse(drawLock)
                Monitor.Exit(drawLock)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Fills the one default row from CreationFields, so Create can rebuild this control from the
    ''' same column names.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim values As DataTable = CreationFields()

        values.Rows(0).SetField("controltype", "BeltadorWireTestMultiState")

        values.Rows(0).SetField("name", Me.Name)
        values.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        values.Rows(0).SetField("x", Me.Location.X)
        values.Rows(0).SetField("y", Me.Location.Y)
        values.Rows(0).SetField("zorder", Me.ZOrder)
        values.Rows(0).SetField("width", Me.Width)
        values.Rows(0).SetField("height", Me.Height)
        values.Rows(0).SetField("InFront", Me.InFront)
        values.Rows(0).SetField("BorderStyle", CInt(Me.DisplayBorderStyle))
        Dim sb As New StringBuilder

        ' Each tag is followed by ";", so tags A and B are saved as "A;B;"; Create splits with
        ' RemoveEmptyEntries, so the trailing separator adds no empty tag.
        For Each aTag In Me.dTagMap.Keys.ToList
            sb.Append(aTag & ";")
        Next
        values.Rows(0).SetField("tags", sb.ToString) 'format like this - BJR.XH;BJR.VB;80;1

        values.Rows(0).SetField("tagfor_PresetTag", Me.PresetTag)
        values.Rows(0).SetField("tagfor_ResultTag", Me.ResultTag)
        Return values
    End Function
    ''' <summary>
    ''' Columns are applied in table order, and values arrive as strings that are converted
    ''' implicitly on assignment. The controltype column matches no case and is ignored.
    ''' </summary>
    Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim newObject As New SeldaVex.BeltadorWireTestMultiState

        For Each oCol As DataColumn In values.Columns
            ' Null cells are skipped, so the new object keeps its constructor defaults for those
            ' fields.
            If TypeOf (values.Rows(0).Item(oCol.ColumnName)) Is System.DBNull Then Continue For
            Select Case oCol.ColumnName
                Case "name" : newObject.Name = values.Rows(0).Item(oCol.ColumnName)
                Case "parent" : newObject.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item(oCol.ColumnName))
                ' x and y each rebuild Location while keeping the other coordinate, so either
                ' order of the two columns gives the same point.
                Case "x" : newObject.Location = New Point(values.Rows(0).Item(oCol.ColumnName), newObject.Location.Y)
                Case "y" : newObject.Location = New Point(newObject.Location.X, values.Rows(0).Item(oCol.ColumnName))
                Case "zorder" : newObject.ZOrder = values.Rows(0).Item(oCol.ColumnName)
                Case "width" : newObject.Width = values.Rows(0).Item(oCol.ColumnName)
                Case "height" : newObject.Height = values.Rows(0).Item(oCol.ColumnName)
                Case "InFront" : newObject.InFront = values.Rows(0).Item(oCol.ColumnName)
                Case "tags" : Dim arTags() As String = CStr(values.Rows(0).Item(oCol.ColumnName)).Split({";"c}, StringSplitOptions.RemoveEmptyEntries) : For Each atag In arTags : newObject.AddTag(atag) : Next
                Case "BorderStyle" : newObject.DisplayPanel.BorderStyle = values.Rows(0).Item(oCol.ColumnName)
                Case "tagfor_PresetTag" : newObject.PresetTag = values.Rows(0).Item(oCol.ColumnName)
                Case "tagfor_ResultTag" : newObject.ResultTag = values.Rows(0).Item(oCol.ColumnName)
            End Select
        Next
        Return newObject
    End Function
    ''' <summary>
    ''' Expects row 0 to hold both tagfor_ columns. Each setter already redraws, so the final
    ''' UpdateDisplay is normally absorbed by the throttle or the unchanged-state check.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(ByVal values As DataTable)
        MyBase.UpdateTagFields(values)

        Me.PresetTag = values.Rows(0).Item("tagfor_PresetTag")
        Me.ResultTag = values.Rows(0).Item("tagfor_ResultTag")
        Me.UpdateDisplay()
    End Sub
    ''' <summary>
    ''' The default row is positional and must list one value per column in the same order: 13
    ''' columns, 13 values. The name and parent placeholders are overwritten by Save.
    ''' </summary>
    Public Shared Shadows Function CreationFields() As DataTable
        Dim result As New DataTable("DisplayObject")

        result.Columns.Add("controltype")
        result.Columns.Add("name")
        result.Columns.Add("parent")
        result.Columns.Add("x")
        result.Columns.Add("y")
        result.Columns.Add("zorder")
        result.Columns.Add("width")
        result.Columns.Add("height")
        result.Columns.Add("InFront")
        result.Columns.Add("BorderStyle")
        result.Columns.Add("tags")

        result.Columns.Add("tagfor_PresetTag")
        result.Columns.Add("tagfor_ResultTag")

        'must always create at least 1 row with some default data (except the object name).
        result.Rows.Add("BeltadorWireTestMultiState",
                        "shouldhavethis",
                        "needthistoo",
                        1,
                        1,
                        0,
                        100,
                        100,
                        True,
                        CInt(BorderStyle.Fixed3D),
                        "",
                        "",
                        "")

        Return result
    End Function
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked 'special object, we only select tags through the specifics page'
    End Sub
    ''' <summary>
    ''' Opens the picker in Specific mode; only an OK result applies SpecificsResult, which must
    ''' carry the tagfor_ columns read by UpdateTagFields.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub
    ''' <summary>
    ''' A resize changes the client size, so the unchanged-state check in UpdateDisplay fails and
    ''' the symbol is redrawn at the new scale.
    ''' </summary>
    Private Sub UpdateOnClientRectangleChange() Handles DisplayPanel.ClientSizeChanged
        UpdateDisplay()
    End Sub

End Class
