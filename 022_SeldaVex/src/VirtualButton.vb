Imports TorveTro.GraphicsGlobal
Imports BeltadorTag.WebSocketHandler

''' <summary>
''' Virtual button object, used to tell the PLC to do things
''' </summary>
Public Class VirtualButton
    Inherits BeltadorImage
    ''' <summary>
    ''' Object to hold sets of data for different virtual button types
    ''' </summary>
    Public Class VirtualButtonData
        ''' <summary>
        ''' The constructor takes the write tag first and the read tag second, the reverse of the
        ''' field order here, so keep that order when adding entries.
        ''' </summary>
        Public ReadTag As String
        Public WriteTag As String
        Public OffImg As Image
        Public OnImg As Image
        Public Sub New(writeTag As String, readTag As String, offImg As Image, onImg As Image)
            Me.ReadTag = readTag
            Me.WriteTag = writeTag
            Me.OffImg = offImg
            Me.OnImg = onImg
        End Sub
    End Class
    ''' <summary>
    ''' Each entry holds the write tag (the Status tag) and the read tag (the Display tag). Images
    ''' are read from resources once, when the type initializes, and shared by every button built
    ''' from that entry.
    ''' </summary>
    Private Shared StartButton As New VirtualButtonData("TAGGROUP::DSSwitch::TAG::DSSwitchStartButtonStatus_ST1",
                                                       "TAGGROUP::DSSwitch::TAG::DSSwitchStartButtonDisplay_ST1",
                                                       My.Resources.Start_False,
                                                       My.Resources.Start_True)
    Private Shared ResetButton As New VirtualButtonData("TAGGROUP::DSSwitch::TAG::DSSwitchResetButtonStatus_ST1",
                                                       "TAGGROUP::DSSwitch::TAG::DSSwitchResetButtonDisplay_ST1",
                                                       My.Resources.Reset_False,
                                                       My.Resources.Reset_True)
    Private Shared EmergencyStopButton As New VirtualButtonData("TAGGROUP::DSSwitch::TAG::DSSwitchEStopStatus",
                                                       "TAGGROUP::DSSwitch::TAG::N/A",
                                                       My.Resources.Emergency_False,
                                                       My.Resources.Emergency_True)

    Private Shared StartButton2 As New VirtualButtonData("TAGGROUP::DSSwitch::TAG::DSSwitchStartButtonStatus_ST2",
                                                       "TAGGROUP::DSSwitch::TAG::DSSwitchStartButtonDisplay_ST2",
                                                       My.Resources.Start_False,
                                                       My.Resources.Start_True)
    Private Shared ResetButton2 As New VirtualButtonData("TAGGROUP::DSSwitch::TAG::DSSwitchResetButtonStatus_ST2",
                                                        "TAGGROUP::DSSwitch::TAG::DSSwitchResetButtonDisplay_ST2",
                                                        My.Resources.Reset_False,
                                                        My.Resources.Reset_True)

    ''' <summary>
    ''' Virtual button data in an iterable array
    ''' </summary>
    Public Shared VirtualButtons() As VirtualButtonData = New VirtualButtonData() {StartButton, ResetButton, StartButton2, ResetButton2, EmergencyStopButton}
    ''' <summary>
    ''' Tag to read from (if applicable)
    ''' </summary>
    Public Property ReadTag As String = ""
    ''' <summary>
    ''' Tag to write to
    ''' </summary>
    Public Property WriteTag As String = ""
    ''' <summary>
    ''' Virtual button "on" state graphic
    ''' </summary>
    Public Property OnImg As Image
    ''' <summary>
    ''' Virtual button "off" state graphic
    ''' </summary>
    Public Property OffImg As Image

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructor with data
    ''' </summary>
    ''' <param name="data"></param>
    Public Sub New(data As VirtualButtonData)
        MyBase.New()
        AcceptData(data)
    End Sub

    ''' <summary>
    ''' Method to take a virtual button data object
    ''' </summary>
    ''' <param name="data"></param>
    Public Sub AcceptData(data As VirtualButtonData)
        ReadTag = data.ReadTag
        WriteTag = data.WriteTag
        OnImg = data.OnImg
        OffImg = data.OffImg
    End Sub
    ''' <summary>
    ''' Method for handling clicking the tag picker menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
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
        ' Reads only the first row. An empty table throws, and a DBNull value fails the cast to
        ' String.
        Me.ReadTag = values.Rows(0)("tagfor_ReadTag")
        Me.WriteTag = values.Rows(0)("tagfor_WriteTag")
    End Sub

    Public Overrides Property LayoutStyle As PictureBoxSizeMode
        Get
            Return lsLayoutStyle
        End Get
        Set(value As PictureBoxSizeMode)
            lsLayoutStyle = value
            ' Re-runs the display so a new size mode takes effect at once. Create sets the backing
            ' field directly, so it skips this refresh.
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Protected override to handle the displayed image. False image by default, swaps to true image if the value from ReadTag is true
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim pc As PictureBox
        ' The picture box is created once and then found again by its "Picture" key, so repeated
        ' refreshes never stack extra boxes.
        If Not DisplayPanel.Controls.ContainsKey("Picture") Then
            Dim np As New PictureBox With {.Dock = DockStyle.Fill, .Name = "Picture"}
            DisplayPanel.Controls.Add(np)
        End If
        pc = DisplayPanel.Controls("Picture")
        If Not pc Is Nothing Then
            pc.SizeMode = Me.lsLayoutStyle
        End If
        ' With no read tag, the state stays False and the off image is shown.
        Dim rawReadTagValue As Object = False
        If Not ReadTag = "" Then
            rawReadTagValue = RegularExpression.Parse(Me.ReadTag, Nothing)
        End If
        Dim img As Image
        ' Counts as on for Boolean True, any numeric value equal to 1 (such as "1" or "1.0"), or
        ' the string "1". Anything else shows the off image.
        If (TypeOf (rawReadTagValue) Is Boolean AndAlso rawReadTagValue) OrElse (IsNumeric(rawReadTagValue) AndAlso rawReadTagValue = 1) OrElse (rawReadTagValue = "1") Then
            img = Me.OnImg
        Else
            img = Me.OffImg
        End If
        ' The tag is parsed on the calling thread, and only the image assignment moves to the UI
        ' thread. BeginInvoke does not wait, so the image can change after this method returns.
        If DisplayPanel.InvokeRequired Then
            DisplayPanel.BeginInvoke(
                Sub()
                    If Not pc Is Nothing Then
                        pc.Image = img
                    End If
                End Sub)
        Else
            If Not pc Is Nothing Then
                pc.Image = img
            End If
        End If
    End Sub

    ''' <summary>
    ''' Override save command for additional fields
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Save() As DataTable
        Dim creationTable As DataTable = CreationFields()
        ' Saved with control type "IOSwitch".
        creationTable.Rows(0).SetField("controltype", "IOSwitch")
        creationTable.Rows(0).SetField("name", Me.Name)
        ' ParentDisplayObject must be set before saving, because its Name is read here.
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
        creationTable.Rows(0).SetField("tagfor_WriteTag", Me.WriteTag)

        Dim tags As New Text.StringBuilder
        ' Each tag gets a trailing ";". For example, keys A and B give "A;B;". Create splits with
        ' RemoveEmptyEntries, which drops the final empty piece. Tag names must not contain ";".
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
        Dim newObj As New VirtualButton
        newObj.Name = values.Rows(0)("name")
        newObj.ParentDisplayObject = SeldaVex.ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)("parent"))
        newObj.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
        ' Every column in CreationFields is untyped (String), so numbers come back as text and are
        ' parsed or converted here.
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
        newObj.WriteTag = values.Rows(0)("tagfor_WriteTag")
        Dim tagstring() As String
        Try
            ' A DBNull "tags" value makes CStr throw InvalidCastException, which is treated as
            ' having no tags.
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
        newTable.Columns.Add("tagfor_WriteTag")
        ' Values are positional and must match the column order above, where sourcetext comes
        ' before sourcetype. Layout 4 is PictureBoxSizeMode.Zoom. Color.White.ToArgb is -1.
        ' Everything is stored as text.
        newTable.Rows.Add("IOSwitch", "shouldhavethis", "needthistoo", 4, 1, 1, 0, 100, 100, True, True, Color.White.ToArgb, 0, "", 1, "", "", "")
        Return newTable
    End Function

    ''' <summary>
    ''' Overridden context menu setup to remove some options
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        ' Detaches the tag picker handler wired by the Handles clause, so that menu item does not
        ' run the handler above.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
    End Sub

    ''' <summary>
    ''' Event handler for click events; when safety mode is off, will write the opposite value to the "on" state as soon as a click occurs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Overridable Sub Button_Clicked(sender As Object, e As EventArgs) Handles MyBase.Click
        ' In safety mode a click does nothing.
        If Not ControlHandler.GetInstance.SafteyMode Then
            Dim rawReadTagValue
            If Not ReadTag = "" Then
                rawReadTagValue = RegularExpression.Parse(Me.ReadTag, Nothing)
            End If
            ' Reads the state fresh at click time, using the same rule as UpdateDisplay. With no
            ' read tag the value stays Nothing, which never matches, so the button counts as off.
            Dim isOn As Boolean = (TypeOf (rawReadTagValue) Is Boolean AndAlso rawReadTagValue) OrElse (IsNumeric(rawReadTagValue) AndAlso rawReadTagValue = 1) OrElse (rawReadTagValue = "1")
            ' Writes the inverse of the current state: on writes 0 and off writes 1. For example,
            ' if the read tag gives "1", the request ends in "<WriteTag>=0".
            DSEConnectionHandler.getInstance("localhost", 19336).Write($"GET /Write?WriteStyle=KEYPAIR&{WriteTag}={If(isOn, 0, 1)}")
        End If

    End Sub
End Class
