' Lets the user pick a foreground and background pair for a data row, either from a palette of
' named presets or as a custom pair, and reports the choice through the ColorsChosen event.
' DisplayDialog stores the data path, base color and row, then ShowForm loads the palette XML from
' that path. If the file can't be read, ShowForm falls back to built-in defaults and tries to
' write them back. SetDisplay then rebuilds the combo and the previews from the loaded set. A
' custom pair not already in the palette can be named and saved, either through a web service when
' the path is an HTTP address or as a local write with a backup. dsColors is shared state,
' replaced both on save and when the administration form returns updated colors.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Math
Imports System.Text.StringBuilder
Imports AlveZa.Global.Enumerations
Imports AlveZa.Global.Structures
Imports AlveZa.Global.Functions
Imports AlveZa.Global.Interfaces
Imports AlveZa.Messaging.Email
Imports AlveZa.Data
Imports AlveZa.Communications
Imports AlveZa.Sampling
Imports AlveZa.Watchdog
Imports AlveZa.Neighborhood
Imports AlveZa.Analytics
Imports AlveZa.Schedule
Imports AlveZa.HMI
Imports AlveZa.Lookup
Imports AlveZa.Cycle
Imports AlveZa.Tag
Imports AlveZa.Welding
Imports AlveZa.Cells
Imports AlveZa.Scanning
Imports AlveZa.Templates
Imports AlveZa.Tasks
Imports AlveZa.Component
Imports AlveZa.Component.Scanning
Imports AlveZa.Component.Sampling
Imports AlveZa.Component.Data
Public Class Tools_ColorPicker

    ''' <summary>
    ''' Carries the chosen pair and the row given to DisplayDialog; nothing here closes the form
    ''' after raising it.
    ''' </summary>
    Public Event ColorsChosen(ByVal sender As Object, ByVal Foreground As System.Drawing.Color, ByVal Background As System.Drawing.Color, ByVal target As System.Data.DataRow)

    Private dsColors As DataSet
    ''' <summary>
    ''' Rebuilt from dsColors by SetDisplay, so duplicate checks in CheckCustom and NameIsAcceptable
    ''' reflect the set as of the last SetDisplay.
    ''' </summary>
    Private colBeltadorLookupColors As New LookupColorCollection
    ''' <summary>
    ''' Concatenated directly with the file name, so a local path needs its trailing separator; a
    ''' value starting with HTTP sends saves through the service instead.
    ''' </summary>
    Private sDataPath As String
    Private clrBaseColor As LookupColor
    Private drTarget As DataRow


    ''' <summary>
    ''' The fields are assigned before ShowForm because ShowForm reads sDataPath and SetDisplay
    ''' reads clrBaseColor.
    ''' </summary>
    Public Sub DisplayDialog(ByVal DataPath As String, ByVal BaseColor As LookupColor, ByVal target As DataRow)

        sDataPath = DataPath
        clrBaseColor = BaseColor
        drTarget = target
        ShowForm()

        ' When the first open form is an MDI container the picker becomes a non-modal child of it;
        ' otherwise it blocks as a modal dialog.
        If Application.OpenForms(0).IsMdiContainer Then
            Me.MdiParent = Application.OpenForms(0)
            Me.Show()
        Else
            Me.ShowDialog()
        End If


    End Sub

    'Display Form
    Private Sub ShowForm()

        dsColors = New DataSet
        ' The schema is loaded first so Foreground and Background are read as integers and the
        ' table is named LookupColor, the name SetDisplay and AddCustomColor look up.
        dsColors.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LOOKUPCOLORS"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""LookupColor"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Foreground"" type=""xs:int"" />              <xs:element name=""Background"" type=""xs:int"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            ' Any failure here, whether a missing file or bad XML, falls through to the built-in
            ' palette of four named entries.
            dsColors.ReadXml(sDataPath & "LookupColor.xml")
        Catch ex As Exception
            dsColors.ReadXml(New System.IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><LOOKUPCOLORS>  <LookupColor>    <Name>Error</Name>    <Foreground>-1</Foreground>    <Background>-4179669</Background>  </LookupColor>  <LookupColor>    <Name>Prompt</Name>    <Foreground>-1</Foreground>    <Background>-12878111</Background>  </LookupColor>  <LookupColor>    <Name>Notice</Name>    <Foreground>-1</Foreground>    <Background>-13350562</Background>  </LookupColor>  <LookupColor>    <Name>Good</Name>    <Foreground>-1</Foreground>    <Background>-14242208</Background>  </LookupColor></LOOKUPCOLORS>"))
            Try
                ' Writing the defaults back lets the next load find a file; if that write fails
                ' the user is only warned and the defaults stay in memory.
                dsColors.WriteXml(sDataPath & "LookupColor.xml")
            Catch ex2 As Exception
                MsgBox("BeltaDor could not load Color File, defaults were loaded but could not be saved.", MsgBoxStyle.Critical, "File Read/Write Error")
            End Try
        End Try

        Me.SetDisplay()

    End Sub

    'Set user display
    Private Sub SetDisplay()

        'Set the default foreground/background color
        colBeltadorLookupColors.Clear()
        ' Each row becomes a LookupColor, and the combo is filled from this collection with the
        ' base color preselected.
        For I As Integer = 0 To dsColors.Tables("LookupColor").Rows.Count - 1
            colBeltadorLookupColors.Add(New LookupColor(dsColors.Tables("LookupColor").Rows(I)))
        Next
        FillObjectCombo(Me.cboColor, colBeltadorLookupColors.Items, Me.clrBaseColor)
        ' Both the custom panels and the custom sample start from the base color, so selecting
        ' custom without edits returns the base pair.
        Me.pnlFore.BackColor = Me.clrBaseColor.ForegroundColor
        Me.pnlBack.BackColor = Me.clrBaseColor.BackgroundColor
        Me.lblSample.ForeColor = clrBaseColor.ForegroundColor
        Me.lblSample.BackColor = clrBaseColor.BackgroundColor

    End Sub

    'Change selected default color
    Private Sub cboColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboColor.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, for example while the combo is being
        ' refilled.
        If Me.cboColor.SelectedIndex > -1 Then
            Me.lblSample_Default.BackColor = DirectCast(DirectCast(Me.cboColor.SelectedItem, ObjectComboItem).Value, LookupColor).BackgroundColor
            Me.lblSample_Default.ForeColor = DirectCast(DirectCast(Me.cboColor.SelectedItem, ObjectComboItem).Value, LookupColor).ForegroundColor
        End If
    End Sub

    'Set Fore Color
    Private Sub cmdFore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFore.Click
        ' The panel color seeds the dialog, so cancelling keeps the current pick; only OK updates
        ' the panel and the sample foreground.
        Dim clsDialog As New MeldeNor.HMI.ColorSelector
        clsDialog.Color = Me.pnlFore.BackColor
        If clsDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.pnlFore.BackColor = clsDialog.Color
            Me.lblSample.ForeColor = clsDialog.Color
        End If
    End Sub

    'Check if the color combination already exists in the default palette
    Private Sub CheckCustom(ByVal clrFore As System.Drawing.Color, ByVal clrBack As System.Drawing.Color)

        ' The empty name is a placeholder that NameIsAcceptable rejects, so the naming loop
        ' prompts at least once.
        Dim checkColor As New LookupColor("", clrFore, clrBack)

        For Each clr As LookupColor In colBeltadorLookupColors
            ' A pair matching any palette entry exits silently with no prompt to save.
            If clr.ForegroundColor = checkColor.ForegroundColor And clr.BackgroundColor = checkColor.BackgroundColor Then
                Exit Sub
            End If
        Next

        If MsgBox("Would you like to add this color combination to the list of pre-defined colors?", MsgBoxStyle.YesNo, "New Color Combination") = MsgBoxResult.Yes Then
            ' Repeats until the name is non-blank and not already in the palette; InputBox returns
            ' an empty string on Cancel, so cancelling prompts again rather than aborting.
            Do Until Me.NameIsAcceptable(checkColor.Name)
                checkColor.Name = InputBox("Please name this color combination.", "New Color Combination")
            Loop

            Me.AddCustomColor(checkColor)
        End If
    End Sub

    'Add a new color to the palette
    Private Sub AddCustomColor(ByVal myNewColor As LookupColor)

        ' dsTemp holds the in-memory set from before the save; it is passed as the backup for the
        ' local write and replaced by the new set after a successful service write.
        Dim dsTemp As DataSet = dsColors.Copy
        dsColors = New DataSet
        dsColors.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LOOKUPCOLORS"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""LookupColor"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Foreground"" type=""xs:int"" />              <xs:element name=""Background"" type=""xs:int"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' Rereads the stored file instead of using the in-memory set, so the new entry is merged
        ' into what is currently stored.
        dsColors.ReadXml(sDataPath & "LookupColor.xml")

        'Check if the New Color already exists
        Dim existingColor As DataRow = Nothing
        For Each colorrow As DataRow In dsColors.Tables("LookupColor").Rows
            ' A matching name overwrites that entry's colors instead of adding a duplicate row;
            ' colors are stored as ARGB integers to fit the schema.
            If colorrow("Name") = myNewColor.Name Then
                existingColor = colorrow
                existingColor("Foreground") = myNewColor.ForegroundColor.ToArgb
                existingColor("Background") = myNewColor.BackgroundColor.ToArgb
                Exit For
            End If
        Next

        If existingColor Is Nothing Then
            existingColor = dsColors.Tables("LookupColor").NewRow
            existingColor("Name") = myNewColor.Name
            existingColor("Foreground") = myNewColor.ForegroundColor.ToArgb
            existingColor("Background") = myNewColor.BackgroundColor.ToArgb
            dsColors.Tables("LookupColor").Rows.Add(existingColor)
        End If


        ' ToUpper makes the prefix check case-insensitive, so http and https addresses both take
        ' this branch.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            Dim uri As New Uri(sDataPath)
            Dim Host As String = uri.Host
            ' Uri.Port supplies the scheme's default, 80 for http or 443 for https, when the
            ' address gives none.
            Dim Port As String = uri.Port

            ' The set is written to a temporary file so it can be wrapped in a BeltaDorFile. The
            ' name is then reset so the service stores it as LookupColor.xml.
            Dim Datafile As String = System.IO.Path.GetTempFileName
            dsColors.WriteXml(Datafile)
            Dim ServiceDataFile As New BeltaDorFile(Datafile)
            ServiceDataFile.Name = "LookupColor.xml"

            Dim dsResponse As New DataSet
            Try
                ' The file object is serialized to Base64 and sent as the File parameter of a
                ' PutFile request.
                dsResponse.ReadBeltadorEngineXML(Host, Port, "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(ServiceDataFile), 0)
                ' A ResponseStatus of 1 counts as success; any other value shows the ObjectData
                ' column as the failure text.
                If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                    dsTemp = dsColors.Copy()
                Else
                    MsgBox("Failed to write Color Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Write Failure")
                End If
            Catch ex As Exception
                MsgBox("Failed to write Color Dataset: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Write Failure")
            End Try
            ' The temporary file is deleted whether or not the upload succeeded, and delete errors
            ' are ignored.
            Try
                System.IO.File.Delete(Datafile)
            Catch ex As Exception

            End Try
        Else
            Try
                ' On failure the message includes the stack trace and the method returns.
                WriteDatasetWithBackup(sDataPath, "LookupColor.xml", dsColors, dsTemp)
            Catch ex As Exception
                MsgBox("Operation Aborted, Error saving color information: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                Exit Sub
            End Try
        End If

    End Sub


    'Check that the name for the new color does not already exist
    Private Function NameIsAcceptable(ByVal sName As String) As Boolean
        Dim nv As String = sName
        ' Blank or whitespace-only names are rejected before the duplicate check.
        If Trim(nv) = "" Then Return False
        If colBeltadorLookupColors.Cast(Of LookupColor)().Any(Function(clr As LookupColor) clr.Name = nv) Then Return False

        Return True
    End Function

    'Use Custom color combination
    Private Sub cmdSelectCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectCustom.Click
        ' CheckCustom runs first, so any save prompt finishes before handlers of the event see the
        ' choice.
        CheckCustom(Me.lblSample.ForeColor, Me.lblSample.BackColor)
        RaiseEvent ColorsChosen(Me, Me.lblSample.ForeColor, Me.lblSample.BackColor, drTarget)
    End Sub

    'Select Default Color
    Private Sub cmdSelectDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectDefault.Click
        ' Reports the default preview label's colors, which are set only by combo selection.
        RaiseEvent ColorsChosen(Me, Me.lblSample_Default.ForeColor, Me.lblSample_Default.BackColor, drTarget)
    End Sub

    'Set Back Color
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Dim clsDialog As New MeldeNor.HMI.ColorSelector
        clsDialog.Color = Me.pnlBack.BackColor
        If clsDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.pnlBack.BackColor = clsDialog.Color
            Me.lblSample.BackColor = clsDialog.Color
        End If
    End Sub

    'View/Modify Colors
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The current set goes to the administration form, and the edited set comes back through
        ' ColorsUpdated.
        Dim frmAdminColors As New AdministrationColor
        frmAdminColors.DisplayForm(dsColors, sDataPath)
        AddHandler frmAdminColors.ColorsUpdated, AddressOf ColorsUpdated

    End Sub
    ''' <summary>
    ''' Closes and disposes the sending form, then adopts the returned set and reruns SetDisplay,
    ''' which also resets the custom previews to the base color.
    ''' </summary>
    Private Sub ColorsUpdated(ByVal sender As Object, ByVal dsColors As System.Data.DataSet)
        CType(sender, Form).Close()
        CType(sender, Form).Dispose()
        Me.dsColors = dsColors
        Me.SetDisplay()
    End Sub

End Class
