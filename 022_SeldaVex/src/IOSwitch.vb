' Displays an on/off image that follows the value of the tag named in ReadTag, and stores itself
' to and loads itself from a single-row DataTable. UpdateDisplay makes sure a docked PictureBox
' named "Picture" exists in DisplayPanel and applies the layout style to it. It then evaluates
' ReadTag, picks img_on or img_off, and moves the image assignment onto the panel's UI thread when
' it is called from another thread. Save writes the control's fields, ReadTag and the ';'-joined
' tag keys into row 0, and Create reads most of the same columns back into a new instance,
' re-adding each tag. The tag picker handler and UpdateTagFields copy the chosen row's
' tagfor_ReadTag into ReadTag.
Imports TorveTro.GraphicsGlobal
Imports BeltadorTag.WebSocketHandler

''' <summary>
''' A version of the virtual button
''' </summary>
Public Class IOSwitch
    Inherits BeltadorImage
    ''' <summary>
    ''' Tag to read from
    ''' </summary>
    Public Property ReadTag As String = ""
    Private LastResult As Object = False
    Private Redraw As Object = True


    ''' <summary>
    ''' Method for handling clicking the tag picker menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Only an OK result applies the picker's selection; cancelling leaves ReadTag unchanged.
        If FormHandler.getInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance().TagPickerForm.SpecificsResult)
        End If
    End Sub
    ''' <summary>
    ''' Method to take pulled tag data and distribute it to the appropriate fields
    ''' </summary>
    ''' <param name="values"></param>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        MyBase.UpdateTagFields(values)
        ' Only row 0 is read, and the table must contain a tagfor_ReadTag column or the column
        ' lookup throws.
        Me.ReadTag = values.Rows(0)("tagfor_ReadTag")
    End Sub
    Public Overrides Property LayoutStyle As PictureBoxSizeMode
        Get
            Return lsLayoutStyle
        End Get
        Set(value As PictureBoxSizeMode)
            lsLayoutStyle = value
            Redraw = True
            ' Redrawing at once lets a new size mode appear without waiting for a tag update.
            UpdateDisplay()
        End Set
    End Property
    ''' <summary>
    ''' Protected override to handle the displayed image. False image by default, swaps to true image if the value from ReadTag is true
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim shownPicture As PictureBox
        ' The PictureBox is created on the first call and reused by name afterwards, so repeated
        ' updates never add extra pictures.
        If Not DisplayPanel.Controls.ContainsKey("Picture") Then
            Dim newPicture As New PictureBox With {.Dock = DockStyle.Fill, .Name = "Picture"}
            DisplayPanel.Controls.Add(newPicture)
        End If
        shownPicture = DisplayPanel.Controls("Picture")
        If Not shownPicture Is Nothing Then
            ' The size mode is reapplied on every update, which is how a LayoutStyle change
            ' reaches the picture.
            shownPicture.SizeMode = Me.lsLayoutStyle
        End If
        Dim rawReadTagValue As Object = False
        Dim nextResult As Boolean = False
        ' With an empty ReadTag nothing is parsed, rawReadTagValue stays False and the off image
        ' is shown.
        If Not ReadTag = "" Then
            rawReadTagValue = RegularExpression.Parse(Me.ReadTag, Nothing)
        End If
        ' Three forms count as on: Boolean True, a numeric value equal to 1 (1 or 1.0), or the
        ' string "1". Anything else, such as 0, 2 or the string "true", leads to the off image.
        If (TypeOf (rawReadTagValue) Is Boolean AndAlso rawReadTagValue) OrElse (IsNumeric(rawReadTagValue) AndAlso rawReadTagValue = 1) OrElse (rawReadTagValue = "1") Then
            nextResult = True
        End If
        Dim img As Image
        If nextResult Then
            img = My.Resources.img_on
        Else
            img = My.Resources.img_off
        End If
        Redraw = False
        ' From a non-UI thread the assignment is posted with BeginInvoke, so the PictureBox is
        ' only touched on the thread that owns the panel, and this call returns without waiting
        ' for it.
        If DisplayPanel.InvokeRequired Then
            DisplayPanel.BeginInvoke(
                Sub()
                    If Not shownPicture Is Nothing Then
                        shownPicture.Image = img
                    End If
                End Sub)
        Else
            If Not shownPicture Is Nothing Then
                shownPicture.Image = img
            End If
        End If
        LastResult = nextResult

    End Sub
    ''' <summary>
    ''' Override save command for additional fields
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Save() As DataTable
        ' The row follows VirtualButton's column layout, so the saved row also carries a
        ' tagfor_WriteTag column left at its empty default.
        Dim creationTable As DataTable = VirtualButton.CreationFields()
        creationTable.Rows(0).SetField("controltype", "IOSwitch")
        creationTable.Rows(0).SetField("name", Me.Name)
        ' ParentDisplayObject must be set before saving; Create later resolves this stored name
        ' through ControlHandler.
        creationTable.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        creationTable.Rows(0).SetField("layoutstyle", CInt(Me.lsLayoutStyle))
        creationTable.Rows(0).SetField("x", Me.Location.X)
        creationTable.Rows(0).SetField("y", Me.Location.Y)
        creationTable.Rows(0).SetField("zorder", Me.ZOrder)
        creationTable.Rows(0).SetField("width", Me.Width)
        creationTable.Rows(0).SetField("height", Me.Height)
        creationTable.Rows(0).SetField("InFront", Me.InFront)
        creationTable.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
        creationTable.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb)
        creationTable.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
        creationTable.Rows(0).SetField("sourcetype", CInt(Me.SourceType))
        creationTable.Rows(0).SetField("sourcetext", Me.SourceText)

        creationTable.Rows(0).SetField("tagfor_ReadTag", Me.ReadTag)
        Dim tags As New Text.StringBuilder
        ' Each key is written with a trailing semicolon, so keys A and B become "A;B;", which
        ' Create splits back with empty entries removed.
        For Each tag As String In dTagMap.Keys.ToList()
            tags.Append(tag & ";")
        Next
        creationTable.Rows(0).SetField("tags", tags.ToString)
        Return creationTable
    End Function

    ''' <summary>
    ''' Factory method for creating an object from a datatable. Typically the table returning from the database
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    Public Shared Function Create(values As DataTable) As BeltadorImage
        Dim newObj As New IOSwitch
        newObj.Name = values.Rows(0)("name")
        newObj.ParentDisplayObject = SeldaVex.ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)("parent"))
        newObj.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
        ' The stored integer is converted back to the size mode, matching the CInt value written
        ' by Save.
        newObj.lsLayoutStyle = Integer.Parse(values.Rows(0)("layoutstyle"))
        newObj.ZOrder = values.Rows(0)("zorder")
        newObj.Width = values.Rows(0)("width")
        newObj.Height = values.Rows(0)("height")
        newObj.InFront = values.Rows(0)("InFront")
        newObj.TakeParentColors = values.Rows(0)("takeparentcolors")
        newObj.BackgroundColor = Color.FromArgb(values.Rows(0)("backgroundcolor"))
        newObj.DisplayBorderStyle = values.Rows(0)("borderstyle")
        newObj.SourceType = Integer.Parse(values.Rows(0)("sourcetype").ToString)
        newObj.SourceText = values.Rows(0)("sourcetext")
        newObj.ReadTag = values.Rows(0)("tagfor_ReadTag")
        Dim tagstring() As String
        Try
            ' A DBNull tags cell fails the CStr cast, and the catch turns that into an empty tag
            ' list so the load can continue.
            tagstring = CStr(values.Rows(0)("tags")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            tagstring = {}
        End Try

        For Each tag As String In tagstring
            newObj.AddTag(tag)
        Next
        Return newObj
    End Function
    ''' <summary>
    ''' Method to return the table for the object's creation
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function CreationFields() As DataTable
        ' Columns are added without a type, so they default to String and values such as 4 are
        ' stored as "4". The default row sets layout 4, position (1,1), zorder 0, size 100x100,
        ' white background, border 0, sourcetype 1 and empty tags.
        Dim newTable As New DataTable("DisplayObject")
        newTable.Columns.Add("controltype")
        newTable.Columns.Add("name")
        newTable.Columns.Add("parent")
        newTable.Columns.Add("layoutstyle")
        newTable.Columns.Add("x")
        newTable.Columns.Add("y")
        newTable.Columns.Add("zorder")
        newTable.Columns.Add("width")
        newTable.Columns.Add("height")
        newTable.Columns.Add("InFront")
        newTable.Columns.Add("takeparentcolors")
        newTable.Columns.Add("backgroundcolor")
        newTable.Columns.Add("borderstyle")
        newTable.Columns.Add("sourcetext")
        newTable.Columns.Add("sourcetype")
        newTable.Columns.Add("tags")
        newTable.Columns.Add("tagfor_ReadTag")
        newTable.Rows.Add("IOSwitch", "shouldhavethis", "needthistoo", 4, 1, 1, 0, 100, 100, True, True, Color.White.ToArgb, 0, "", 1, "", "")
        Return newTable
    End Function


    ''' <summary>
    ''' Overridden context menu setup to remove some options
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        ' Detaches the Handles-attached picker handler after the base setup, so clicking that menu
        ' item no longer opens this class's tag dialog.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
    End Sub
End Class
