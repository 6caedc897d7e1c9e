' Loads, edits and saves the print-layout dataset behind this administration form. The Load
' handler prepares the designer surface, reads or creates the print-mapping file and builds the
' mapping menus. Selecting a layout in lvLayouts fills the detail controls and the per-type lists
' from dsPrintLayout rows filtered by LAYOUT_Id. Each list item's Tag holds its DataRow, so edits
' go straight into the dataset. SaveData compares dsPrintLayout with the dsPrintLayout_Original
' snapshot, writes only when they differ, refreshes the snapshot and raises
' PrintLayout_Dataset_Accepted. bFormChanging is held True while controls are filled from code, so
' the value-change handler does not write those values back into the row.
Imports DataservAnalytics
Imports AlveZa.FenbeTro
Imports AlveZa.Global
Imports AlveZa.Global.Functions
Imports SeldaVex
Imports TorveTro
Imports TorveTro.GraphicsGlobal
Imports System.IO
Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the layout dataset only when it differs from the snapshot taken at the last
    ''' successful save. The event at the end is raised only after a write succeeds.
    ''' </summary>
    Private Sub SaveData()
        Dim bChanged As Boolean = False

        ' Change detection compares the full XML text of both datasets. Any edited value, added
        ' row or removed row makes them differ.
        If dsPrintLayout.GetXml <> dsPrintLayout_Original.GetXml Then
            bChanged = True

            If sDataPath.ToUpper.StartsWith("HTTP") Then ' Web Data Source

                ' Only the host and port of the data path are used. For a URI with no explicit
                ' port, Uri.Port gives the scheme default (80 for http, 443 for https).
                Dim objURI As Uri = New Uri(sDataPath)

                Dim sHostname As String = objURI.Host
                Dim sPort As String = objURI.Port

                ' The layout goes through a temp file so it can be wrapped in a BeltaDorFile; the
                ' Name set below replaces the random temp name with the fixed file name.
                Dim sTMP As String = System.IO.Path.GetTempFileName
                dsPrintLayout.WriteXml(sTMP)

                Dim objFile As BeltaDorFile = New BeltaDorFile(sTMP)
                objFile.Name = "PrintLayout.xml"

                Dim dsResp As New Data.DataSet
                Try
                    ' The BeltaDorFile is serialized to Base64 and sent as the File argument of a
                    ' PutFile request. The reply is read into dsResp, and its first row carries
                    ' the status.
                    dsResp.ReadBeltadorEngineXML(sHostname, sPort, "PutFile?File=" & SerializeToBase64(objFile), 0)
                    ' A ResponseStatus of 1 counts as success. Any other value shows the reply's
                    ' ObjectData text as the failure message.
                    If dsResp.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        'Good to go
                        dsPrintLayout_Original = dsPrintLayout.Copy

                    Else
                        MsgBox("Failed to write Print Layout Dataset: " & dsResp.Tables(0).Rows(0).Item("ObjectData"), vbExclamation + vbOKOnly, "Write Failure")
                        ' Keeping the snapshot unchanged leaves the data marked as changed, so the
                        ' next SaveData tries the upload again.
                        bChanged = False
                    End If

                Catch ex As Exception
                    MsgBox("Failed to write Print Layout Dataset: " & ex.Message, vbExclamation + vbOKOnly, "Write Failure")
                    bChanged = False
                End Try

                Try
                    ' The temp file is removed after both success and failure. Any error while
                    ' deleting it is ignored.
                    System.IO.File.Delete(sTMP)

                Catch ex As Exception

                End Try
            Else

                Try
                    ' Both the current dataset and the last saved snapshot are handed to
                    ' WriteDatasetWithBackup along with the folder and file name.
                    WriteDatasetWithBackup(sDataPath, "PrintLayout.xml", dsPrintLayout, dsPrintLayout_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Print Layout Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                    ' Returning here skips both the snapshot refresh and the event, so the unsaved
                    ' changes are still detected on the next save.
                    Return
                End Try

                ' After a successful local write the snapshot matches the data, so a second
                ' SaveData with no edits in between writes nothing.
                dsPrintLayout_Original = dsPrintLayout.Copy
            End If
        End If

        ' On the web path a failed upload clears bChanged, so the event is not raised; on the
        ' local path a failed write returns before this point.
        If bChanged Then
            RaiseEvent PrintLayout_Dataset_Accepted(Me, dsPrintLayout, sDataPath)
        End If

    End Sub

    ''' <summary>
    ''' Sets up the form once. bFormChanging stays True for the whole setup, so handlers fired by
    ''' filling controls do not write into any layout row.
    ''' </summary>
    Private Sub AdministrationPrintLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reports the form's title to the Analytics singleton.
        Analytics.Instance.Form(Me.Text)
        Dim sPrintMap As String


        Using g As Graphics = Me.CreateGraphics
            ' DPI is taken from the horizontal resolution of the form's own Graphics.
            DPI = g.DpiX
        End Using
        bFormChanging = True

        ' Removing these context-menu items from doLayout stops the designer offering add, copy,
        ' delete, cut, size, border and depth actions. The separators that grouped those items are
        ' removed too.
        doLayout.mnuContext.Items.Remove(doLayout.AddNewControlToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.CopyToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.DeleteToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.CutStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.WidthToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.HeightToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.BorderStyleToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.DepthToolStripMenuItem)

        doLayout.ColorToolStripMenuItem.DropDownItems.Remove(doLayout.TakeParentColorsToolStripMenuItem)
        doLayout.mnuContext.Items.Remove(doLayout.ToolStripSeparator1)
        doLayout.mnuContext.Items.Remove(doLayout.ToolStripSeparator2)
        doLayout.mnuContext.Items.Remove(doLayout.ToolStripSeparator3)
        FillEnumCombo(cboLabelPosition, GraphicsGlobal.TextLocations.TextLocation_TopLeft, 0)
        FillEnumCombo(cboSymbology, BeltadorBarcodeFactory.BarcodeSymbology.BeltadorBarcodeStyle_Code128, 0)
        FillEnumCombo(cboSourceType, GraphicsGlobal.ImageSourceTypes.Encapsulated, 0)


        ' ControlHandler is bound to doLayout, and its CaptureListChanged event later drives
        ' UpdateFormWithSelectedPrintItem.
        ControlHandler = ControlHandler.GetInstance(doLayout)
        ControlHandler.GridSize = 50


        dsPrintMapping = New DataSet

        ' The schema defines a PRINTMAPPINGS root holding a PRINTMAPPING element with a required
        ' name, which contains FIELD elements with required source and variable attributes.
        ' Because FIELD is nested, DataSet adds a PRINTMAPPING_Id column to relate each FIELD row
        ' to its parent. ImportPrintMappingVariables filters on that column.
        dsPrintMapping.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PRINTMAPPINGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PRINTMAPPING"">          <xs:complexType>            <xs:sequence>              <xs:element maxOccurs=""unbounded"" name=""FIELD"">                <xs:complexType>                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""variable"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

        sPrintMap = System.IO.Path.Combine(sDataPath, "PrintMapping.xml")
        ' For a local folder with no mapping file, the empty schema-bearing dataset is written out
        ' first, so the ReadXml below has a file to read.
        If Not sDataPath.ToUpper.StartsWith("HTTP") AndAlso Not System.IO.File.Exists(sPrintMap) Then
            dsPrintMapping.WriteXml(sPrintMap)
        End If

        Try
            ' A read failure is ignored and leaves the mapping tables empty. In that case
            ' AppendMappingMenus adds no menu items.
            dsPrintMapping.ReadXml(sPrintMap)
        Catch ex As Exception
        End Try

        AppendMappingMenus()

        AddHandler ControlHandler.CaptureListChanged, AddressOf UpdateFormWithSelectedPrintItem

        ' The form handles its own PrintLayout_Dataset_Accepted event through ProcessEvent, which
        ' runs after each successful save.
        AddHandler PrintLayout_Dataset_Accepted, AddressOf ProcessEvent
        AddHandler doLayout.DisplayPanel.Paint, AddressOf Paint
        FillLayouts()

        bFormChanging = False
    End Sub

    ''' <summary>
    ''' Adds one drop-down item under mnuPrintMapping for each PRINTMAPPING row. The item's Tag
    ''' keeps that row, so the Click handler knows which mapping was chosen.
    ''' </summary>
    Private Sub AppendMappingMenus()
        For iCount As Integer = 0 To dsPrintMapping.Tables("PRINTMAPPING").Rows.Count - 1
            Dim dr As DataRow = dsPrintMapping.Tables("PRINTMAPPING").Rows(iCount)

            Dim objNewMenu As ToolStripMenuItem = mnuPrintMapping.DropDownItems.Add(dr("name"))
            objNewMenu.Text = dsPrintMapping.Tables("PRINTMAPPING").Rows(iCount).Item("name")
            objNewMenu.Tag = dsPrintMapping.Tables("PRINTMAPPING").Rows(iCount)
            AddHandler objNewMenu.Click, AddressOf ImportPrintMappingVariables
        Next

    End Sub

    ''' <summary>
    ''' Turns the fields of the clicked mapping into VARIABLE rows of the selected layout. Nothing
    ''' happens if no layout is selected.
    ''' </summary>
    Private Sub ImportPrintMappingVariables(sender As Object, e As EventArgs)
        If lvLayouts.SelectedItems.Count = 0 Then Return
        Dim iLayoutId As Integer = lvLayouts.SelectedItems(0).Tag("LAYOUT_Id")

        Dim drMap As DataRow = sender.Tag
        ' Only the FIELD rows of the clicked mapping are taken, matched through the
        ' PRINTMAPPING_Id relation column.
        Dim drFields As DataRow() = dsPrintMapping.Tables("FIELD").Select("PRINTMAPPING_Id=" & drMap("PRINTMAPPING_Id").ToString)
        If MsgBox("Delete all existing variables first?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Import Variables") = MsgBoxResult.Yes Then

            Dim drcurrentVars() As DataRow = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & iLayoutId.ToString)
            ' Rows are removed from the end of the array backwards. They come from Select, so
            ' removal does not disturb the array itself.
            For iPosition As Integer = drcurrentVars.Length - 1 To 0 Step -1
                dsPrintLayout.Tables("VARIABLE").Rows.Remove(drcurrentVars(iPosition))
            Next
        End If

        ' Each field's variable attribute becomes a variable name, and its sample text is numbered
        ' by position. For three fields the sample texts are DEFAULT_0, DEFAULT_1 and DEFAULT_2.
        ' If the user answered No, these rows are added after the existing ones.
        For iCount As Integer = 0 To drFields.Count - 1
            Dim drNew As DataRow = dsPrintLayout.Tables("VARIABLE").NewRow
            drNew("LAYOUT_Id") = iLayoutId
            drNew("name") = drFields(iCount)("variable")
            drNew("sampletext") = "DEFAULT_" & iCount.ToString
            dsPrintLayout.Tables("VARIABLE").Rows.Add(drNew)

        Next

        lvVariables.Items.Clear()
        ' The Insert menu must be cleared here because AddVariableItem, called through
        ' SetVariables, only appends to it.
        InsertToolStripMenuItem.DropDownItems.Clear()
        SetVariables()


    End Sub

    ''' <summary>
    ''' Stores the designer's current selection. When exactly one object with a DataRow tag is
    ''' selected, it switches to the tab for that row's table and selects the list item whose Tag is
    ''' the same row object.
    ''' </summary>
    Private Sub UpdateFormWithSelectedPrintItem(ByVal sender As Object, ByVal e As List(Of DisplayObject))
        SelectedItems = e
        iCapturedControls = e.Count

        If e.Count = 1 Then
            If e(0).Tag IsNot Nothing Then
                Dim LBox As ListView = Nothing

                Dim dr As DataRow = e(0).Tag
                Select Case dr.Table.TableName
                    Case "TEXT"
                        TabControl1.SelectedTab = TabControl1.TabPages(1)
                        LBox = lvLabels
                    Case "BARCODE"
                        TabControl1.SelectedTab = TabControl1.TabPages(2)
                        LBox = lvBarcodes
                    Case "IMAGE"
                        TabControl1.SelectedTab = TabControl1.TabPages(3)
                        LBox = lvImages
                    Case "SHAPE"
                        TabControl1.SelectedTab = TabControl1.TabPages(3)
                        LBox = lvShapes

                End Select

                For Each lvItem As ListViewItem In LBox.Items
                    ' Rows are compared by reference, so the match is exactly the DataRow the
                    ' designer object was built from.
                    If dr Is lvItem.Tag Then
                        LBox.SelectedItems.Clear()
                        lvItem.Selected = True
                        Return
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds lvLayouts from the LAYOUT table.
    ''' </summary>
    Private Sub FillLayouts()
        ' The selected layout is reselected by name once the list is filled again.
        Dim sSelected As String = ""
        If lvLayouts.SelectedItems.Count > 0 Then sSelected = lvLayouts.SelectedItems(0).SubItems(0).Text
        lvLayouts.Items.Clear()
        ' No layout is in edit once the list is emptied (Mono raises no SelectedIndexChanged here),
        ' so the reselection draws each item once.
        bEditingLayout = False

        For iCount As Integer = 0 To dsPrintLayout.Tables("LAYOUT").Rows.Count - 1
            AddLayoutItem(dsPrintLayout.Tables("LAYOUT").Rows(iCount))
            ' Items are added in row order, so index iCount is the item just added. Name matching
            ' reselects the layout that was selected before the rebuild.
            If lvLayouts.Items(iCount).Text = sSelected Then lvLayouts.Items(iCount).Selected = True
        Next

    End Sub
    Private Sub AddLayoutItem(ByVal dr As Data.DataRow)
        ' The item's Tag keeps the LAYOUT row, and every later handler reads layout fields through
        ' that Tag.
        lvLayouts.Items.Add(dr("name")).Tag = dr
    End Sub


    Private Sub chkClip_CheckedChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub lvLayouts_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvLayouts.AfterLabelEdit
        Dim drItem As DataRow
        ' A cancelled edit gives no label, which compares equal to "" here, so the row is left
        ' unchanged.
        If e.Label <> "" Then
            drItem = lvLayouts.Items(e.Item).Tag

            For Each lvi As ListViewItem In lvLayouts.Items

                If lvi IsNot lvLayouts.Items(e.Item) Then
                    If lvi.SubItems(0).Text = e.Label Then
                        ' On a duplicate name the item's text is reset from the row's stored name,
                        ' and the row is not updated.
                        lvLayouts.Items(e.Item).SubItems(0).Text = drItem("name")
                        MsgBox("There is already a layout named '" & e.Label & "'.  Please delete or rename that layout first.", MsgBoxStyle.Information, "Duplicate Name")
                        Exit Sub
                    End If
                End If
            Next
            drItem("name") = e.Label
        End If
    End Sub

    ''' <summary>
    ''' With exactly one layout selected, sizes the canvas and loads its details and items. Any
    ''' other selection count disables and clears the editing controls.
    ''' </summary>
    Private Sub lvLayouts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvLayouts.SelectedIndexChanged
        If lvLayouts.SelectedItems.Count = 1 Then
            Dim dr As Data.DataRow = lvLayouts.SelectedItems(0).Tag

            ' The form size is saved here so it can be restored when the selection is cleared.
            myOriginalSize = Me.Size
            pnlPreview.AutoScroll = True
            ' Canvas pixels are the layout's size times its dpi, rounded up. For example, width 4
            ' and height 6 at dpi 203 give a canvas 812 wide and 1218 high.
            doLayout.Size = New Size(Convert.ToInt32(Math.Ceiling(CDec(dr("width") * dr("dpi")))), Convert.ToInt32(Math.Ceiling(CDec(dr("height") * dr("dpi")))))
            Console.WriteLine(doLayout.Height & ", " & doLayout.Width)

            bFormChanging = True

            ' SetLayoutDetails fills the lists before SetLayout receives the layout's id.
            SetLayoutDetails(lvLayouts.SelectedItems(0).Tag)

            SetLayout(dr("LAYOUT_Id"))

            bFormChanging = False
            LocationTimer.Start()

        Else
            udHeight.Enabled = False
            udWidth.Enabled = False
            udDPI.Enabled = False
            pnlBackground.Enabled = False

            lvVariables.Enabled = False
            lvVariables.Items.Clear()


            txtRevision.Text = ""
            txtRevision.Enabled = False


            ControlHandler.GetInstance.Clear(False)

            lvLabels.Enabled = False
            lvLabels.Items.Clear()
            lvBarcodes.Enabled = False
            lvBarcodes.Items.Clear()
            lvImages.Enabled = False
            lvImages.Items.Clear()
            lvShapes.Enabled = False
            lvShapes.Items.Clear()

            InsertToolStripMenuItem.DropDownItems.Clear()

            ' Leaving edit mode means the Add*Item methods only fill lists and no longer call
            ' SetPrintItem.
            bEditingLayout = False
            Me.Width = myOriginalSize.Width
            LocationTimer.Stop()
        End If


    End Sub

    Private Sub ClearTheForm()
        ControlHandler.GetInstance.Clear(False)
    End Sub

    ''' <summary>
    ''' Copies the layout row into the controls and fills every item list. bFormChanging suppresses
    ''' the write-back in udWidth_ValueChanged while the up-down values are set.
    ''' </summary>
    Private Sub SetLayoutDetails(ByVal dr As Data.DataRow)
        bFormChanging = True
        ClearTheForm()


        udHeight.Value = dr("height")
        udWidth.Value = dr("width")
        udDPI.Value = dr("dpi")
        ' The backcolor column holds a packed ARGB integer.
        pnlBackground.BackColor = Color.FromArgb(dr("backcolor"))

        udHeight.Enabled = True
        udWidth.Enabled = True
        udDPI.Enabled = True
        pnlBackground.Enabled = True

        lvVariables.Enabled = True


        lvBarcodes.Enabled = True
        lvLabels.Enabled = True
        lvImages.Enabled = True
        lvShapes.Enabled = True
        txtRevision.Enabled = True
        ' A missing revision is written into the row as "1". That edit counts as a change for
        ' SaveData.
        If dr("revision") Is DBNull.Value Then dr("revision") = "1"
        txtRevision.Text = dr("revision")

        SetVariables()
        SetLabels()
        SetBarcodes()
        SetShapes()
        SetImages()
        bFormChanging = False

    End Sub

    Private Sub SetShapes()
        lvShapes.Items.Clear()


        ' The filter uses the LAYOUT_Id of the selected layout, so a layout must be selected
        ' before this runs. The same holds for the other Set* methods.
        Dim drShapes() As Data.DataRow = dsPrintLayout.Tables("SHAPE").Select("LAYOUT_Id=" & lvLayouts.SelectedItems(0).Tag("LAYOUT_Id"))

        For iCount As Integer = 0 To drShapes.Length - 1
            AddShapeItem(drShapes(iCount))
        Next

    End Sub

    ''' <summary>
    ''' Each Add*Item method lists a row. While bEditingLayout is True it also passes the row and
    ''' its layout's variables to SetPrintItem.
    ''' </summary>
    Private Sub AddShapeItem(ByVal dr As Data.DataRow)
        lvShapes.Items.Add("Shape at location " & dr("x") & ", " & dr("y")).Tag = dr
        If bEditingLayout Then
            Dim drVariables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id"))
            SetPrintItem(dr, drVariables, Nothing)
        End If
    End Sub

    Private Sub SetImages()
        lvImages.Items.Clear()


        Dim drImages() As Data.DataRow = dsPrintLayout.Tables("IMAGE").Select("LAYOUT_Id=" & lvLayouts.SelectedItems(0).Tag("LAYOUT_Id"))

        For iCount As Integer = 0 To drImages.Length - 1
            AddImageItem(drImages(iCount))
        Next

    End Sub

    Private Sub AddImageItem(ByVal dr As Data.DataRow)
        lvImages.Items.Add("Image at location " & dr("x") & ", " & dr("y")).Tag = dr
        If bEditingLayout Then
            Dim drVariables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id"))
            SetPrintItem(dr, drVariables, Nothing)
        End If
    End Sub

    Private Sub SetBarcodes()
        lvBarcodes.Items.Clear()

        Dim drBarcodes() As Data.DataRow = dsPrintLayout.Tables("BARCODE").Select("LAYOUT_Id=" & lvLayouts.SelectedItems(0).Tag("LAYOUT_Id"))

        For iCount As Integer = 0 To drBarcodes.Length - 1
            AddBarcodeItem(drBarcodes(iCount))
        Next

    End Sub

    Private Sub AddBarcodeItem(ByVal dr As Data.DataRow)
        ' Barcode and label items show their basetext, while shapes and images show their
        ' coordinates.
        lvBarcodes.Items.Add(dr("basetext")).Tag = dr

        If bEditingLayout Then
            Dim drVariables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id"))
            SetPrintItem(dr, drVariables, Nothing)
        End If

    End Sub

    Private Sub SetLabels()
        lvLabels.Items.Clear()

        Dim drLabels() As Data.DataRow = dsPrintLayout.Tables("TEXT").Select("LAYOUT_Id=" & lvLayouts.SelectedItems(0).Tag("LAYOUT_Id"))

        For iCount As Integer = 0 To drLabels.Length - 1
            AddLabelItem(drLabels(iCount))
        Next

    End Sub


    Private Sub AddLabelItem(ByVal dr As Data.DataRow)
        lvLabels.Items.Add(dr("basetext")).Tag = dr

        If bEditingLayout Then
            Dim drVariables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id"))
            SetPrintItem(dr, drVariables, Nothing)
        End If

    End Sub

    Private Sub SetVariables()
        lvVariables.Items.Clear()

        Dim drVariables() As Data.DataRow = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & lvLayouts.SelectedItems(0).Tag("LAYOUT_Id"))

        For iCount As Integer = 0 To drVariables.Length - 1
            AddVariableItem(drVariables(iCount))
        Next

    End Sub

    ''' <summary>
    ''' Lists a variable and also adds a same-named entry to the Insert menu.
    ''' </summary>
    Private Sub AddVariableItem(ByVal dr As Data.DataRow)
        Dim lvi As ListViewItem

        lvi = lvVariables.Items.Add(dr("name"))
        lvi.Tag = dr

        ' The type column is optional. Where it exists, a null value is stored back into the row
        ' as "Normal" before it is shown.
        If dr.Table.Columns.Contains("type") Then
            If IsDBNull(dr("type")) Then
                dr("type") = "Normal"

            End If
            lvi.SubItems.Add(dr("type"))


        End If
        Dim mnuNew As New ToolStripMenuItem

        mnuNew.Tag = dr("name")
        mnuNew.Text = dr("name")
        mnuNew.Name = dr("name")
        AddHandler mnuNew.Click, AddressOf InsertVariableText

        InsertToolStripMenuItem.DropDownItems.Add(mnuNew)

    End Sub

    Private Sub InsertVariableText(sender As Object, e As EventArgs)
        ' Wraps the variable name in double percent signs. Clicking a variable named Total appends
        ' "%%Total%%".
        txtInsertVariable.Text &= "%%" & sender.Text & "%%"


    End Sub

    ''' <summary>
    ''' One handler serves all four controls and writes all four values back to the selected row
    ''' together. It then resizes the canvas with the same width-times-dpi rule used on selection.
    ''' </summary>
    Private Sub udWidth_ValueChanged(sender As Object, e As EventArgs) Handles udWidth.ValueChanged, udHeight.ValueChanged, udDPI.ValueChanged, txtRevision.TextChanged
        If Not bFormChanging AndAlso lvLayouts.SelectedItems.Count > 0 Then
            Dim dr As Data.DataRow = lvLayouts.SelectedItems(0).Tag

            dr("width") = udWidth.Value
            dr("height") = udHeight.Value
            dr("dpi") = udDPI.Value
            dr("revision") = txtRevision.Text

            doLayout.Size = New Size(Convert.ToInt32(Math.Ceiling(CDec(dr("width") * dr("dpi")))), Convert.ToInt32(Math.Ceiling(CDec(dr("height") * dr("dpi")))))

        End If


    End Sub

End Class
