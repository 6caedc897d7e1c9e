' A modal dialog that previews and edits a print layout and then prints it. DisplayDialog must be
' called first: it stores the link, mapping and layout, loads the named layout definitions from an
' HTTP service on sHost and sPort, fills the list, renders the preview and then blocks in
' ShowDialog. The list works in one of two modes. In Variable mode each row is a layout variable.
' In Field mode each row is a text or barcode item. Selecting a row lays a single textbox over a
' cell, and pressing Enter in it writes the value back and re-renders the preview. Printing and
' the menu actions all work from BuildPrintLayout or from the preview image.
Imports System.Windows.Forms
Imports TorveTro
Imports BeltadorData
Imports BeltadorMessaging
Imports CalveVel
Imports AlveZa.[Global].Functions

''' <summary>
''' The form keeps one in-place editor, txtEditValue, at a time. AddTheTextbox, KillTheTextbox and
''' SetCurrentVariable all read and replace that shared field.
''' </summary>
Public Class frmEditPrint
    Dim txtEditValue As TextBox = Nothing
    ''' <summary>
    ''' pLink, pMapping and pLayout are the caller's objects. Variable edits are written straight
    ''' into pLayout's variables.
    ''' </summary>
    Dim pLink As BeltadorPrintLink
    Dim pMapping As BeltadorPrintMapping
    Dim pLayout As BeltadorPrintLayout
    ''' <summary>
    ''' This holds the layout definition from the service that matches pLayout's name, or the one
    ''' chosen from the Layouts menu. It stays Nothing if loading or the name lookup fails.
    ''' </summary>
    Dim pBaseLayout As BeltadorPrintLayout
    Dim dsPrintLinks As DataSet
    Dim dsPrintLayouts As DataSet
    Dim dsPrintMappings As DataSet
    Dim bVariableModeAvailable As Boolean = False
    ''' <summary>
    ''' The mode starts as Variable. It becomes Field only when the base layout cannot be loaded or
    ''' when a layout is picked from the menu, and nothing switches it back.
    ''' </summary>
    Dim emCurrentEditMode As EditMode = EditMode.Variable
    Dim pi As DatabasePrintedItem = Nothing

    ''' <summary>
    ''' The mode decides what a list row means: a variable with name and value columns, or a print
    ''' item whose Tag is the item itself.
    ''' </summary>
    Private Enum EditMode
        Variable
        Field
    End Enum

    Public Sub DisplayDialog(ByVal lnk As BeltadorPrintLink, _
                             ByVal map As BeltadorPrintMapping, _
                             ByVal lay As BeltadorPrintLayout, _
                             ByVal sHost As String, _
                             ByVal sPort As String)
        pLink = lnk
        pMapping = map
        pLayout = lay

        dsPrintLayouts = New DataSet

        ' The schema is loaded before the Try so that the LAYOUT table exists even if ReadXml
        ' fails. The menu loop below then runs over an empty table instead of failing. The schema
        ' describes LAYOUT rows with TEXT, BARCODE, IMAGE, SHAPE and VARIABLE children.
        dsPrintLayouts.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LAYOUTS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LAYOUT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""TEXT"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forcedheight"" type=""xs:int"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""BARCODE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""labeltext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""symbology"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textforecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textbackcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""textlocation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""barheight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""unitsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""checkdigit"" type=""xs:boolean"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""IMAGE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""sourcetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SHAPE"">                <xs:complexType>                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""shapetype"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""lineweight"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""bordercolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""color"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""VARIABLE"">                <xs:complexType>                  <xs:attribute name=""name"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""sampletext"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""type"" type=""xs:string"" default=""Normal"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />            <xs:attribute name=""height"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""width"" type=""xs:decimal"" use=""required"" />            <xs:attribute name=""dpi"" type=""xs:int"" use=""required"" />            <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />            <xs:attribute name=""revision"" type=""xs:string"" use=""optional"" default=""1"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        Try

            dsPrintLayouts.ReadXml("http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%PrintLayout.xml")

            ' Single quotes are doubled for the DataTable Select expression, so a name such as
            ' Box's becomes Name='Box''s'. If no row matches, the (0) index throws, and the Catch
            ' then switches to Field mode with pBaseLayout still Nothing.
            pBaseLayout = New BeltadorPrintLayout(dsPrintLayouts.Tables("LAYOUT").Select("Name='" & Replace(lay.Name, "'", "''") & "'")(0))

            bVariableModeAvailable = True

        Catch ex As Exception
            bVariableModeAvailable = False
            emCurrentEditMode = EditMode.Field
            ' The message text includes the layout name so the failing lookup can be identified.
            Dim mErr As New MessageDisplay("Error in layout", "Could not load layouts or find layout by name '" & lay.Name & "'.", Theme.Themes.Error, ButtonType.Okay, Nothing)
        End Try

        Dim newLayout As System.Windows.Forms.ToolStripMenuItem

        ' Each menu entry carries its DataRow in Tag, and SetLayout builds a layout from that row.
        For Each rLayout As DataRow In dsPrintLayouts.Tables("LAYOUT").Rows
            newLayout = New System.Windows.Forms.ToolStripMenuItem
            newLayout.Text = rLayout("Name")
            newLayout.Tag = rLayout
            AddHandler newLayout.Click, AddressOf SetLayout
            mnuLayouts.DropDownItems.Add(newLayout)
        Next

        ' The mode here comes from the load outcome above. Field mode at this point always lists
        ' pLayout's items, because pBaseLayout is Nothing.
        Select Case emCurrentEditMode
            Case EditMode.Variable
                ' Each row has the name in column 0 and the value in column 1. AddTheTextbox
                ' relies on SubItems(1) existing for these rows.
                For Each v As BeltadorPrintVariable In lay.Variables
                    Dim li As ListViewItem = lvVariables.Items.Add(v.Name)
                    li.Tag = v
                    li.SubItems.Add(v.Value)
                Next

            Case EditMode.Field
                For Each item As BeltadorPrintItem In lay.Items
                    Select Case item.GetType
                        ' Text items get a single column holding BaseText. Barcode items get
                        ' LabelText in column 0 and BaseText in column 1.
                        Case GetType(PrintItem_Text)
                            Dim textItem As PrintItem_Text = item
                            lvVariables.Items.Add(textItem.BaseText).Tag = item
                        Case GetType(PrintItem_Barcode)
                            Dim barcodeItem As PrintItem_Barcode = item
                            Dim li As ListViewItem = lvVariables.Items.Add(barcodeItem.LabelText)
                            li.Tag = item
                            li.SubItems.Add(barcodeItem.BaseText)
                    End Select
                Next
        End Select

        ' The first preview is rendered from the layout exposed by the DatabasePrintedItem built
        ' from the three caller objects.
        pi = New DatabasePrintedItem(pLink, pLayout, pMapping)

        pbPrint.Image = pi.Layout.Render

        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' The editor is placed by copying the Bounds of the target subitem and added as a child of the
    ''' list, so it sits exactly over that cell.
    ''' </summary>
    Private Sub AddTheTextbox()
        ' Any earlier editor is removed first, so at most one textbox is ever attached to the
        ' list.
        KillTheTextbox()
        txtEditValue = New TextBox
        Dim bFirstColumn As Boolean = False
        Select Case emCurrentEditMode
            Case EditMode.Variable
                txtEditValue.Location = lvVariables.SelectedItems(0).SubItems(1).Bounds.Location
                txtEditValue.Size = lvVariables.SelectedItems(0).SubItems(1).Bounds.Size
                txtEditValue.Text = lvVariables.SelectedItems(0).SubItems(1).Text
            Case EditMode.Field
                ' The clicked column is worked out from the mouse position, converted to list
                ' coordinates, against column 0's bounds. Example: a click at x=40 inside a first
                ' column 0 to 100 wide selects column 0.
                Dim rFirstColumn As New Rectangle(lvVariables.SelectedItems(0).SubItems(0).Bounds.Location, lvVariables.SelectedItems(0).SubItems(0).Bounds.Size)
                Dim pCursor As Point = lvVariables.PointToClient(System.Windows.Forms.Cursor.Position)
                If rFirstColumn.Contains(pCursor) Then
                    bFirstColumn = True
                Else
                    bFirstColumn = False
                End If
                ' Text rows only have column 0, so they always edit it whatever the cursor
                ' position.
                If TypeOf lvVariables.SelectedItems(0).Tag Is PrintItem_Text OrElse bFirstColumn Then
                    txtEditValue.Text = lvVariables.SelectedItems(0).SubItems(0).Text
                    txtEditValue.Location = lvVariables.SelectedItems(0).SubItems(0).Bounds.Location
                    txtEditValue.Size = lvVariables.SelectedItems(0).SubItems(0).Bounds.Size
                    txtEditValue.BringToFront()
                Else
                    txtEditValue.Text = lvVariables.SelectedItems(0).SubItems(1).Text
                    txtEditValue.Location = lvVariables.SelectedItems(0).SubItems(1).Bounds.Location
                    txtEditValue.Size = lvVariables.SelectedItems(0).SubItems(1).Bounds.Size
                    txtEditValue.BringToFront()
                End If
        End Select
        AddHandler txtEditValue.KeyPress, AddressOf SetCurrentVariable
        lvVariables.Controls.Add(txtEditValue)
        ' Focus is set about 10 ms later from a pool thread. By then the list's own selection
        ' handling has finished and will not take focus back. Invoke is needed because the textbox
        ' must be touched on the UI thread.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   Threading.Thread.Sleep(10)
                                                   Me.Invoke(Sub()
                                                                 txtEditValue.Select()
                                                             End Sub)
                                               End Sub)
    End Sub

    ''' <summary>
    ''' It is safe to call when no editor exists. The field is cleared only when the textbox was
    ''' actually attached to the list.
    ''' </summary>
    Private Sub KillTheTextbox()
        If txtEditValue IsNot Nothing Then
            Try
                RemoveHandler txtEditValue.KeyPress, AddressOf SetCurrentVariable
            Catch ex As Exception

            End Try
            If lvVariables.Controls.Contains(txtEditValue) Then
                lvVariables.Controls.Remove(txtEditValue)
                txtEditValue.Dispose()
                txtEditValue = Nothing
            End If
        End If
    End Sub

    Private Sub SetCurrentVariable(sender As Object, e As KeyPressEventArgs)
        ' Only the Enter key commits a value. Every other key types into the box as normal.
        If e.KeyChar = ChrW(Keys.Enter) Then
            Select Case emCurrentEditMode
                Case EditMode.Variable
                    If lvVariables.SelectedItems.Count = 1 Then
                        ' The Tag is the variable object from pLayout, so this edits the caller's
                        ' layout in place.
                        CType(lvVariables.SelectedItems(0).Tag, BeltadorPrintVariable).Value = txtEditValue.Text
                        lvVariables.SelectedItems(0).SubItems(1).Text = txtEditValue.Text

                        ' The preview goes through BuildPrintLayout, so with a base layout present
                        ' the new value shows up in a fresh clone of it.
                        pbPrint.Image = BuildPrintLayout().Render

                        KillTheTextbox()
                    End If
                Case EditMode.Field
                    If lvVariables.SelectedItems.Count = 1 Then
                        ' Marking Enter as handled keeps it from being typed into the textbox.
                        e.Handled = True
                        Dim oVal As String = CType(sender, TextBox).Text
                        Dim gi As BeltadorPrintItem = lvVariables.SelectedItems(0).Tag
                        Select Case gi.GetType
                            Case GetType(PrintItem_Text)
                                Dim mi As PrintItem_Text = gi
                                ' This changes the item, then refreshes the row and the preview.
                                mi.BaseText = oVal
                                lvVariables.SelectedItems(0).SubItems(0).Text = oVal
                                ' Rows always hold items from the layout being previewed. They
                                ' come from pLayout when there is no base layout, and from
                                ' pBaseLayout after SetLayout, so the matching layout is
                                ' re-rendered here.
                                If pBaseLayout Is Nothing Then
                                    pbPrint.Image = pLayout.Render
                                Else
                                    pbPrint.Image = pBaseLayout.Render
                                End If
                                KillTheTextbox()
                            Case GetType(PrintItem_Barcode)
                                ' A barcode row only shows a message box. The item and the row are
                                ' left unchanged and the textbox stays open.
                                If txtEditValue.Left = lvVariables.Columns(0).Width Then
                                    MsgBox("Second Column")
                                Else
                                    MsgBox("Second Column")
                                End If
                            Case Else
                                ' Any other item type shows its type name.
                                MsgBox(gi.GetType.ToString)
                        End Select
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Picking a layout from the menu replaces the base layout with a new one built from that row.
    ''' It copies the value of every variable whose name exists in both layouts; names that exist
    ''' only in pLayout are dropped.
    ''' </summary>
    Private Sub SetLayout(sender As Object, e As EventArgs)
        Dim mLayoutRow As DataRow = CType(sender, ToolStripMenuItem).Tag
        Dim LayoutSet As New BeltadorPrintLayout(mLayoutRow)

        For Each v As BeltadorPrintVariable In pLayout.Variables
            If LayoutSet.Variables(v.Name) IsNot Nothing Then
                LayoutSet.Variables(v.Name).Value = pLayout.Variables(v.Name).Value
            End If
        Next

        pBaseLayout = LayoutSet

        ' After a menu pick, the list shows the new layout's text and barcode items. The earlier
        ' variable rows, and any unsaved editor state tied to them, are cleared.
        emCurrentEditMode = EditMode.Field
        lvVariables.Items.Clear()
        For Each item As BeltadorPrintItem In pBaseLayout.Items
            Select Case item.GetType
                Case GetType(PrintItem_Text)
                    Dim textItem As PrintItem_Text = item
                    lvVariables.Items.Add(textItem.BaseText).Tag = item
                Case GetType(PrintItem_Barcode)
                    Dim barcodeItem As PrintItem_Barcode = item
                    Dim li As ListViewItem = lvVariables.Items.Add(barcodeItem.LabelText)
                    li.Tag = item
                    li.SubItems.Add(barcodeItem.BaseText)
            End Select
        Next

        ' The preview shows the picked layout directly, not a clone.
        pbPrint.Image = pBaseLayout.Render()

    End Sub

    Private Sub lvVariables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvVariables.SelectedIndexChanged
        ' Exactly one selected row opens an editor. Zero rows, which also happens briefly while
        ' the selection moves, removes it.
        If lvVariables.SelectedItems.Count = 1 Then
            AddTheTextbox()
        Else
            KillTheTextbox()
        End If
    End Sub

    ''' <summary>
    ''' The layout that is previewed after a variable edit and printed: pLayout when no base
    ''' layout was found, otherwise a clone of pBaseLayout carrying pLayout's variable values.
    ''' </summary>
    Private Function BuildPrintLayout() As BeltadorPrintLayout
        If pBaseLayout Is Nothing Then Return pLayout

        ' Cloning keeps pBaseLayout itself free of the variable values copied below, so repeated
        ' edits always start from the base definition.
        Dim printLayout As BeltadorPrintLayout = Clone(pBaseLayout)

        ' Variables of pLayout that the clone lacks are skipped.
        For Each v As BeltadorPrintVariable In pLayout.Variables
            If printLayout.Variables(v.Name) IsNot Nothing Then
                printLayout.Variables(v.Name).Value = v.Value
            End If
        Next

        Return printLayout
    End Function

    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        ' The printed layout is the same one the variable preview uses. Item edits made in Field
        ' mode are included through the clone of pBaseLayout.
        Dim oPrinter As New BeltadorPrintManager(pLink, BuildPrintLayout(), pMapping)

        oPrinter.Print()

    End Sub

    Private Sub cmdCopy_Click(sender As Object, e As EventArgs) Handles cmdCopy.Click
        CopyToClipboard()
    End Sub

    Private Sub mnuCopyToClipboard_Click(sender As Object, e As EventArgs) Handles mnuCopyToClipboard.Click
        CopyToClipboard()
    End Sub

    ''' <summary>
    ''' The clipboard receives the current preview image, whatever was last rendered.
    ''' </summary>
    Private Sub CopyToClipboard()
        Clipboard.SetDataObject(pbPrint.Image)
    End Sub

    Private Sub mnuPrintFromDashboard_Click(sender As Object, e As EventArgs) Handles mnuPrintFromDashboard.Click
        Dim f As New PrintImage
        ' A copy of the image is passed, so later re-renders of the preview do not affect the
        ' other form.
        f.DisplayForm(pbPrint.Image.Clone)
    End Sub

    Private Sub mnuOpenInWindows_Click(sender As Object, e As EventArgs) Handles mnuOpenInWindows.Click
        ' Failures in opening the image are reported through a MessageDisplay with the exception
        ' text rather than allowed to propagate out of the menu handler.
        Try
            GraphicsGlobal.OpenImageInWindows(pbPrint.Image)
        Catch ex As Exception
            Dim mErr As New MessageDisplay("Failed to display image", ex.Message, Theme.Themes.Error, ButtonType.Okay, Nothing)
        End Try
    End Sub
End Class
