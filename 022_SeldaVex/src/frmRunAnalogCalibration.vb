' Lets an operator calibrate one analog input through an engine reached over HTTP. ShowForm loads
' an XML calibration file into a DataSet, picks the named calibration row and fills the device
' combo with that calibration's analog rows. Choosing a device loads its tag names and defaults
' into the Current* fields, optionally writes its analog number, and starts a one-second loop that
' reads the live tag values on the thread pool. The Calibrate and Set To Default buttons validate,
' send the number, min and max tags in one keypair WRITE, optionally pulse an execute tag, wait,
' and then post a record of old and new readings. Every request reads the Current* fields, so
' ProcessCalibration must run before ProcessAnalogs, and a device must be selected before any poll
' or write.
Imports AlveZa
Imports System.IO
Imports BeltadorMessaging
Imports System.Threading

Public Class frmRunAnalogCalibration
    ''' <summary>
    ''' System.Timers.Timer with a 1000 ms interval; its Elapsed handler stops it, queues the tag
    ''' reads and starts it again, so one read pass is queued per tick.
    ''' </summary>
    Private WithEvents UpdateTimer As System.Timers.Timer
    ''' <summary>
    ''' Shared across all instances, so ShowForm on any instance does nothing while one is open; it
    ''' is set only after a successful load and cleared in Me_Closed.
    ''' </summary>
    Public Shared IsShowing As Boolean = False
    ''' <summary>
    ''' Holds the Calibration table and its nested AnalogID child table, linked by Calibration_ID as
    ''' declared by the schema loaded in ShowForm.
    ''' </summary>
    Dim dsAnalogCalibrations As DataSet
    Dim EngineHostName As String
    Dim EnginePort As Integer
    ''' <summary>
    ''' Calibration-level fields copied from the one matched Calibration row; they name the PLC tags
    ''' that every WRITE request targets.
    ''' </summary>
    Dim CurrentCalibrationName As String
    Dim CurrentCalibrationID As Integer
    Dim CurrentCalibrationDesc As String
    Dim CurrentCalibrationNumberTag As String
    Dim CurrentCalibrationInputMinTag As String
    Dim CurrentCalibrationInputMaxTag As String
    Dim CurrentCalibrationScaledMinTag As String
    Dim CurrentCalibrationScaledMaxTag As String
    ''' <summary>
    ''' Starts as an empty string because it is trimmed before use; if ProcessCalibration finds no
    ''' single match it is never assigned, and the execute steps are then skipped.
    ''' </summary>
    Dim CurrentCalibrationExecuteTag As String = ""
    ''' <summary>
    ''' Per-analog fields replaced on each device selection and read by the poller and the write
    ''' paths.
    ''' </summary>
    Dim CurrentAnalogName As String
    Dim CurrentAnalogNumber As Integer
    Dim CurrentAnalogRawTag As String
    Dim CurrentAnalogScaledTag As String
    ''' <summary>
    ''' The four default strings are either all filled from the row or all blanked, and the default
    ''' write path refuses to run while any is empty.
    ''' </summary>
    Dim CurrentAnalogDefaultMinRaw As String
    Dim CurrentAnalogDefaultMaxRaw As String
    Dim CurrentAnalogDefaultMinScaled As String
    Dim CurrentAnalogDefaultMaxScaled As String
    ' Secondary Tag Monitoring
    Dim CurrentAnalogRawTagLow As String
    Dim CurrentAnalogRawTagHigh As String
    Dim CurrentAnalogScaledTagLow As String
    Dim CurrentAnalogScaledTagHigh As String
    ''' <summary>
    ''' False right after a device is selected so the first poll may prefill empty min/max boxes
    ''' from the low/high tags; the poller sets it True at the end of its pass.
    ''' </summary>
    Dim AppliedOnce As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateTimer = New System.Timers.Timer(1000)

    End Sub
    ''' <summary>
    ''' Host and Port are kept for every later URL; AnalogCalibrationPath is the XML definition file
    ''' and CalibrationName picks one Calibration row from it.
    ''' </summary>
    Public Sub ShowForm(Host As String, Port As Integer, AnalogCalibrationPath As String, CalibrationName As String)
        If Not IsShowing Then
            EngineHostName = Host
            EnginePort = Port
            ' The default button stays hidden until a selected analog has all four default columns
            ' filled.
            SetToDefaultButton.Visible = False
            SetToDefaultButton.Enabled = False
            Try
                dsAnalogCalibrations = New DataSet
                ' Loading the schema first fixes the table shapes before the data arrives:
                ' Calibration rows with their tag names, and nested AnalogID rows carrying
                ' Calibration_ID, AnalogNumber, Display, raw/scaled tags, optional low/high tags
                ' and defaults. Calibration_ID is typed as an integer so the numeric filters in
                ' ProcessAnalogs and DeviceCB_SelectedChanged compare correctly.
                dsAnalogCalibrations.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>  <xs:schema id=""AnalogCalibrations"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">    <xs:element name=""AnalogCalibrations"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">      <xs:complexType>        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">          <xs:element name=""Calibration"">            <xs:complexType>              <xs:sequence>                <xs:element name=""Calibration_ID"" msdata:AutoIncrement=""true"" type=""xs:int"" minOccurs=""0"" />                <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""Desc"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""PasswordProtected"" type=""xs:boolean"" minOccurs=""0"" />                <xs:element name=""CalibNumberTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ExecuteTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""AnalogID"" minOccurs=""0"" maxOccurs=""unbounded"">                  <xs:complexType>                    <xs:sequence>                      <xs:element name=""Calibration_ID"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""AnalogNumber"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""RawTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""ScaledTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""DefaultMinRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMaxRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMinScaled"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaulMaxScaled"" type=""xs:string"" minOccurs=""0"" />                    </xs:sequence>                  </xs:complexType>                </xs:element>              </xs:sequence>            </xs:complexType>          </xs:element>        </xs:choice>      </xs:complexType>      <xs:unique name=""Constraint1"">        <xs:selector xpath="".//Calibration"" />        <xs:field xpath=""Calibration_ID"" />      </xs:unique>      <xs:keyref name=""AnalogCalibrationRelation"" refer=""Constraint1"" msdata:IsNested=""true"">        <xs:selector xpath="".//AnalogID"" />        <xs:field xpath=""Calibration_ID"" />      </xs:keyref>    </xs:element>  </xs:schema>"))
                ' Any exception from reading the file, whether missing, malformed or breaking the
                ' unique Calibration_ID constraint, ends in the catch below and is reported as a
                ' missing file.
                dsAnalogCalibrations.ReadXml(AnalogCalibrationPath)
            Catch ex As Exception
                ' Returns without showing the form and without setting IsShowing, so a later call
                ' can try again.
                Dim md As New MessageDisplay("File not found!", "AnalogCalibrations.xml Does Not Exist @ : " & AnalogCalibrationPath, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End Try
            ResultLabel.Text = ""
            ' Order matters: ProcessCalibration sets CurrentCalibrationID, which ProcessAnalogs
            ' uses to filter the AnalogID rows.
            ProcessCalibration(CalibrationName)
            ProcessAnalogs()
            'assign defaults and process calibration through engine
            If DeviceCB.Items.Count > 0 Then
                DeviceCB.SelectedIndex = 0  ' default into the first one
                ' The handler is called directly so the first device's tags are loaded and polling
                ' begins before the form is shown.
                DeviceCB_SelectedChanged(Nothing, Nothing)
            End If
            ' Reached only after a successful load.
            IsShowing = True
            Me.Show()

        End If
    End Sub

    ''' <summary>
    ''' Finds the Calibration row whose Name equals the argument and copies its tag columns into the
    ''' Current* calibration fields.
    ''' </summary>
    Private Sub ProcessCalibration(name As String)
        Dim dr() As DataRow
        ' Single quotes are doubled for the filter syntax, so a name such as Line'A becomes Name =
        ' 'Line''A'.
        dr = dsAnalogCalibrations.Tables("Calibration").Select("Name = '" & Replace(name, "'", "''") & "'")
        'check
        If dr.Count <> 1 Then
            Dim md As New MessageDisplay("Missing or collision!", "Either does not exist, or a duplicate was found", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If
        Dim row As DataRow = dr(0)
        'process
        CurrentCalibrationName = CStr(row("Name"))
        CurrentCalibrationID = CInt(row("Calibration_ID"))
        CurrentCalibrationDesc = CStr(row("Desc"))
        CurrentCalibrationNumberTag = CStr(row("CalibNumberTag"))
        CurrentCalibrationInputMinTag = CStr(row("InputMinTag"))
        CurrentCalibrationInputMaxTag = CStr(row("InputMaxTag"))
        CurrentCalibrationScaledMinTag = CStr(row("ScaledMinTag"))
        CurrentCalibrationScaledMaxTag = CStr(row("ScaledMaxTag"))
        CurrentCalibrationExecuteTag = CStr(row("ExecuteTag"))
        row = Nothing
    End Sub

    ''' <summary>
    ''' Fills the device combo with the Display text of each AnalogID row belonging to the current
    ''' calibration.
    ''' </summary>
    Private Sub ProcessAnalogs()
        Dim dr() As DataRow
        ' The ID is concatenated into a numeric filter, for example ID 3 gives "Calibration_ID =
        ' 3".
        dr = dsAnalogCalibrations.Tables("AnalogID").Select("Calibration_ID = " & CurrentCalibrationID)
        ' An empty result is reported but does not stop the method; the loop below then adds
        ' nothing.
        If dr.Count = 0 Then
            Dim msg As New MessageDisplay("Configuration Error", "There are No Analogs Associated with Calibration: " & CurrentCalibrationName, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End If

        For Each row In dr
            ' These Display strings are matched back to rows in DeviceCB_SelectedChanged, so each
            ' must be unique within one calibration.
            DeviceCB.Items.Add(row("Display"))
        Next
    End Sub

    ''' <summary>
    ''' Runs on every selection change and is also called directly from ShowForm; it swaps all
    ''' per-analog state, resets the edit boxes and restarts polling for the chosen analog.
    ''' </summary>
    Private Sub DeviceCB_SelectedChanged(sender As Object, e As EventArgs) Handles DeviceCB.SelectedValueChanged
        'disable timer
        UpdateTimer.Stop()
        ' CStr of a missing selection yields Nothing, which VB treats as equal to "", so with no
        ' selection the block is skipped and the timer stays stopped.
        Dim item As String = CStr(DeviceCB.SelectedItem)
        If item <> "" Then
            'get device information
            'cast as arrays
            Dim dr() As DataRow
            ' Filters on both the calibration ID and the Display text, quotes doubled, for example
            ' "Calibration_ID = 3 and Display = 'Tank O''Level'".
            dr = dsAnalogCalibrations.Tables("AnalogID").Select("Calibration_ID = " & CurrentCalibrationID & " and Display = '" & Replace(item, "'", "''") & "'")
            'verify
            If dr.Count <> 1 Then
                Dim msg As New MessageDisplay("Critical Error!", "Row: " & item & " does not exist in the AnalogID Table for Calibration: " & CurrentCalibrationName, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If
            'clear min max
            RawMinTB.Text = ""
            RawMaxTB.Text = ""
            ScaledMinTB.Text = ""
            ScaledMaxTB.Text = ""
            'translate analog info
            Dim row As DataRow = dr(0)
            CurrentAnalogName = CStr(row("Display"))
            CurrentAnalogNumber = CInt(row("AnalogNumber"))
            CurrentAnalogRawTag = CStr(row("RawTag"))
            CurrentAnalogScaledTag = CStr(row("ScaledTag"))
            ' The default button is offered only when all four default columns exist and are
            ' non-null; the last column is read as DefaulMaxScaled, matching the schema's element
            ' name.
            If IsValid("DefaultMinRaw", dr(0)) AndAlso IsValid("DefaultMaxRaw", dr(0)) AndAlso IsValid("DefaultMinScaled", dr(0)) AndAlso IsValid("DefaulMaxScaled", dr(0)) Then
                ' show default display
                SetToDefaultButton.Enabled = True
                SetToDefaultButton.Visible = True
                ' Get the values, display
                CurrentAnalogDefaultMinRaw = CStr(row("DefaultMinRaw"))
                CurrentAnalogDefaultMaxRaw = CStr(row("DefaultMaxRaw"))
                CurrentAnalogDefaultMinScaled = CStr(row("DefaultMinScaled"))
                CurrentAnalogDefaultMaxScaled = CStr(row("DefaulMaxScaled"))
            Else
                SetToDefaultButton.Enabled = False
                SetToDefaultButton.Visible = False

                ' Blanking these makes the default path in WriteCalibrateExecuteToPLC reject the
                ' request for this analog.
                CurrentAnalogDefaultMinRaw = String.Empty
                CurrentAnalogDefaultMaxRaw = String.Empty
                CurrentAnalogDefaultMinScaled = String.Empty
                CurrentAnalogDefaultMaxScaled = String.Empty
            End If

            'check extended dynamic configurations
            If IsValid("RawTagLow", dr(0)) AndAlso Not String.IsNullOrEmpty(row("RawTagLow")) Then
                CurrentAnalogRawTagLow = CStr(row("RawTagLow"))
                ' show low values
                RawLowValueLabel.Visible = True
                LabelLiveRawMin.Visible = True
            Else
                CurrentAnalogRawTagLow = String.Empty
                'hide low vals
                RawLowValueLabel.Visible = False
                LabelLiveRawMin.Visible = False
            End If

            ' Same rule for the raw high tag and its two labels.
            If IsValid("RawTagHigh", dr(0)) AndAlso Not String.IsNullOrEmpty(row("RawTagHigh")) Then
                CurrentAnalogRawTagHigh = CStr(row("RawTagHigh"))
                ' show high values
                RawHighValueLabel.Visible = True
                LabelLiveRawMax.Visible = True
            Else
                CurrentAnalogRawTagHigh = String.Empty
                'hide high vals
                RawHighValueLabel.Visible = False
                LabelLiveRawMax.Visible = False
            End If

            ' Same rule for the scaled low tag and its two labels.
            If IsValid("ScaledTagLow", dr(0)) AndAlso Not String.IsNullOrEmpty(row("ScaledTagLow")) Then
                CurrentAnalogScaledTagLow = CStr(row("ScaledTagLow"))
                ' show low values
                ScaledLowValueLabel.Visible = True
                LabelLiveScaledMin.Visible = True
            Else
                CurrentAnalogScaledTagLow = String.Empty
                'hide low vals
                ScaledLowValueLabel.Visible = False
                LabelLiveScaledMin.Visible = False
            End If

            ' Same rule for the scaled high tag and its two labels.
            If IsValid("ScaledTagHigh", dr(0)) AndAlso Not String.IsNullOrEmpty(row("ScaledTagHigh")) Then
                CurrentAnalogScaledTagHigh = CStr(row("ScaledTagHigh"))
                ' show high values
                ScaledHighValueLabel.Visible = True
                LabelLiveScaledMax.Visible = True
            Else
                CurrentAnalogScaledTagHigh = String.Empty
                'hide high vals
                ScaledHighValueLabel.Visible = False
                LabelLiveScaledMax.Visible = False
            End If

            row = Nothing

            ' Shows the operator which raw and scaled tags are being watched.
            CurrentRawTagLabel.Text = CurrentAnalogRawTag
            CurrentScaledTagLabel.Text = CurrentAnalogScaledTag
            'Set AppliedOnce to false
            AppliedOnce = False

            'if execute tag is defined, set analog number first
            If Not CurrentCalibrationExecuteTag.Trim = "" Then
                WriteAnalogNumberToPLC()
            End If

            'begin monitoring
            UpdateTimer_Elapsed(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the row's table has a column of that name and the row's value there
    ''' is not DBNull; checking the column first avoids the exception Item throws for an unknown
    ''' column name. The Boolean result is returned as Object.
    ''' </summary>
    Private Function IsValid(val As String, dr As DataRow) As Object
        Return dr.Table.Columns.Contains(val) AndAlso Not dr.Item(val) Is DBNull.Value
    End Function

    ''' <summary>
    ''' Each tick stops the timer, queues one pass of reads on the thread pool and starts the timer
    ''' again straight after queueing, without waiting for the reads to finish.
    ''' </summary>
    Private Sub UpdateTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles UpdateTimer.Elapsed
        ' stop timer
        UpdateTimer.Stop()
        ' queue the reads on a worker thread
        ThreadPool.QueueUserWorkItem(Sub()
                                         ' pull and process
                                         Dim ds As New DataSet
                                         ' Response envelope schema: a Response row with
                                         ' ResponseStatus as an integer and the payload in
                                         ' ObjectData; loaded first so Tables(0) is the Response
                                         ' table.
                                         ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                                         ' Each read has its own Try with an empty Catch, so a
                                         ' failed read leaves that label at its last value and
                                         ' does not stop the other reads; the next tick tries
                                         ' again.
                                         Try
                                             Dim tag As AlveZa.Components.Tags.Tag
                                             Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogRawTag
                                             ' ReadXml with a URL string fetches the response over
                                             ' HTTP; the first Response row's ObjectData is then
                                             ' decoded from Base64 into a Tag whose Value is
                                             ' shown.
                                             ds.ReadXml(url)
                                             'translate tag
                                             tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                             'update display on control thread
                                             If RawValueLabel.InvokeRequired Then
                                                 ' This runs on a thread-pool thread, so the label
                                                 ' update is posted to the UI thread with
                                                 ' BeginInvoke, which does not wait for it.
                                                 RawValueLabel.BeginInvoke(New MethodInvoker(Sub() RawValueLabel.Text = tag.Value.ToString))
                                             Else
                                                 RawValueLabel.Text = tag.Value.ToString
                                             End If
                                         Catch ex As Exception
                                         End Try
                                         ' Clear drops the previous response's rows while keeping
                                         ' the schema; without it ReadXml would append and Rows(0)
                                         ' would still be the raw tag's response.
                                         ds.Clear()
                                         Try
                                             Dim tag As AlveZa.Components.Tags.Tag
                                             Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogScaledTag
                                             ds.ReadXml(url)
                                             'translate tag
                                             tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                             'update display on control thread
                                             If ScaledValueLabel.InvokeRequired Then
                                                 ScaledValueLabel.BeginInvoke(New MethodInvoker(Sub() ScaledValueLabel.Text = tag.Value.ToString))
                                             Else
                                                 ScaledValueLabel.Text = tag.Value.ToString
                                             End If
                                         Catch ex As Exception
                                         End Try

                                         'secondary tags
                                         If Not String.IsNullOrEmpty(CurrentAnalogRawTagLow) Then
                                             Try
                                                 Dim tag As AlveZa.Components.Tags.Tag
                                                 ds.Clear()
                                                 Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogRawTagLow
                                                 ds.ReadXml(url)
                                                 'translate tag
                                                 tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                                 'update display on control thread
                                                 If RawLowValueLabel.InvokeRequired Then
                                                     RawLowValueLabel.BeginInvoke(New MethodInvoker(Sub() RawLowValueLabel.Text = tag.Value.ToString))
                                                 Else
                                                     RawLowValueLabel.Text = tag.Value.ToString
                                                 End If
                                                 ' Set raw min to value of raw low value until it has been applied
                                                 If String.IsNullOrEmpty(RawMinTB.Text) AndAlso AppliedOnce = False Then
                                                     If RawMinTB.InvokeRequired Then
                                                         RawMinTB.BeginInvoke(New MethodInvoker(Sub() RawMinTB.Text = tag.Value.ToString))
                                                     Else
                                                         RawMinTB.Text = tag.Value.ToString
                                                     End If
                                                 End If

                                             Catch ex As Exception
                                             End Try
                                         End If

                                         ' Same pattern for the raw high tag, prefilling RawMaxTB.
                                         If Not String.IsNullOrEmpty(CurrentAnalogRawTagHigh) Then
                                             Try
                                                 Dim tag As AlveZa.Components.Tags.Tag
                                                 ds.Clear()
                                                 Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogRawTagHigh
                                                 ds.ReadXml(url)
                                                 'translate tag
                                                 tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                                 'update display on control thread
                                                 If RawHighValueLabel.InvokeRequired Then
                                                     RawHighValueLabel.BeginInvoke(New MethodInvoker(Sub() RawHighValueLabel.Text = tag.Value.ToString))
                                                 Else
                                                     RawHighValueLabel.Text = tag.Value.ToString
                                                 End If
                                                 ' Set raw max to value of raw high value until it has been applied
                                                 If String.IsNullOrEmpty(RawMaxTB.Text) AndAlso AppliedOnce = False Then
                                                     If RawMaxTB.InvokeRequired Then
                                                         RawMaxTB.BeginInvoke(New MethodInvoker(Sub() RawMaxTB.Text = tag.Value.ToString))
                                                     Else
                                                         RawMaxTB.Text = tag.Value.ToString
                                                     End If
                                                 End If
                                             Catch ex As Exception
                                             End Try
                                         End If

                                         ' Same pattern for the scaled low tag, prefilling
                                         ' ScaledMinTB.
                                         If Not String.IsNullOrEmpty(CurrentAnalogScaledTagLow) Then
                                             Try
                                                 Dim tag As AlveZa.Components.Tags.Tag
                                                 ds.Clear()
                                                 Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogScaledTagLow
                                                 ds.ReadXml(url)
                                                 'translate tag
                                                 tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                                 'update display on control thread
                                                 If ScaledLowValueLabel.InvokeRequired Then
                                                     ScaledLowValueLabel.BeginInvoke(New MethodInvoker(Sub() ScaledLowValueLabel.Text = tag.Value.ToString))
                                                 Else
                                                     ScaledLowValueLabel.Text = tag.Value.ToString
                                                 End If
                                                 ' Set scaled min to value of scaled low value until it has been applied
                                                 If String.IsNullOrEmpty(ScaledMinTB.Text) AndAlso AppliedOnce = False Then
                                                     If ScaledMinTB.InvokeRequired Then
                                                         ScaledMinTB.BeginInvoke(New MethodInvoker(Sub() ScaledMinTB.Text = tag.Value.ToString))
                                                     Else
                                                         ScaledMinTB.Text = tag.Value.ToString
                                                     End If
                                                 End If
                                             Catch ex As Exception
                                             End Try
                                         End If

                                         ' Same pattern for the scaled high tag, prefilling
                                         ' ScaledMaxTB.
                                         If Not String.IsNullOrEmpty(CurrentAnalogScaledTagHigh) Then
                                             Try
                                                 Dim tag As AlveZa.Components.Tags.Tag
                                                 ds.Clear()
                                                 Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/READ?TAGSCOPE=TAG&TAGNAME=" & CurrentAnalogScaledTagHigh
                                                 ds.ReadXml(url)
                                                 'translate tag
                                                 tag = AlveZa.[Global].Functions.DeserializeFromBase64(ds.Tables(0).Rows(0)("ObjectData"))
                                                 'update display on control thread
                                                 If ScaledHighValueLabel.InvokeRequired Then
                                                     ScaledHighValueLabel.BeginInvoke(New MethodInvoker(Sub() ScaledHighValueLabel.Text = tag.Value.ToString))
                                                 Else
                                                     ScaledHighValueLabel.Text = tag.Value.ToString
                                                 End If
                                                 ' Set scaled max to value of scaled high value until it has been applied
                                                 If String.IsNullOrEmpty(ScaledMaxTB.Text) AndAlso AppliedOnce = False Then
                                                     If ScaledMaxTB.InvokeRequired Then
                                                         ScaledMaxTB.BeginInvoke(New MethodInvoker(Sub() ScaledMaxTB.Text = tag.Value.ToString))
                                                     Else
                                                         ScaledMaxTB.Text = tag.Value.ToString
                                                     End If
                                                 End If
                                             Catch ex As Exception
                                             End Try
                                         End If

                                         ' Set after the first full pass, so a low/high read that
                                         ' fails on that pass does not prefill its box later.
                                         AppliedOnce = True
                                     End Sub)
        'restart
        UpdateTimer.Start()
    End Sub

    ''' <summary>
    ''' Captures the live raw reading shown by the poller as the desired raw minimum; the operator
    ''' then edits or applies it.
    ''' </summary>
    Private Sub btnLockRawMin_Click(sender As Object, e As EventArgs) Handles btnLockRawMin.Click
        RawMinTB.Text = RawValueLabel.Text
    End Sub

    ''' <summary>
    ''' Captures the same live raw reading as the desired raw maximum, so min and max are taken at
    ''' two different moments.
    ''' </summary>
    Private Sub btnLockRawMax_Click(sender As Object, e As EventArgs) Handles btnLockRawMax.Click
        RawMaxTB.Text = RawValueLabel.Text
    End Sub

    ''' <summary>
    ''' Manual path: the textbox values are validated and written.
    ''' </summary>
    Private Sub btnCalibrate_Click(sender As Object, e As EventArgs) Handles btnCalibrate.Click
        WriteCalibrateExecuteToPLC()
    End Sub

    ''' <summary>
    ''' Sends one keypair write that sets the calibration number tag to the selected analog number,
    ''' for example &amp;CalNum=3, and reports the result in ResultLabel.
    ''' </summary>
    Private Sub WriteAnalogNumberToPLC()
        ThreadPool.QueueUserWorkItem(Sub()
                                         'write values to data server
                                         Dim ds As New DataSet
                                         ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                                         Try
                                             Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/WRITE?WRITESTYLE=KEYPAIR&" &
                                                 CurrentCalibrationNumberTag & "=" & CurrentAnalogNumber
                                             ds.ReadXml(url)
                                             ' ResponseStatus 1 is treated as success; any other
                                             ' status shows the engine's ObjectData text as the
                                             ' failure reason.
                                             If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                                                 ResultLabel.ForeColor = Color.Black
                                                 UpdateResultLabel("Analog Number Write Success")
                                             Else
                                                 ResultLabel.ForeColor = Color.Maroon
                                                 UpdateResultLabel("Failed to get response from engine: " & ds.Tables(0).Rows(0)("ObjectData"))
                                             End If
                                         Catch ex As Exception
                                             ResultLabel.ForeColor = Color.Maroon
                                             UpdateResultLabel("Failed to get response from engine: " & ex.Message)
                                         End Try
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Safe to call from any thread: from a worker it posts a call to itself onto the UI thread,
    ''' and that second call, where InvokeRequired is False, sets the text.
    ''' </summary>
    Private Sub UpdateResultLabel(text As String)
        If ResultLabel.InvokeRequired Then
            ResultLabel.BeginInvoke(New MethodInvoker(Sub() UpdateResultLabel(text)))
        Else
            ResultLabel.Text = text
        End If
    End Sub

    ''' <summary>
    ''' Inserts one row into the AnalogCalibrationRecord table through the engine's SetData
    ''' endpoint, passing each field as a Name_NEW query parameter; it runs synchronously and
    ''' reports failures through MessageDisplay.
    ''' </summary>
    Private Sub SubmitRecordOfCalibration(AnalogName As String, rundate As String, oldscaled As String, oldraw As String, newscaled As String, newraw As String, opid As String, comment As String)
        Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/SetData?Table=AnalogCalibrationRecord&Insert=True"
        ' Every value is percent-encoded, so a comment like "a b&c" is sent as a%20b%26c and
        ' cannot split the query string.
        url = url & "&AnalogName_NEW=" & EncodeQueryValue(AnalogName)
        url = url & "&RunDate_NEW=" & EncodeQueryValue(rundate)
        url = url & "&OldRawValue_NEW=" & EncodeQueryValue(oldraw)
        url = url & "&OldScaledValue_NEW=" & EncodeQueryValue(oldscaled)
        url = url & "&NewRawValue_NEW=" & EncodeQueryValue(newraw)
        url = url & "&NewScaledValue_NEW=" & EncodeQueryValue(newscaled)
        url = url & "&OPID_NEW=" & EncodeQueryValue(opid)
        url = url & "&Comment_NEW=" & EncodeQueryValue(comment)

        Dim ds As New DataSet
        ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            ds.ReadXml(url)
            ' A status other than 1 is reported together with the engine's ObjectData text.
            If Not ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                Dim md As New MessageDisplay("Failed to Write Data", "Failed to Write Data: " & ds.Tables(0).Rows(0)("ObjectData"), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End If
        Catch ex As Exception
            Dim md As New MessageDisplay("Failed to Write Data", "Failed to Write Data: " & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Treats Nothing as an empty string, then escapes reserved characters; for example "x=1"
    ''' becomes x%3D1.
    ''' </summary>
    Private Function EncodeQueryValue(value As String) As String
        Return Uri.EscapeDataString(If(value, String.Empty))
    End Function

    ''' <summary>
    ''' Default path: writes the analog's configured default min/max values instead of the textbox
    ''' values.
    ''' </summary>
    Private Sub SetToDefaultButton_Click(sender As Object, e As EventArgs) Handles SetToDefaultButton.Click
        WriteCalibrateExecuteToPLC(True)
    End Sub

    ''' <summary>
    ''' Clears the shared flag so ShowForm can open the form again.
    ''' </summary>
    Private Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        IsShowing = False
    End Sub

    ''' <summary>
    ''' Async Sub: validation and snapshots run on the UI thread, the HTTP writes and the record run
    ''' inside Task.Run, and the code after Await resumes on the UI thread to re-enable the buttons.
    ''' </summary>
    Private Async Sub WriteCalibrateExecuteToPLC(Optional UseDefaultValues As Boolean = False)
        ' Readings before the write are taken from the live labels so the record can show old
        ' against new values.
        Dim olsscaledrecorded As String = ScaledValueLabel.Text
        Dim oldrawrecorded As String = RawValueLabel.Text
        Dim name As String = CurrentAnalogName
        Dim optionid As String = CommentNameTB.Text
        Dim comment As String = CommentCommentTB.Text
        ' The run date is the local time formatted with the current culture's default format.
        Dim currentdateformat As String = Now().ToString
#Region "Record Validations for Manual Calibrations"
        'do validations first
        'Verify Name
        If String.IsNullOrWhiteSpace(optionid) Then
            Dim m As New MessageDisplay("Name for Calibration Record Must Not Be Blank.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If
        If Not UseDefaultValues Then
            'verify numeric
            If Not IsNumeric(ScaledMinTB.Text) OrElse Not IsNumeric(ScaledMaxTB.Text) Then
                Dim md As New MessageDisplay("Desired Scaled Values MUST BE NUMERIC.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                ScaledMinTB.Text = ""
                ScaledMaxTB.Text = ""
                Exit Sub
            End If
            If Not IsNumeric(RawMinTB.Text) OrElse Not IsNumeric(RawMaxTB.Text) Then
                Dim md As New MessageDisplay("Desired Raw Values MUST BE NUMERIC.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                RawMaxTB.Text = ""
                RawMinTB.Text = ""
                Exit Sub
            End If

            If RawMinTB.Text = "" OrElse RawMaxTB.Text = "" Then
                Dim md As New MessageDisplay("Desired Raw Min and Raw Max MUST BE NUMERIC.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If
            'verify increasing values
            Try
                ' Minimums must be strictly lower than maximums: raw 4 and 20 passes, while scaled
                ' 100 and 100 is rejected because equal values fail the >= test.
                If Double.Parse(RawMinTB.Text) >= Double.Parse(RawMaxTB.Text) OrElse Double.Parse(ScaledMinTB.Text) >= Double.Parse(ScaledMaxTB.Text) Then
                    Dim ms As New MessageDisplay("Minimums must be lower than Maximums.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                    Exit Sub
                End If
            Catch ex As Exception
                Dim ms As New MessageDisplay("Values not Valid", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
            End Try
        Else
            ' Verify Default Configured Correctly
            If String.IsNullOrEmpty(CurrentAnalogDefaultMaxRaw) OrElse String.IsNullOrEmpty(CurrentAnalogDefaultMinRaw) _
                OrElse String.IsNullOrEmpty(CurrentAnalogDefaultMinScaled) OrElse String.IsNullOrEmpty(CurrentAnalogDefaultMaxScaled) Then
                ' This guards the default path for an analog whose defaults were blanked in
                ' DeviceCB_SelectedChanged.
                Dim ms As New MessageDisplay("Default not configured correctly for current Device.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If
        End If

#End Region
        ' Textbox values are copied before Task.Run so the worker builds the URL from these
        ' strings rather than reading the controls.
        Dim rawrecord As String = RawMinTB.Text
        Dim rawmaxrecord As String = RawMaxTB.Text
        Dim scaledrecord As String = ScaledMinTB.Text
        Dim scaledmaxrecord As String = ScaledMaxTB.Text
        ' Both buttons stay disabled until the whole write, execute and record sequence has
        ' finished.
        btnCalibrate.Enabled = False
        'disable write default button
        SetToDefaultButton.Enabled = False
        'write values to data server
        Await Task.Run(Sub()
                           Dim ds As New DataSet
                           ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                           Try
                               Dim url As String = ""
                               If Not UseDefaultValues Then
                                   ' One keypair request writes all five tags; for analog 3 with
                                   ' raw 4 to 20 and scaled 0 to 100 the query ends
                                   ' CalNum=3&InMin=4&InMax=20&ScMin=0&ScMax=100, using the
                                   ' configured tag names.
                                   url = "http://" & EngineHostName & ":" & EnginePort & "/WRITE?WRITESTYLE=KEYPAIR&" &
                                       CurrentCalibrationNumberTag & "=" & CurrentAnalogNumber & "&" &
                                       CurrentCalibrationInputMinTag & "=" & rawrecord & "&" &
                                       CurrentCalibrationInputMaxTag & "=" & rawmaxrecord & "&" &
                                       CurrentCalibrationScaledMinTag & "=" & scaledrecord & "&" &
                                       CurrentCalibrationScaledMaxTag & "=" & scaledmaxrecord
                               Else
                                   ' Same five keys, but the values come from the analog row's
                                   ' default columns.
                                   url = "http://" & EngineHostName & ":" & EnginePort & "/WRITE?WRITESTYLE=KEYPAIR&" &
                                       CurrentCalibrationNumberTag & "=" & CurrentAnalogNumber & "&" &
                                       CurrentCalibrationInputMinTag & "=" & CurrentAnalogDefaultMinRaw & "&" &
                                       CurrentCalibrationInputMaxTag & "=" & CurrentAnalogDefaultMaxRaw & "&" &
                                       CurrentCalibrationScaledMinTag & "=" & CurrentAnalogDefaultMinScaled & "&" &
                                       CurrentCalibrationScaledMaxTag & "=" & CurrentAnalogDefaultMaxScaled
                               End If
                               ' Writes the full request URL to the console output.
                               Console.WriteLine(url)
                               ds.ReadXml(url)
                               ' Status 1 is treated as success; otherwise the engine's ObjectData
                               ' text is shown as the failure reason.
                               If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                                   ResultLabel.ForeColor = Color.Black
                                   UpdateResultLabel("Calibration Write Success")
                               Else
                                   ResultLabel.ForeColor = Color.Maroon
                                   UpdateResultLabel("Failed to get response from engine: " & ds.Tables(0).Rows(0)("ObjectData"))
                               End If
                           Catch ex As Exception
                               ResultLabel.ForeColor = Color.Maroon
                               UpdateResultLabel("Failed to get response from engine: " & ex.Message)
                           End Try
                           'its possible/likely that the execute tag is actually the success write bit.. the Analog Cal page will reset this to low when its done
                           If Not CurrentCalibrationExecuteTag.Trim = "" Then
                               Try
                                   ' Clears the first response so Rows(0) below belongs to the
                                   ' execute write; this write is sent after the values so the PLC
                                   ' already holds them when the execute tag changes.
                                   ds.Clear()
                                   Dim url As String = "http://" & EngineHostName & ":" & EnginePort & "/WRITE?WRITESTYLE=KEYPAIR&" &
                                       CurrentCalibrationExecuteTag & "=" & CurrentAnalogNumber
                                   ds.ReadXml(url)
                                   If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                                       ResultLabel.ForeColor = Color.Black
                                       UpdateResultLabel("Calibration Write Success")
                                       ' refresh the live raw and scaled labels
                                       UpdateTimer_Elapsed(Nothing, Nothing)
                                   Else
                                       ResultLabel.ForeColor = Color.Maroon
                                       UpdateResultLabel("Failed to get response from engine: " & ds.Tables(0).Rows(0)("ObjectData"))
                                   End If
                               Catch ex As Exception
                                   ResultLabel.ForeColor = Color.Maroon
                                   UpdateResultLabel("Failed to get response from engine: " & ex.Message)
                               End Try
                           End If

                           'Add Record of calibration
                           Threading.Thread.Sleep(5000)    ' wait a bit and let the PLC process it all
                           ' After the five-second pause, the live labels are taken as the new
                           ' readings for the record.
                           Dim newscaled As String = ScaledValueLabel.Text
                           Dim newraw As String = RawValueLabel.Text
                           ' Runs whether or not the writes above reported success, pairing the
                           ' snapshots taken before the write with the readings taken after it.
                           SubmitRecordOfCalibration(name, currentdateformat, olsscaledrecorded, oldrawrecorded, newscaled, newraw, optionid, comment)
                       End Sub)
        ' Back on the UI thread after the Await, so the buttons can be re-enabled directly.
        btnCalibrate.Enabled = True
        're-enable write default button
        SetToDefaultButton.Enabled = True

    End Sub
End Class
