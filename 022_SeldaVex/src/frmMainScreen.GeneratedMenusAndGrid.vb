' Handles part of the main screen's menus and its design grid. Three toggle handlers check the
' logged-in user's change access before flipping a singleton's mode and showing the new state in
' the item's icon. The Reprocess methods make sure a calibration or annotation XML file exists in
' the active file folder, writing an empty, schema-shaped placeholder when the file handler has
' none. They then rebuild a menu from the file or pass it to a background loader. The screen menu
' is rebuilt on the UI thread, and a background task appends alternate-screen entries later from
' tag values; choosing an entry updates CurrentScreen and checks safety mode against the screens
' allowed for the current mode. On first Shown the form adds taskbar links, requests HMI files,
' loads the screen and then hooks the grid painter to the display panel.
Imports AlveZa.Redirect
Imports System.Runtime.InteropServices
Imports Oracle.ManagedDataAccess.Client
Imports System.Threading
Imports System.IO
Imports System.Timers
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Windows.Controls.Primitives
Imports DataservData
Imports Newtonsoft.Json.Linq
Imports System.Configuration
Imports System.Collections.Generic
Imports TormeMex
Imports DataservAnalytics
Imports TorveTro
Imports AlveZa
Imports FontAwesome.Sharp
Imports JumpListHelpers

Partial Public Class frmMainScreen
    Inherits JumpListHelpers.JumpListMainFormBase

    ''' <summary>
    ''' Flips the option-code bypass only when the user holds the handler's change access, and sets
    ''' the icon to match the new state. If the first test fails, the access check is awaited again
    ''' before the current state is read. A user without access leaves both the state and the icon
    ''' unchanged.
    ''' </summary>
    Private Async Sub OptionCodeByPass_MenuItem_MenuItem_Click(sender As Object, e As EventArgs)
        If Await SecurityManager.CheckLoggedInUsersAccess(OptionCodeHandler.getInstance().AccessRequiredForChangeOperation) = True AndAlso OptionCodeHandler.getInstance().GetByPassCurrentStatus = False Then
            OptionCodeHandler.getInstance().SetByPass(True)
            OptionCodeByPass_MenuItem.IconChar = IconChar.ToggleOn

        ElseIf Await SecurityManager.CheckLoggedInUsersAccess(OptionCodeHandler.getInstance().AccessRequiredForChangeOperation) = True AndAlso OptionCodeHandler.getInstance().GetByPassCurrentStatus = True Then
            OptionCodeHandler.getInstance().SetByPass(False)
            OptionCodeByPass_MenuItem.IconChar = IconChar.ToggleOff

        End If
    End Sub

    ''' <summary>
    ''' Both branches call the same ToggleTankFixture. The state read beforehand only decides which
    ''' icon to show: ToggleOn when the fixture was off, ToggleOff when it was on.
    ''' </summary>
    Private Async Sub SolleRix_MenuItem_MenuItem_Click(sender As Object, e As EventArgs)
        If Await SecurityManager.CheckLoggedInUsersAccess(SolleRixHandler.getInstance().AccessRequiredForChangeOperation) = True AndAlso SolleRixHandler.getInstance().IsTankFixture() = False Then
            SolleRixHandler.getInstance().ToggleTankFixture()
            SolleRix_MenuItem.IconChar = IconChar.ToggleOn

        ElseIf Await SecurityManager.CheckLoggedInUsersAccess(SolleRixHandler.getInstance().AccessRequiredForChangeOperation) = True AndAlso SolleRixHandler.getInstance().IsTankFixture() = True Then
            SolleRixHandler.getInstance().ToggleTankFixture()
            SolleRix_MenuItem.IconChar = IconChar.ToggleOff

        End If
    End Sub

    ''' <summary>
    ''' Same pattern for pilot mode. With change access, False becomes True and True becomes False,
    ''' and the icon follows; without access nothing changes.
    ''' </summary>
    Private Async Sub QUANOTO_PilotMode_MenuItem_MenuItem_Click(sender As Object, e As EventArgs)
        If Await SecurityManager.CheckLoggedInUsersAccess(QUANOTOSpecialtySystems.getInstance().AccessRequiredForChangeOperation) = True AndAlso QUANOTOSpecialtySystems.getInstance().GetPilotMode = False Then
            QUANOTOSpecialtySystems.getInstance().SetPilotMode(True)
            QUANOTO_PilotMode_MenuItem.IconChar = IconChar.ToggleOn

        ElseIf Await SecurityManager.CheckLoggedInUsersAccess(QUANOTOSpecialtySystems.getInstance().AccessRequiredForChangeOperation) = True AndAlso QUANOTOSpecialtySystems.getInstance().GetPilotMode = True Then
            QUANOTOSpecialtySystems.getInstance().SetPilotMode(False)
            QUANOTO_PilotMode_MenuItem.IconChar = IconChar.ToggleOff

        End If
    End Sub

    ''' <summary>
    ''' When the file handler has no FluidCalibration.xml, an empty file built from the schema below
    ''' is written to the active folder. The menu item is shown only when the handler already had
    ''' the file, so a call that has to write the placeholder leaves the item hidden.
    ''' </summary>
    Public Sub ReprocessFluidCalibration()
        Dim df As BeltaDorFile = FileHandler.GetFile("FluidCalibration.xml")
        Dim sFilePath As String = Path.Combine(FileHandler.ACTIVE_FILE_PATH, "FluidCalibration.xml")
        If df Is Nothing Then
            Dim dsFluidCalibration As DataSet = New DataSet
            Dim xmlschema As String = "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">
  <xs:element name=""ArrayOfToolConfiguration"">
    <xs:complexType>
      <xs:sequence>
        <xs:element name=""ToolConfiguration"" maxOccurs=""unbounded"" minOccurs=""0"">
          <xs:complexType>
            <xs:sequence>
              <xs:element type=""xs:byte"" name=""Number""/>
              <xs:element type=""xs:string"" name=""Description""/>
              <xs:element type=""xs:string"" name=""TypeTag""/>
              <xs:element type=""xs:string"" name=""RequestedTag""/>
              <xs:element type=""xs:string"" name=""MeasuredTag""/>
              <xs:element type=""xs:string"" name=""DisplayedTag""/>
              <xs:element type=""xs:string"" name=""RecipeFieldTag""/>
              <xs:element type=""xs:string"" name=""OutputFieldTag""/>
              <xs:element type=""xs:string"" name=""Unit""/>
            </xs:sequence>
          </xs:complexType>
        </xs:element>
      </xs:sequence>
    </xs:complexType>
  </xs:element>
</xs:schema>"

            ' Loading the schema gives the DataSet its tables and columns but no rows, so WriteXml
            ' produces a file with structure and no tool entries.
            dsFluidCalibration.ReadXmlSchema(New StringReader(xmlschema))
            dsFluidCalibration.WriteXml(sFilePath)

            ' Overrides the write time with a fixed early timestamp instead of the current time;
            ' the other placeholder files below get the same treatment.
            File.SetLastWriteTime(sFilePath, New DateTime(2000, 1, 1))
        End If
        ' The menu item opens the tools of a file delivered by the engine.
        mnuFluidCalibration.Visible = df IsNot Nothing
    End Sub

    ''' <summary>
    ''' Ensures AnalogCalibration.xml exists, writing an empty placeholder if the handler has none.
    ''' It then reads the file from the active folder and rebuilds the calibrations submenu with one
    ''' item per Calibration row, hiding the submenu when there are none.
    ''' </summary>
    Public Sub ReprocessAnalogCalibration()
        Dim df As BeltaDorFile = FileHandler.GetFile("AnalogCalibration.xml")
        Dim sFilePath As String = Path.Combine(FileHandler.ACTIVE_FILE_PATH, "AnalogCalibration.xml")
        If df Is Nothing Then
            Dim ds As DataSet = New DataSet
            ' In this schema Calibration_ID auto-increments in Calibration rows. The nested keyref
            ' ties each AnalogID row to its parent through the same column, so the DataSet holds
            ' AnalogID rows as children of a Calibration row.
            Dim xmlschema As String = "<?xml version=""1.0"" encoding=""utf-8""?>
  <xs:schema id=""AnalogCalibrations"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">
    <xs:element name=""AnalogCalibrations"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">
      <xs:complexType>
        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">
          <xs:element name=""Calibration"">
            <xs:complexType>
              <xs:sequence>
                <xs:element name=""Calibration_ID"" msdata:AutoIncrement=""true"" type=""xs:int"" minOccurs=""0"" />
                <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""Desc"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""PasswordProtected"" type=""xs:boolean"" minOccurs=""0"" />
                <xs:element name=""CalibNumberTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""InputMinTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""InputMaxTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ScaledMinTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ScaledMaxTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ExecuteTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""AnalogID"" minOccurs=""0"" maxOccurs=""unbounded"">
                  <xs:complexType>
                    <xs:sequence>
                      <xs:element name=""Calibration_ID"" type=""xs:int"" minOccurs=""0"" />
                      <xs:element name=""AnalogNumber"" type=""xs:int"" minOccurs=""0"" />
                      <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""RawTag"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""RawTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""RawTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""ScaledTag"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""ScaledTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""ScaledTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""DefaultMinRaw"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaultMaxRaw"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaultMinScaled"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaulMaxScaled"" type=""xs:string"" minOccurs=""0"" />
                    </xs:sequence>
                  </xs:complexType>
                </xs:element>
              </xs:sequence>
            </xs:complexType>
          </xs:element>
        </xs:choice>
      </xs:complexType>
      <xs:unique name=""Constraint1"">
        <xs:selector xpath="".//Calibration"" />
        <xs:field xpath=""Calibration_ID"" />
      </xs:unique>
      <xs:keyref name=""AnalogCalibrationRelation"" refer=""Constraint1"" msdata:IsNested=""true"">
        <xs:selector xpath="".//AnalogID"" />
        <xs:field xpath=""Calibration_ID"" />
      </xs:keyref>
    </xs:element>
  </xs:schema>"

            ds.ReadXmlSchema(New StringReader(xmlschema))
            ds.WriteXml(sFilePath)
            File.SetLastWriteTime(sFilePath, New DateTime(2000, 1, 1))
        End If

        ' A fresh DataSet is used for reading, so the result does not depend on whether the
        ' placeholder was just written. The file is read from the active folder path, not from the
        ' handler's object.
        Dim dsCalibrations As DataSet = New DataSet
        Dim calibrationSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?>
  <xs:schema id=""AnalogCalibrations"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">
    <xs:element name=""AnalogCalibrations"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">
      <xs:complexType>
        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">
          <xs:element name=""Calibration"">
            <xs:complexType>
              <xs:sequence>
                <xs:element name=""Calibration_ID"" msdata:AutoIncrement=""true"" type=""xs:int"" minOccurs=""0"" />
                <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""Desc"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""PasswordProtected"" type=""xs:boolean"" minOccurs=""0"" />
                <xs:element name=""CalibNumberTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""InputMinTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""InputMaxTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ScaledMinTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ScaledMaxTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""ExecuteTag"" type=""xs:string"" minOccurs=""0"" />
                <xs:element name=""AnalogID"" minOccurs=""0"" maxOccurs=""unbounded"">
                  <xs:complexType>
                    <xs:sequence>
                      <xs:element name=""Calibration_ID"" type=""xs:int"" minOccurs=""0"" />
                      <xs:element name=""AnalogNumber"" type=""xs:int"" minOccurs=""0"" />
                      <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""RawTag"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""RawTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""RawTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""ScaledTag"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""ScaledTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""ScaledTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />
                      <xs:element name=""DefaultMinRaw"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaultMaxRaw"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaultMinScaled"" type=""xs:string"" minOccurs=""0"" />
                      <xs:element name=""DefaulMaxScaled"" type=""xs:string"" minOccurs=""0"" />
                    </xs:sequence>
                  </xs:complexType>
                </xs:element>
              </xs:sequence>
            </xs:complexType>
          </xs:element>
        </xs:choice>
      </xs:complexType>
      <xs:unique name=""Constraint1"">
        <xs:selector xpath="".//Calibration"" />
        <xs:field xpath=""Calibration_ID"" />
      </xs:unique>
      <xs:keyref name=""AnalogCalibrationRelation"" refer=""Constraint1"" msdata:IsNested=""true"">
        <xs:selector xpath="".//AnalogID"" />
        <xs:field xpath=""Calibration_ID"" />
      </xs:keyref>
    </xs:element>
  </xs:schema>"

        ' The schema is loaded before ReadXml so the columns keep their declared types and the
        ' nested relation exists even when the file holds no rows.
        dsCalibrations.ReadXmlSchema(New StringReader(calibrationSchema))
        Try
            dsCalibrations.ReadXml(sFilePath)
        Catch mex As Exception
            ' On a read failure the error goes to the file handler. The method then returns before
            ' the submenu is cleared, so items from the previous successful load remain.
            FileHandler.getInstance.FileFailure("AnalogCalibration.xml", mex.Message)

            Exit Sub
        End Try

        AnalogCalibrationsToolStripMenuItem.DropDownItems.Clear()
        ' Example: with two Calibration rows the submenu gets two items and is shown; with zero
        ' rows it is emptied and hidden.
        If dsCalibrations.Tables("Calibration").Rows.Count > 0 Then
            AnalogCalibrationsToolStripMenuItem.Visible = True
            For Each drRecord As DataRow In dsCalibrations.Tables("Calibration").Rows
                Dim newCalibratiopnMenuItem As New ToolStripMenuItem

                newCalibratiopnMenuItem.Text = drRecord.Item("Name")
                ' The whole DataRow is kept in Tag, so the click handler can reach the
                ' calibration's columns and its nested AnalogID rows through it.
                newCalibratiopnMenuItem.Tag = drRecord

                AnalogCalibrationsToolStripMenuItem.DropDownItems.Add(newCalibratiopnMenuItem)

                AddHandler newCalibratiopnMenuItem.Click, AddressOf analogCalibrationToolStripMenuItem_Click

            Next
        Else
            AnalogCalibrationsToolStripMenuItem.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Follows the same placeholder-then-read pattern as the analog calibrations. Here, though, the
    ''' loaded annotations are handed to LoadAnnotations on a background task instead of being used
    ''' directly.
    ''' </summary>
    Public Sub ReprocessTableAnnotations()
        Dim df As BeltaDorFile = FileHandler.GetFile("DATASERVTABLEANNOTATIONS.XML")
        Dim sFilePath As String = Path.Combine(FileHandler.ACTIVE_FILE_PATH, "DATASERVTABLEANNOTATIONS.XML")
        Dim dsFrequentlyUsedTableAnnotations As DataSet
        If df Is Nothing Then
            dsFrequentlyUsedTableAnnotations = New DataSet
            Dim xmlschema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">
  <xs:element name=""TABLEANNOTATIONS"">
    <xs:complexType>
      <xs:sequence>
        <xs:element name=""ANNOTATION"">
          <xs:complexType>
            <xs:sequence>
              <xs:element name=""Name"" type=""xs:string"" />
              <xs:element name=""Display"" type=""xs:string"" default="""" />
              <xs:element name=""SourceTable"" type=""xs:string"" default="""" />
              <xs:element name=""SourceLookupField"" type=""xs:string"" default="""" />
              <xs:element name=""SourceSortField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationTable"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationLookupField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationSortField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationSourceTableField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationNameField"" type=""xs:string"" default="""" />
              <xs:element name=""SourceDisplayColumns"" type=""xs:string"" default="""" />
            </xs:sequence>
          </xs:complexType>
        </xs:element>
      </xs:sequence>
    </xs:complexType>
  </xs:element></xs:schema>"

            dsFrequentlyUsedTableAnnotations.ReadXmlSchema(New StringReader(xmlschema))
            dsFrequentlyUsedTableAnnotations.WriteXml(sFilePath)
            File.SetLastWriteTime(sFilePath, New DateTime(2000, 1, 1))
        End If


        ' The variable is replaced with a new DataSet, so the placeholder DataSet built above is
        ' not reused for reading.
        dsFrequentlyUsedTableAnnotations = New DataSet
        Dim annotationSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">
  <xs:element name=""TABLEANNOTATIONS"">
    <xs:complexType>
      <xs:sequence>
        <xs:element name=""ANNOTATION"">
          <xs:complexType>
            <xs:sequence>
              <xs:element name=""Name"" type=""xs:string"" />
              <xs:element name=""Display"" type=""xs:string"" default="""" />
              <xs:element name=""SourceTable"" type=""xs:string"" default="""" />
              <xs:element name=""SourceLookupField"" type=""xs:string"" default="""" />
              <xs:element name=""SourceSortField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationTable"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationLookupField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationSortField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationSourceTableField"" type=""xs:string"" default="""" />
              <xs:element name=""AnnotationNameField"" type=""xs:string"" default="""" />
              <xs:element name=""SourceDisplayColumns"" type=""xs:string"" default="""" />
            </xs:sequence>
          </xs:complexType>
        </xs:element>
      </xs:sequence>
    </xs:complexType>
  </xs:element></xs:schema>"

        dsFrequentlyUsedTableAnnotations.ReadXmlSchema(New StringReader(annotationSchema))
        Try

            dsFrequentlyUsedTableAnnotations.ReadXml(sFilePath)
        Catch mex As Exception
            ' Read failures are reported to the file handler, and the loader task is not started.
            FileHandler.getInstance.FileFailure("DATASERVTABLEANNOTATIONS.XML", mex.Message)

            Exit Sub
        End Try
        ' The task is created cold and then started without being awaited. This method therefore
        ' returns before LoadAnnotations finishes, and any exception inside it is not seen here.
        Dim Loader As New Task(Sub()
                                   LoadAnnotations(dsFrequentlyUsedTableAnnotations)
                               End Sub)

        Loader.Start()
    End Sub
    ''' <summary>
    ''' Sends a request line to the engine connection naming the annotation to run. Tag is read
    ''' late-bound, so it must hold an object with an item("Name") member, such as the annotation's
    ''' DataRow.
    ''' </summary>
    Private Sub TableAnnotation_Click(sender As ToolStripMenuItem, e As EventArgs)
        Me.DSEConnectionHandler.Write($"GET /RequestTableAnnotationRun?AnnotationName={sender.Tag.item("Name")}")
    End Sub

    ''' <summary>
    ''' Does nothing until the window handle exists, since Invoke needs it; otherwise the rebuild
    ''' runs on the UI thread.
    ''' </summary>
    Private Sub PopulateChangeScreenMenuItems()
        If Me.IsHandleCreated Then
            Me.Invoke(Sub()
                          ' Handlers are detached before Clear so the removed items no longer call
                          ' GeneratedScreenChangeMenuItem_Click.
                          For Each existingmi As ToolStripItem In Me.LoadScreenToolStripMenuItem.DropDownItems
                              RemoveHandler existingmi.Click, AddressOf GeneratedScreenChangeMenuItem_Click
                          Next
                          Me.LoadScreenToolStripMenuItem.DropDownItems.Clear()
                          Dim defaultScreenMenuItem As New ToolStripMenuItem("Main Run Screen")

                          Dim serviceScreenMenuItem As New ToolStripMenuItem("Service Mode Screen")

                          ' The tags hold the screen file names that
                          ' GeneratedScreenChangeMenuItem_Click compares with CurrentScreen.
                          defaultScreenMenuItem.Tag = sRunScreenFile
                          serviceScreenMenuItem.Tag = sServiceScreenFile

                          Me.LoadScreenToolStripMenuItem.DropDownItems.Add(defaultScreenMenuItem)

                          AddHandler defaultScreenMenuItem.Click, AddressOf GeneratedScreenChangeMenuItem_Click
                          ' Starts a background task and returns at once. That task adds its items
                          ' through Invoke, which cannot run until this delegate has finished on
                          ' the UI thread, so they appear after the separator added below.
                          AddAdditionalScreenLinks()

                          ' The service screen entry is offered only when the logged-in user name
                          ' matches one fixed name, compared case-insensitively under the current
                          ' culture.
                          If Me.SecurityManager.LoggedInUserName.Equals("cyretor", StringComparison.CurrentCultureIgnoreCase) Then
                              Me.LoadScreenToolStripMenuItem.DropDownItems.Add(serviceScreenMenuItem)

                              AddHandler serviceScreenMenuItem.Click, AddressOf GeneratedScreenChangeMenuItem_Click
                          End If

                          Me.LoadScreenToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
                      End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Discovers alternate screens from tags. Each mode number may have a mode-name tag, and that
    ''' name selects a screen tag. Example: if the mode tag with suffix 3 holds Pack, the item reads
    ''' "Alternate Screen - Pack" and is added only if the tag ending in HMIScreen_Pack exists.
    ''' </summary>
    Private Sub AddAdditionalScreenLinks()
        Dim LineSerialTagName As String = "TAGGROUP::CalveVel Items::TAG::RENSANORSerial"
        Dim ScreenModeNameFormat As String = "TAGGROUP::CalveVel Items::TAG::HMIScreen_Mode_{0}"
        Dim ScreenNameFormat As String = "TAGGROUP::CalveVel Items::TAG::HMIScreen_{0}"

        Task.Run(Sub()
                     ' Waits for the line serial tag, polling every 1.5 seconds up to 100 times
                     ' (about 150 seconds). After that the scan runs whether or not the tag has
                     ' appeared.
                     Dim countdown = 100

                     While Not Me.TagHandler.TagExists(LineSerialTagName) AndAlso countdown > 0
                         countdown -= 1
                         Threading.Thread.Sleep(1500)
                     End While

                     ' Mode numbers 0 through 10 are scanned, 11 in all, and any number whose mode
                     ' tag is absent is skipped.
                     For screenMode = 0 To 10
                         Dim screenModeTag As String = String.Format(ScreenModeNameFormat, screenMode)
                         If Me.TagHandler.TagExists(screenModeTag) Then
                             Dim screenModeName As String = Me.TagHandler.GetValueForTag(screenModeTag)

                             Dim newScreenModeLink = New ToolStripMenuItem(String.Format("Alternate Screen - {0}", screenModeName))
                             ' Unlike the fixed items, this Tag is the mode number as an Integer.
                             ' That value is what the click handler compares with and assigns to
                             ' CurrentScreen.
                             newScreenModeLink.Tag = CType(screenMode, Integer)
                             newScreenModeLink.Name = screenModeName

                             Dim screenTagName As String = String.Format(ScreenNameFormat, screenModeName)

                             If Me.TagHandler.TagExists(screenTagName) Then
                                 Dim screenname As String = Me.TagHandler.GetValueForTag(screenTagName)

                                 ' Menu changes are marshalled to the UI thread, and the handler
                                 ' is attached from the background thread after the item has been
                                 ' added.
                                 Me.Invoke(Sub() Me.LoadScreenToolStripMenuItem.DropDownItems.Add(newScreenModeLink))
                                 AddHandler newScreenModeLink.Click, AddressOf GeneratedScreenChangeMenuItem_Click

                             End If

                         End If
                     Next
                 End Sub)
    End Sub

    ''' <summary>
    ''' Switches screens only when the clicked item's Tag differs from CurrentScreen, then rechecks
    ''' safety mode for the new screen. _UserChangedScreen is True after a real change and False
    ''' when the current screen is picked again.
    ''' </summary>
    Private Sub GeneratedScreenChangeMenuItem_Click(sender As Object, e As EventArgs)
        Dim sFileName = CType(sender, ToolStripMenuItem).Tag
        If Me.CurrentScreen <> sFileName Then
            Me.CurrentScreen = sFileName
            CheckSafteyMode()
            _UserChangedScreen = True

        Else
            _UserChangedScreen = False
        End If
    End Sub

    ''' <summary>
    ''' Turns safety mode on when the current screen is not allowed in the present mode. Manual and
    ''' auto modes allow the run screen plus the screens mapped to the auto modes. Service modes
    ''' allow the service screen plus their mapped screens, and any other mode clears safety mode.
    ''' Names are compared upper-cased, so case does not matter.
    ''' </summary>
    Private Sub CheckSafteyMode()
        Dim AllowedLockedRunScreens As New List(Of String) From {sRunScreenFile.ToUpper}
        Dim AllowedLockedServiceScreens As New List(Of String) From {sServiceScreenFile.ToUpper}

        ' Each auto mode value adds at most one screen, and only when both its mode tag and the
        ' screen tag named by that tag's value exist.
        For Each screenMode In AutoModeValues
            Dim ScreenModeTag = String.Format("TAGGROUP::CalveVel Items::TAG::HMIScreen_Mode_{0}", screenMode)
            If Me.TagHandler.TagExists(ScreenModeTag) Then
                ' The mode tag's value is a mode name, and the screen tag built from that name
                ' holds the screen file name.
                Dim ScreenTag = String.Format("TAGGROUP::CalveVel Items::TAG::HMIScreen_{0}", Me.TagHandler.GetValueForTag(ScreenModeTag))
                If Me.TagHandler.TagExists(ScreenTag) Then
                    Dim ModeScreen As String = Me.TagHandler.GetValueForTag(ScreenTag)
                    AllowedLockedRunScreens.Add(ModeScreen.ToUpper)
                End If
            End If
        Next

        For Each screenMode In ServiceModeValues
            Dim ScreenModeTag = String.Format("TAGGROUP::CalveVel Items::TAG::HMIScreen_Mode_{0}", screenMode)
            If Me.TagHandler.TagExists(ScreenModeTag) Then
                Dim ScreenTag = String.Format("TAGGROUP::CalveVel Items::TAG::HMIScreen_{0}", Me.TagHandler.GetValueForTag(ScreenModeTag))
                If Me.TagHandler.TagExists(ScreenTag) Then
                    Dim ModeScreen As String = Me.TagHandler.GetValueForTag(ScreenTag)
                    AllowedLockedServiceScreens.Add(ModeScreen.ToUpper)
                End If
            End If
        Next

        ' Example: in an auto mode with CurrentScreen set to a file not in the run list, safety
        ' mode is set. Choosing the run screen again clears it, because that click triggers this
        ' check.
        If (ModeState = ManualModeValue OrElse AutoModeValues.Contains(ModeState)) AndAlso AllowedLockedRunScreens.Contains(Me.CurrentScreen.ToUpper) = False Then
            Me.ControlHandler.SafteyMode = True
        ElseIf ServiceModeValues.Contains(ModeState.ToString) AndAlso AllowedLockedServiceScreens.Contains(Me.CurrentScreen.ToUpper) = False Then
            Me.ControlHandler.SafteyMode = True
        Else
            Me.ControlHandler.SafteyMode = False
        End If
    End Sub

    Private Sub CreateStepPanelsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateStepPanelsToolStripMenuItem.Click
        FormHandler.getInstance.StepPanelDesigner.DisplayForm(Me)
    End Sub

    Private Sub ToCurrentResolutionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToCurrentResolutionToolStripMenuItem.Click
        Me.ControlHandler.ScaleScreen(0, 0, 0)
    End Sub

    Private Sub ByFactorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ByFactorToolStripMenuItem.Click
        Dim response = InputBox("What is the Scale Factor", "Enter Scale Factor")
        Dim ScaleFactor As Double = 1.0
        ' An empty or unparsable entry, including Cancel (which returns an empty string), leaves
        ' the screen unscaled. The text is parsed with the current culture, so the decimal
        ' separator follows system settings.
        If response <> "" AndAlso Double.TryParse(response, ScaleFactor) Then
            Me.ControlHandler.ScaleScreen(ScaleFactor, 0, 0)
        End If
    End Sub

#Region "Drawing Grids"

    Private Sub frmMainScreen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Lets pending window messages, such as the first paint, run before the file loading
        ' below.
        System.Windows.Forms.Application.DoEvents()

        ' Taskbar links are added only on the first Shown, and only when the executable's file
        ' name does not contain "SeldaVex_".
        If Not Me.bHasShown = True AndAlso System.IO.Path.GetFileName(Application.ExecutablePath).Contains("SeldaVex_") = False Then
            Try
                '<<detect/set the action links on the taskbar icon
                JumpListManager.AddTaskSelfLink("Restart Engine", "RestartEngine")
                JumpListManager.AddTaskSelfLink("Show Engine", "ShowEngine")
                JumpListManager.AddTaskSelfLink("Close HMI & Engine", "CloseAll")

                'add the update (in this case just adds the cusom link) to the tasks destinations
                JumpListManager.Refresh()
            Catch ex As Exception
                ' The exception itself is not passed on: only a fixed message is reported, and
                ' startup continues.
                Redirect.ErrorConsumer.Consume(New DirectedError("Error setting jumplists!", Nothing, Nothing))
            End Try
        End If

        bHasShown = True

        ' Form.Opacity clamps values above 1, so this shows the form fully opaque.
        Me.Opacity = 100
        Me.FileHandler.RequestAllHMIFiles()

        ' The first call alone obtains the handler instance before LoadFiles runs on it. The
        ' screen is loaded from sScreenFile only if the handler reports Ready afterwards.
        ManualOperationHandler.getInstance()
        ManualOperationHandler.getInstance().LoadFiles()

        If ManualOperationHandler.getInstance().Ready = True Then
            LoadScreenFromFile(Me.sScreenFile)
        End If


        ' The grid painter is attached after loading. From then on it runs on each repaint of the
        ' display panel, drawing only while DrawGrid is set.
        AddHandler doMainScreen.DisplayPanel.Paint, AddressOf Paint
    End Sub

    ''' <summary>
    ''' Draws vertical lines at every multiple of GridSize across the panel width, then horizontal
    ''' lines down its height. Example: width 1000 and grid 40 give TotalX 25, so 26 vertical lines
    ''' are drawn at x = 0, 40, ..., 1000. Width 1010 gives 25.25, and the last line is still at
    ''' 1000.
    ''' </summary>
    Private Sub Paint(sender As Object, e As PaintEventArgs)
        If Me.ControlHandler.DrawGrid Then

            Dim g As System.Drawing.Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            Dim grid As Integer = Me.ControlHandler.GridSize

            Dim TotalX As Double = doMainScreen.DisplayPanel.Width / grid
            Dim TotalY As Double = doMainScreen.DisplayPanel.Height / grid
            Dim i As Double = 0.0
            ' Pens.DarkSlateBlue is a shared stock pen, so it is used without being created or
            ' disposed here.
            Dim drawpen As Pen = Pens.DarkSlateBlue
            While i <= TotalX

                g.DrawLine(drawpen, New Point(i * grid, 0), New Point(i * grid, doMainScreen.DisplayPanel.Height))
                i += 1.0
            End While
            Dim j = 0.0
            While j <= TotalY

                g.DrawLine(drawpen, New Point(0, j * grid), New Point(doMainScreen.DisplayPanel.Width, j * grid))
                j += 1.0
            End While

        End If

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Adds the composited extended style to the base parameters. Windows then paints the
            ' form and its child controls double-buffered, bottom to top, which reduces flicker
            ' when many controls redraw together, as during a grid repaint.
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or 33554432 ' WS_EX_COMPOSITED 
            Return cp
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Each F4 press opens a new run-analytics window owned by this form (which is no MDI container).
    ''' </summary>
    Private Async Sub frmMainScreen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim newRunAnalyticsForm As frmRunAnalytics = FormHandler.getInstance.GetNewRunAnalyticsForm()

            ' An owned form stays in front of this form and is minimized and closed along with it.
            newRunAnalyticsForm.Owner = Me

            newRunAnalyticsForm.Show()

        End If
    End Sub

End Class
