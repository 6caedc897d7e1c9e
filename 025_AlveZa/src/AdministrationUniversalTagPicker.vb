''' <summary>
''' Builds a picker dialog that loads several configuration data sets and lets the user choose one
''' reference string, such as a tag, environment item, special value, device tag, table field or
''' literal, then raises OnSelection with it. DisplayForm stores the data path, loads every DataSet
''' from its file with an inline XSD schema, fills each tab's list or tree, and shows the form. Tree
''' nodes carry either a List(Of String) of full reference strings or a DataRow, and the AfterSelect
''' handlers turn the selected node's Tag into list view items whose own Tag holds the reference or
''' row. Copy menu items put the selected reference on the clipboard. Button1 builds the reference
''' for the active tab, raises OnSelection only when it is non-empty, and hides the form.
''' </summary>
Public Class AdministrationUniversalTagPicker

    ''' <summary>
    ''' Data folder handed to Files.ReadDataSet for every configuration file; it must be set before
    ''' FillDatasets runs.
    ''' </summary>
    Dim sDataPath As String
    ''' <summary>
    ''' Each DataSet below is loaded once in FillDatasets and then only read by the Fill and Compile
    ''' methods and the selection handlers.
    ''' </summary>
    Dim dsTagGroup As DataSet
    Dim dsTaglist As DataSet
    Dim dsEnvironment As DataSet
    Dim dsFlowmeters As DataSet
    Dim dsInficons As DataSet
    Dim dsCycle As DataSet
    Dim dsCircuit As DataSet
    Dim dsTable As DataSet
    Dim dsScanItems As DataSet
    Dim dsRecipes As DataSet
    Dim dsModbus As DataSet

    ''' <summary>
    ''' Entry point: the path must be stored first because FillDatasets reads it, and FillDatasets
    ''' must finish before FillControls because every Fill method enumerates the loaded tables.
    ''' </summary>
    Public Sub DisplayForm(ByVal sPath As String)
        sDataPath = sPath
        FillDatasets()
        FillControls()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Fills each tab from the already loaded DataSets; calling it twice would add every item
    ''' again, because none of the Fill methods clear their control first.
    ''' </summary>
    Private Sub FillControls()
        FillTagGroups()
        FillEnvironment()
        FillSpecials()
        FillFlowmeters()
        FillInficons()
        FillTables()
        FillModbus()
    End Sub

    ''' <summary>
    ''' Each list item keeps its whole Table row in Tag so lvTables_SelectedIndexChanged can read
    ''' Table_Id and mnuCopyColumn can read Name.
    ''' </summary>
    Private Sub FillTables()
        For Each dr As DataRow In dsTable.Tables("Table").Rows
            lvTables.Items.Add(dr.Item("Display")).Tag = dr
        Next
    End Sub

    ''' <summary>
    ''' Rows whose DeviceName is 3 get a single node with the hypot tag list; every other row gets a
    ''' node with its base tags plus two child nodes for the derived and I-Guide lists.
    ''' </summary>
    Private Sub FillInficons()
        For Each dr As DataRow In dsInficons.Tables("INFICON").Rows
            If dr.Item("DeviceName").ToString = "3" Then
                ' The node Tag is the List(Of String) that SetInficonTags later expands into
                ' lvInficonTags.
                tvInficons.Nodes.Add("Inficon: '" & dr.Item("Name") & "'").Tag = CompileGBIPHypotTags(dr)
            Else
                Dim tn As TreeNode = tvInficons.Nodes.Add("Inficon: '" & dr.Item("Name") & "'")
                tn.Tag = CompileInficonTags(dr)
                ' Child nodes carry their own lists, so selecting the parent shows only the base
                ' tags and selecting a child shows only that child's tags.
                tn.Nodes.Add("Derived Tags").Tag = CompileInficonDerivedTags(dr)
                tn.Nodes.Add("I-Guide Tags").Tag = CompileInficonIguideTags(dr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Produces 25 references: five fixed names plus numbered leak rate points 1 through 20, all
    ''' prefixed with Inficon_ and the device name, for example
    ''' Inficon_Leak1::TAG::InficonLiveReading_Numeric.
    ''' </summary>
    Private Function CompileInficonDerivedTags(ByVal dr As DataRow) As List(Of String)
        Dim references As New List(Of String)
        ' The prefix has no TAGGROUP:: part; mnuCopyInficonTag and Button1 add it when the
        ' reference is used.
        Dim sPrefix As String = "Inficon_" & dr.Item("Name") & "::TAG::"
        references.Add(sPrefix & "InficonLiveReading_Numeric")
        references.Add(sPrefix & "InficonIGuideGlobalLevel_Numeric")
        references.Add(sPrefix & "InficonIGuideGlobalLevel_Units")
        references.Add(sPrefix & "InficonIGuideGlobalTrigger_Numeric")
        references.Add(sPrefix & "InficonIGuideLeakRate_Point_Units")
        ' Point numbers run from 1 to 20 with no zero padding, giving names such as
        ' InficonIGuideLeakRate_Point_7_Numeric.
        For i As Integer = 1 To 20
            references.Add(sPrefix & "InficonIGuideLeakRate_Point_" & i.ToString & "_Numeric")
        Next
        Return references
    End Function

    ''' <summary>
    ''' Produces nine fixed I-Guide names followed by InficonIGuideLeakRate_Point_1 through _20, 29
    ''' references in all, with the same Inficon_ prefix as the other Inficon lists.
    ''' </summary>
    Private Function CompileInficonIguideTags(ByVal dr As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "Inficon_" & dr.Item("Name") & "::TAG::"
        references.Add(sPrefix & "InficonIGuideGlobalLeakRate")
        references.Add(sPrefix & "InficonIGuideSniffPoints")
        references.Add(sPrefix & "InficonIGuideGlobalTrigger")
        references.Add(sPrefix & "InficonIGuideGlobalLevel")
        references.Add(sPrefix & "InficonIGuideProgramNumber")
        references.Add(sPrefix & "InficonIGuideProgramName")
        references.Add(sPrefix & "InficonIGuideMeasureTime")
        references.Add(sPrefix & "InficonIGuideWaitTime")
        references.Add(sPrefix & "InficonIGuideCurrentPoint")
        For i As Integer = 1 To 20
            references.Add(sPrefix & "InficonIGuideLeakRate_Point_" & i.ToString)
        Next
        Return references
    End Function

    ''' <summary>
    ''' Produces the 18 base tag references shown when the top-level Inficon node is selected.
    ''' </summary>
    Private Function CompileInficonTags(ByVal dr As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "Inficon_" & dr.Item("Name") & "::TAG::"
        references.Add(sPrefix & "InficonSerialNumber")
        references.Add(sPrefix & "InficonSoftwareVersion")
        references.Add(sPrefix & "InficonName")
        references.Add(sPrefix & "InficonStatus")
        references.Add(sPrefix & "InficonStatus_LeakGas")
        references.Add(sPrefix & "InficonStatus_LeakNominal")
        references.Add(sPrefix & "InficonStatus_LeakEffective")
        references.Add(sPrefix & "InficonStatus_ZeroStatus")
        references.Add(sPrefix & "InficonStatus_ZeroTime")
        references.Add(sPrefix & "InficonCurrentFlow")
        references.Add(sPrefix & "InficonLiveReading")
        references.Add(sPrefix & "InficonErrorStatus")
        references.Add(sPrefix & "InficonStart")
        references.Add(sPrefix & "InficonStandby")
        references.Add(sPrefix & "InficonSearchLevel")
        references.Add(sPrefix & "InficonGasTriggerLevel")
        references.Add(sPrefix & "InficonSearchLevelExceeded")
        references.Add(sPrefix & "InficonTriggerLevelExceeded")
        Return references
    End Function

    ''' <summary>
    ''' Builds the hypot tag references for rows whose DeviceName is 3, using the same Inficon_
    ''' prefix so the copy and select paths treat them like the other Inficon lists.
    ''' </summary>
    Private Function CompileGBIPHypotTags(ByVal dr As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "Inficon_" & dr.Item("Name") & "::TAG::"
        references.Add(sPrefix & "HypotSetAC")
        references.Add(sPrefix & "HypotSetDC")
        references.Add(sPrefix & "HypotRunTest")
        references.Add(sPrefix & "HypotReset")
        references.Add(sPrefix & "HypotFileLoad")
        references.Add(sPrefix & "HypotFileSave")
        references.Add(sPrefix & "HypotFileDelete")
        references.Add(sPrefix & "HypotVoltage")
        references.Add(sPrefix & "HypotChargeLo")
        references.Add(sPrefix & "HypotContinuity")
        references.Add(sPrefix & "HypotContinuityHi")
        references.Add(sPrefix & "HypotContinuityLo")
        references.Add(sPrefix & "HypotContinuityOffset")
        references.Add(sPrefix & "HypotRampUp")
        references.Add(sPrefix & "HypotRampDown")
        references.Add(sPrefix & "HypotRampHi")
        references.Add(sPrefix & "HypotDwell")
        references.Add(sPrefix & "HypotDelay")
        references.Add(sPrefix & "HypotArc")
        references.Add(sPrefix & "HypotArcDetect")
        references.Add(sPrefix & "HypotHiLimit")
        references.Add(sPrefix & "HypotLoLimit")
        references.Add(sPrefix & "HypotFrequency")
        references.Add(sPrefix & "HypotRampUp")
        references.Add(sPrefix & "HypotReadTestData")
        references.Add(sPrefix & "HypotReadMaxCurrent")
        references.Add(sPrefix & "HypotReadStep01Result")
        references.Add(sPrefix & "HypotReadRemoteReset")
        references.Add(sPrefix & "HypotReadRemoteInterlock")
        references.Add(sPrefix & "HypotReadUSBStick")
        references.Add(sPrefix & "HypotReadFileName")
        references.Add(sPrefix & "HypotReadFileName01")
        references.Add(sPrefix & "HypotReadPrompt")
        references.Add(sPrefix & "HypotReadPromptStep01")
        references.Add(sPrefix & "HypotReadStepParameters")
        references.Add(sPrefix & "HypotReadStep01Parameters")
        Return references
    End Function

    ''' <summary>
    ''' Flowmeter parent nodes get no Tag, so selecting one only clears lvFlowTags; the Registers,
    ''' Coils and Inputs children hold the lists.
    ''' </summary>
    Private Sub FillFlowmeters()
        For Each dr As DataRow In dsFlowmeters.Tables("FLOWMETER").Rows
            Dim tn As TreeNode = tvFlowmeters.Nodes.Add("Flowmeter '" & dr.Item("Display") & "'")
            tn.Nodes.Add("Registers").Tag = CompileFlowmeterRegisters(dr)
            tn.Nodes.Add("Coils").Tag = CompileFlowmeterCoils(dr)
            tn.Nodes.Add("Inputs").Tag = CompileFlowmeterInputs(dr)
        Next
    End Sub

    Private Function CompileFlowmeterInputs(ByVal drMeter As DataRow) As List(Of String)
        Dim references As New List(Of String)
        ' Unlike the Inficon lists these references already start with TAGGROUP::, so the copy and
        ' select paths use them unchanged; for Display FM1 and TagPrefix A_ this gives
        ' TAGGROUP::FM1::TAG::A_Zero Calibration In Progress.
        Dim sPrefix As String = "TAGGROUP::" & drMeter("Display") & "::TAG::" & drMeter("TagPrefix")
        references.Add(sPrefix & "Zero Calibration In Progress")
        Return references
    End Function

    ''' <summary>
    ''' TagPrefix is joined directly to the point name with no separator, so any separator must be
    ''' part of the configured prefix.
    ''' </summary>
    Private Function CompileFlowmeterCoils(ByVal drMeter As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "TAGGROUP::" & drMeter("Display") & "::TAG::" & drMeter("TagPrefix")
        references.Add(sPrefix & "Reset Totalizers")
        references.Add(sPrefix & "Reset Inventories")
        references.Add(sPrefix & "Perform Zero Calibration")
        Return references
    End Function

    ''' <summary>
    ''' Fourteen register references, nine values followed by the five unit entries, each with the
    ''' same TAGGROUP prefix built from Display and TagPrefix.
    ''' </summary>
    Private Function CompileFlowmeterRegisters(ByVal drMeter As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "TAGGROUP::" & drMeter("Display") & "::TAG::" & drMeter("TagPrefix")
        references.Add(sPrefix & "Mass Flow Rate")
        references.Add(sPrefix & "Density")
        references.Add(sPrefix & "Temperature")
        references.Add(sPrefix & "Volume Flow Rate")
        references.Add(sPrefix & "Pressure")
        references.Add(sPrefix & "Mass Total")
        references.Add(sPrefix & "Volume Total")
        references.Add(sPrefix & "Mass Inventory")
        references.Add(sPrefix & "Volume Inventory")
        references.Add(sPrefix & "Mass Flow Unit")
        references.Add(sPrefix & "Density Unit")
        references.Add(sPrefix & "Temperature Unit")
        references.Add(sPrefix & "Volume Flow Unit")
        references.Add(sPrefix & "Pressure Unit")
        Return references
    End Function

    ''' <summary>
    ''' Builds the Special tree: one fixed node of system values, then one node per cycle with its
    ''' scan items and a node per circuit of that cycle carrying circuit, recipe and recipe table
    ''' references.
    ''' </summary>
    Private Sub FillSpecials()
        Dim tn As TreeNode = tvSpecial.Nodes.Add("System Info, Special Tags not related to Cycles/Circuits")
        Dim references As New List(Of String)
        ' SPECIAL:: entries are plain references with no group; SetSpecialTags shows only the last
        ' segment, so NOW, NOW.SHORT and NOW.TICKS stay distinct.
        references.Add("SPECIAL::CONFIGURATIONDATAPATH")
        references.Add("SPECIAL::COMPUTERNAME")
        references.Add("SPECIAL::NOW")
        references.Add("SPECIAL::NOW.SHORT")
        references.Add("SPECIAL::NOW.TICKS")
        references.Add("TAGGROUP::SpecialStreams::Tag::CurrentClients")
        references.Add("TAGGROUP::SpecialStreams::TAG::CurrentRequests")
        references.Add("TAGGROUP::SpecialStreams::TAG::RunningCycles")
        tn.Tag = references

        ' Each cycle node's Tag holds its RunningCycle::<name>::SPECIAL:: references, and its Scan
        ' Items child holds the scan item stream references for that cycle.
        For Each dr As DataRow In dsCycle.Tables("CYCLE").Rows
            Dim tnCycle As TreeNode = tvSpecial.Nodes.Add("Cycle: '" & dr.Item("Name") & "'")
            tnCycle.Tag = CompileCycleSpecialTags(dr.Item("Name"))
            Dim tnCycleScanItems As TreeNode = tnCycle.Nodes.Add("Scan Items")
            tnCycleScanItems.Tag = CompileScanItems(dr.Item("Name"))
            ' Single quotes in the cycle name are doubled for the DataTable.Select filter literal;
            ' a cycle named Bob's becomes Cycle='Bob''s'.
            Dim drCircuits() As DataRow = dsCircuit.Tables("CIRCUIT").Select("Cycle='" & dr.Item("Name").ToString.Replace("'", "''") & "'")
            For Each drCircuit As DataRow In drCircuits
                Dim tnCircuit As TreeNode = tnCycle.Nodes.Add("Circuit: '" & drCircuit.Item("Name") & "'")
                tnCircuit.Tag = CompileCircuitItems(drCircuit)

                ' The Recipe Items node is added before the Try, so if recipe lookup throws it
                ' stays in the tree with no Tag and shows an empty list when selected.
                Dim tnRecipe As TreeNode = tnCircuit.Nodes.Add("Recipe Items")
                ' If CompileRecipeItems throws, the Items from Recipe Table node is never added
                ' for that circuit, the message is shown once for that circuit, and the loop moves
                ' on to the next circuit.
                Try
                    tnRecipe.Tag = CompileRecipeItems(dr.Item("Name"), drCircuit)
                    Dim tnRecipeTable As TreeNode = tnCircuit.Nodes.Add("Items from Recipe Table")
                    tnRecipeTable.Tag = CompileRecipeTableItems(dr.Item("Name"), drCircuit)
                Catch ex As Exception
                    MsgBox("Could not load Recipe Items, Recipes for some circuits may not yet be mapped.", MsgBoxStyle.Information, "Special Tags Incomplete")
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills lvSpecial from the selected node's list, storing the full reference in each item's Tag
    ''' while showing only the text after the last ::.
    ''' </summary>
    Private Sub SetSpecialTags(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvSpecial.AfterSelect
        lvSpecial.Items.Clear()
        ' Remembers which displayed names are already listed so each last segment appears once;
        ' the first reference with that segment wins and later ones are skipped.
        Dim shownNames As New List(Of String)
        ' Nodes whose Tag is not a string list, such as a Recipe Items node left empty after a
        ' failure, just leave the list cleared.
        If TypeOf (e.Node.Tag) Is List(Of String) Then
            For Each sReference As String In DirectCast(e.Node.Tag, List(Of String))
                ' Splitting on :: and taking the last element turns
                ' RUNNINGCIRCUIT::C1::SPECIAL::CIRCUITID into CIRCUITID; a reference with no ::
                ' shows in full.
                Dim sArr() As String = Split(sReference, "::")
                Dim sItem As String = sArr(sArr.Count - 1)
                If shownNames.Contains(sItem) = False Then
                    lvSpecial.Items.Add(sItem).Tag = sReference
                    shownNames.Add(sItem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same expansion as SetSpecialTags but without removing repeated names, so every entry in the
    ''' node's list becomes an item.
    ''' </summary>
    Private Sub SetFlowmeterTags(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvFlowmeters.AfterSelect
        lvFlowTags.Items.Clear()
        If TypeOf (e.Node.Tag) Is List(Of String) Then
            For Each sReference As String In DirectCast(e.Node.Tag, List(Of String))
                Dim sArr() As String = Split(sReference, "::")
                Dim sItem As String = sArr(sArr.Count - 1)
                ' For TAGGROUP::FM1::TAG::A_Density the item text is A_Density, because the prefix
                ' is glued to the point name without a separator.
                lvFlowTags.Items.Add(sItem).Tag = sReference
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks up the selected device's registers through the relation columns ADO.NET generates for
    ''' nested schema elements: Device_Id links Device to its Registers row and Registers_Id links
    ''' that row to its Register rows.
    ''' </summary>
    Private Sub SetModbusTags(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Me.ListView1.Items.Clear()
        ' Every node in TreeView1 is added by FillModbus with a Device row as its Tag, so this
        ' assignment expects a DataRow.
        Dim drDevice As DataRow = e.Node.Tag

        ' Only the first Registers row of the device is used; the schema nests one Registers
        ' element per Device.
        Dim drRegisters As DataRow = dsModbus.Tables("Registers").Select("Device_Id=" & drDevice("Device_Id"))(0)
        Dim drRegister() As DataRow = dsModbus.Tables("Register").Select("Registers_Id=" & drRegisters("Registers_Id"))

        ' Item text is Prefix plus register Name and the Tag is the full reference; for device
        ' Pump with Prefix P1_ and register Speed the text is P1_Speed and the Tag is
        ' TAGGROUP::Pump::TAG::P1_Speed.
        For Each drr In drRegister
            Dim fields As String = drr("Name")
            Dim lvi = Me.ListView1.Items.Add(drDevice("Prefix") & fields)
            lvi.Tag = $"TAGGROUP::{drDevice("Name")}::TAG::" & drDevice("Prefix") & fields
        Next

    End Sub

    ''' <summary>
    ''' Expands the selected Inficon node's list; item Tags keep the reference without TAGGROUP::,
    ''' which the copy and select paths add.
    ''' </summary>
    Private Sub SetInficonTags(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvInficons.AfterSelect
        lvInficonTags.Items.Clear()
        If TypeOf (e.Node.Tag) Is List(Of String) Then
            For Each sReference As String In DirectCast(e.Node.Tag, List(Of String))
                Dim sArr() As String = Split(sReference, "::")
                lvInficonTags.Items.Add(sArr(sArr.Count - 1)).Tag = sReference
            Next
        End If
    End Sub

    ''' <summary>
    ''' Circuit-level specials are keyed by circuit name under RUNNINGCIRCUIT, for example
    ''' RUNNINGCIRCUIT::C1::SPECIAL::CIRCUITSTARTTIME.
    ''' </summary>
    Private Function CompileCircuitItems(ByVal dr As DataRow) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "RUNNINGCIRCUIT::" & dr.Item("Name") & "::SPECIAL::"

        references.Add(sPrefix & "CIRCUITID")
        references.Add(sPrefix & "CIRCUITSTARTTIME")
        references.Add(sPrefix & "CIRCUIT_CYCLENAME")
        references.Add(sPrefix & "KEYCOMPONENTSVERIFIED")
        Return references
    End Function

    ''' <summary>
    ''' Finds the circuit again among its cycle's circuits and, when the same row object matches,
    ''' lists ACTIVERECIPE references built from each RecipeField Source of the circuit's recipe.
    ''' </summary>
    Private Function CompileRecipeItems(ByVal sCycleName As String, ByVal circuitRow As DataRow) As List(Of String)
        Dim returnValue As New List(Of String)
        Dim circuitRows() As DataRow = dsCircuit.Tables("CIRCUIT").Select("Cycle='" & sCycleName.Replace("'", "''") & "'")
        For Each dr As DataRow In circuitRows
            ' Comparison is by row reference with Is, not by name, so circuitRow must be a row
            ' from dsCircuit, as FillSpecials supplies.
            If circuitRow Is dr Then
                Dim sPrefix As String = "RUNNINGCIRCUIT::" & dr.Item("NAME") & "::ACTIVERECIPE::"
                ' Takes the text after the first :: of the Recipe column, so A::B gives B; a value
                ' with no :: makes index 1 fail, and FillSpecials catches that and shows its
                ' message.
                Dim recipeName As String = Split(dr.Item("Recipe"), "::")(1)
                Dim recipeRows() As DataRow = dsRecipes.Tables("RECIPE").Select("Name='" & recipeName & "'")
                ' When no recipe has that name the list stays empty and the node shows nothing.
                If recipeRows.Length >= 1 Then
                    ' RECIPE_Id is the generated relation column that ties each RecipeField row to
                    ' its parent RECIPE row; only the first matching recipe is used.
                    Dim recipeFields() As DataRow = dsRecipes.Tables("RecipeField").Select("RECIPE_Id=" & recipeRows(0).Item("RECIPE_Id"))
                    ' Each field yields RUNNINGCIRCUIT::<circuit>::ACTIVERECIPE::<Source>, so the
                    ' picker shows the Source names as items.
                    returnValue.AddRange(From drField As DataRow In recipeFields Select sPrefix & CStr(drField("Source")))
                End If
            End If
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Same circuit and recipe lookup as CompileRecipeItems, but lists the fields of the recipe's
    ''' SourceTable under the ACTIVERECIPETABLEVALUE segment.
    ''' </summary>
    Private Function CompileRecipeTableItems(ByVal sCycleName As String, ByVal circuitRow As DataRow) As List(Of String)
        Dim returnValue As New List(Of String)
        Dim circuitRows() As DataRow = dsCircuit.Tables("CIRCUIT").Select("Cycle='" & sCycleName.Replace("'", "''") & "'")
        For Each dr As DataRow In circuitRows
            If circuitRow Is dr Then
                Dim sPrefix As String = "RUNNINGCIRCUIT::" & dr.Item("NAME") & "::ACTIVERECIPETABLEVALUE::"
                Dim recipeName As String = Split(dr.Item("Recipe"), "::")(1)
                Dim recipeRows() As DataRow = dsRecipes.Tables("RECIPE").Select("Name='" & recipeName & "'")
                If recipeRows.Length >= 1 Then
                    ' The recipe's SourceTable names a row in dsTable; the Table schema declares
                    ' Name unique.
                    Dim tableRow As DataRow() = dsTable.Tables("Table").Select("Name='" & recipeRows(0).Item("SourceTable") & "'")
                    ' Fields are listed only when exactly one table matches; zero or several
                    ' matches leave the list empty.
                    If tableRow.Length = 1 Then
                        ' Table_Id is the generated column linking Field rows to their Table row,
                        ' the same link lvTables_SelectedIndexChanged uses.
                        Dim fields() As DataRow = dsTable.Tables("Field").Select("Table_Id=" & tableRow(0).Item("Table_Id"))
                        returnValue.AddRange(From drField As DataRow In fields Select sPrefix & CStr(drField("Name")))
                    End If
                End If
            End If
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Cycle-level specials use the RunningCycle::&lt;name&gt;::SPECIAL:: prefix with two entries,
    ''' CYCLEID and KEYCOMPONENTSVERIFIED.
    ''' </summary>
    Private Function CompileCycleSpecialTags(ByVal sName As String) As List(Of String)
        Dim references As New List(Of String)
        Dim sPrefix As String = "RunningCycle::" & sName & "::SPECIAL::"
        references.Add(sPrefix & "CYCLEID")
        references.Add(sPrefix & "KEYCOMPONENTSVERIFIED")
        Return references
    End Function

    ''' <summary>
    ''' Builds scan item stream references for a cycle: first every scan item name, then each name
    ''' with suffixes _1 through _10, all ordered by the Type column.
    ''' </summary>
    Private Function CompileScanItems(ByVal sCycleName As String) As List(Of String)
        Dim references As New List(Of String)
        ' A cycle with no circuits gets an empty list, because both loops below run once per
        ' circuit row.
        Dim CircuitRows = dsCircuit.Tables("CIRCUIT").Select("Cycle='" & sCycleName.Replace("'", "''") & "'")

        For Each circuitRow In CircuitRows
            ' All references share the SpecialStreams group with RunningCycle.<cycle>.SCANITEM. as
            ' the tag name stem, for example RunningCycle.Main.SCANITEM.Serial.
            Dim sPrefix = "TAGGROUP::SpecialStreams::TAG::RunningCycle." & sCycleName & ".SCANITEM."
            ' Select with an empty filter and sort Type ASC returns every ScanItem row ordered by
            ' Type, which sets the order shown in the list.
            For Each ScanItem In dsScanItems.Tables("ScanItem").Select("", "Type ASC")
                references.Add(sPrefix & ScanItem("Name"))
            Next
        Next

        ' Second pass adds the numbered forms; with three scan items and one circuit this yields 3
        ' plain plus 30 numbered references.
        For Each circuitRow In CircuitRows
            Dim sPrefix = "TAGGROUP::SpecialStreams::TAG::RunningCycle." & sCycleName & ".SCANITEM."
            For Each ScanItem In dsScanItems.Tables("ScanItem").Select("", "Type ASC")
                ' Suffixes run from _1 to _10, giving names such as Serial_4.
                For i As Integer = 1 To 10
                    references.Add(sPrefix & ScanItem("Name") & "_" & i.ToString)
                Next
            Next
        Next

        Return references
    End Function

    ''' <summary>
    ''' Each item keeps its ENVIRONMENTITEM row so the copy and select paths can read Name while the
    ''' list shows Display.
    ''' </summary>
    Private Sub FillEnvironment()
        For Each dr As DataRow In dsEnvironment.Tables("ENVIRONMENTITEM").Rows
            lvEnvironment.Items.Add(dr.Item("Display")).Tag = dr
        Next
    End Sub

    ''' <summary>
    ''' Group rows are stored in Tag so FillTags can filter the TAG table by the selected GroupName.
    ''' </summary>
    Private Sub FillTagGroups()
        For Each dr As DataRow In dsTagGroup.Tables("TAGGROUP").Rows
            lvGroups.Items.Add(dr.Item("GroupName")).Tag = dr
        Next

    End Sub

    ''' <summary>
    ''' One root node per Modbus device, each holding its Device row for SetModbusTags; devices have
    ''' no child nodes.
    ''' </summary>
    Private Sub FillModbus()
        For Each drDevice As DataRow In dsModbus.Tables("Device").Rows
            Dim nd As New TreeNode(drDevice("Name"))
            nd.Tag = drDevice
            Me.TreeView1.Nodes.Add(nd)
        Next
    End Sub

    ''' <summary>
    ''' Shows the tags of the single selected group with Name and Alias columns, keeping the TAG row
    ''' in each item's Tag for copying and selection.
    ''' </summary>
    Private Sub FillTags()
        Me.lvTags.Items.Clear()
        ' Expects exactly one selected group, which lvGroups_SelectedIndexChanged checks before
        ' calling this.
        Dim drs() As DataRow = dsTaglist.Tables("TAG").Select("GroupName='" & DirectCast(lvGroups.SelectedItems(0).Tag, DataRow)("GroupName") & "'")
        For Each drTag As DataRow In drs
            ' A missing Alias comes back as DBNull because the schema makes it optional, and is
            ' shown as N/A.
            Dim sAlias As String = If(drTag("Alias") Is DBNull.Value, "N/A", drTag("Alias"))
            Me.lvTags.Items.Add(New ListViewItem(New String() {drTag("Name"), sAlias})).Tag = drTag
        Next
    End Sub

    ''' <summary>
    ''' Selection changes fire as items are deselected and selected, so the tag list is only rebuilt
    ''' when exactly one group is selected and is cleared otherwise.
    ''' </summary>
    Private Sub lvGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroups.SelectedIndexChanged
        If lvGroups.SelectedItems.Count = 1 Then
            FillTags()
        Else
            lvTags.Items.Clear()
        End If
    End Sub

    Private Sub mnuCopyTag_Click(sender As Object, e As EventArgs) Handles mnuCopyTag.Click
        If lvTags.SelectedItems.Count = 1 Then
            Dim dr As DataRow = CType(lvTags.SelectedItems(0).Tag, DataRow)
            ' Builds the reference from the row, for example TAGGROUP::Line1::TAG::Speed for group
            ' Line1 and tag Speed.
            Clipboard.SetText("TAGGROUP::" & dr.Item("GroupName") & "::TAG::" & dr.Item("Name"))
        End If
    End Sub

    Private Sub mnuCopyEnvironment_Click(sender As Object, e As EventArgs) Handles mnuCopyEnvironment.Click
        If Me.lvEnvironment.SelectedItems.Count = 1 Then
            Dim dr As DataRow = CType(lvEnvironment.SelectedItems(0).Tag, DataRow)
            ' Environment references use Name, not the Display text shown in the list, for example
            ' ENVIRONMENT::StationId.
            Clipboard.SetText("ENVIRONMENT::" & dr.Item("Name"))
        End If
    End Sub

    ''' <summary>
    ''' Loads each configuration file into its DataSet, passing the file identifier from Files, an
    ''' inline XSD schema describing the expected elements, and the data path.
    ''' </summary>
    Private Sub FillDatasets()
        ' The recipe schema nests RecipeField inside RECIPE, which gives the RecipeField table and
        ' its RECIPE_Id link used by CompileRecipeItems.
        dsRecipes = Files.ReadDataSet(Files.RECIPE, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>", sDataPath)
        dsScanItems = Files.ReadDataSet(Files.SCANNERCONFIG, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SCANNERCONFIG"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ScanItem"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" default="""" type=""xs:string"" />              <xs:element name=""Type"" type=""xs:string"" />              <xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/>              <xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/>              <xs:element name=""Source"" />              <xs:element name=""Start"" type=""xs:string"" />              <xs:element name=""Stop"" />              <xs:element name=""Length"" />              <xs:element name=""ShowManual"" type=""xs:boolean"" />              <xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""Validation"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Rule"" type=""xs:string"" />                    <xs:element name=""Action"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        dsTagGroup = Files.ReadDataSet(Files.TAGGROUP, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAGGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""GroupSource"" type=""xs:string"" />              <xs:element name=""PollFrequency"" type=""xs:long"" />              <xs:element name=""Designator"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        dsTaglist = Files.ReadDataSet(Files.TAG, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        dsEnvironment = Files.ReadDataSet(Files.ENVIRONMENT, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        ' The Table schema nests KeyField and Field inside Table, giving the Field table and the
        ' Table_Id link used for the column list and recipe table items.
        dsTable = Files.ReadDataSet(Files.TABLE, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>", sDataPath)
        ' The circuit schema holds Cycle and Recipe as strings; FillSpecials groups circuits by
        ' Cycle and the recipe methods split Recipe on ::.
        dsCircuit = Files.ReadDataSet(Files.CIRCUIT, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CIRCUITS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CIRCUIT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Cycle"" type=""xs:string"" />              <xs:element name=""StartOn"" type=""xs:string"" />              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />              <xs:element name=""StepNumberTag"" type=""xs:string"" />              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Recipe"" type=""xs:string"" />              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""PRINTLINK"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""PRINTCONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""FILETEMPLATE"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""FILESAVECONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""SpawnStyle"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//CIRCUIT"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>", sDataPath)
        dsCycle = Files.ReadDataSet(Files.CYCLE, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CYCLES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CYCLE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""StringModeTag"" type=""xs:string"" />              <xs:element name=""NumericModeTag"" type=""xs:string"" />              <xs:element name=""BarcodePermissionTag"" type=""xs:string"" />              <xs:element name=""StartCycleIdentity"" type=""xs:string"" />              <xs:element name=""WATCHDOGRULE"" maxOccurs=""unbounded"" minOccurs=""0"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Action"" type=""xs:int"" />                    <xs:element name=""Prompt"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""AUTOSTART"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>             <xs:element name=""BELTADORINFICON"" maxOccurs=""unbounded"" minOccurs=""0"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//CYCLE"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique>  </xs:element></xs:schema>", sDataPath)
        ' DeviceName is an optional int here, and FillInficons compares its string form with 3.
        dsInficons = Files.ReadDataSet(Files.INFICON, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BELTADORINFICONINTERFACE"">    <xs:complexType>      <xs:sequence>        <xs:element name=""INFICON"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""PortType"" type=""xs:int"" />              <xs:element name=""PortNumber"" type=""xs:int"" />              <xs:element name=""BaudRate"" type=""xs:int"" />              <xs:element name=""StopBits"" type=""xs:int"" />              <xs:element name=""DataBits"" type=""xs:int"" />              <xs:element name=""Parity"" type=""xs:int"" />              <xs:element name=""Handshake"" type=""xs:int"" />              <xs:element name=""Terminator"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Optional"" type=""xs:boolean"" />              <xs:element minOccurs=""0"" name=""DeviceName"" type=""xs:int"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        dsFlowmeters = Files.ReadDataSet(Files.FLOWMETER, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""FLOWMETERS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""FLOWMETER"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""NodeAddress"" type=""xs:byte"" />              <xs:element name=""CommPort"" type=""xs:int"" />              <xs:element name=""BaudRate"" type=""xs:int"" />              <xs:element name=""StopBits"" type=""xs:int"" />              <xs:element name=""DataBits"" type=""xs:int"" />              <xs:element name=""Parity"" type=""xs:int"" />              <xs:element name=""TagPrefix"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Fluid"" type=""xs:int"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", sDataPath)
        ' The Modbus schema nests Register inside Registers inside Device, which is why
        ' SetModbusTags walks two generated Id columns.
        dsModbus = Files.ReadDataSet(Files.MODBUS, "<?xml version=""1.0"" encoding=""UTF-8""?><xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"" attributeFormDefault=""unqualified"">       <xs:element name=""Devices"">              <xs:complexType>                     <xs:sequence>                            <xs:element name=""Device"">                                   <xs:complexType>                                          <xs:sequence>                                                 <xs:element name=""Name"" type=""xs:string""></xs:element>                                                 <xs:element name=""Prefix"" type=""xs:string""></xs:element>                                                 <xs:element name=""Port"" type=""xs:string""></xs:element>                                                 <xs:element name=""PortType"" type=""xs:int""></xs:element>                                                 <xs:element name=""DataBits"" type=""xs:int""></xs:element>                                                 <xs:element name=""StopBits"" type=""xs:int""></xs:element>                                                 <xs:element name=""Parity"" type=""xs:int""></xs:element>                                                 <xs:element name=""BaudRate"" type=""xs:int""></xs:element>                                                 <xs:element name=""SlaveId"" type=""xs:int""></xs:element>                                                 <xs:element name=""Registers"">                                                        <xs:complexType>                                                               <xs:sequence>                                                                      <xs:element name=""Register"">                                                                             <xs:complexType>                                                                                    <xs:sequence>                                                                                           <xs:element name=""Name"" type=""xs:string""></xs:element>                                                                                           <xs:element name=""Address"" type=""xs:int""></xs:element>                                                                                           <xs:element name=""Length"" type=""xs:int""></xs:element>                                                                                           <xs:element name=""Type"" type=""xs:string""></xs:element>                                                                                           <xs:element name=""ReadInterval"" type=""xs:int""></xs:element>                                                                                       </xs:sequence>                                                                                </xs:complexType>                                                                         </xs:element>                                                                  </xs:sequence>                                                           </xs:complexType>                                                    </xs:element>                                             </xs:sequence>                                      </xs:complexType>                               </xs:element>                        </xs:sequence>                 </xs:complexType>          </xs:element>   </xs:schema>", sDataPath)
    End Sub

    ''' <summary>
    ''' Fills lvColumns with the fields of the single selected table, showing Display with Name in
    ''' brackets and storing the Field row in Tag.
    ''' </summary>
    Private Sub lvTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTables.SelectedIndexChanged
        If lvTables.SelectedItems.Count = 1 Then
            ' Table_Id comes from the selected Table row and is converted to text for the numeric
            ' filter expression.
            Dim drs() As DataRow = dsTable.Tables("Field").Select("Table_Id=" & DirectCast(lvTables.SelectedItems(0).Tag, DataRow)("Table_Id").ToString)
            For Each dr As DataRow In drs
                lvColumns.Items.Add(dr.Item("Display") & " - (" & dr.Item("Name") & ")").Tag = dr
            Next
        Else
            ' Clearing only when the selection is not exactly one means a table must be selected
            ' before mnuCopyColumn can find a table name.
            lvColumns.Items.Clear()
        End If
    End Sub

    Private Sub mnuCopySpecial_Click(sender As Object, e As EventArgs) Handles mnuCopySpecial.Click
        If Me.lvSpecial.SelectedItems.Count = 1 Then
            ' The Special list already stores full references in Tag, so the string is copied
            ' unchanged.
            Clipboard.SetText(DirectCast(lvSpecial.SelectedItems(0).Tag, String))
        End If
    End Sub

    Private Sub mnuCopyFlowTag_Click(sender As Object, e As EventArgs) Handles mnuCopyFlowTag.Click
        If Me.lvFlowTags.SelectedItems.Count = 1 Then
            Clipboard.SetText(DirectCast(lvFlowTags.SelectedItems(0).Tag, String))
        End If
    End Sub

    Private Sub mnuCopyInficonTag_Click(sender As Object, e As EventArgs) Handles mnuCopyInficonTag.Click
        If Me.lvInficonTags.SelectedItems.Count = 1 Then
            ' Inficon references are stored without the group keyword, so TAGGROUP:: is prepended
            ' here, giving TAGGROUP::Inficon_Leak1::TAG::InficonStatus.
            Clipboard.SetText("TAGGROUP::" & DirectCast(lvInficonTags.SelectedItems(0).Tag, String))
        End If
    End Sub

    Private Sub mnuCopyColumn_Click(sender As Object, e As EventArgs) Handles mnuCopyColumn.Click
        If Me.lvColumns.SelectedItems.Count = 1 Then
            ' Combines the selected table's Name with the selected field's Name, for example
            ' TABLE::Results::FIELD::Serial.
            Clipboard.SetText("TABLE::" & DirectCast(lvTables.SelectedItems(0).Tag, DataRow)("Name") & "::FIELD::" & DirectCast(lvColumns.SelectedItems(0).Tag, DataRow)("Name"))
        End If
    End Sub

    ''' <summary>
    ''' Builds the selection for the active tab, using the same formats as the copy menu items, then
    ''' raises OnSelection and hides the form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Stays empty when the active tab has nothing selected, which suppresses the event below.
        Dim sSelection As String = ""
        ' Tab order here must match tbMain: 0 groups, 1 environment, 2 special, 3 flowmeters, 4
        ' Inficon, 5 tables, 6 Modbus, 7 free text.
        If Me.tbMain.SelectedIndex = 0 Then
            If Me.lvTags.SelectedItems.Count = 1 Then
                Dim dr As DataRow = CType(lvTags.SelectedItems(0).Tag, DataRow)
                sSelection = "TAGGROUP::" & dr.Item("GroupName") & "::TAG::" & dr.Item("Name")
            End If
        ElseIf Me.tbMain.SelectedIndex = 1 Then
            If Me.lvEnvironment.SelectedItems.Count = 1 Then
                Dim dr As DataRow = CType(lvEnvironment.SelectedItems(0).Tag, DataRow)
                sSelection = "ENVIRONMENT::" & dr.Item("Name")
            End If
        ElseIf Me.tbMain.SelectedIndex = 2 Then
            If Me.lvSpecial.SelectedItems.Count = 1 Then
                sSelection = DirectCast(lvSpecial.SelectedItems(0).Tag, String)
            End If
        ElseIf Me.tbMain.SelectedIndex = 3 Then
            If Me.lvFlowTags.SelectedItems.Count = 1 Then
                sSelection = DirectCast(lvFlowTags.SelectedItems(0).Tag, String)
            End If
        ElseIf Me.tbMain.SelectedIndex = 4 Then
            If Me.lvInficonTags.SelectedItems.Count = 1 Then
                sSelection = "TAGGROUP::" & CType(lvInficonTags.SelectedItems(0).Tag, String)
            End If
        ElseIf Me.tbMain.SelectedIndex = 5 Then
            If Me.lvColumns.SelectedItems.Count = 1 Then
                sSelection = "TABLE::" & DirectCast(lvTables.SelectedItems(0).Tag, DataRow)("Name") & "::FIELD::" & DirectCast(lvColumns.SelectedItems(0).Tag, DataRow)("Name")
            End If
        ElseIf Me.tbMain.SelectedIndex = 6 Then
            If Me.ListView1.SelectedItems.Count = 1 Then
                ' Modbus items already hold the full TAGGROUP reference built in SetModbusTags.
                sSelection = Me.ListView1.SelectedItems(0).Tag
            End If
        ElseIf Me.tbMain.SelectedIndex = 7 Then
            ' When CheckBox1 is checked the typed text is returned as is, otherwise it is wrapped
            ' as a literal, so typing 42 gives LITERAL::42.
            If Me.CheckBox1.Checked Then
                sSelection = Me.TextBox1.Text
            Else
                sSelection = "LITERAL::" & Me.TextBox1.Text
            End If
        End If

        ' Only non-empty selections are reported; the form is hidden in both cases, so a caller
        ' relying on OnSelection sees nothing when the user closes without choosing.
        If sSelection <> "" Then
            RaiseEvent OnSelection(sSelection)
        End If
        ' The form is hidden, not closed, so its loaded data and filled controls remain in memory.
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Carries the reference string chosen in Button1_Click to the code that opened the picker.
    ''' </summary>
    Public Event OnSelection(ByVal data As String)
End Class
