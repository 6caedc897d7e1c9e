' Edits the environment items held in the "ENVIRONMENTITEM" table of a DataSet that the parent
' form hands in. Each row is shown as a grid item on a tab chosen by its Location column. The
' parent sets DataPath and EnvironmentDataSet first; the setter keeps a copy as the
' unsaved-changes baseline. Load then reads the lookup lists, builds the grid columns, fills the
' grids and subscribes ProcessEvent. Each grid item's Tag holds its DataRow, and the sub-item
' change handlers write edits straight back to that row. Saving checks that no sub-item is in
' error, writes the dataset only when its XML differs from the baseline, refreshes the baseline
' and raises Environment_Dataset_Accepted, which this form also handles by refilling its grids.
Imports AlveZa.[Global]
Imports AlveZa.FenbeTro.FenbeTroControls
Imports AlveZa.FenbeTro.FenbeTroControls.Serv_I_View_Subitem

Public Class AdministrationEnvironment

#Region "Global I Class Raiser Stuff"
    ''' <summary>
    ''' Raised by SaveEnvironment after a changed dataset has been written. After Load, this form's
    ''' own ProcessEvent also receives it.
    ''' </summary>
    Public Event Environment_Dataset_Accepted(ByVal sender As Object, ByVal dsEnvironment As DataSet, ByVal sDataPath As String)
    ''' <summary>
    ''' Lets outside code push a dataset and path through the same event, so every listener reloads,
    ''' including this form once Load has subscribed ProcessEvent.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsEnvironment As DataSet, ByVal sDataPath As String)
        RaiseEvent Environment_Dataset_Accepted(sender, dsEnvironment, sDataPath)
    End Sub
    ''' <summary>
    ''' Swaps in the dataset and path and refills every grid. Unlike the EnvironmentDataSet setter,
    ''' it leaves dsEnvironment_Original as it was, so the closing check compares against that
    ''' earlier baseline.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsEnvironment As DataSet, ByVal sDataPath As String)

        Me.dsEnvironment = dsEnvironment
        Me.sDataPath = sDataPath
        FillEnvironmentView()


    End Sub
#End Region

    'Just a generic form, all data sets will be set by parent form.  
    'Accept a data set like a GBM screen

    Dim dsEnvironment As DataSet
    ''' <summary>
    ''' Baseline for change detection, set by the EnvironmentDataSet setter and again after each
    ''' successful write. GetXml comparisons against it decide whether there are unsaved changes.
    ''' </summary>
    Dim dsEnvironment_Original As DataSet

    ''' <summary>
    ''' Built in InitData from IDLookups.xml. AddRowToServIView queries it with keys
    ''' "ENV::&lt;Name&gt;" and then "ENVIRONMENT::&lt;Name&gt;".
    ''' </summary>
    Dim colLookups As LookupListCollection

    'Items for editing new Items
    Private sDataPath As String = ""
    ''' <summary>
    ''' Parallel to sDataTypes: the entry at each index names the type at the same index, e.g.
    ''' "Integer" at 2 pairs with "System.Int32".
    ''' </summary>
    Private sDataTypesDisplay() As String = {"String", "Boolean", "Integer", "Date and Time", "Single"}
    ''' <summary>
    ''' The data type drop-down stores the position in this array, not the type name.
    ''' SetValidationType, ValueChanged and EditEnvironmentItem turn that position back into a name
    ''' through this array.
    ''' </summary>
    Private sDataTypes() As String = {"System.String", "System.Boolean", "System.Int32", "System.DateTime", "System.Single"}
    ''' <summary>
    ''' Holds the single table "DATATYPE" with one Display/Value row per entry of sDataTypesDisplay,
    ''' filled in InitData.
    ''' </summary>
    Private dsDataTypes As DataSet
    ''' <summary>
    ''' Keyed by Location. "Generic" maps to the designer grid sivData; AddView adds every other key
    ''' together with a new tab page.
    ''' </summary>
    Private ViewCol As Dictionary(Of String, Serv_I_View)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ViewCol = New Dictionary(Of String, Serv_I_View)
        ' "Generic" is also the fallback location for rows with no Location column or a null
        ' Location.
        ViewCol.Add("Generic", sivData)
    End Sub

    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
        End Set
    End Property
    Public Property EnvironmentDataSet() As DataSet
        Get
            Return dsEnvironment
        End Get
        Set(ByVal value As DataSet)
            dsEnvironment = value
            ' Copy duplicates both schema and rows, so later edits to dsEnvironment leave this
            ' baseline untouched.
            dsEnvironment_Original = dsEnvironment.Copy
        End Set
    End Property

    ''' <summary>
    ''' On Yes the form saves, and closing is cancelled if the dataset still differs from the
    ''' baseline. On Cancel closing stops. On No the form closes and the edits are dropped.
    ''' </summary>
    Private Sub AdministrationEnvironment_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If dsEnvironment.GetXml <> dsEnvironment_Original.GetXml Then
            Dim Result As MsgBoxResult = MsgBox("Environment information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If Result = MsgBoxResult.Yes Then
                SaveEnvironment()
                ' SaveEnvironment refreshes the baseline only after a successful write, so a
                ' remaining difference means validation refused the save or the write failed.
                If dsEnvironment.GetXml <> dsEnvironment_Original.GetXml Then e.Cancel = True
            ElseIf Result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub AdministrationEnvironment_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        ' InitData must run before any fill, because AddRowToServIView needs colLookups and
        ' dsDataTypes. SetServIView must add the columns to sivData before rows are added.
        InitData()
        SetServIView()
        ' Does nothing if the parent has not set EnvironmentDataSet yet.
        FillEnvironmentView()
        ' Subscribed after the first fill, so each later save or RaiseDatasetEvent call refreshes
        ' the grids.
        AddHandler Environment_Dataset_Accepted, AddressOf ProcessEvent


    End Sub
    ''' <summary>
    ''' Reads files under sDataPath, so DataPath must be set before Load. File names are appended to
    ''' it directly, so the path is expected to end with a separator.
    ''' </summary>
    Public Sub InitData()

        'Set up Lookup Collection
        Dim dsTEMP As New DataSet
        ' Loading the schema first gives the tables and typed columns for ROOT/LOOKUPLIST with its
        ' UNKNOWNSTATE, SOURCE and ITEM elements, even when no file exists yet.
        dsTEMP.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
            "  <xs:element name=""ROOT"">" & _
            "    <xs:complexType>" & _
            "      <xs:sequence>" & _
            "        <xs:element name=""LOOKUPLIST"">" & _
            "          <xs:complexType>" & _
            "            <xs:sequence>" & _
            "              <xs:element name=""UNKNOWNSTATE"">" & _
            "                <xs:complexType>" & _
            "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
            "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
            "                </xs:complexType>" & _
            "              </xs:element>" & _
            "              <xs:element name=""SOURCE"">" & _
            "                <xs:complexType>" & _
            "                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />" & _
            "                </xs:complexType>" & _
            "              </xs:element>" & _
            "              <xs:element maxOccurs=""unbounded"" name=""ITEM"">" & _
            "                <xs:complexType>" & _
            "                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />" & _
            "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" & _
            "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
            "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
            "                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />" & _
            "                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />" & _
            "                </xs:complexType>" & _
            "              </xs:element>" & _
            "            </xs:sequence>" & _
            "            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />" & _
            "          </xs:complexType>" & _
            "        </xs:element>" & _
            "      </xs:sequence>" & _
            "    </xs:complexType>" & _
            "  </xs:element></xs:schema>"))
        If System.IO.File.Exists(sDataPath & "IDLookups.xml") Then
            dsTEMP.ReadXml(sDataPath & "IDLookups.xml")
        Else
            ' When the file is missing, the empty schema-shaped dataset is written out, so later
            ' runs find a file to read.
            dsTEMP.WriteXml(sDataPath & "IDLookups.xml")
        End If

        ' The filter array passed is {"ENV"}; the keys used for later queries start with "ENV::"
        ' or "ENVIRONMENT::".
        colLookups = Functions.CompileLookupListCollectionFromDataset(dsTEMP, New String() {"ENV"})

        dsDataTypes = New DataSet
        dsDataTypes.Tables.Add("DATATYPE")
        dsDataTypes.Tables("DATATYPE").Columns.Add("Display")
        ' Value is typed Integer to match the integer index that AddRowToServIView passes as the
        ' selected value.
        dsDataTypes.Tables("DATATYPE").Columns.Add("Value").DataType = GetType(Integer)
        Dim drADD As DataRow = Nothing
        ' Each row's Value is its array position, e.g. the "Single" row gets 4 and maps back to
        ' sDataTypes(4) = "System.Single".
        For count As Integer = 0 To sDataTypes.Length - 1
            drADD = dsDataTypes.Tables("DATATYPE").NewRow
            drADD("Display") = sDataTypesDisplay(count)
            drADD("Value") = count
            dsDataTypes.Tables("DATATYPE").Rows.Add(drADD)
        Next
    End Sub
    ''' <summary>
    ''' Adds six columns in a fixed order. The sub-item indexes used throughout the form (0 Display,
    ''' 1 Value, 2 Name, 3 Data Type, 4 Min, 5 Max) depend on this order. With no argument it
    ''' configures sivData.
    ''' </summary>
    Private Sub SetServIView(Optional ByRef SpecificSIV As Serv_I_View = Nothing)
        Dim SIV As Serv_I_View
        If SpecificSIV Is Nothing Then
            SIV = sivData
        Else
            SIV = SpecificSIV
        End If

        'Description
        Dim sivcADD As New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 265
        sivcADD.Text = "Description"
        SIV.Columns.Add(sivcADD)

        'Value
        sivcADD = New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 255
        sivcADD.Text = "Value"
        SIV.Columns.Add(sivcADD)

        'Name
        sivcADD = New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 141
        sivcADD.Text = "Name"
        SIV.Columns.Add(sivcADD)

        'Data Type
        sivcADD = New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 186
        sivcADD.Text = "Data Type"
        SIV.Columns.Add(sivcADD)

        'Min Value
        sivcADD = New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 100
        sivcADD.Text = "Min Value"
        SIV.Columns.Add(sivcADD)


        'Max Value
        sivcADD = New Serv_I_View_Column
        sivcADD.Height = 20
        sivcADD.Width = 100
        sivcADD.Text = "Max Value"
        SIV.Columns.Add(sivcADD)


        ' Leaves a freshly configured grid empty, ready for AddRowToServIView.
        SIV.Items.Clear()

    End Sub
    ''' <summary>
    ''' Clears every grid and re-adds every row, so all items and their DataRow tags are rebuilt.
    ''' Tabs whose location no longer has rows stay, but empty.
    ''' </summary>
    Private Sub FillEnvironmentView()

        If dsEnvironment IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, Serv_I_View) In ViewCol

                kvp.Value.Items.Clear()
            Next
            ' The table "ENVIRONMENTITEM" must exist in the dataset.
            For i = 0 To dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Count - 1
                AddRowToServIView(dsEnvironment.Tables("ENVIRONMENTITEM").Rows(i))
            Next

            'Mark Them all good
            For Each kvp As KeyValuePair(Of String, Serv_I_View) In ViewCol

                kvp.Value.ValidateAll()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds one grid item per row, adding sub-items in column order so that indexes 0 to 5 line
    ''' up. Min and Max sub-items are added only when the table has those columns, so an item can
    ''' have as few as four sub-items.
    ''' </summary>
    Private Sub AddRowToServIView(ByVal drEnvironment As DataRow)
        Dim sData As String = drEnvironment("Value").ToString
        Dim ItemLocation As String = "Generic"
        ' A Location names a tab. An unseen location creates its tab on first use.
        If drEnvironment.Table.Columns.Contains("Location") AndAlso Not IsDBNull(drEnvironment("Location")) Then
            ItemLocation = CType(drEnvironment("Location"), String)
        End If

        If Not ViewCol.ContainsKey(ItemLocation) Then
            AddView(ItemLocation)
        End If

        'Add Item to proper SivView
        Dim siviADD As Serv_I_View_Item = CType(ViewCol(ItemLocation).Items.Add(drEnvironment("Display")), Serv_I_View_Item)
        With siviADD
            .Tag = drEnvironment
            .SubItems(0).HorizontalAligmnent = HorizontalAlignment.Left
            .SubItems(0).ForeColor = Color.Black
            .SubItems(0).BackColor = Color.Beige
            .SubItems(0).ReadOnly = True

            'Value Field
            Dim sEnvValue As String = "ENV::" & drEnvironment("Name")
            Dim sEnvLocationValue As String = "ENVIRONMENT::" & drEnvironment("Name")
            ' For a row named "Port", "ENV::Port" is tried first and "ENVIRONMENT::Port" only if
            ' the first key finds nothing.
            Dim sLInfo As LookupSource = colLookups.LookupSource(sEnvValue)
            If sLInfo Is Nothing Then
                sLInfo = colLookups.LookupSource(sEnvLocationValue)
            End If
            ' Rows with no lookup source that are not Boolean get either an enum list or a
            ' free-text cell.
            If sLInfo Is Nothing AndAlso Not drEnvironment("DataType") = "System.Boolean" Then

                'Determine if Enum
                Dim itemType As Type = Type.GetType(drEnvironment("DataType"))
                If itemType IsNot Nothing AndAlso itemType.IsEnum Then

                    Dim enumValues As Array = itemType.GetEnumValues()
                    Dim dtEnumTable As New DataTable
                    dtEnumTable.Columns.Add("Display")
                    dtEnumTable.Columns.Add("Value").DataType = GetType(Integer)

                    ' Each enum member becomes a row holding its description and value. The stored
                    ' Value text is converted to Integer to preselect the matching member.
                    For Each enumValue In enumValues

                        Dim drAdd As DataRow = dtEnumTable.NewRow
                        drAdd("Display") = Functions.GetEnumDescription(enumValue)
                        drAdd("Value") = enumValue
                        dtEnumTable.Rows.Add(drAdd)

                    Next
                    .SubItems.Add(dtEnumTable.Select, "Value", "Display", CType(sData, Integer), siviADD)
                Else

                    ' A free-text cell checked against the row's declared type.
                    .SubItems.Add(sData, siviADD)
                    .SubItems(1).ValidationType = Type.GetType(drEnvironment("DataType"))

                    .SubItems(1).ReadOnly = False
                End If
                ' Both branches route Value edits to ValueChanged, which applies the range check.
                AddHandler .SubItems(1).SubItemChanged, AddressOf ValueChanged

            Else
                'Use the first field, which is sLInfo
                If Type.GetType(drEnvironment("DataType")) Is GetType(Boolean) Then
                    Dim dtTable As New DataTable
                    dtTable.Columns.Add("Display")

                    dtTable.Columns.Add("Value").DataType = GetType(Integer)
                    Dim drTrue As DataRow = dtTable.NewRow
                    drTrue("Display") = "True"
                    ' -1 is Visual Basic's integer form of True, so CInt(bMatch) and If(bMatch,
                    ' -1, 0) both land on the right row.
                    drTrue("Value") = 1 * -1
                    dtTable.Rows.Add(drTrue)

                    Dim drFalse As DataRow = dtTable.NewRow
                    drFalse("Display") = "False"
                    drFalse("Value") = 0
                    dtTable.Rows.Add(drFalse)

                    Dim bMatch As Boolean = False
                    ' A numeric stored value counts as True when its absolute value is 1. For
                    ' example "-1" gives Abs = 1, then True, then CInt(True) = -1, which selects
                    ' "True"; "0" selects "False".
                    If IsNumeric(drEnvironment("Value")) Then
                        If Math.Abs(Integer.Parse(drEnvironment("Value").ToString)) = 1 Then
                            bMatch = True
                        End If
                        .SubItems.Add(dtTable.Select, "Value", "Display", CInt(bMatch), siviADD)
                    Else
                        ' Text such as "True" converts directly. Text that cannot be converted
                        ' leaves bMatch False, which selects "False".
                        Try
                            bMatch = CType(drEnvironment("Value"), Boolean)
                        Catch ex As Exception

                        End Try

                        .SubItems.Add(dtTable.Select, "Value", "Display", If(bMatch, -1, 0), siviADD)

                    End If

                Else
                    ' The stored Value must convert to Integer to become the selected lookup
                    ' entry.
                    .SubItems.Add(colLookups.LookupListFor(sLInfo.Source), CType(drEnvironment("Value"), Integer), siviADD)
                End If

                AddHandler .SubItems(1).SubItemChanged, AddressOf ValueChanged
            End If

            ' The Value cell is editable on every branch.
            .SubItems(1).ReadOnly = False

            .SubItems.Add(drEnvironment("Name"), siviADD)
            .SubItems(2).ValidationType = GetType(String)
            ' Names listed in CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS are locked and shaded, so
            ' those items keep their identity. The same list blocks their deletion in
            ' cmdDelete_Click.
            .SubItems(2).ReadOnly = Array.IndexOf(CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, drEnvironment("Name")) > -1
            If .SubItems(2).ReadOnly Then
                .SubItems(2).BackColor = Color.Beige
            End If
            AddHandler .SubItems(2).SubItemChanged, AddressOf NameChanged

            'Data Type Field
            Dim drDataTypes As DataRow() = dsDataTypes.Tables("DATATYPE").Select
            'Add sensitivity for new types (if not in available types, and already set to current data type

            Dim sDataType As String = drEnvironment("DataType").ToString
            ' A type outside the five known names is shown as raw read-only text, so the drop-down
            ' can never map it to a wrong index.
            If Not sDataTypes.Contains(sDataType) Then
                .SubItems.Add(sDataType, siviADD)
                .SubItems(3).ReadOnly = True
                If .SubItems(3).ReadOnly Then
                    .SubItems(3).BackColor = Color.Beige
                End If
            Else
                .SubItems.Add(drDataTypes, "Value", "Display", Array.IndexOf(sDataTypes, sDataType), siviADD)
                ' Required items also cannot change their data type.
                .SubItems(3).ReadOnly = Array.IndexOf(CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, drEnvironment("Name")) > -1

            End If
            ' Type changes go to SetValidationType, which can rebuild every grid.
            AddHandler .SubItems(3).SubItemChanged, AddressOf SetValidationType

            'Min Range Validation
            If drEnvironment.Table.Columns.Contains("RangeValidationMin") Then
                ' The bound is kept as text with a String validation type. Numeric checking
                ' against the row's type happens in RangeValidationMinChanged.
                If Not IsDBNull(drEnvironment("RangeValidationMin")) Then
                    .SubItems.Add(CType(drEnvironment("RangeValidationMin"), String), siviADD)
                Else
                    .SubItems.Add("", siviADD)
                End If
                .SubItems(4).ValidationType = GetType(String)

                'Only two types allowed to have min and max values
                Select Case (drEnvironment("DataType"))
                    Case "System.Int32", "System.Single"
                        .SubItems(4).ReadOnly = False
                    Case Else
                        .SubItems(4).ReadOnly = True
                        .SubItems(4).BackColor = Color.Beige
                End Select

                AddHandler .SubItems(4).SubItemChanged, AddressOf RangeValidationMinChanged
            End If
            'Max Range Validation
            If drEnvironment.Table.Columns.Contains("RangeValidationMax") Then
                ' Mirrors the Min handling for the Max bound at sub-item 5.
                If Not IsDBNull(drEnvironment("RangeValidationMax")) Then
                    .SubItems.Add(CType(drEnvironment("RangeValidationMax"), String), siviADD)
                Else
                    .SubItems.Add("", siviADD)
                End If
                .SubItems(5).ValidationType = GetType(String)

                'Only two types allowed to have min and max values
                Select Case (drEnvironment("DataType"))
                    Case "System.Int32", "System.Single"
                        .SubItems(5).ReadOnly = False
                    Case Else
                        .SubItems(5).ReadOnly = True
                        .SubItems(5).BackColor = Color.Beige
                End Select

                AddHandler .SubItems(5).SubItemChanged, AddressOf RangeValidationMaxChanged
            End If

        End With
    End Sub

    ''' <summary>
    ''' The new grid copies sivData's anchor, location and size, gets the same six columns, and is
    ''' registered under the tab's text, which equals the location name.
    ''' </summary>
    Private Sub AddView(ByVal ItemLocation As String)
        If Not ViewCol.ContainsKey(ItemLocation) Then
            Dim tp As New TabPage
            tp.Text = ItemLocation
            TabControl1.TabPages.Add(tp)
            Dim SIV As New Serv_I_View
            SIV.Anchor = sivData.Anchor
            SIV.Location = sivData.Location
            SIV.Size = sivData.Size
            SetServIView(SIV)
            tp.Controls.Add(SIV)
            ViewCol.Add(ItemLocation, SIV)
        End If
    End Sub

    '-----------------------------------------------------------
    'Cell Editing Methods
    'Note:  Handling is implied when using AddHandler above.

    Private Sub ValueChanged(ByVal si As Serv_I_View_Subitem)

        ' The range check runs only when both range columns exist and both bound cells hold text.
        ' In every other case the typed text is written to the row unchecked.
        If si.Parent IsNot Nothing AndAlso si.Parent.Tag IsNot Nothing AndAlso _
                            si.Parent.Tag.Table.Columns.Contains("RangeValidationMin") AndAlso _
                            si.Parent.Tag.Table.Columns.Contains("RangeValidationMax") AndAlso _
                            si.Parent.SubItems IsNot Nothing AndAlso _
                            si.Parent.SubItems(4) IsNot Nothing AndAlso _
                            si.Parent.SubItems(5) IsNot Nothing AndAlso _
                            Not String.IsNullOrEmpty(si.Parent.SubItems(4).Text) AndAlso _
                            Not String.IsNullOrEmpty(si.Parent.SubItems(5).Text) Then
            ' Sub-item 3 holds the drop-down index as text, which is converted to an index into
            ' sDataTypes, e.g. "2" gives "System.Int32".
            Select Case sDataTypes(si.Parent.SubItems(3).Text)
                Case "System.Int32", "System.Single"

                    Try
                        ' For an Int32 row with Min "1", Max "10" and value "12", 12 > 10 marks
                        ' the cell in error and the row keeps its previous Value. Only in-range
                        ' text is written back.
                        Dim tcCONVERT As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(Type.GetType(sDataTypes(si.Parent.SubItems(3).Text)))
                        Dim rTest As Double = 0
                        If tcCONVERT.IsValid(si.Text) Then
                            Dim oMinValue As Object = tcCONVERT.ConvertFromString(si.Parent.SubItems(4).Text)
                            Dim oMaxValue As Object = tcCONVERT.ConvertFromString(si.Parent.SubItems(5).Text)
                            rTest = tcCONVERT.ConvertFromString(si.Text)
                            If rTest < oMinValue OrElse rTest > oMaxValue Then
                                si.InError = True
                            Else
                                si.InError = False
                                CType(si.Parent.Tag, DataRow)("Value") = si.Text
                            End If
                        Else
                            si.InError = True
                        End If
                    Catch ex As Exception
                        ' Any conversion failure, for a bound or the value, marks the cell in
                        ' error instead of throwing.
                        si.InError = True
                    End Try

                ' Types without range support accept the text as it stands.
                Case Else
                    si.InError = False
                    CType(si.Parent.Tag, DataRow)("Value") = si.Text
            End Select
        Else
            si.InError = False
            CType(si.Parent.Tag, DataRow)("Value") = si.Text
        End If

    End Sub
    Private Sub NameChanged(ByVal si As Serv_I_View_Subitem)
        ' Writes the typed name straight to the row. The lookup keys used when building rows are
        ' derived from it.
        CType(si.Parent.Tag, DataRow)("Name") = si.Text
    End Sub
    ''' <summary>
    ''' Empty text clears the bound. Invalid text marks the cell and leaves the row's old bound in
    ''' place. Afterwards the Value cell is rechecked, with any failure ignored.
    ''' </summary>
    Private Sub RangeValidationMinChanged(ByVal si As Serv_I_View_Subitem)
        Dim dr As DataRow = CType(si.Parent.Tag, DataRow)
        If String.IsNullOrEmpty(si.Text) Then
            dr("RangeValidationMin") = Nothing
        Else
            Dim tcCONVERT As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(Type.GetType(dr("DataType")))
            If tcCONVERT.IsValid(si.Text) Then
                dr("RangeValidationMin") = si.Text
                si.InError = False
            Else
                si.InError = True
            End If
        End If
        Try
            ' ValueChanged reads the bounds from the cell texts, not from the row, so the new text
            ' applies even when it was rejected for the row.
            ValueChanged(si.Parent.SubItems(1))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirrors RangeValidationMinChanged for the upper bound.
    ''' </summary>
    Private Sub RangeValidationMaxChanged(ByVal si As Serv_I_View_Subitem)
        Dim dr As DataRow = CType(si.Parent.Tag, DataRow)
        If String.IsNullOrEmpty(si.Text) Then
            dr("RangeValidationMax") = Nothing
        Else
            Dim tcCONVERT As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(Type.GetType(dr("DataType")))
            If tcCONVERT.IsValid(si.Text) Then
                dr("RangeValidationMax") = si.Text
                si.InError = False
            Else
                si.InError = True
            End If
        End If

        Try
            ValueChanged(si.Parent.SubItems(1))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Finds the grid item that owns the changed Data Type cell. It then either rebuilds all grids
    ''' or only updates the Value cell's validation type, and finally resets which range cells are
    ''' editable. j - 2 is the Value cell, since the Data Type cell sits at index 3.
    ''' </summary>
    Private Sub SetValidationType(ByVal si As Serv_I_View_Subitem)
        ' The grid is chosen from the row's Location, the same way AddRowToServIView chose it.
        Dim SIV As Serv_I_View = GetRelevantSIV(si.Parent.Tag)
        For i As Integer = 0 To SIV.Items.Count - 1
            For j As Integer = 0 To SIV.Items(i).SubItems.Count - 1
                If SIV.Items(i).SubItems(j) Is si Then
                    Dim sEnvValue As String = "ENV" & "::" & CType(SIV.Items(i).Tag, DataRow)("Name").ToString
                    ' si.Text holds the drop-down index, e.g. "4" gives "System.Single".
                    Dim sDataType As String = sDataTypes(Integer.Parse(si.Text))
                    Dim dr As DataRow = CType(si.Parent.Tag, DataRow)
                    Dim bChanged As Boolean = False

                    ' The Value cell is rebuilt when a lookup exists, when the new type is
                    ' Boolean, when the cell is currently a list rather than plain text, or when
                    ' the type really changed. Only an unchanged type on a plain-text cell skips
                    ' the rebuild.
                    If colLookups.LookupSource(sEnvValue) Is Nothing AndAlso _
                        sDataTypes(si.Text) <> "System.Boolean" Then
                        If Not SIV.Items(i).SubItems(j - 2).DisplayType = Serv_I_View_DisplayType.PlainText Then
                            bChanged = True
                        Else
                            If dr("DataType") = sDataType Then
                                bChanged = False
                            Else
                                bChanged = True
                            End If
                        End If
                    Else
                        bChanged = True
                    End If

                    If bChanged = True Then
                        ' Writes the new type to the row and rebuilds every grid from the dataset.
                        ' Index i then points at the rebuilt item, assuming the refill keeps row
                        ' order within the grid.
                        CType(SIV.Items(i).Tag, DataRow)("DataType") = sDataTypes(si.Text)
                        SIV.Items.Clear()
                        FillEnvironmentView()
                        ' Appending and stripping "~~~" leaves the text unchanged; it only assigns
                        ' it again.
                        SIV.Items(i).SubItems(j - 2).Text &= "~~~"
                        SIV.Items(i).SubItems(j - 2).Text = Replace(SIV.Items(i).SubItems(j - 2).Text, "~~~", "")
                    Else
                        If SIV.Items(i).SubItems(j - 2).DisplayType = Serv_I_View_DisplayType.PlainText Then
                            SIV.Items(i).SubItems(j - 2).ValidationType = Type.GetType(sDataTypes(si.Text))
                            SIV.Items(i).SubItems(j - 2).Text &= "~~~"
                            SIV.Items(i).SubItems(j - 2).Text = Replace(SIV.Items(i).SubItems(j - 2).Text, "~~~", "")

                        Else
                            MsgBox("Change lookup type, tricky")
                        End If
                    End If

                    ' Reapplies the range rules for the new type. Cells that become editable are
                    ' turned back to White.
                    If SIV.Items(i).Tag.Table.Columns.Contains("RangeValidationMin") Then
                        Select Case sDataTypes(si.Text)
                            Case "System.Int32", "System.Single"
                                SIV.Items(i).SubItems(4).ReadOnly = False
                                SIV.Items(i).SubItems(4).BackColor = Color.White
                            Case Else
                                SIV.Items(i).SubItems(4).ReadOnly = True
                                SIV.Items(i).SubItems(4).BackColor = Color.Beige
                        End Select
                    End If

                    If SIV.Items(i).Tag.Table.Columns.Contains("RangeValidationMax") Then
                        Select Case sDataTypes(si.Text)
                            Case "System.Int32", "System.Single"
                                SIV.Items(i).SubItems(5).ReadOnly = False
                                SIV.Items(i).SubItems(5).BackColor = Color.White
                            Case Else
                                SIV.Items(i).SubItems(5).ReadOnly = True
                                SIV.Items(i).SubItems(5).BackColor = Color.Beige
                        End Select
                    End If


                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the same Location fallback as AddRowToServIView, creating the view if it is missing.
    ''' </summary>
    Private Function GetRelevantSIV(ByVal itemRow As DataRow) As Serv_I_View
        Dim ItemLocation As String = "Generic"
        If itemRow.Table.Columns.Contains("Location") AndAlso Not IsDBNull(itemRow("Location")) Then
            ItemLocation = CType(itemRow("Location"), String)
        End If
        If Not ViewCol.ContainsKey(ItemLocation) Then
            AddView(ItemLocation)
        End If
        Return ViewCol.Item(ItemLocation)
    End Function

    'End of Edit Methods
    '-----------------------------------------------------------

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNew.Click
        ' The row comes from the table's NewRow but is not added to the table yet. It is added
        ' only when the dialog reports acceptance to EditEnvironmentItem.
        Dim deiNew As New DetailEnvironmentItem
        AddHandler deiNew.EnvironmentItemAccepted, AddressOf EditEnvironmentItem
        Dim drNEW As DataRow = dsEnvironment.Tables("ENVIRONMENTITEM").NewRow
        drNEW("Name") = "NewEnvItem"
        drNEW("Display") = "New Environment Item"
        drNEW("Value") = "NEW"
        drNEW("DataType") = "System.String"
        drNEW("Location") = "Generic"
        ' Current location keys are passed so the dialog can offer the existing tabs.
        deiNew.DisplayDialog(drNEW, sDataTypes, sDataTypesDisplay, colLookups, New List(Of String)(ViewCol.Keys))


    End Sub
    ''' <summary>
    ''' Closes the dialog and looks for the grid item whose Tag is this same DataRow, by reference.
    ''' A row with no item is new: it is added to the table and the grid. An existing item only has
    ''' its first four cell texts updated and stays in its current grid.
    ''' </summary>
    Private Sub EditEnvironmentItem(ByVal sender As Object, ByVal dr As Data.DataRow)
        CType(sender, DetailEnvironmentItem).Close()

        'Find Item (Get SIVItem if it exists
        Dim siviRES As Serv_I_View_Item = Nothing
        For Each kvp As KeyValuePair(Of String, Serv_I_View) In ViewCol

            For Each ssiRES As Serv_I_View_Item In kvp.Value.Items
                If CType(ssiRES.Tag, DataRow) Is dr Then
                    siviRES = ssiRES
                    Exit For
                End If
            Next
        Next

        If siviRES Is Nothing Then
            dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Add(dr)
            AddRowToServIView(dr)
        Else
            siviRES.SubItems(0).Text = dr("Display")
            siviRES.SubItems(1).Text = dr("Value")
            siviRES.SubItems(2).Text = dr("Name")
            ' A known type is shown as its index, e.g. "System.Boolean" becomes "1". An unknown
            ' type is shown by its raw name.
            siviRES.SubItems(3).Text = If(sDataTypes.Contains(dr("DataType").ToString), Array.IndexOf(sDataTypes, dr("DataType").ToString).ToString, dr("DataType").ToString)

        End If


    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        SaveEnvironment()
    End Sub
    ''' <summary>
    ''' Returns False at the first in-error sub-item in any grid, and True when none is found,
    ''' including when there are no items at all.
    ''' </summary>
    Private Function AllEntriesValid() As Boolean
        AllEntriesValid = True
        For Each kvp As KeyValuePair(Of String, Serv_I_View) In ViewCol

            For i As Integer = 0 To kvp.Value.Items.Count - 1
                For j As Integer = 0 To kvp.Value.Items(i).SubItems.Count - 1
                    If kvp.Value.Items(i).SubItems(j).InError Then
                        Return False
                    End If
                Next
            Next
        Next

    End Function
    ''' <summary>
    ''' Writes only when the dataset's XML differs from the baseline. A write failure shows the
    ''' message and leaves the baseline unchanged, so the form still counts as changed.
    ''' </summary>
    Private Sub SaveEnvironment()

        If AllEntriesValid() Then

            Dim GenerateEnvironmentEDD As Boolean = False

            If dsEnvironment.GetXml <> dsEnvironment_Original.GetXml Then
                GenerateEnvironmentEDD = True
                Try
                    ' Both the current dataset and the baseline are passed to the write.
                    Functions.WriteDatasetWithBackup(sDataPath, "Environment.xml", dsEnvironment, dsEnvironment_Original)



                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Circuit Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                ' The baseline is refreshed only after the write succeeds.
                dsEnvironment_Original = dsEnvironment.Copy
            End If

            If GenerateEnvironmentEDD Then
                ' The event also drives this form's ProcessEvent, which refills the grids from the
                ' saved dataset.
                RaiseEvent Environment_Dataset_Accepted(Me, dsEnvironment, sDataPath)
            End If

        Else
            MsgBox("Please correct all fields in red.", vbExclamation, "Validation Error")

        End If

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        ' Assumes the first control on the selected tab is its grid, as AddView and the designer
        ' tab arrange.
        Dim sivCurrent As Serv_I_View = CType(Me.TabControl1.SelectedTab.Controls(0), Serv_I_View)

        If sivCurrent.SelectedItems.Count > 0 Then
            'Check if Required, if so, give an easy to understand explanation and give up on deletion;
            For index As Integer = 0 To sivCurrent.SelectedItems.Count - 1
                ' A single required item in the selection cancels the whole deletion before
                ' anything is removed.
                If Array.IndexOf(CalveVelItem.REQUIRED_ENVIRONMENT_ITEMS, CType(sivCurrent.SelectedItems(index).Tag, DataRow)("Name")) > -1 Then
                    MsgBox("There are Required Environment Items selected (including '" & CType(sivCurrent.SelectedItems(index).Tag, DataRow)("Display") & "'." & _
                           "  Please de-select these items to continue.", MsgBoxStyle.Exclamation, "Required Items cannot be Deleted")
                    Exit Sub
                End If
            Next


            ' Walks from the last selection down, so lower indexes still point at the same
            ' selections if removing items shrinks SelectedItems.
            For index As Integer = sivCurrent.SelectedItems.Count - 1 To 0 Step -1
                dsEnvironment.Tables("ENVIRONMENTITEM").Rows.Remove(CType(sivCurrent.SelectedItems(index).Tag, DataRow))

                ' The position in Items is looked up because it differs from the position in
                ' SelectedItems.
                Dim iIndex As Integer = sivCurrent.Items.IndexOf(sivCurrent.SelectedItems(index))

                sivCurrent.Items.RemoveAt(iIndex)


            Next

        End If
        ' The Generic grid is always kept. Any other grid left empty is removed along with its tab
        ' and its ViewCol key, which matches the tab text set in AddView. This runs even when
        ' nothing was selected.
        If Not sivCurrent Is sivData AndAlso sivCurrent.Items.Count <= 0 Then
            ViewCol.Remove(Me.TabControl1.SelectedTab.Text)
            Me.TabControl1.TabPages.Remove(Me.TabControl1.SelectedTab)
            sivCurrent.Dispose()

        End If

    End Sub
End Class
