' Edits the option codes of one model and the effects of each code, reading its configuration over
' HTTP from a host and port. LoadData reads four XML files into DataSets with fixed schemas and
' builds ValidFields, the fields an effect may target. LoadOptions fills the list from the model's
' OPTION rows, and the selection handler shows one OptionCodeEffectPanel per EFFECT row, stacked
' down EffectDisplayPanel. A second copy of the option codes is the saved baseline: CheckForSave
' compares the XML of both before the selection changes or the form closes. PushUpdateToEngine
' writes the edits back and refreshes that baseline when the write succeeds.
Imports AlveZa
Imports AlveZa.Global

Public Class OptionCodeDesignerForm

    'Goals
    '-------------------------------
    '-Create form for editing Option Code Data
    'What data is available
    '-------------------
    'Model
    'Being passed into the form directly
    'Table
    'Being passed into the form directly
    'Recipe
    'Table Version of Recipe Data is used
    'IDLookups
    'Option Codes


    Class RecipeFieldInfo
        Public Property Source As String
        ''' <summary>
        ''' True only when exactly one lookup SOURCE exists for the field; Lookups then holds its
        ''' items.
        ''' </summary>
        Public Property IsCombo As Boolean
        Public Property Display As String
        Public Property Type As String
        ''' <summary>
        ''' Maps each lookup item's value to its display text. It is read-only and starts empty, so
        ''' it is filled by adding entries, never by assigning a new dictionary.
        ''' </summary>
        Public ReadOnly Property Lookups As New Dictionary(Of String, String)
    End Class

    ''' <summary>
    ''' The model number passed to the constructor; it selects the MODEL row and appears in the
    ''' labels.
    ''' </summary>
    Private WorkingModel As String
    ''' <summary>
    ''' The code and OPTION_Id of the code whose effects are shown. The selection handler sets both,
    ''' and a rename updates the code.
    ''' </summary>
    Private WorkingOptionCode As String
    Private WorkingOption_ID As String
    ''' <summary>
    ''' The MODEL_Id of WorkingModel's row, set by LoadOptions and used to filter and create OPTION
    ''' rows.
    ''' </summary>
    Private WorkingModel_ID As String

    ''' <summary>
    ''' The table name that selects both the recipes (by SourceTable) and the Table row (by Name) in
    ''' LoadData.
    ''' </summary>
    Private SourceTable As String

    Private dsTable As New DataSet
    Private dsRecipe As New DataSet
    Private dsIDLookups As New DataSet
    ''' <summary>
    ''' The working copy of the option codes, which every edit changes.
    ''' </summary>
    Private dsOptionCodes As New DataSet
    ''' <summary>
    ''' Baseline read from the same file as dsOptionCodes. It changes only after a successful save,
    ''' so comparing the XML of the two shows whether there are unsaved edits.
    ''' </summary>
    Private dsOriginalOptionCodes As New DataSet

    ''' <summary>
    ''' Host and port for both the HTTP reads and the engine write. The empty and zero defaults
    ''' apply only to the designer constructor.
    ''' </summary>
    Private DSEHost As String = ""
    Private DSEPort As Integer = 0

    ''' <summary>
    ''' Rebuilt by each successful LoadData and handed to every effect panel through SetValidFields.
    ''' </summary>
    Private ValidFields As New List(Of RecipeFieldInfo)

    ''' <summary>
    ''' Private, so code outside the form must use the constructor that takes a model, table, host
    ''' and port.
    ''' </summary>
    Private Sub New()

        'THIS IS A DESIGNER CALL ONLY
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Runs LoadData inside the constructor, so every network read finishes before the form can be
    ''' shown.
    ''' </summary>
    Public Sub New(sModel As String, sSourceTable As String, sHost As String, sPort As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        WorkingModel = sModel
        ' SourceTable, DSEHost and DSEPort must be set before LoadData, which builds its URIs and
        ' filters from them.
        SourceTable = sSourceTable
        DSEHost = sHost
        DSEPort = sPort

        OptionCodeModelLabel.Text = "Option Codes for Model: " + WorkingModel
        Text = "Option Codes for Model: " + WorkingModel
        LoadData()

    End Sub


    ''' <summary>
    ''' Loads every DataSet and builds ValidFields. Any failed read leaves the list empty and shows
    ''' a single message. Any other error is caught by the outer Catch and reported along with its
    ''' stack trace.
    ''' </summary>
    Private Sub LoadData()
        Try

            ' All four file URIs share this base, which is built from the host and the port plus a
            ' fixed path token.
            Dim BaseURI As String = "http://" & DSEHost & ":" & DSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
            Dim idLookupURI As String = BaseURI + "IDLookups.xml"
            Dim tableURI As String = BaseURI + "Table.xml"
            Dim recipeURI As String = BaseURI + "Recipe.xml"
            Dim optionCodeURI As String = BaseURI + "OptionCodes.xml"

            ' Cleared by any failed read below. Each read has its own Try, so one failure does not
            ' stop the other files from loading.
            Dim retrieved As Boolean = True


            'Specific Read For Recipe as we want IgnoreSchema so, not to upgrade tables.
            dsRecipe.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & ControlChars.NewLine _
& "            <xs:selector xpath="".//RECIPE"" />" & ControlChars.NewLine _
& "            <xs:field xpath=""Name"" />" & ControlChars.NewLine _
& "            </xs:unique>  </xs:element></xs:schema>"))
            ' The schema must be loaded before ReadXml. It gives the nested elements fixed column
            ' types and the parent-id columns, such as RECIPE_Id, that the Select filters below
            ' rely on.
            Try
                dsRecipe.ReadXml(recipeURI)
            Catch ex As Exception
                retrieved = False
            End Try

            ' Loading this schema creates the SOURCE and ITEM tables, both linked to LOOKUPLIST
            ' through LOOKUPLIST_Id, which the field lookups below search.
            dsIDLookups.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            Try
                dsIDLookups.ReadXml(idLookupURI)
            Catch ex As Exception
                retrieved = False
            End Try

            ' Loading this schema creates the Table, KeyField and Field tables. Field rows point
            ' back to their table through Table_Id.
            dsTable.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & ControlChars.NewLine _
& "              <xs:selector xpath="".//Table"" />" & ControlChars.NewLine _
& "              <xs:field xpath=""Name"" />" & ControlChars.NewLine _
& "              </xs:unique> </xs:element></xs:schema>"))
            Try
                dsTable.ReadXml(tableURI)
            Catch ex As Exception
                retrieved = False
            End Try

            ' Loading this schema nests EFFECT in OPTION in MODEL, which gives the MODEL_Id and
            ' OPTION_Id columns that LoadOptions, the selection handler and AddEffectButton_Click
            ' filter on.
            dsOptionCodes.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))
            Try
                dsOptionCodes.ReadXml(optionCodeURI)
            Catch ex As Exception
                retrieved = False
            End Try
            ' A separate read of the same URI, so the baseline shares no rows with the working
            ' copy and starts with identical XML.
            dsOriginalOptionCodes.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))
            Try
                dsOriginalOptionCodes.ReadXml(optionCodeURI)
            Catch ex As Exception
                retrieved = False
            End Try


            ' Removes any effect panels before the field list and the option codes are rebuilt.
            ClearEffectRows()

            If retrieved Then
                ' Cleared first so that a repeated load does not append a second copy of each
                ' field.
                ValidFields.Clear()

                ' Finds every recipe whose SourceTable is this form's table. Each recipe adds its
                ' own fields below.
                Dim RecipeRows = dsRecipe.Tables("RECIPE").Select("SourceTable='" & SourceTable & "'")

                'There Should only be 1 but if there are more, just choose the 1st
                Dim TableRows = dsTable.Tables("Table").Select("Name='" & SourceTable & "'")

                ' Only the first matching Table row is used, and its Table_Id limits the Field
                ' lookups to that table.
                Dim SourceTable_Id As String = TableRows(0)("Table_Id")


                For Each Recipe In RecipeRows

                    Dim Recipe_Id As String = Recipe("RECIPE_Id")

                    ' Gets the RecipeField children of this recipe through the numeric RECIPE_Id
                    ' relation column.
                    Dim RecipeFields = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" + Recipe_Id)

                    For Each RField In RecipeFields

                        Dim fieldInfo As New RecipeFieldInfo

                        fieldInfo.Source = RField("Source")

                        ' Matches the recipe's Source against a Field of the source table, which
                        ' supplies the field's display text and data type.
                        Dim FieldRows = dsTable.Tables("Field").Select("Table_Id=" + SourceTable_Id + " AND Name='" + fieldInfo.Source + "'")

                        ' A recipe field that does not match exactly one Field row of the table is
                        ' left out of ValidFields.
                        If FieldRows.Count = 1 Then
                            fieldInfo.Display = FieldRows(0)("Display")
                            fieldInfo.Type = FieldRows(0)("DataType")

                            fieldInfo.IsCombo = False
                            ' Lookup sources are keyed by a path built from the table and field
                            ' names. For example, table T1 and field F1 give
                            ' "TABLE::T1::FIELD::F1".
                            Dim Path As String = "TABLE::" + SourceTable + "::FIELD::" + fieldInfo.Source
                            Dim Item = dsIDLookups.Tables("SOURCE").Select("path='" + Path + "'")
                            If Item.Count = 1 Then
                                fieldInfo.IsCombo = True
                                Dim Lookup_Id As String = Item(0)("LOOKUPLIST_Id")
                                ' Gets the ITEM rows that belong to the same LOOKUPLIST as the
                                ' matched SOURCE, which become the field's combo choices.
                                Dim ItemList = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id='" + Lookup_Id + "'")
                                For Each Entry In ItemList
                                    fieldInfo.Lookups.Add(Entry("value"), Entry("display"))
                                Next
                            End If

                            ValidFields.Add(fieldInfo)
                        End If
                    Next
                Next
                ' Also adds every field of the source table whose upper-cased name contains
                ' ENABLE. For example, "LineEnabled" becomes "LINEENABLED" and matches. These
                ' fields are added even when no recipe names them.
                For Each Field In dsTable.Tables("Field").Select("Table_Id=" + SourceTable_Id)
                    If Field("Name").ToString.ToUpper.Contains("ENABLE") Then


                        Dim fieldInfo As New RecipeFieldInfo
                        fieldInfo.Source = Field("Name")
                        fieldInfo.Display = Field("Display")
                        fieldInfo.Type = Field("DataType")

                        fieldInfo.IsCombo = False
                        ' Same path key and lookup steps as for the recipe fields above.
                        Dim Path As String = "TABLE::" + SourceTable + "::FIELD::" + fieldInfo.Source
                        Dim Item = dsIDLookups.Tables("SOURCE").Select("path='" + Path + "'")
                        If Item.Count = 1 Then
                            fieldInfo.IsCombo = True
                            Dim Lookup_Id As String = Item(0)("LOOKUPLIST_Id")
                            Dim ItemList = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id='" + Lookup_Id + "'")
                            For Each Entry In ItemList
                                fieldInfo.Lookups.Add(Entry("value"), Entry("display"))
                            Next
                        End If

                        ValidFields.Add(fieldInfo)


                    End If
                Next

                ' Runs only when all four reads succeeded, so the list always has a matching
                ' ValidFields behind it.
                LoadOptions()
            Else
                MsgBox("Failed to retreive system files, please reopen the dialog to attempt a refresh. If you are still having issues check that the station is accessible.", MsgBoxStyle.Critical, "DSE Read Failure")
            End If
        Catch ex As Exception
            MsgBox(String.Format("Failed to load OptionCode Data: {0} {1} {2}", ex.Message, vbNewLine, ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Not bound with Handles. LoadOptions and the Shown handler attach it, and other code detaches
    ''' it while it changes the selection, so that changes the code makes do not reload the effects.
    ''' </summary>
    Private Sub OptionCodesListView_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Selection changes that leave zero items or several items selected are ignored.
        If OptionCodesListView.SelectedItems.Count() = 1 Then

            ' Captured before CheckForSave, because abandoning the edits rebuilds the list and
            ' changes the selection.
            Dim clickedIndex As Integer = OptionCodesListView.SelectedIndices(0)

            'If We Lose Focus on an Option Code With Data In Effect Rows, Check To See if They Saved Changes
            If CheckForSave() Then
                Try
                    ' Abandoning changes rebuilds the list and selects item 0, so the clicked entry is selected again.
                    If clickedIndex < OptionCodesListView.Items.Count AndAlso Not OptionCodesListView.Items(clickedIndex).Selected Then
                        ' Detached while the clicked item is reselected, so the reselection does
                        ' not enter this handler again.
                        RemoveHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged
                        OptionCodesListView.SelectedItems.Clear()
                        OptionCodesListView.Items(clickedIndex).Selected = True
                        AddHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged
                    End If

                    ' Read after the reselection, because after an abandon the list items point to
                    ' the rows that were reloaded from the baseline.
                    Dim row As DataRow = OptionCodesListView.SelectedItems(0).Tag

                    WorkingOptionCode = row("code")
                    WorkingOption_ID = row("OPTION_Id")

                    ' Gets the effects of this code through the numeric OPTION_Id relation column.
                    Dim EffectRows() = dsOptionCodes.Tables("EFFECT").Select("OPTION_Id=" + WorkingOption_ID)

                    ' Clears the previous code's panels only now, after CheckForSave has copied
                    ' them into their rows.
                    ClearEffectRows()
                    For Each EffectRow In EffectRows
                        Dim ctrl As New OptionCodeEffectPanel
                        ctrl.SetValidFields(ValidFields)
                        ctrl.EffectRow = EffectRow

                        ' Stacks each panel directly under the last one. For example, a last panel
                        ' at Y 0 with height 120 puts the next one at Y 120.
                        Dim prevControlY As Integer
                        If EffectDisplayPanel.Controls.Count = 0 Then
                            prevControlY = 0
                        Else
                            prevControlY = EffectDisplayPanel.Controls(EffectDisplayPanel.Controls.Count - 1).Location.Y +
                                           EffectDisplayPanel.Controls(EffectDisplayPanel.Controls.Count - 1).Height
                        End If

                        ctrl.Location = New Point(0, prevControlY)


                        EffectDisplayPanel.Controls.Add(ctrl)

                        ' RemoveEffect handles the panel's remove request. It also detaches this
                        ' handler before it disposes the panel.
                        AddHandler ctrl.RemoveEffectEvent, AddressOf RemoveEffect
                    Next

                    OptionCodeEffectLabel.Text = "Effects for Option Code: " + WorkingOptionCode

                    'Setup Controls For And Options
                    UpdateEffectPanelOtherOptionCodes()

                Catch ex As Exception
                    MsgBox(String.Format("Error Loading Effects for Selected Option Code: {0}.", ex.Message))
                End Try
            End If

        Else
            'We Do Nothing When SelectedIndexChanged Reports We Are Focused on Multiple Rows, Or No Rows, or We Raised SelectedIndexChanged Due to Clearing the Listview
        End If
    End Sub


    ''' <summary>
    ''' Detaches each panel from its EFFECT row and disposes it. The EFFECT rows themselves stay in
    ''' the DataSet.
    ''' </summary>
    Private Sub ClearEffectRows()
        ' Runs backwards because disposing a control also removes it from its parent's Controls,
        ' which moves later indices down.
        For i As Integer = EffectDisplayPanel.Controls.Count - 1 To 0 Step -1
            ' The cast requires that EffectDisplayPanel hold only effect panels.
            Dim ctrl As OptionCodeEffectPanel = EffectDisplayPanel.Controls(i)
            ctrl.EffectRow = Nothing
            ctrl.Dispose()
        Next
        EffectDisplayPanel.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the OPTION rows of WorkingModel. If the model has no MODEL row, one
    ''' is added to the working copy first.
    ''' </summary>
    Private Sub LoadOptions()
        Dim Rows() = dsOptionCodes.Tables("MODEL").Select("modelnum='" + WorkingModel + "'")
        If Rows.Count = 0 Then
            Dim NewModelRow = dsOptionCodes.Tables("MODEL").NewRow
            NewModelRow("modelnum") = WorkingModel
            dsOptionCodes.Tables("MODEL").Rows.Add(NewModelRow)
            Rows = dsOptionCodes.Tables("MODEL").Select("modelnum='" + WorkingModel + "'")
        ElseIf Rows.Count > 1 Then
            ' With more than one MODEL row for this model, it stops before WorkingModel_ID and the
            ' list are touched.
            MsgBox("OptionCodes.xml is malformed, please correct the file and try again.")
            Exit Sub
        End If

        WorkingModel_ID = Rows(0)("MODEL_Id")

        ' Detached while the list is cleared and refilled, so the handler runs for none of those
        ' changes.
        RemoveHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged

        Dim OptionCodeRows() = dsOptionCodes.Tables("OPTION").Select("MODEL_Id=" + WorkingModel_ID)

        OptionCodesListView.Items.Clear()
        For Each Row In OptionCodeRows
            Dim lvNewEntry = New ListViewItem(Row("code").ToString)
            ' Each item keeps its OPTION row in Tag. Later handlers read the code, OPTION_Id and
            ' rename target from that row.
            lvNewEntry.Tag = Row
            OptionCodesListView.Items.Add(lvNewEntry)
        Next

        'If Our Current Select Index Change Was Due to The Whole LV Clearing/Repopulating Then Select Record 0 to Update Form
        If OptionCodesListView.Items.Count > 0 Then

            ' Set while the handler is detached, so this selection loads no effects. Callers that
            ' need the effects shown call the handler afterwards, as RemoveCodeButton_Click does.
            OptionCodesListView.Items(0).Selected = True

        End If

        UpdateEffectPanelOtherOptionCodes()


        ' Always re-attached at the end, whether or not the list was empty, so there is one
        ' subscription after each successful call.
        AddHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Collects the distinct texts of the list items, compared case-sensitively, and gives that
    ''' list to every effect panel, so each panel's choice of other codes matches the list.
    ''' </summary>
    Private Sub UpdateEffectPanelOtherOptionCodes()
        'Setup Controls for AND Options. We Get a List of All Option Codes (Either Display From OC Table Refresh or from LV as these are synced)
        'Effect Panels Will Handle the Rest

        Dim OptionCodes As New List(Of String)

        For Each lvEntry As ListViewItem In OptionCodesListView.Items
            If Not OptionCodes.Contains(lvEntry.Text) Then
                OptionCodes.Add(lvEntry.Text)
            End If
        Next

        For Each Control As Control In EffectDisplayPanel.Controls
            If TypeOf (Control) Is OptionCodeEffectPanel Then
                CType(Control, OptionCodeEffectPanel).UpdateOtherOptionCodes(OptionCodes)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes the panel and its EFFECT row, then closes the gap. For example, removing the middle
    ''' one of three 120-high panels at Y 0, 120 and 240 moves the last panel from 240 to 120.
    ''' </summary>
    Private Sub RemoveEffect(ByRef toRemove As OptionCodeEffectPanel)
        Dim ix As Integer = EffectDisplayPanel.Controls.IndexOf(toRemove)
        ' A panel that is not in EffectDisplayPanel (index -1) is ignored, so a repeated request
        ' does nothing.
        If ix <> -1 Then
            EffectDisplayPanel.Controls.Remove(toRemove)
            ' Removing the panel moves the later panels down one index, so the loop starts at ix.
            For i As Integer = ix To EffectDisplayPanel.Controls.Count() - 1
                EffectDisplayPanel.Controls(i).Location -= New Size(0, toRemove.Height)
            Next
            ' Removing the row changes the working copy, so the next CheckForSave sees an edit.
            dsOptionCodes.Tables("EFFECT").Rows.Remove(toRemove.EffectRow)
            RemoveHandler toRemove.RemoveEffectEvent, AddressOf RemoveEffect
            toRemove.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Adds a blank EFFECT row to the selected code and a panel for it below the existing panels.
    ''' </summary>
    Private Sub AddEffectButton_Click(sender As Object, e As EventArgs) Handles AddEffectButton.Click
        ' Requires both a non-empty list and a selected item, because the new row takes its
        ' OPTION_Id from the selected item's row.
        If OptionCodesListView.Items.Count < 1 OrElse OptionCodesListView.SelectedItems.Count() = 0 Then
            MsgBox("You must have an Option Code selected to add an effect.")
            Exit Sub
        End If

        Dim newRow = dsOptionCodes.Tables("EFFECT").NewRow
        ' The option id comes from the OPTION row of the selected code.
        newRow.SetField("OPTION_Id", CType(OptionCodesListView.SelectedItems(0).Tag, DataRow)("OPTION_Id"))

        ' The row joins the table before the panel is created, so later edits and saves of the
        ' panel change a row that is already in the working copy.
        dsOptionCodes.Tables("EFFECT").Rows.Add(newRow)


        Dim ctrl As New OptionCodeEffectPanel
        ctrl.EffectRow = newRow
        ctrl.SetValidFields(ValidFields)

        Dim prevControlY As Integer
        If EffectDisplayPanel.Controls.Count = 0 Then
            prevControlY = 0
        Else
            prevControlY = EffectDisplayPanel.Controls(EffectDisplayPanel.Controls.Count - 1).Location.Y +
                           EffectDisplayPanel.Controls(EffectDisplayPanel.Controls.Count - 1).Height
        End If

        ctrl.Location = New Point(0, prevControlY)


        EffectDisplayPanel.Controls.Add(ctrl)
        ' Gives the new panel the current list of codes. Panels built by the selection handler get
        ' the same list when it calls this method.
        UpdateEffectPanelOtherOptionCodes()

        AddHandler ctrl.RemoveEffectEvent, AddressOf RemoveEffect
    End Sub

    ''' <summary>
    ''' Closing goes ahead only when CheckForSave returns True. A Cancel answer or a failed save
    ''' keeps the form open.
    ''' </summary>
    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not CheckForSave() Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Prompts User To Save if Need Be
    ''' </summary>
    ''' <returns>
    ''' TRUE if Record is Save or Does Not Need To Be Saved, or Cancel Form Close
    ''' False if We Need to Stay Put
    ''' </returns>
    Private Function CheckForSave() As Boolean
        ' Stays True when nothing changed, so callers go ahead without a prompt.
        Dim result As Boolean = True


        ' Copies the panels into their EFFECT rows first. Otherwise, values edited in the panels
        ' but not yet saved would not show up in the comparison.
        EffectSaveButton_Click(Nothing, Nothing)


        ' Compares the full XML of the working copy and of the baseline, so any change to a row
        ' (added, removed or edited) triggers the prompt.
        If Not dsOptionCodes.GetXml.Equals(dsOriginalOptionCodes.GetXml) Then
            'Something Changed, Check With User

            Dim answer = MsgBox("Effects have changed, would you like to save?", MsgBoxStyle.YesNoCancel, "Save Effects?")
            ' Yes returns whatever the save returns. No throws away the edits and returns True.
            ' Cancel returns False.
            If answer = MsgBoxResult.Yes Then
                'Save Then Allow to Continue
                result = PushUpdateToEngine()

            ElseIf answer = MsgBoxResult.No Then
                'Abandon Changes
                ClearEffectRows()
                ' Clearing the rows before the reload, with the schema loaded again, leaves only
                ' the baseline's rows in the working copy.
                dsOptionCodes.Clear()
                dsOptionCodes.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

                ' Reloads the working copy from the baseline's XML, so the two match again and the
                ' next check finds no edits.
                dsOptionCodes.ReadXml(New IO.StringReader(dsOriginalOptionCodes.GetXml))
                ' Rebuilds the list from the restored rows. The caller's list items and their Tag
                ' rows belong to the old rows after this.
                LoadOptions()
                result = True

            Else
                'Cancel
                result = False

            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Saves the working copy to a temporary file and sends it to the engine. The return value
    ''' tells CheckForSave and the form's closing handler whether they may continue.
    ''' </summary>
    Private Function PushUpdateToEngine() As Boolean
        Dim result As Boolean = True

        ' The same temporary file name is used for every save, so each save replaces the previous
        ' file. The messages below quote this path.
        Dim savedFile As String = IO.Path.Combine(IO.Path.GetTempPath, "OptionCodes.xml")
        dsOptionCodes.WriteXml(savedFile)

        Dim engineFile As New AlveZa.BeltaDorFile(savedFile)

        Dim writeData As New DataSet
        Try
            ' The file object is serialized with SerializeToBase64 and sent as the File parameter
            ' of a PutFile request, with ToSisters set to TRUE.
            writeData.ReadBeltadorEngineXML(DSEHost, DSEPort, "PutFile?ToSisters=TRUE&File=" + Functions.SerializeToBase64(engineFile), 0)
        Catch ex As Exception
            MsgBox("Failed to Write File to DSE. File saved to '" & savedFile & "'. Please move the file manually, or contact the administrator.", MsgBoxStyle.Information, "Failed to Save.")
            ' A failed request returns False, so the caller stays where it is with the edits kept.
            Return False
        End Try

        Try
            If writeData IsNot Nothing Then
                If writeData.Tables.Count > 0 Then
                    ' Success is a ResponseStatus of 1 in the first row of the first returned
                    ' table.
                    If writeData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        ' Copies the working copy into the baseline, so after this save the two
                        ' compare equal and no prompt appears.
                        dsOriginalOptionCodes.Clear()
                        dsOriginalOptionCodes.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))
                        dsOriginalOptionCodes.ReadXml(New IO.StringReader(dsOptionCodes.GetXml))
                        result = True
                    Else
                        MsgBox("Failed to Write File to DSE. File saved to '" & savedFile & "'. Please move the file manually, or contact the administrator.", MsgBoxStyle.Information, "Failed to Save.")
                        result = True
                    End If
                End If
            End If

        Catch ex As Exception

            MsgBox("Failed to Write File to DSE. File saved to '" & savedFile & "'. Please move the file manually, or contact the administrator.", MsgBoxStyle.Information, "Failed to Save.")

            result = False
        End Try

        Return result
    End Function


    ''' <summary>
    ''' Copies every panel's values into its EFFECT row. The button and CheckForSave both use this,
    ''' and the cast requires that the panel hold only effect panels.
    ''' </summary>
    Private Sub EffectSaveButton_Click(sender As Object, e As EventArgs) Handles EffectSaveButton.Click

        For Each effectRow As OptionCodeEffectPanel In EffectDisplayPanel.Controls
            effectRow.SaveToRow()
        Next

    End Sub

    ''' <summary>
    ''' Removes the selected OPTION row and sends the result at once, with no save prompt.
    ''' </summary>
    Private Sub RemoveCodeButton_Click(sender As Object, e As EventArgs) Handles RemoveCodeButton.Click
        If OptionCodesListView.SelectedItems.Count = 1 Then
            Dim row As DataRow = OptionCodesListView.SelectedItems(0).Tag

            ' Clears the panels first because they still point to the effects of the code being
            ' removed.
            ClearEffectRows()
            dsOptionCodes.Tables("OPTION").Rows.Remove(row)

            LoadOptions()
            'Sync Optioncodes with DSE
            PushUpdateToEngine()
            ' Called directly because LoadOptions selected item 0 with the handler detached. After
            ' a successful send the baseline matches, so CheckForSave does not prompt here.
            OptionCodesListView_SelectedIndexChanged(Nothing, Nothing)

        End If


    End Sub

    ''' <summary>
    ''' Adds the typed code as a new OPTION row of the model and sends it at once. Blank or
    ''' whitespace-only text is ignored.
    ''' </summary>
    Private Sub AddCodeButton_Click(sender As Object, e As EventArgs) Handles AddCodeButton.Click
        If NewOptionCodeTB.Text.Trim <> "" Then
            Dim NewOptionCode As String = NewOptionCodeTB.Text
            NewOptionCodeTB.Text = ""

            ' Single quotes are doubled so that the code stays valid inside the filter. DataSet
            ' comparisons ignore case by default, so "ab" also matches an existing "AB".
            Dim FindRows() = dsOptionCodes.Tables("OPTION").Select(String.Format("code = '{0}' AND MODEL_Id = '{1}'", NewOptionCode.Replace("'", "''"), WorkingModel_ID))
            If FindRows.Count > 0 Then
                MsgBox("That Option Code Already Exists for This Model. Please Update the Existing Option Code.")
                Exit Sub
            End If

            Dim NewRow = dsOptionCodes.Tables("OPTION").NewRow
            NewRow.SetField("code", NewOptionCode)
            NewRow.SetField("MODEL_Id", WorkingModel_ID)
            dsOptionCodes.Tables("OPTION").Rows.Add(NewRow)

            ' Rebuilding the list and attaching the handler again comes before the selection
            ' below, so that selection raises SelectedIndexChanged.
            LoadOptions()
            'Sync Optioncodes with DSE
            PushUpdateToEngine()

            For Each entry As ListViewItem In OptionCodesListView.Items
                ' The match uses the untrimmed text, exactly as it was stored in the row.
                If entry.Text = NewOptionCode Then
                    entry.Selected = True
                End If
            Next

        End If
    End Sub

    Private Sub NewOptionCodeTB_TextEntered(sender As Object, e As KeyPressEventArgs) Handles NewOptionCodeTB.KeyPress
        ' A carriage return (the Enter key) in the text box works the same as the Add button.
        If e.KeyChar = vbCr Then
            AddCodeButton_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Renames the selected code in the working copy only. Unlike adding or removing a code, the
    ''' rename is not sent until the next save.
    ''' </summary>
    Private Sub RenameOptionCodeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameOptionCodeToolStripMenuItem.Click
        'Context Rename was selected.

        If OptionCodesListView.SelectedIndices.Count = 1 Then
            Me.Hide()
            ' InputBox returns an empty string when cancelled, which the check below treats like
            ' an unchanged code.
            Dim ChangeTo As String = InputBox("What would you like this code to be?", "Option Code Change", WorkingOptionCode)
            Me.Show()
            Me.Update()

            If ChangeTo <> "" AndAlso ChangeTo <> WorkingOptionCode Then
                'Verify there is not already an option code named as such
                Dim codeOK As Boolean = True
                For Each item As ListViewItem In OptionCodesListView.Items
                    ' Compares without regard to case against every list item. For example, "AB"
                    ' is rejected when "ab" already exists.
                    If item.Text.Equals(ChangeTo, StringComparison.CurrentCultureIgnoreCase) Then
                        codeOK = False
                    End If
                Next
                If codeOK Then
                    ' Changes the code on the OPTION row behind the selected item. LoadOptions
                    ' then rebuilds the list from the changed rows.
                    CType(OptionCodesListView.SelectedItems(0).Tag, DataRow).SetField("code", ChangeTo)
                    WorkingOptionCode = ChangeTo
                    OptionCodeEffectLabel.Text = "Effects for Option Code: " + WorkingOptionCode
                    LoadOptions()
                Else
                    MsgBox("'" & ChangeTo & "' cannot be used as an option code because the current model '" & WorkingModel & "' already contains that option code.")
                End If
            End If
        End If
    End Sub

    Private Sub OptionCodesListView_ContextMenu(sender As Object, e As MouseEventArgs) Handles OptionCodesListView.MouseClick
        'Right Click
        If e.Button = MouseButtons.Right Then
            ' Shows the menu at the click point, given in the list view's own coordinates.
            OptionCodeContextMenu.Show(OptionCodesListView, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Removing before adding leaves exactly one subscription. This holds whether LoadOptions
    ''' already attached the handler or never ran because a read failed.
    ''' </summary>
    Private Sub OptionCodeDesignerForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RemoveHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged
        AddHandler OptionCodesListView.SelectedIndexChanged, AddressOf OptionCodesListView_SelectedIndexChanged

    End Sub
End Class
