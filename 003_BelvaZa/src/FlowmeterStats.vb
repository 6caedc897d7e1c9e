' Shows a live table of inventory readings from the flowmeters and Modbus devices of each online
' station in the supplied collection, and keeps a running total of the checked rows. On load, Init
' reads two configuration files from each online station over HTTP. It wraps each resulting
' DataSet with its station in a DataTag and adds one list row per meter. A three-second timer then
' runs Collect, which walks meterList through UpdateValues, writes each meter's reading into its
' row through QuantityUpdate, and sums the checked rows. Context-menu handlers copy rows, remove
' rows or send a reset write for each checked meter.
Imports System.IO
Imports DorsaTia
Imports AlveZa
Imports BeltadorMessaging

Public Class FlowmeterStats

#Region "Inner Types"

    ''' <summary>
    ''' Pairs a station with one of its configuration DataSets. Every list row built from that
    ''' DataSet holds this same instance in its Tag, so a reference comparison on Tag finds the rows
    ''' that belong to one file of one station.
    ''' </summary>
    Private Class DataTag
        Public Sub New(ByVal system As DataservSystem, data As DataSet)
            Me.Station = system
            Me.SystemData = data
        End Sub

        Public Property SystemData As DataSet
        Public Property Station As DataservSystem

        ''' <summary>
        ''' A DataSet read with the flowmeter schema has a FLOWMETER table, while the Modbus one has
        ''' Device instead. This check therefore picks the table and column names the callers use:
        ''' Display and TagPrefix versus Name and Prefix. A missing DataSet counts as Modbus.
        ''' </summary>
        Public Function IsOldFlowmeter() As Boolean
            Return SystemData IsNot Nothing AndAlso SystemData.Tables.Contains("FLOWMETER")
        End Function

        ''' <summary>
        ''' Two tags are equal only when they hold the very same DataSet and station objects; equal
        ''' contents are not enough.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If obj Is Nothing OrElse Not Me.GetType Is obj.GetType Then
                Return False
            End If

            Dim other As DataTag = DirectCast(obj, DataTag)

            Return Me.SystemData Is other.SystemData AndAlso Me.Station Is other.Station
        End Function

        ''' <summary>
        ''' Hashing on SystemData alone agrees with Equals, because equal tags share that DataSet
        ''' reference.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.SystemData.GetHashCode
        End Function
    End Class
#End Region

#Region "Properties"
    ''' <summary>
    ''' Stations given by the caller; read only once, in Init.
    ''' </summary>
    Private collection As NotifiableCollection(Of DataservSystem)

    ''' <summary>
    ''' Filled once in Init with two entries per online station, the flowmeter file first and then
    ''' the Modbus file; Collect polls them in this order.
    ''' </summary>
    Private meterList As New List(Of DataTag)

    Private tmr As Timers.Timer

    ''' <summary>
    ''' Row under the last right mouse press, or Nothing when that press hit empty space; the
    ''' remove-line menu acts on it.
    ''' </summary>
    Private currentItem As ListViewItem
#End Region

    Sub New(ByVal collection As NotifiableCollection(Of DataservSystem))
        InitializeComponent()

        Me.collection = collection
    End Sub

#Region "Initialization"

    Private Sub Init()
        ' Stations that are offline at load time get no rows and no DataTag, so they are never
        ' polled later, even if they come online.
        For Each station As DataservSystem In collection
            If station.Online Then

                'get old flow meters first

                Dim flowmeters As New DataSet
                ' Loading the schema before ReadXml fixes the tables and column types, so the
                ' FLOWMETER rows carry the Display and TagPrefix columns that later lookups read.
                flowmeters.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""FLOWMETERS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""FLOWMETER"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""NodeAddress"" type=""xs:byte"" />              <xs:element name=""CommPort"" type=""xs:int"" />              <xs:element name=""BaudRate"" type=""xs:int"" />              <xs:element name=""StopBits"" type=""xs:int"" />              <xs:element name=""DataBits"" type=""xs:int"" />              <xs:element name=""Parity"" type=""xs:int"" />              <xs:element name=""TagPrefix"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Fluid"" type=""xs:int"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                ' Fetched from the station's host and listen port; the path token is sent exactly
                ' as written.
                flowmeters.ReadXml("http://" & station.HostToRead & ":" & station.ListenPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%flowmeter.xml")

                Dim flowmeterDataTag As New DataTag(station, flowmeters)
                meterList.Add(flowmeterDataTag)

                For Each dr As DataRow In flowmeters.Tables("FLOWMETER").Rows
                    ' Columns are station display, meter name and value. The value starts at "0"
                    ' so that CDbl in Collect can parse every checked row before the first
                    ' successful poll.
                    Dim lvi As New ListViewItem(station.Display)
                    lvi.Tag = flowmeterDataTag
                    lvi.SubItems.Add(dr("Display").ToString)
                    lvi.SubItems.Add("0")
                    ListView1.Items.Add(lvi)
                Next

                'then get new flowmeters

                Dim modbusDevices As New DataSet
                ' Registers nest inside each Device, but only the Device table is read by this
                ' form.
                modbusDevices.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""UTF-8""?><xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"" attributeFormDefault=""unqualified"">       <xs:element name=""Devices"">              <xs:complexType>                     <xs:sequence>                            <xs:element name=""Device"">                                   <xs:complexType>                                          <xs:sequence>                                                 <xs:element name=""Name"" type=""xs:string""></xs:element>                                                 <xs:element name=""Prefix"" type=""xs:string""></xs:element>                                                 <xs:element name=""Port"" type=""xs:string""></xs:element>                                                 <xs:element name=""PortType"" type=""xs:int""></xs:element>                                                 <xs:element name=""DataBits"" type=""xs:int""></xs:element>                                                 <xs:element name=""StopBits"" type=""xs:int""></xs:element>                                                 <xs:element name=""Parity"" type=""xs:int""></xs:element>                                                 <xs:element name=""BaudRate"" type=""xs:int""></xs:element>                                                 <xs:element name=""SlaveId"" type=""xs:int""></xs:element>                                                 <xs:element name=""Registers"">                                                        <xs:complexType>                                                               <xs:sequence>                                                                      <xs:element name=""Register"">                                                                             <xs:complexType>                                                                                    <xs:sequence>                                                                                           <xs:element name=""Name"" type=""xs:string""></xs:element>                                                                                           <xs:element name=""Address"" type=""xs:int""></xs:element>                                                                                           <xs:element name=""Length"" type=""xs:int""></xs:element>                                                                                           <xs:element name=""Type"" type=""xs:string""></xs:element>                                                                                           <xs:element name=""ReadInterval"" type=""xs:int""></xs:element>                                                                                       </xs:sequence>                                                                                </xs:complexType>                                                                         </xs:element>                                                                  </xs:sequence>                                                           </xs:complexType>                                                    </xs:element>                                             </xs:sequence>                                      </xs:complexType>                               </xs:element>                        </xs:sequence>                 </xs:complexType>          </xs:element>   </xs:schema>"))
                modbusDevices.ReadXml("http://" & station.HostToRead & ":" & station.ListenPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%modbus.xml")

                Dim modbusDataTag As New DataTag(station, modbusDevices)
                meterList.Add(modbusDataTag)

                For Each dr As DataRow In modbusDevices.Tables("Device").Rows
                    Dim lvi As New ListViewItem(station.Display)
                    lvi.Tag = modbusDataTag
                    lvi.SubItems.Add(dr("Name").ToString)
                    lvi.SubItems.Add("0")
                    ListView1.Items.Add(lvi)
                Next
            End If

        Next

        ' Colours alternate by index (0 Azure, 1 RosyBrown, 2 Azure) and are set only here, so
        ' removing rows later does not restripe them. Every row starts checked and so counts
        ' toward the total.
        For n = 0 To ListView1.Items.Count - 1
            ListView1.Items(n).BackColor = If(n Mod 2 = 0, Color.Azure, Color.RosyBrown)
            ListView1.Items(n).Checked = True
        Next

        tmr = New Timers.Timer
        tmr.Interval = 3000
        AddHandler tmr.Elapsed, AddressOf Collect
        ' SynchronizingObject makes Elapsed run on the form's thread, so Collect can touch
        ' ListView1 and TotalLabel directly.
        tmr.SynchronizingObject = Me
        tmr.Start()
    End Sub

    Private Sub Collect(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            ' Stopping first keeps ticks from piling up while the HTTP reads run. The 3000 ms wait
            ' begins again only after the whole pass ends.
            tmr.Stop()

            meterList.ForEach(Sub(dTag As DataTag)
                                  UpdateValues(dTag)
                              End Sub)

            Dim lvis As IEnumerable(Of ListViewItem) = From lvi As ListViewItem In _
                                                 ListView1.Items _
                                                 Where lvi.Checked

            ' Sums column 2 of the checked rows with CDbl. For example, checked values "12.5" and
            ' "3.25" plus an unchecked "7" give 15.75, shown as "Total: 15.75" after rounding to
            ' four places.
            Dim total As Double = lvis.Aggregate(0.0, Function(current As Double, lvi As ListViewItem) current + CDbl(lvi.SubItems(2).Text))

            total = Math.Round(total, 4)

            TotalLabel.Text = "Total: " & total

            tmr.Start()
        Catch ex As Exception
            ' Any exception ends the pass early, such as an unreachable station, a response with
            ' no rows, or text that CDbl cannot parse. Rows already updated keep their new values,
            ' the total is not refreshed, a message is shown, and polling resumes.
            Dim msgDisp As New MessageDisplay("Error", ex.Message, Theme.Themes.Error, ButtonType.Okay, Nothing)
            tmr.Start()
        End Try
    End Sub

    Private Sub UpdateValues(ByVal dataTag As DataTag)
        ' Makes one HTTP read per configured meter, asking for the tag group named after the
        ' meter's Display or Name value.
        For Each dr As DataRow In dataTag.SystemData.Tables(If(dataTag.IsOldFlowmeter(), "FLOWMETER", "Device")).Rows
            Dim path As Object = "http://" & dataTag.Station.HostToRead & ":" & dataTag.Station.ListenPort & "/read?tagscope=taggroup&groupname=" & dr(If(dataTag.IsOldFlowmeter(), "Display", "Name"))

            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ds.ReadXml(path)

            ' Only status 1 is used; any other status leaves the row's previous value in place.
            If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                ' The response carries the tag group as a Base64 serialised object. The wanted tag
                ' is the meter's prefix followed by "Mass Inventory", so prefix "FM1 " looks up
                ' "FM1 Mass Inventory".
                Dim tagGroup As Global.AlveZa.Components.Tags.TagGroup = CType(Global.AlveZa.Global.Functions.DeserializeFromBase64(ds.Tables("Response").Rows(0)("ObjectData")), Global.AlveZa.Components.Tags.TagGroup)
                Dim totalTag As AlveZa.Components.Tags.Tag = tagGroup.Tags.Get(dr(If(dataTag.IsOldFlowmeter(), "TagPrefix", "Prefix")).ToString & "Mass Inventory")
                QuantityUpdate(dataTag, dr(If(dataTag.IsOldFlowmeter(), "Display", "Name")).ToString, totalTag.Value.ToString)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Matches on both the DataTag reference and the meter name, since different stations or files
    ''' can reuse a name. Only the first match is updated, and nothing happens if that row has been
    ''' removed.
    ''' </summary>
    Private Sub QuantityUpdate(dataTag As DataTag, meter As String, value As String)
        For Each lvi As ListViewItem In ListView1.Items
            If lvi.Tag Is dataTag AndAlso lvi.SubItems(1).Text = meter Then
                lvi.SubItems(2).Text = value
                Exit Sub
            End If
        Next
    End Sub

#End Region


    Private Sub FlowmeterStats_Load(sender As Object, e As EventArgs) Handles Me.Load
        Init()
    End Sub

    Private Sub RemoveLineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveLineToolStripMenuItem.Click
        ' currentItem is not cleared after removal; it changes only on the next right press.
        If Not ReferenceEquals(currentItem, Nothing) Then
            ListView1.Items.Remove(currentItem)
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Dim txt As String = ""
        For Each lvi As ListViewItem In ListView1.Items
            If lvi.Checked Then
                ' Each checked row becomes its three columns joined by tabs. The trailing tab is
                ' then cut before the line break, giving "Station A", tab, "Meter 1", tab, "42.1",
                ' then CRLF.
                For n = 0 To 2
                    txt &= lvi.SubItems(n).Text & vbTab
                Next
                txt = txt.Substring(0, txt.Length - 1)
                txt &= vbCrLf
            End If
        Next
        Clipboard.SetText(txt)
    End Sub

    Private Sub RemoveSelectedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveSelectedToolStripMenuItem.Click
        ' The DataTags of removed rows stay in meterList, so their meters are still polled, but
        ' QuantityUpdate finds no row to write.
        For Each lvi As ListViewItem In Me.ListView1.Items
            If lvi.Checked Then
                ListView1.Items.Remove(lvi)
            End If
        Next
    End Sub

    Private Sub ResetSelectedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetSelectedToolStripMenuItem.Click
        For Each lvi As ListViewItem In ListView1.Items
            If lvi.Checked Then
                Dim dataTag As DataTag = lvi.Tag
                ' The row text came from this same table in Init, so Select finds the matching
                ' row. Quotes are doubled to keep the filter expression valid, turning O'Neil into
                ' 'O''Neil'.
                Dim rows As DataRow() = If(dataTag.IsOldFlowmeter(),
                    dataTag.SystemData.Tables("FLOWMETER").Select("Display='" & lvi.SubItems(1).Text.Replace("'", "''") & "'"),
                    dataTag.SystemData.Tables("Device").Select("Name='" & lvi.SubItems(1).Text.Replace("'", "''") & "'"))
                Dim tag As String = "TAGGROUP::" & rows(0)(If(dataTag.IsOldFlowmeter(), "Display", "Name")) & "::TAG::" & rows(0)(If(dataTag.IsOldFlowmeter(), "TagPrefix", "Prefix")) & "Reset Inventories"
                Dim ds As New DataSet
                ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                ' Writing true to that tag is sent as a plain request through ReadXml; the
                ' response is parsed against the schema but its status is never checked.
                Dim setpath = "http://" & dataTag.Station.HostToRead & ":" & dataTag.Station.ListenPort & "/write?writestyle=KEYPAIR&" & tag & "=true"
                ds.ReadXml(setpath)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Only right presses update currentItem, so the context menu acts on the row under the
    ''' pointer; GetItemAt returns Nothing over empty space.
    ''' </summary>
    Private Sub SetCurrentItem(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDown
        If e.Button = MouseButtons.Right Then
            currentItem = ListView1.GetItemAt(e.X, e.Y)
        End If
    End Sub
End Class
