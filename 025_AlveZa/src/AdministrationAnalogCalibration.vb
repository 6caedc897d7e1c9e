' Provides a Windows Forms editor for analog calibration routines and the devices in each routine.
' The data is held in one DataSet, with Calibration rows as parents and nested AnalogID rows
' linked to them by Calibration_ID. Loading reads the XML from a folder or a URL and keeps a copy
' as a snapshot, and unsaved changes are found by comparing the GetXml text of the working set
' with that snapshot. Selecting a routine lists its devices, and selecting a device loads that row
' into the edit controls. Before another device is shown, CommitDevice writes the controls back
' into the current row, so currentDevice must stay the row the controls belong to. Saving writes a
' local file or uploads to the server, refreshes the snapshot and raises
' AnalogCalibration_Dataset_Accepted.
Imports AlveZa.FenbeTro

Public Class AdministrationAnalogCalibration
    ''' <summary>
    ''' Working dataset that is edited in place. The Tag of each list item holds a reference to one
    ''' of its rows, so handlers change these rows directly.
    ''' </summary>
    Private dsAnalogCalibs As DataSet
    ''' <summary>
    ''' Snapshot taken after loading and after each successful save. When its GetXml text matches
    ''' the working set, nothing counts as changed.
    ''' </summary>
    Private dsAnalogCalibs_Original As DataSet
    ''' <summary>
    ''' File names are appended without a separator, so the path must end in one. For example,
    ''' "C:\Data\" gives "C:\Data\AnalogCalibration.xml".
    ''' </summary>
    Private sDataPath As String
    ''' <summary>
    ''' Created on first use and then reused. It is declared WithEvents so that its OnSelection
    ''' event reaches SourceChanged.
    ''' </summary>
    Private WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' Values 3 to 6 route a picked tag to the raw low, raw high, scaled low and scaled high boxes.
    ''' LoadDeviceInfo resets this to 0, so a selection made after switching devices fills no box.
    ''' </summary>
    Private _source As Integer = 0 '0-none, 1-DeviceRawTagTB, 2-DeviceScaledTagTB
    ''' <summary>
    ''' AnalogID row shown in the edit controls. CommitDevice copies the controls into it before it
    ''' is replaced, saved or closed.
    ''' </summary>
    Private currentDevice As DataRow
    ''' <summary>
    ''' Calibration row whose devices are listed. AddDeviceButton does nothing while this is
    ''' Nothing.
    ''' </summary>
    Private currentRoutine As DataRow

    ''' <summary>
    ''' Raised after a save that wrote something, and also through RaiseDatasetEvent. It carries the
    ''' working dataset and the data path.
    ''' </summary>
    Public Event AnalogCalibration_Dataset_Accepted(ByVal sender As Object, ByVal dsAnalogCalib As DataSet, ByVal sDataPath As String)

    ''' <summary>
    ''' Must be set before the form loads, because LoadData calls StartsWith on it and a Nothing
    ''' value would throw there.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal Value As String)
            sDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' With Refresh set, the data is reread from the source, which drops in-memory edits and resets
    ''' the snapshot. Without it, only the routine list is rebuilt from the dataset already in
    ''' memory.
    ''' </summary>
    Private Sub LoadInfo(Optional ByVal Refresh As Boolean = False)
        If Refresh Then
            LoadData()
        End If
        PopulateRoutines()
    End Sub

    ''' <summary>
    ''' An existing DataSet is cleared rather than replaced, so other objects holding it keep the
    ''' same instance. The schema is read from inline text, so both tables exist even when the file
    ''' has no rows.
    ''' </summary>
    Private Sub LoadData()

        If dsAnalogCalibs Is Nothing Then
            dsAnalogCalibs = New DataSet("AnalogCalibrations")
        Else
            dsAnalogCalibs.Clear()
        End If

        ' Any URL source takes this branch. A failed read here is not caught and propagates to the
        ' caller.
        If DataPath.StartsWith("HTTP", StringComparison.CurrentCultureIgnoreCase) Then
            ' The schema defines Calibration with an auto-increment Calibration_ID, plus nested
            ' AnalogID rows that carry their parent's Calibration_ID. A unique constraint on that
            ' ID backs the relation.
            dsAnalogCalibs.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>  <xs:schema id=""AnalogCalibrations"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">    <xs:element name=""AnalogCalibrations"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">      <xs:complexType>        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">          <xs:element name=""Calibration"">            <xs:complexType>              <xs:sequence>                <xs:element name=""Calibration_ID"" msdata:AutoIncrement=""true"" type=""xs:int"" minOccurs=""0"" />                <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""Desc"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""PasswordProtected"" type=""xs:boolean"" minOccurs=""0"" />                <xs:element name=""CalibNumberTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ExecuteTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""AnalogID"" minOccurs=""0"" maxOccurs=""unbounded"">                  <xs:complexType>                    <xs:sequence>                      <xs:element name=""Calibration_ID"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""AnalogNumber"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""RawTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""ScaledTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""DefaultMinRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMaxRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMinScaled"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaulMaxScaled"" type=""xs:string"" minOccurs=""0"" />                    </xs:sequence>                  </xs:complexType>                </xs:element>              </xs:sequence>            </xs:complexType>          </xs:element>        </xs:choice>      </xs:complexType>      <xs:unique name=""Constraint1"">        <xs:selector xpath="".//Calibration"" />        <xs:field xpath=""Calibration_ID"" />      </xs:unique>      <xs:keyref name=""AnalogCalibrationRelation"" refer=""Constraint1"" msdata:IsNested=""true"">        <xs:selector xpath="".//AnalogID"" />        <xs:field xpath=""Calibration_ID"" />      </xs:keyref>    </xs:element>  </xs:schema>"))
            dsAnalogCalibs.ReadXml(DataPath & "AnalogCalibration.xml")
        Else
            ' Uses the same schema as the URL branch, so both sources yield identical tables.
            dsAnalogCalibs.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>  <xs:schema id=""AnalogCalibrations"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">    <xs:element name=""AnalogCalibrations"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">      <xs:complexType>        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">          <xs:element name=""Calibration"">            <xs:complexType>              <xs:sequence>                <xs:element name=""Calibration_ID"" msdata:AutoIncrement=""true"" type=""xs:int"" minOccurs=""0"" />                <xs:element name=""Name"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""Desc"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""PasswordProtected"" type=""xs:boolean"" minOccurs=""0"" />                <xs:element name=""CalibNumberTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""InputMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMinTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ScaledMaxTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""ExecuteTag"" type=""xs:string"" minOccurs=""0"" />                <xs:element name=""AnalogID"" minOccurs=""0"" maxOccurs=""unbounded"">                  <xs:complexType>                    <xs:sequence>                      <xs:element name=""Calibration_ID"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""AnalogNumber"" type=""xs:int"" minOccurs=""0"" />                      <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""RawTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""RawTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTag"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""ScaledTagLow"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""ScaledTagHigh"" type=""xs:string"" minOccurs=""0"" default="""" />                      <xs:element name=""DefaultMinRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMaxRaw"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaultMinScaled"" type=""xs:string"" minOccurs=""0"" />                      <xs:element name=""DefaulMaxScaled"" type=""xs:string"" minOccurs=""0"" />                    </xs:sequence>                  </xs:complexType>                </xs:element>              </xs:sequence>            </xs:complexType>          </xs:element>        </xs:choice>      </xs:complexType>      <xs:unique name=""Constraint1"">        <xs:selector xpath="".//Calibration"" />        <xs:field xpath=""Calibration_ID"" />      </xs:unique>      <xs:keyref name=""AnalogCalibrationRelation"" refer=""Constraint1"" msdata:IsNested=""true"">        <xs:selector xpath="".//AnalogID"" />        <xs:field xpath=""Calibration_ID"" />      </xs:keyref>    </xs:element>  </xs:schema>"))
            Try
                dsAnalogCalibs.ReadXml(DataPath & "AnalogCalibration.xml")
            Catch ex As Exception
                ' A missing file is created from the dataset. An existing file that could not be
                ' read is left untouched and the failure propagates to the caller.
                If System.IO.File.Exists(DataPath & "AnalogCalibration.xml") Then Throw
                dsAnalogCalibs.WriteXml(DataPath & "AnalogCalibration.xml")
            End Try
        End If

        ' Copy duplicates both schema and rows, so later edits to the working set do not reach the
        ' snapshot.
        dsAnalogCalibs_Original = dsAnalogCalibs.Copy

    End Sub

    ''' <summary>
    ''' Rebuilds the routine list and reselects the previous choice by matching the Name text
    ''' case-insensitively. Every item with a matching name is marked selected.
    ''' </summary>
    Private Sub PopulateRoutines()
        Dim sCalibID As String = ""

        If CalibRoutineLV.SelectedItems.Count > 0 Then
            ' The selection is read before Clear, since clearing the list drops it.
            sCalibID = CalibRoutineLV.SelectedItems(0).SubItems(0).Text
        End If

        CalibRoutineLV.Items.Clear()
        Dim dr As DataRow
        If dsAnalogCalibs.Tables.Contains("Calibration") Then
            For Each dr In dsAnalogCalibs.Tables("Calibration").Rows
                Dim lvwItem As New ListViewItem(dr("Name").ToString)
                lvwItem.SubItems.Add(dr("Desc").ToString)
                ' New rows and older files may have no PasswordProtected value. These are shown as
                ' "False".
                If dr.Table.Columns.Contains("PasswordProtected") AndAlso Not IsDBNull(dr("PasswordProtected")) Then
                    lvwItem.SubItems.Add(IIf(dr("PasswordProtected"), "True", "False"))
                Else
                    lvwItem.SubItems.Add("False")
                End If
                ' The row itself is kept in the Tag, so selection handlers can reach it without a
                ' lookup.
                lvwItem.Tag = dr
                CalibRoutineLV.Items.Add(lvwItem)

                ' Reselecting an item fires the list's SelectedIndexChanged handler, which
                ' repopulates the devices for that routine.
                If lvwItem.SubItems(0).Text.Equals(sCalibID, StringComparison.CurrentCultureIgnoreCase) Then
                    lvwItem.Selected = True
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Records the routine for AddDeviceButton. A Nothing routine clears the device list and blanks
    ''' the editor through LoadDeviceInfo, which first commits the device being shown.
    ''' </summary>
    Private Sub PopulateDevices(ByVal drRoutine As DataRow)
        Me.currentRoutine = drRoutine
        If drRoutine Is Nothing Then
            CalibDevicesLV.Items.Clear()
            LoadDeviceInfo(Nothing)
            Return
        End If

        Dim sDeviceID As String = ""

        ' The previous device is reselected by its AnalogNumber text after the list is rebuilt.
        If CalibDevicesLV.SelectedItems.Count > 0 Then
            sDeviceID = CalibDevicesLV.SelectedItems(0).SubItems(0).Text
        End If

        CalibDevicesLV.Items.Clear()

        ' The filter compares with the parent's ID as quoted text. For example, a routine with ID
        ' 3 gives "Calibration_ID = '3'".
        Dim drs() As DataRow = dsAnalogCalibs.Tables("AnalogID").Select(String.Format("Calibration_ID = '{0}'", drRoutine("Calibration_ID")))

        For Each dr As DataRow In drs
            Dim lvwItem As New ListViewItem(dr("AnalogNumber").ToString)
            ' A Display value of DBNull is shown as a blank subitem.
            lvwItem.SubItems.Add(IIf(IsDBNull(dr("Display")), "", dr("Display")))
            lvwItem.Tag = dr
            CalibDevicesLV.Items.Add(lvwItem)

            If lvwItem.SubItems(0).Text.Equals(sDeviceID, StringComparison.CurrentCultureIgnoreCase) Then
                lvwItem.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Commits the previous device before anything else so its edits are kept. A row whose
    ''' AnalogNumber and Display are both DBNull, such as one just added, is shown with blank
    ''' controls but still becomes currentDevice.
    ''' </summary>
    Private Sub LoadDeviceInfo(ByVal drDevice As DataRow)
        CommitDevice(currentDevice)
        _source = 0
        currentDevice = drDevice
        If drDevice Is Nothing OrElse (IsDBNull(drDevice("AnalogNumber")) AndAlso IsDBNull(drDevice("Display"))) Then
            DeviceDisplayTB.Text = ""
            DeviceUD.Text = ""
            DeviceRawTagTB.Text = ""
            DeviceScaledTagTB.Text = ""
            DeviceRawLowTagTB.Text = ""
            DeviceRawHighTagTB.Text = ""
            DeviceScaledLowTagTB.Text = ""
            DeviceScaledHighTagTB.Text = ""
            DefaultRawMinUD.Value = 0
            DefaultRawMaxUD.Value = 0
            DefaultScaledMinUD.Value = 0
            DefaultScaledMaxUD.Value = 0

            Return
        End If

        ' Any exception stops loading at that field, such as a number outside a NumericUpDown
        ' range (DeviceUD keeps the default 0 to 100, the default-range boxes allow -50000 to
        ' 1000000). The device is then detached so the remaining fields are not committed to it.
        Try
            DeviceDisplayTB.Text = drDevice("Display").ToString
            ' Setting Value raises ValueChanged, which also updates the number in the selected
            ' list item.
            DeviceUD.Value = CDec(drDevice("AnalogNumber"))
            DeviceUD.Text = drDevice("AnalogNumber").ToString
            DeviceRawTagTB.Text = drDevice("RawTag").ToString
            DeviceScaledTagTB.Text = drDevice("ScaledTag").ToString

            ' Defaults are stored as strings and parsed with the current culture. For example,
            ' "12.5" shows 12.5, while DBNull or text that does not parse shows 0.
            Dim dblDefault As Double = 0.0
            If IsDBNull(drDevice("DefaultMinRaw")) = False AndAlso Double.TryParse(drDevice("DefaultMinRaw"), dblDefault) Then
                DefaultRawMinUD.Value = CDec(dblDefault)
            Else
                DefaultRawMinUD.Value = 0
            End If

            dblDefault = 0.0
            If IsDBNull(drDevice("DefaultMaxRaw")) = False AndAlso Double.TryParse(drDevice("DefaultMaxRaw"), dblDefault) Then
                DefaultRawMaxUD.Value = CDec(dblDefault)
            Else
                DefaultRawMaxUD.Value = 0
            End If

            dblDefault = 0.0
            If IsDBNull(drDevice("DefaultMinScaled")) = False AndAlso Double.TryParse(drDevice("DefaultMinScaled"), dblDefault) Then
                DefaultScaledMinUD.Value = CDec(dblDefault)
            Else
                DefaultScaledMinUD.Value = 0
            End If

            dblDefault = 0.0
            ' The column name must match the schema spelling exactly, or the lookup throws.
            If IsDBNull(drDevice("DefaulMaxScaled")) = False AndAlso Double.TryParse(drDevice("DefaulMaxScaled"), dblDefault) Then
                DefaultScaledMaxUD.Value = CDec(dblDefault)
            Else
                DefaultScaledMaxUD.Value = 0
            End If

            ' A low or high tag column holding DBNull is shown as an empty box.
            If IsDBNull(drDevice("RawTagLow")) = False Then
                DeviceRawLowTagTB.Text = drDevice("RawTagLow")
            Else
                DeviceRawLowTagTB.Text = String.Empty
            End If

            If IsDBNull(drDevice("RawTagHigh")) = False Then
                DeviceRawHighTagTB.Text = drDevice("RawTagHigh")
            Else
                DeviceRawHighTagTB.Text = String.Empty
            End If

            If IsDBNull(drDevice("ScaledTagLow")) = False Then
                DeviceScaledLowTagTB.Text = drDevice("ScaledTagLow")
            Else
                DeviceScaledLowTagTB.Text = String.Empty
            End If

            If IsDBNull(drDevice("ScaledTagHigh")) = False Then
                DeviceScaledHighTagTB.Text = drDevice("ScaledTagHigh")
            Else
                DeviceScaledHighTagTB.Text = String.Empty
            End If

        Catch ex As Exception
            currentDevice = Nothing
            MsgBox("Failed to load Analog Calibration device: " & ex.Message, MsgBoxStyle.Exclamation, "Load Failure")
        End Try

    End Sub

    ''' <summary>
    ''' Hands the routine row and the data path to DetailAnalogCalibrationRoutine.DisplayForm.
    ''' Callers rebuild the routine list afterwards so the row's new values appear.
    ''' </summary>
    Private Sub EditRoutine(ByRef drRoutine As DataRow)
        Dim detail As New DetailAnalogCalibrationRoutine
        detail.DisplayForm(DataPath, drRoutine)

    End Sub

    ''' <summary>
    ''' Writes every control into the row, whether it changed or not, so a DBNull field comes back
    ''' as an empty string or 0. The default values are Decimals put into string columns, so 12.5 is
    ''' stored as its text. Nothing happens when the row is Nothing.
    ''' </summary>
    Private Sub CommitDevice(ByRef drDevice As DataRow)

        If drDevice IsNot Nothing Then
            drDevice.SetField(Of String)("Display", DeviceDisplayTB.Text)
            drDevice.SetField(Of Decimal)("AnalogNumber", DeviceUD.Value)
            drDevice.SetField(Of String)("RawTag", DeviceRawTagTB.Text)
            drDevice.SetField(Of String)("ScaledTag", DeviceScaledTagTB.Text)
            drDevice.SetField(Of Decimal)("DefaultMinRaw", DefaultRawMinUD.Value)
            drDevice.SetField(Of Decimal)("DefaultMaxRaw", DefaultRawMaxUD.Value)
            drDevice.SetField(Of Decimal)("DefaultMinScaled", DefaultScaledMinUD.Value)
            drDevice.SetField(Of Decimal)("DefaulMaxScaled", DefaultScaledMaxUD.Value)
            drDevice.SetField(Of String)("RawTagLow", DeviceRawLowTagTB.Text)
            drDevice.SetField(Of String)("RawTagHigh", DeviceRawHighTagTB.Text)
            drDevice.SetField(Of String)("ScaledTagLow", DeviceScaledLowTagTB.Text)
            drDevice.SetField(Of String)("ScaledTagHigh", DeviceScaledHighTagTB.Text)

        End If

    End Sub

    Private Sub SaveData()
        ' The shown device's edits are committed first so they count in the comparison below.
        CommitDevice(currentDevice)

        ' bChanged is set before any write and cleared when the server upload fails. The local
        ' branch returns early on failure and skips the event.
        Dim bChanged As Boolean = False

        ' Compares the serialized XML of the working set and the snapshot. Equal text skips all
        ' writing and the event.
        If Not dsAnalogCalibs.GetXml = dsAnalogCalibs_Original.GetXml Then
            bChanged = True

            ' The upper-cased prefix check matches both http and https paths.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                'URL setup - put file on server (WriteXML to Temp, Serialize with BeltadorFile Class and .Name property to server)
                Dim uri As New Uri(sDataPath)
                Dim sHostIP As String = uri.Host
                Dim sPort As String = uri.Port
                ' The XML goes to a temporary file that is wrapped in a BeltaDorFile named for the
                ' target file. The serialized object is then sent in the query string.
                Dim sTempFile As String = System.IO.Path.GetTempFileName()
                dsAnalogCalibs.WriteXml(sTempFile)
                Dim objFile As New BeltaDorFile(sTempFile)
                objFile.Name = "AnalogCalibration.xml"
                Dim sPutRequest As String = uri.Scheme & "://" & sHostIP & ":" & sPort & "/PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(objFile)

                Dim dsResponse As New DataSet
                Try
                    ' ReadXml on the URL performs the request and parses the reply as a dataset. A
                    ' ResponseStatus of 1 in the first row of the first table means success, and
                    ' any other value shows ObjectData. A reply without that table or row throws
                    ' and lands in the Catch.
                    dsResponse.ReadXml(sPutRequest)
                    If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        dsAnalogCalibs_Original = dsAnalogCalibs.Copy()
                    Else
                        MsgBox("Failed to write Analog Calibration Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        bChanged = False
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Analog Calibration Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    bChanged = False
                End Try
                ' The temporary file is removed whatever the outcome, and a failed delete is
                ' ignored.
                Try
                    System.IO.File.Delete(sTempFile)
                Catch ex As Exception
                End Try
            Else
                'Local data source
                Try
                    ' The backup helper receives both the working set and the snapshot.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "AnalogCalibration.xml", dsAnalogCalibs, dsAnalogCalibs_Original)

                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Analog Calibration Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    ' Returning here leaves the snapshot unchanged, so the form still reports
                    ' unsaved changes.
                    Return
                End Try

                dsAnalogCalibs_Original = dsAnalogCalibs.Copy
            End If
        End If

        If bChanged Then
            RaiseEvent AnalogCalibration_Dataset_Accepted(Me, dsAnalogCalibs, sDataPath)
        End If
    End Sub

    ''' <summary>
    ''' The picker gets the data path only when it is first created. Later calls just show the
    ''' existing instance.
    ''' </summary>
    Private Sub ShowPicker()
        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(sDataPath)
        End If

        _picker.Visible = True
    End Sub

    ''' <summary>
    ''' Writes the picked tag only into the text box chosen by _source, and a value of 0 writes
    ''' nothing. The tag reaches the row at the next CommitDevice.
    ''' </summary>
    Private Sub SourceChanged(ByVal [data] As String) Handles _picker.OnSelection
        Select Case _source
            Case 1
                DeviceRawTagTB.Text = [data]
            Case 2
                DeviceScaledTagTB.Text = [data]
            Case 3
                DeviceRawLowTagTB.Text = [data]
            Case 4
                DeviceRawHighTagTB.Text = [data]
            Case 5
                DeviceScaledLowTagTB.Text = [data]
            Case 6
                DeviceScaledHighTagTB.Text = [data]
        End Select
    End Sub

    ''' <summary>
    ''' Lets other code raise the accepted event with any sender, dataset and path.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsAnalogCalib As DataSet, ByVal sDataPath As String)
        RaiseEvent AnalogCalibration_Dataset_Accepted(sender, dsAnalogCalib, sDataPath)
    End Sub

    ''' <summary>
    ''' Adopts another dataset and path and rebuilds the routine list without rereading. The
    ''' snapshot stays as it was, so any difference from it counts as unsaved.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsAnalogCalib As DataSet, ByVal sDataPath As String)
        dsAnalogCalibs = dsAnalogCalib
        Me.sDataPath = sDataPath
        LoadInfo()
    End Sub

    ''' <summary>
    ''' Reloads from the source, then blanks the device editor. Since currentDevice is still Nothing
    ''' at this point, nothing is committed.
    ''' </summary>
    Private Sub AdministrationAnalogCalibration_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadInfo(True)
        LoadDeviceInfo(Nothing)

        ' Reports the form's title to the analytics singleton.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
    End Sub

    ''' <summary>
    ''' Changing the selection first fires with no items selected and then with the new one. That
    ''' clears the devices and then lists the new routine's devices. A multiple selection is
    ''' ignored.
    ''' </summary>
    Private Sub CalibRoutineLV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalibRoutineLV.SelectedIndexChanged
        If CalibRoutineLV.SelectedItems.Count = 1 Then
            CommitDevice(currentDevice)
            PopulateDevices(CalibRoutineLV.SelectedItems(0).Tag)
        ElseIf CalibRoutineLV.SelectedItems.Count = 0 Then
            PopulateDevices(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Deselecting a device leaves the controls and currentDevice as they were.
    ''' </summary>
    Private Sub CalibDevicesLV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalibDevicesLV.SelectedIndexChanged
        If CalibDevicesLV.SelectedItems.Count = 1 Then
            LoadDeviceInfo(CalibDevicesLV.SelectedItems(0).Tag)
        End If
    End Sub

    ''' <summary>
    ''' The new row gets its Calibration_ID from the auto-increment and is added before editing, so
    ''' the detail form works on a row already in the table. The last list item is then selected
    ''' because new rows are listed last.
    ''' </summary>
    Private Sub btnAddRoutine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRoutine.Click
        Dim drRoutine As DataRow = dsAnalogCalibs.Tables("Calibration").NewRow()
        dsAnalogCalibs.Tables("Calibration").Rows.Add(drRoutine)
        CalibRoutineLV.SelectedItems.Clear()
        EditRoutine(drRoutine)
        LoadInfo()
        CalibRoutineLV.Items(CalibRoutineLV.Items.Count - 1).Selected = True
    End Sub

    Private Sub CalibRoutineLV_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CalibRoutineLV.MouseDoubleClick
        If CalibRoutineLV.SelectedItems.Count = 1 Then
            With CalibRoutineLV.SelectedItems(0)
                Dim dr As DataRow = .Tag
                EditRoutine(dr)
                ' The possibly replaced row reference is stored back in the item before the list
                ' is rebuilt.
                .Tag = dr
                LoadInfo()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Commits the shown device so its edits count in the comparison.
    ''' </summary>
    Private Sub AdministrationAnalogCalibration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        CommitDevice(currentDevice)

        If Not dsAnalogCalibs.GetXml = dsAnalogCalibs_Original.GetXml Then
            ' Yes saves and closes, but keeps the form open if the save fails. No discards the
            ' changes. Cancel keeps the form open.
            Dim result As MsgBoxResult = MsgBox("Analog Calibration information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If result = MsgBoxResult.Yes Then
                SaveData()
                ' A save that failed leaves the working set different from the snapshot, so the
                ' close is cancelled.
                If Not dsAnalogCalibs.GetXml = dsAnalogCalibs_Original.GetXml Then
                    e.Cancel = True
                End If
            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves without closing, and the snapshot is refreshed only when the write succeeds.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Removes the routine's devices before the routine itself. This filter compares the ID
    ''' unquoted, so a routine with ID 3 gives "Calibration_ID = 3".
    ''' </summary>
    Private Sub btnDeleteRoutine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRoutine.Click
        If CalibRoutineLV.SelectedItems.Count = 1 Then
            'Delete devices in this calibration routine
            Dim drs As DataRow() = dsAnalogCalibs.Tables("AnalogID").Select(String.Format("Calibration_ID = {0} ", CalibRoutineLV.SelectedItems(0).Tag.item("Calibration_ID")))
            For Each dr As DataRow In drs
                dsAnalogCalibs.Tables("AnalogID").Rows.Remove(dr)
            Next
            'delete the routine
            dsAnalogCalibs.Tables("Calibration").Rows.Remove(CalibRoutineLV.SelectedItems(0).Tag)
        End If

        ' Rebuilds the routine list from the remaining rows and then clears the device list.
        LoadInfo()
        PopulateDevices(Nothing)

    End Sub

    ''' <summary>
    ''' The new device gets its parent's Calibration_ID. LoadInfo reselects the routine, which
    ''' relists the devices with the new row last, and selecting it shows blank controls because
    ''' both its AnalogNumber and Display are DBNull.
    ''' </summary>
    Private Sub AddDeviceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDeviceButton.Click
        If currentRoutine Is Nothing = False Then
            Dim drDevice As DataRow = dsAnalogCalibs.Tables("AnalogID").NewRow()
            drDevice.SetField(Of Object)("Calibration_ID", currentRoutine("Calibration_ID"))
            dsAnalogCalibs.Tables("AnalogID").Rows.Add(drDevice)
            LoadInfo()
            CalibDevicesLV.Items(CalibDevicesLV.Items.Count - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Each picker button sets _source before showing the picker: 1 for the raw tag, 2 for the
    ''' scaled tag.
    ''' </summary>
    Private Sub DeviceRawTagPicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceRawTagPicker.Click
        _source = 1
        ShowPicker()
    End Sub

    Private Sub DeviceScaledTagPicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceScaledTagPicker.Click
        _source = 2
        ShowPicker()
    End Sub

    ''' <summary>
    ''' Mirrors the display text into the selected device item as it is typed. The row itself
    ''' changes only on commit.
    ''' </summary>
    Private Sub DeviceDisplayTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceDisplayTB.TextChanged
        If CalibDevicesLV.SelectedItems.Count = 1 Then
            CalibDevicesLV.SelectedItems(0).SubItems(1).Text = DeviceDisplayTB.Text
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the number into the first column of the selected device item.
    ''' </summary>
    Private Sub DeviceUD_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceUD.ValueChanged
        If CalibDevicesLV.SelectedItems.Count = 1 Then
            CalibDevicesLV.SelectedItems(0).SubItems(0).Text = DeviceUD.Value.ToString
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected device row and relists the current routine's devices.
    ''' </summary>
    Private Sub DeleteDeviceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDeviceButton.Click
        If CalibDevicesLV.SelectedItems.Count = 1 Then
            dsAnalogCalibs.Tables("AnalogID").Rows.Remove(CalibDevicesLV.SelectedItems(0).Tag)
        End If
        PopulateDevices(currentRoutine)
    End Sub

    ''' <summary>
    ''' Yes saves, while No and Cancel both go straight to closing. Close then runs FormClosing,
    ''' which compares the data again and asks again if differences remain.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        CommitDevice(currentDevice)

        If Not dsAnalogCalibs.GetXml = dsAnalogCalibs_Original.GetXml Then
            If MsgBox("Analog Calibration information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?") = MsgBoxResult.Yes Then
                SaveData()
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' The raw low tag box is filled by a picker selection with _source 3.
    ''' </summary>
    Private Sub DeviceRawLowTagPicker_Click(sender As Object, e As EventArgs) Handles DeviceRawLowTagPicker.Click
        _source = 3
        ShowPicker()
    End Sub

    ''' <summary>
    ''' The raw high tag box is filled by a picker selection with _source 4.
    ''' </summary>
    Private Sub DeviceRawHighTagPicker_Click(sender As Object, e As EventArgs) Handles DeviceRawHighTagPicker.Click
        _source = 4
        ShowPicker()
    End Sub

    ''' <summary>
    ''' The scaled low tag box is filled by a picker selection with _source 5.
    ''' </summary>
    Private Sub DeviceScaledLowTagPicker_Click(sender As Object, e As EventArgs) Handles DeviceScaledLowTagPicker.Click
        _source = 5
        ShowPicker()
    End Sub

    ''' <summary>
    ''' The scaled high tag box is filled by a picker selection with _source 6.
    ''' </summary>
    Private Sub DeviceScaledHighTagPicker_Click(sender As Object, e As EventArgs) Handles DeviceScaledHighTagPicker.Click
        _source = 6
        ShowPicker()
    End Sub
End Class
