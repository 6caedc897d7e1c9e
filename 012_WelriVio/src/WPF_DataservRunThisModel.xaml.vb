' Drives a WPF screen that fetches a model's cycles, circuits, recipes, lookups and scan items
' from an HTTP server, lets the operator pick a recipe row per circuit and edit its field values,
' then sends the run back to that server. SetData(host, port) downloads a DataSet of base64
' payloads and hands it to SetData(ds), which deserializes each object by its class string, binds
' the scan-item grid and builds the cycle/circuit tree. Selecting a circuit node runs SetRecipe,
' which fetches that recipe's source table on a background task, caches it in RecipeSourceData and
' adds one tree child per distinct lookup-field value through SetModels. SetCommandRecipe, run
' with a model node selected, stores a DisplayRecipe for that circuit in RecipeRunData. StartCycle
' checks every scan item and every circuit of the selected cycle against that cache, clones each
' recipe with the edited values as sources, and raises TerminationRequest when the server answers
' with status 1.
Imports LanvoVo
Imports AlveZa
Imports AlveZa.FenbeTro

Imports System.Threading
Imports System.Threading.Tasks

Public Class WPF_DataservRunThisModel

#Region " DataMembers "

	''' <summary>
	''' Filled only by SetData(ds); a field whose class string never appears in the response stays
	''' Nothing.
	''' </summary>
	Private myCycles As CycleCollection
	Private myLookups As LookupListCollection
	Private myRecipes As RecipeCollection
	Private myTables As TableCollection
	Private myScanItems As ScanItemCollection
	Private myEnvironment As CalveVelItemCollection
	''' <summary>
	''' Defaults used until SetData(host, port) replaces them; GetRecipeData and StartCycle build
	''' their URLs from these two fields.
	''' </summary>
	Private myHost As String = "localhost"
	Private myPort As String = "19336"
	''' <summary>
	''' Keyed by recipe name with the "RECIPE::" prefix removed; only successful downloads are
	''' stored, so each recipe's source table is fetched once and shared by circuits using the same
	''' recipe.
	''' </summary>
	Private RecipeSourceData As New Dictionary(Of String, DataSet)
	''' <summary>
	''' Keyed by circuit name, not recipe name; holds the operator's chosen row and edited fields,
	''' and an entry for each circuit of the selected cycle is what ValidateRecipes requires.
	''' </summary>
	Private RecipeRunData As New Dictionary(Of String, DisplayRecipe)
	''' <summary>
	''' A circuit is removed again when its recipe download fails, so selecting it later retries.
	''' </summary>
	Private LoadedRecipesByCircuit As New List(Of Circuit) ' "Circuit" tag objects that have had their Recipes loaded
	''' <summary>
	''' Last filter text per circuit node: uppercase text from Search, or empty from SetModels calls
	''' made by ClearSearch and first load; SetRecipe restores it into txtModelSearch.
	''' </summary>
	Private LastSearches As New Dictionary(Of TreeViewItem, String)
#End Region

#Region " Events "
	''' <summary>
	''' Held by SetModels while it searches and adds model nodes under a circuit.
	''' </summary>
	Private objTVLock As New Object
	Private bFormChanging As Boolean = False

#Region "Termination Event"
	''' <summary>
	''' Raised only by StartCycle after the server returns ResponseStatus 1; the event args are
	''' passed as Nothing.
	''' </summary>
	Public Event TerminationRequest(ByVal sender As Object, e As EventArgs)
#End Region
#End Region

#Region " Properties "
    
#End Region

#Region " Methods "

#Region " General "

	''' <summary>
	''' Stores the endpoint first so later requests use it, then loads the startup payload; any
	''' failure while fetching or while SetData(ds) runs shows two message boxes and leaves the form
	''' unfilled.
	''' </summary>
	Public Sub SetData(sHost As String, sPort As String)

		myHost = sHost
		myPort = sPort

		Dim dsSampleRequestData As DataSet = New DataSet
		' Loading the schema before ReadXml fixes the Response table's columns and types, e.g.
		' ResponseStatus as Integer and ObjectCompressed as Boolean, instead of letting ReadXml
		' infer them as strings.
		dsSampleRequestData.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

		Try
			' ReadXml given a URL string performs the HTTP request synchronously on the calling
			' thread.
			dsSampleRequestData.ReadXml("http://" & sHost & ":" & sPort & "/GetRunThisModelData" & vbCrLf & vbCrLf)

			SetData(dsSampleRequestData)

		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & ex.StackTrace)
			MsgBox("Failed to retreive data from Dataserv Engine.", MsgBoxStyle.Exclamation, "Data Load Failure")
		End Try
	End Sub

	''' <summary>
	''' Each response row carries one serialized object and its ObjectClass string picks the field
	''' it fills; unknown classes are ignored and a later row with the same class overwrites an
	''' earlier one. The grid and tree are filled before SetFormStartConditions because it reads
	''' dgScanItems.Items and tvCycles.Items.
	''' </summary>
	Public Sub SetData(ds As DataSet)

		Dim oObjectClass As Object
		For Each dr As DataRow In ds.Tables("RESPONSE").Rows
			oObjectClass = dr.Item("ObjectClass")
			' The match is on the exact class string sent by the server, not on the .NET type; for
			' instance "AlveZa.CycleAttributes.CycleCollection" is cast to
			' LanvoVo.CycleCollection.
			If oObjectClass = "AlveZa.LookupListCollection" Then
				myLookups = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.AlveZa.LookupListCollection)
			ElseIf oObjectClass = "AlveZa.CycleAttributes.CycleCollection" Then
				myCycles = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.LanvoVo.CycleCollection)
			ElseIf oObjectClass = "AlveZa.DataservData.TableCollection" Then
				myTables = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.AlveZa.FenbeTro.TableCollection)
			ElseIf oObjectClass = "AlveZa.RecipeCollection" Then
				myRecipes = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.LanvoVo.RecipeCollection)
			ElseIf oObjectClass = "AlveZa.CalveVelItemCollection" Then
				myEnvironment = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.AlveZa.CalveVelItemCollection)
			ElseIf oObjectClass = "AlveZa.ScanItemCollection" Then
                myScanItems = CType(AlveZa.[Global].Functions.DeserializeFromBase64(CType(dr.Item("ObjectData"), String)), Global.AlveZa.ScanItemCollection)
                ' Clears every scan item value so operator entries start blank;
                ' SetFormStartConditions then fills in only Serial.
                For Each si As ScanItem In myScanItems
                    si.Value = ""
                Next
			End If
		Next

		dgScanItems.ItemsSource = myScanItems

		' Fill the tree view
		FillTreeView()
		SetFormStartConditions()

	End Sub

	''' <summary>
	''' Example: one cycle holding one circuit expands both levels and makes the circuit the
	''' selected node, which GetSelectedCircuitNode then reports; with two cycles nothing is
	''' expanded or selected.
	''' </summary>
	Private Sub SetFormStartConditions()

		' Default Serial scan item value to RUNTHISMODEL
		For Each si As ScanItem In dgScanItems.Items
			' Name match ignores case, so "serial" and "Serial" both receive the value.
			If si.Name.ToUpper = "SERIAL" Then si.Value = "RUNTHISMODEL"
		Next
		' if only one Cycle exists, expand the tree so circuits are visible
		' if only one Circuit exists, expand the tree so the recipes are visible
		If tvCycles.Items.Count = 1 Then
			CType(tvCycles.Items.Item(0), TreeViewItem).ExpandSubtree()
			If CType(tvCycles.Items.Item(0), TreeViewItem).Items.Count = 1 Then
				CType(CType(tvCycles.Items.Item(0), TreeViewItem).Items.Item(0), TreeViewItem).ExpandSubtree()
				CType(CType(tvCycles.Items.Item(0), TreeViewItem).Items.Item(0), TreeViewItem).IsSelected = True
			End If
		End If

	End Sub

#Region "Form Initialization"


	''' <summary>
	''' Top-level nodes are tagged with their Cycle and children with their Circuit;
	''' GetSelectedCycle and GetSelectedCircuitNode identify the node level by these Tag types. Each
	''' cycle's nodes are built inside Dispatcher.Invoke so the tree is only touched on its UI
	''' thread.
	''' </summary>
	Private Sub FillTreeView()
		For Each cDef As Cycle In myCycles
            tvCycles.Dispatcher.Invoke(
                Sub()
                    Dim tvi As New TreeViewItem
                    tvi.Header = cDef.Name
                    tvi.Tag = cDef
                    For Each Circuit As Circuit In cDef.Circuits
                        Dim tvcc As New TreeViewItem
                        tvcc.Header = Circuit.Name
                        tvcc.Tag = Circuit
                        tvi.Items.Add(tvcc)
                    Next
                    tvCycles.Items.Add(tvi)
                End Sub)
        Next
	End Sub
#End Region

#Region "DataGrid Initialization"


	Private Sub RestrictColumns(sender As Object, e As DataGridAutoGeneratingColumnEventArgs)
		' Rows in the DataGrid will directly map to valid ScanItems
		' Only the Name and Value columns are shown, and only the Value is editable

		If e.PropertyName.ToUpper <> "NAME" AndAlso e.PropertyName.ToUpper <> "VALUE" Then
			e.Cancel = True
		ElseIf e.PropertyName.ToUpper = "VALUE" Then
			' Value is the only editable column and gets a fixed 300-pixel width; Name is forced
			' read-only.
			e.Column.Width = 300
			e.Column.IsReadOnly = False
		Else
			e.Column.IsReadOnly = True
		End If

	End Sub

	Private Sub RestrictRecipeColumns(sender As Object, e As DataGridAutoGeneratingColumnEventArgs)
		' Hides the lookup bookkeeping properties of DisplayRecipeField; every other generated
		' column keeps its default editability apart from Value, which is made editable.
		If e.PropertyName = "HasOriginalValue" OrElse e.PropertyName = "OriginalValue" OrElse e.PropertyName = "Lookups" OrElse e.PropertyName = "IsLookup" Then e.Cancel = True
		If e.PropertyName = "Value" Then e.Column.IsReadOnly = False
	End Sub

    Private Sub SetRecipeValueFromCombo(sender As Object, e As SelectionChangedEventArgs)
        ' The ComboBox's Tag holds the DisplayRecipeField of its row; the selected LookupState's
        ' Value is written into that field as a string.
        Dim dre = DirectCast(CType(sender, ComboBox).Tag, DisplayRecipeField)
        Dim ls As LookupState = CType(CType(sender, ComboBox).SelectedItem, LookupState)
        dre.Value = CStr(ls.Value)
    End Sub

    Private Sub SetRecipeValueFromText(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Same Tag pattern for a TextBox; a TextBox without a field in its Tag is ignored.
        Dim dre = DirectCast(CType(sender, TextBox).Tag, DisplayRecipeField)
        If dre IsNot Nothing Then
            dre.Value = CType(sender, TextBox).Text
        End If
    End Sub

#End Region

#End Region

#Region " RunThisModel "


	''' <summary>
	''' Precondition: RecipeSourceData must already hold sRecipeName and sMatch must be uppercase,
	''' because each row's lookup value is uppercased before the Contains test. Example: rows
	''' "AB-1", "ab-2", "CD-3" with sMatch "AB" leave the first two visible and collapse CD-3; an
	''' empty sMatch shows all. Nodes are reused by header text, so rows sharing a lookup value
	''' share one node tagged with the first such row.
	''' </summary>
	Private Sub SetModels(sMatch As String, sRecipeName As String)

		Dim cr As TreeViewItem = GetSelectedCircuitNode()

		If cr IsNot Nothing Then
			' The search text is recorded for the circuit before filtering, so reselecting the
			' circuit shows what was last applied.
			If LastSearches.ContainsKey(cr) Then
				LastSearches(cr) = sMatch
			Else
				LastSearches.Add(cr, sMatch)
			End If

			SyncLock objTVLock

				For Each dr As DataRow In RecipeSourceData(sRecipeName).Tables(0).Rows
					' see if there's an existing TreeViewItem (model)
					Dim sModel As String = CType(dr(myRecipes(sRecipeName).LookupField), String)
					Dim tvModel As TreeViewItem = Nothing
					For Each tvi As TreeViewItem In cr.Items
						If tvi.Header = sModel Then
							tvModel = tvi
							Exit For
						End If
					Next
					If tvModel Is Nothing Then
						Dim rd As New RecipeDisplayModel(dr, sModel)
						tvModel = New TreeViewItem
						tvModel.Header = sModel
						tvModel.Tag = rd
						' New model nodes take the RecipeMenu context menu from Grid1's resources.
						tvModel.ContextMenu = CType(Grid1.Resources.Item("RecipeMenu"), ContextMenu)
						cr.Items.Add(tvModel)
					End If

					' Nodes are collapsed rather than removed, so they and their Tags survive
					' between searches.
					If dr(myRecipes(sRecipeName).LookupField).ToString.ToUpper.Contains(sMatch) Then
						tvModel.Visibility = Windows.Visibility.Visible
					Else
						tvModel.Visibility = Windows.Visibility.Collapsed
					End If
				Next
			End SyncLock
		Else
			MsgBox("Called set models with non-circuit node selected")
		End If

	End Sub

	''' <summary>
	''' Runs on the thread pool so the UI stays responsive while SetRecipe awaits it; any exception
	''' makes the task return Nothing, which SetRecipe treats as a failed download. The name is
	''' stripped of "RECIPE::" again, so prefixed and bare names both work.
	''' </summary>
	Private Function GetRecipeData(ByVal sRecipeName As String) As Task(Of DataSet)
		Return System.Threading.Tasks.Task.Run(
			Function()
				Dim ds As DataSet = Nothing

				' get the recipe source data

				Dim dsSampleRequestData As DataSet = New DataSet
				dsSampleRequestData.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

				Try
					' Example: recipe "R1" whose SourceTable is "T" requests "/GetData?Table=T",
					' with the whole URL passed through the library's escaping helper.
					Dim sRequest As String = AlveZa.[Global].Functions.DataservEscapeUriString("http://" & myHost & ":" & myPort & "/GetData?Table=" & myRecipes(Replace(sRecipeName, "RECIPE::", "")).SourceTable)

					' Get the data from the server
					dsSampleRequestData.ReadXml(sRequest)

					' Convert the RESPONSE object data into a dataset
					ds = CType(AlveZa.[Global].Functions.DeserializeCompressedObjectFromBase64(CType(dsSampleRequestData.Tables("RESPONSE").Rows(0)("ObjectData"), String)), DataSet)

				Catch ex As Exception
					dsSampleRequestData = Nothing
				End Try

				Return ds
			End Function)
	End Function

#End Region

#Region " Model Scan Item Interaction "


	''' <summary>
	''' CellEditEnding fires before the edit is committed to the ScanItem, so the grid refresh runs
	''' after a 500 ms pause on a pool thread and is marshalled back through the Dispatcher.
	''' </summary>
	Private Sub CheckModel(sender As Object, e As DataGridCellEditEndingEventArgs)
		If CType(e.Row.Item, ScanItem).Name.ToUpper = "MODEL" Then
			If MsgBox("Would you like to search for this model in the recipe list?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Model Scan Item Updated") = MsgBoxResult.Yes Then
				MsgBox("This wasn't implemented yet!")
			End If

		End If
		' refresh the grid on a parallel thread so the GUI doesn't lock up
		ThreadPool.QueueUserWorkItem(
			Sub()
				Thread.Sleep(500)

				Dispatcher.Invoke(Sub()
									  ' refresh the grid so the updated values show
									  dgScanItems.Items.Refresh()
								  End Sub)
			End Sub)
	End Sub

	''' <summary>
	''' Only the first scan item named model, ignoring case, is changed; the refresh redraws the
	''' grid so the new value shows.
	''' </summary>
	Private Sub SetModelScanItem(sModel As String)
		For Each si As ScanItem In dgScanItems.Items
			If si.Name.ToUpper = "MODEL" Then
				si.Value = sModel
				dgScanItems.Items.Refresh()
				Exit For
			End If
		Next
	End Sub

#End Region

#Region " Common Selected Node Methods to return needed object refereces "


	' returns the tag for the selected cycle node
	Private Function GetSelectedCycle() As Cycle

		' Walks up one parent from a circuit node and two from a model node, matching the depths
		' built by FillTreeView and SetModels; returns Nothing when nothing is selected or the Tag
		' is another type.
		Dim cy As Cycle = Nothing

		If tvCycles.SelectedItem IsNot Nothing Then
			If TypeOf (CType(tvCycles.SelectedItem, TreeViewItem).Tag) Is Cycle Then
				cy = DirectCast(CType(tvCycles.SelectedItem, TreeViewItem).Tag, Cycle)
			ElseIf TypeOf (CType(tvCycles.SelectedItem, TreeViewItem).Tag) Is Circuit Then
				cy = DirectCast(CType(CType(tvCycles.SelectedItem, TreeViewItem).Parent, TreeViewItem).Tag, Cycle)
			ElseIf TypeOf (CType(tvCycles.SelectedItem, TreeViewItem).Tag) Is RecipeDisplayModel Then
				cy = DirectCast(CType(CType(CType(tvCycles.SelectedItem, TreeViewItem).Parent, TreeViewItem).Parent, TreeViewItem).Tag, Cycle)
			End If
		End If
		Return cy

	End Function

	' Retutrns the Circuit tag object for the selected treeview node
	Private Function GetSelectedCircuit() As Circuit

		Dim cr As Circuit = Nothing
        Dim tvi As TreeViewItem = GetSelectedCircuitNode()
        ' Nothing when the selection is a cycle node or empty.
        If tvi IsNot Nothing Then cr = DirectCast(tvi.Tag, Circuit)
		Return cr
	End Function

	' Returns the actual TreeViewItem of the selected Circuit node
	Private Function GetSelectedCircuitNode() As TreeViewItem

		' Returns the circuit node whether the circuit itself or one of its model children is
		' selected.
		Dim cr As TreeViewItem = Nothing

		If tvCycles.SelectedItem IsNot Nothing Then
			If TypeOf (CType(tvCycles.SelectedItem, TreeViewItem).Tag) Is Circuit Then
				cr = CType(tvCycles.SelectedItem, TreeViewItem)
			ElseIf TypeOf (CType(tvCycles.SelectedItem, TreeViewItem).Tag) Is RecipeDisplayModel Then
				cr = CType(CType(tvCycles.SelectedItem, TreeViewItem).Parent, TreeViewItem)
			End If
		End If
		Return cr

	End Function

#End Region

#Region " Event Handlers "


	Private Sub DoNotScroll(sender As Object, e As RequestBringIntoViewEventArgs)
		' Marking the request handled stops the tree from scrolling nodes into view when they are
		' selected or expanded.
		e.Handled = True
	End Sub

	''' <summary>
	''' Example: the first time circuit C with recipe R is selected, C is marked loaded, R is
	''' downloaded if not cached, and all models are listed; later selections only restore the
	''' search text and the grid. After the Await the continuation returns to the UI thread, so
	''' dgRecipe can be set directly.
	''' </summary>
	Private Async Sub SetRecipe(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

		Dim bLoadModels As Boolean = False
		Dim cr As TreeViewItem = GetSelectedCircuitNode()

		If cr IsNot Nothing Then
			Dim c As Circuit = DirectCast(cr.Tag, Circuit)
			If c IsNot Nothing Then
				Dim rec As String = Replace(c.Recipe, "RECIPE::", "")

				' restore the last search made for this circuit
				If LastSearches.ContainsKey(cr) Then txtModelSearch.Text = LastSearches(cr)

				If Not LoadedRecipesByCircuit.Contains(c) Then
					LoadedRecipesByCircuit.Add(c)
					bLoadModels = True
				End If

				If Not RecipeSourceData.ContainsKey(rec) Then
					Dim ds As DataSet = Await GetRecipeData(rec)
					If ds IsNot Nothing Then
						RecipeSourceData(rec) = ds
					Else
						' Undoing the mark lets a later selection of this circuit try the download
						' again.
						If bLoadModels Then LoadedRecipesByCircuit.Remove(c)
						MsgBox("Failed to get recipe data.")
						Return
					End If
				End If

				If bLoadModels Then SetModels("", rec)

				' Shows the recipe already chosen for this circuit, or clears the grid if none was
				' chosen.
				If RecipeRunData.ContainsKey(c.Name) Then
					dgRecipe.ItemsSource = RecipeRunData(c.Name).RecipeFields
				Else
					dgRecipe.ItemsSource = Nothing
				End If
			End If
		Else
			dgRecipe.ItemsSource = Nothing
		End If

	End Sub

	Private Sub Search(sender As Object, e As RoutedEventArgs)
		Dim c As Circuit = GetSelectedCircuit()
		If c IsNot Nothing Then
			Dim rec As String = Replace(c.Recipe, "RECIPE::", "")
			' Uppercased to match the uppercased lookup values compared in SetModels.
			Dim sFind As String = txtModelSearch.Text.ToUpper()
			SetModels(sFind, rec)
		End If
	End Sub

	Private Sub ClearSearch(sender As Object, e As RoutedEventArgs)
		Dim c As Circuit = GetSelectedCircuit()
		If c IsNot Nothing Then
			Dim rec As String = Replace(c.Recipe, "RECIPE::", "")
			txtModelSearch.Text = ""
			SetModels("", rec)
		End If
	End Sub

	''' <summary>
	''' Must run with a model node selected, since its Tag is cast to RecipeDisplayModel; any
	''' earlier choice for the circuit is replaced. Fields whose Source has no "::" are plain
	''' columns and get lookups when one exists, e.g. SourceTable "T" and Source "Speed" look up
	''' "TABLE::T::FIELD::Speed".
	''' </summary>
	Private Sub SetCommandRecipe(sender As Object, e As RoutedEventArgs)

		Dim c As Circuit = GetSelectedCircuit()
		If c IsNot Nothing Then
			Dim r As Recipe = myRecipes(Replace(c.Recipe, "RECIPE::", ""))
			Dim rDisp As RecipeDisplayModel = DirectCast(CType(tvCycles.SelectedItem, TreeViewItem).Tag, RecipeDisplayModel)
			Dim dr As New DisplayRecipe(rDisp.DataRow, c.Name)

			If RecipeRunData.ContainsKey(c.Name) Then
				RecipeRunData(c.Name) = dr
			Else
				RecipeRunData.Add(c.Name, dr)
			End If

			For Each dsrf As RecipeField In r.RecipeFields
				Dim sDisplay As String = dsrf.Display
				Dim sSource As String = dsrf.Source
				Dim drf As New DisplayRecipeField(sDisplay, ParseRecipeValue(sSource, dr.DataRow))
				dr.RecipeFields.Add(drf)

				If Not sSource.Contains("::") Then

					Dim sLookupSource = "TABLE::" & r.SourceTable & "::FIELD::" & sSource
					Dim ll As LookupList = myLookups.LookupListFor(sLookupSource)

					If ll IsNot Nothing Then
						drf.IsLookup = True
						drf.Lookups = ll
					End If
				End If
			Next

			dgRecipe.ItemsSource = dr.RecipeFields

			' Example: an empty Model is filled without asking; Model "X" with node "Y" prompts
			' first; Model already "Y" changes nothing.
			Dim bSetModelScanItem As Boolean = myScanItems("Model").Value = ""
			' Need to check against an existing model value, and prompt as to whether to overwrite it
			If Not bSetModelScanItem AndAlso rDisp.ModelNumber <> myScanItems("Model").Value AndAlso MsgBox("Use '" & rDisp.ModelNumber & "' as the Model Scan Item?", MsgBoxStyle.YesNo, "Scan Item Value") = MsgBoxResult.Yes Then
				bSetModelScanItem = True
			End If

			If bSetModelScanItem Then SetModelScanItem(rDisp.ModelNumber)
		End If
	End Sub

	Private Sub SetOriginalValue(sender As Object, e As RoutedEventArgs)
        ' Restores each selected field to its OriginalValue, then refreshes so the grid shows it.
        For Each v As DisplayRecipeField In dgRecipe.SelectedItems
            v.Value = v.OriginalValue
        Next
        dgRecipe.Items.Refresh()
	End Sub

	''' <summary>
	''' Precedence: a matching column name, then an ENVIRONMENT:: or LITERAL:: prefix
	''' (case-insensitive), else the source text itself. Examples: a DBNull column gives "",
	''' "LITERAL::5" gives "5", "ENVIRONMENT::Line" gives the Value of environment item "Line", and
	''' only the second segment is kept, so "LITERAL::a::b" gives "a".
	''' </summary>
	Private Function ParseRecipeValue(ByVal sSourceFromRecipe As String, ByVal dr As DataRow) As String

		Dim ret_val As String = ""

		If dr.Table.Columns.Contains(sSourceFromRecipe) Then
			If Not IsDBNull(dr(sSourceFromRecipe)) Then ret_val = CStr(dr(sSourceFromRecipe))
		ElseIf sSourceFromRecipe.ToUpper.StartsWith("ENVIRONMENT::") Then
			ret_val = myEnvironment.Item(Split(sSourceFromRecipe, "::")(1)).Value.ToString
		ElseIf sSourceFromRecipe.ToUpper.StartsWith("LITERAL::") Then
			ret_val = Split(sSourceFromRecipe, "::")(1)
		Else
			ret_val = sSourceFromRecipe
		End If
		Return ret_val
	End Function

	''' <summary>
	''' Both checks run before any request, so nothing is sent unless every scan item and circuit is
	''' ready. Each template is cloned so myRecipes keeps its original sources.
	''' </summary>
	Private Sub StartCycle()
		' before we start the cycle, make sure all ScanItem values are entered and appropriate
		If Not ValidateScanItems() Then
			MsgBox("Please enter a valid value for all scan items.", MsgBoxStyle.Information, "Scan Items Invalid")
			Return
		End If
		If Not ValidateRecipes() Then
			MsgBox("Please select recipes for all circuits.", MsgBoxStyle.Information, "Recipe Exception")
			Return
		End If
        ' serialize the Control Data into Base64 encoded strings to send via URL to Dataserv Engine (well, really just serialize the scanitem and recipe collections

        Dim sScanItems As String = AlveZa.[Global].Functions.SerializeToBase64(myScanItems)
        Dim oTheseRecipes As New RecipeCollection
        For Each c As Circuit In GetSelectedCycle.Circuits

            ' Get the template recipe for this run
            Dim r As Recipe = CType(AlveZa.[Global].Functions.Clone(myRecipes(Replace(c.Recipe, "RECIPE::", ""))), Recipe)
            r.RunThisModelCircuit = c.Name
            For Each rf As RecipeField In r.RecipeFields
                ' Get the DisplayRecipeField
                Dim drf As DisplayRecipeField = Nothing
                ' Fields are paired by Display text; ValidateRecipes has already ensured an entry
                ' for this circuit exists.
                For Each k As DisplayRecipeField In RecipeRunData(c.Name).RecipeFields
                    If k.Display = rf.Display Then
                        drf = k
                        Exit For
                    End If
                Next
                Dim sValue As String = drf.Value
                ' Example: "12" becomes "LITERAL::12", while "ENVIRONMENT::Line" stays a reference
                ' resolved by the server.
                If sValue.Contains("::") Then rf.Source = sValue Else rf.Source = "LITERAL::" & sValue '  becomes a constant and just stays
            Next

            oTheseRecipes.Add(r)
        Next

		Dim sStartCycleRequest As String = "http://" & myHost & ":" & myPort & "/RunThisModel?ScanItems=" & sScanItems & "&Cycle=" & GetSelectedCycle.Name & "&Recipes=" & AlveZa.[Global].Functions.SerializeToBase64(oTheseRecipes)

		Dim dsStartCycleResponse As New DataSet
		dsStartCycleResponse.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

		Try

			dsStartCycleResponse.ReadXml(sStartCycleRequest)

			' Tables(0) is the Response table fixed by the schema; status 1 means success,
			' anything else shows the server's ObjectData as the error.
			If dsStartCycleResponse.Tables(0).Rows(0)("ResponseStatus") <> 1 Then

				MsgBox("Error Returned from Dataserv Engine: " & dsStartCycleResponse.Tables(0).Rows(0)("ObjectData").ToString, MsgBoxStyle.Exclamation, "General Failure")

			Else
				' raise an event to notify the host that it should terminate
				RaiseEvent TerminationRequest(Me, Nothing)

			End If

		Catch ex As Exception

			MsgBox("Failed To Start Cycle!" & vbCrLf & vbCrLf & "Error Message: " & ex.Message, MsgBoxStyle.Critical, "Error Communicating with Dataserv Engine")

		End Try
    End Sub

#End Region

#Region " Form Validation Methods "


	''' <summary>
	''' Every scan item needs a non-blank value and must pass its own Validate; the loop stops at
	''' the first failure.
	''' </summary>
	Private Function ValidateScanItems() As Boolean

		Dim bolRetval As Boolean = True
		For Each si As ScanItem In dgScanItems.Items
			If Trim(si.Value) = "" OrElse Not si.Validate Then
				bolRetval = False
				Exit For
			End If
		Next
		Return bolRetval

	End Function

	''' <summary>
	''' False when no cycle is selected; otherwise each circuit of that cycle needs a RecipeRunData
	''' entry, which SetCommandRecipe adds.
	''' </summary>
	Private Function ValidateRecipes() As Boolean

		Dim bolRetval As Boolean = True

		Dim cy As Cycle = GetSelectedCycle()
		If cy Is Nothing Then Return False

		For Each cc As Circuit In cy.Circuits
			If Not RecipeRunData.ContainsKey(cc.Name) Then
				bolRetval = False
				Exit For
			End If
		Next

		Return bolRetval
	End Function
#End Region



#End Region

End Class
