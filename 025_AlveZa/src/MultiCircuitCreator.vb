''' <summary>
''' Creates a chosen number of numbered copies of one circuit row, working in the editor's circuit
''' DataSet and in locally stored output-mapping and recipe DataSets. The button handler derives a
''' base name and start number from the source name and calls Copy once per new circuit. It then
''' strips the copied output and spawn links and, as the checkboxes ask, adds a spawn link to the
''' next number, a new recipe from CopyLastRecipe and a new output mapping from CopyLastOutput. The
''' three DataSets are shared fields; they are written back to local files at the end, and admin is
''' passed the circuit set.
''' </summary>
Public Class MultiCircuitCreator
    Dim InitialData As DataRow
    Dim admin As AdministrationCircuit
    ' The editor's own circuits, so the source's rename through admin.SetName is kept.
    Dim circuits As DataSet
    ''' <summary>
    ''' Loaded once when the form is created; CopyLastOutput appends to it and Button1_Click saves
    ''' it, so the rows added in one run are written together.
    ''' </summary>
    Dim outputs As DataSet = Files.ReadLocalDataSet(Files.OUTPUTMAPPING)
    Dim recipes As DataSet = Files.ReadLocalDataSet(Files.RECIPE)

    Sub New(ByVal dr As DataRow, ByVal a As AdministrationCircuit)

        ' This call is required by the designer.
        InitializeComponent()
        InitialData = dr
        admin = a
        circuits = a.CircuitDataset
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Uses the first CIRCUIT row as the source, so the editor's dataset must hold at least one
    ''' circuit.
    ''' </summary>
    Sub New(ByVal a As AdministrationCircuit)

        ' This call is required by the designer.
        InitializeComponent()
        circuits = a.CircuitDataset
        InitialData = circuits.Tables("CIRCUIT").Rows(0)
        admin = a
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim name As String = CStr(InitialData("Name"))
            Dim GenOut As Boolean = OutChx.Checked
            Dim Genrec As Boolean = RecChx.Checked
            Dim spawn As Boolean = SpawnChx.Checked

            ' Only the last character of the name counts as its number: Line3 gives base Line and
            ' start 3, while Line12 gives base Line1 and start 2, so its copies become Line13,
            ' Line14 and so on.
            Dim StartNumber As Char = name.ToCharArray()(name.Length - 1)
            Dim basename As Object

            ' A name with no trailing digit, such as Mixer, is renamed Mixer1 here and through
            ' admin.SetName so that the source fits the series, and its copies start at 2.
            If Char.IsNumber(StartNumber) = False Then
                StartNumber = "1"c
                basename = name
                name = CStr(InitialData("Name")) & StartNumber
                admin.SetName(name)
            Else
                basename = name.Substring(0, name.Length - 1)
            End If
            ' Copies run from the source number plus one, and AmountBox.Value copies are made:
            ' Mixer1 with an amount of 3 gives start 2 and end 4, creating Mixer2, Mixer3 and
            ' Mixer4. An amount of 0 makes end smaller than start, so nothing is created.
            Dim sourcenumber As Integer = (Convert.ToInt32(StartNumber.ToString) + 1)
            Dim start As Decimal = (New Decimal(sourcenumber))
            Dim _end As Decimal = ((New Decimal(sourcenumber)) + AmountBox.Value) - New Decimal(1)
            While start <= _end

                'Make copy from initial data
                Copy(InitialData)
                ' Copy appends the new circuit as the last row of CIRCUIT, so that row is the copy
                ' just made.
                Dim lastcopy = circuits.Tables("CIRCUIT").Rows(circuits.Tables("CIRCUIT").Rows.Count - 1)
                lastcopy("Name") = basename & start 'basename will be name without number

                ' Copy duplicated the source's output mappings and spawn links onto the new
                ' circuit. These are removed so the copy has only the ones added below, while the
                ' print links and conditions that Copy made are kept.
                Dim adapted As DataRow() = circuits.Tables("OUTPUTMAPPING").Select("CIRCUIT_Id = " & lastcopy("CIRCUIT_Id"))
                For i As Integer = 0 To adapted.Count - 1
                    circuits.Tables("OUTPUTMAPPING").Rows.Remove(adapted(i))
                Next
                Dim spawned As DataRow() = circuits.Tables("SPAWNEDCIRCUIT").Select("CIRCUIT_Id = " & lastcopy("CIRCUIT_Id"))
                For j As Integer = 0 To spawned.Count - 1
                    circuits.Tables("SPAWNEDCIRCUIT").Rows.Remove(spawned(j))
                Next

                'Add outputs/recipe
                If spawn Then
                    ' Each copy spawns the next name in the series, so with copies 2 to 4 the last
                    ' one points to a fifth name that this run does not create.
                    Dim newrow As DataRow = circuits.Tables("SPAWNEDCIRCUIT").NewRow
                    newrow.Item("Name") = basename & (start + 1)
                    newrow.Item("SpawnStyle") = LanvoVo.SpawnedCircuit.SpawnStyles.OnSkipAndAnyFinish
                    newrow.Item("CIRCUIT_Id") = lastcopy("CIRCUIT_Id")
                    circuits.Tables("SPAWNEDCIRCUIT").Rows.Add(newrow)
                    circuits.AcceptChanges()
                End If
                If Genrec Then
                    'Copy last Recipe
                    CopyLastRecipe("Recipe " & start)
                    ' The circuit refers to its recipe by the RECIPE:: prefix plus the recipe
                    ' name, matching the name just given to CopyLastRecipe.
                    lastcopy("Recipe") = "RECIPE::" & "Recipe " & start

                End If
                If GenOut Then
                    'Copy last output
                    CopyLastOutput("OutputMapping" & start)

                    ' This row in the circuit dataset links the copy to its output mapping by
                    ' name, the same name just passed to CopyLastOutput.
                    Dim newrow As DataRow = circuits.Tables("OUTPUTMAPPING").NewRow
                    newrow.Item("CIRCUIT_Id") = lastcopy("CIRCUIT_Id")
                    newrow.Item("Name") = "OutputMapping" & start
                    circuits.Tables("OUTPUTMAPPING").Rows.Add(newrow)

                End If

                start = start + 1
            End While

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The saves below run even after an exception was shown, so copies made before the failure
        ' are written along with the outputs and recipes.
        Close()
        'Save to local
        Files.WriteLocalDataSet(Files.CIRCUIT, circuits)
        Files.WriteLocalDataSet(Files.OUTPUTMAPPING, outputs)
        Files.WriteLocalDataSet(Files.RECIPE, recipes)
        admin.RaiseDatasetEvent(Me, circuits, [Global].Configuration.ConfigurationDataPath)
    End Sub

    ''' <summary>
    ''' Uses the last OUTPUTMAPPING row of the local outputs dataset as a template: the new row
    ''' takes its Table, and each Mapping row of the template is repeated under the new row's id.
    ''' The new row then becomes the last one, so the next call copies from it.
    ''' </summary>
    Private Sub CopyLastOutput(ByVal name As String)
        Dim newRow As DataRow = outputs.Tables("OUTPUTMAPPING").NewRow
        Dim template = outputs.Tables("OUTPUTMAPPING").Rows(outputs.Tables("OUTPUTMAPPING").Rows.Count - 1)
        newRow.Item("Name") = name
        newRow.Item("Display") = [Global].Functions.AddSpacesToCamelCase(name, False, True)
        newRow.Item("Table") = template.Item("Table")
        outputs.Tables("OUTPUTMAPPING").Rows.Add(newRow)
        outputs.AcceptChanges()

        ' The id is not set here, so it is read back from the row after it has been added and used
        ' for the copied Mapping rows.
        Dim PK_O As Integer = CInt(newRow("OUTPUTMAPPING_Id"))

        For Each item As DataRow In outputs.Tables("Mapping").Select("OUTPUTMAPPING_Id=" + template("OUTPUTMAPPING_Id").ToString())
            Dim row As DataRow = outputs.Tables("Mapping").NewRow
            row("OUTPUTMAPPING_Id") = PK_O
            row("Source") = item("Source").ToString()
            If row("Source") Is DBNull.Value Then row("Source") = ""
            row("Destination") = item("Destination")
            outputs.Tables("Mapping").Rows.Add(row)

        Next
        outputs.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Works like CopyLastOutput on the local recipe dataset. The last RECIPE row supplies
    ''' SourceTable, LookupField, TriggerField and RequiresRevisionLogs, and the new recipe gets an
    ''' empty XAMLFile and is hidden from the user. The template's RecipeField rows are repeated
    ''' under the new id. Errors are shown with their stack trace and not passed on, so the caller
    ''' still sets the circuit's Recipe reference.
    ''' </summary>
    Private Sub CopyLastRecipe(ByVal name As String)
        Try
            Dim last As DataRow = recipes.Tables("RECIPE").Rows(recipes.Tables("RECIPE").Rows.Count - 1)

            Dim newRow As DataRow = recipes.Tables("RECIPE").NewRow

            newRow.Item("Name") = name
            newRow.Item("Display") = [Global].Functions.AddSpacesToCamelCase(name, False, True)
            newRow.Item("XAMLFile") = ""
            newRow.Item("SourceTable") = last.Item("SourceTable")
            newRow.Item("LookupField") = last.Item("LookupField")
            newRow.Item("TriggerField") = last.Item("TriggerField")
            newRow.Item("RequiresRevisionLogs") = last.Item("RequiresRevisionLogs")
            newRow.Item("ShowToUser") = False
            recipes.Tables("RECIPE").Rows.Add(newRow)
            recipes.AcceptChanges()

            ' Copy recipefields
            Dim PK As Integer = CInt(newRow.Item("RECIPE_Id"))
            For Each item As DataRow In recipes.Tables("RecipeField").Select("RECIPE_Id=" + last.Item("RECIPE_Id").ToString())
                Dim row As DataRow = recipes.Tables("RecipeField").NewRow
                row("RECIPE_Id") = PK
                row("Source") = item("Source")
                row("Display") = item("Display")
                row("Destination") = item("Destination").ToString()
                recipes.Tables("RecipeField").Rows.Add(row)
            Next
            recipes.AcceptChanges()
        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a duplicate of drCircuit to CIRCUIT and duplicates its OUTPUTMAPPING, SPAWNEDCIRCUIT
    ''' and PRINTLINK rows, plus each print link's PRINTCONDITION rows, pointing them at the new
    ''' ids. The child rows are selected before the copy is added, so rows created here are never
    ''' used as sources.
    ''' </summary>
    Private Sub Copy(ByVal drCircuit As DataRow)
        Dim Id As String = drCircuit("CIRCUIT_Id").ToString
        ' This local outputs holds rows of the circuit dataset and hides the outputs field for the
        ' rest of the method.
        Dim outputs As DataRow() = circuits.Tables("OUTPUTMAPPING").Select("CIRCUIT_Id=" + Id)
        Dim printlinks As DataRow() = circuits.Tables("PRINTLINK").Select("CIRCUIT_Id=" + Id)
        Dim spawned As DataRow() = circuits.Tables("SPAWNEDCIRCUIT").Select("CIRCUIT_Id=" + Id)

        ' Copy circuit
        Dim cpy As DataRow = circuits.Tables("CIRCUIT").NewRow
        ' Every column is copied except CIRCUIT_Id, which is left for the table to fill and is
        ' read back after the add, and Name, which is set to Generated until the caller renames
        ' it.
        For Each col As DataColumn In cpy.Table.Columns
            If col.ColumnName = "Name" Then
                cpy(col.ColumnName) = "Generated"
            ElseIf col.ColumnName = "CIRCUIT_Id" Then
            Else
                cpy(col.ColumnName) = drCircuit(col.ColumnName)
            End If
        Next
        circuits.Tables("CIRCUIT").Rows.Add(cpy)
        circuits.AcceptChanges()
        Dim cpyId As Integer = cpy.Item("CIRCUIT_Id")

        ' Copy outputs
        For Each item In outputs
            Dim outputCopy As DataRow = circuits.Tables("OUTPUTMAPPING").NewRow
            For Each col As DataColumn In outputCopy.Table.Columns
                outputCopy(col.ColumnName) = item(col.ColumnName)
            Next
            outputCopy.Item("CIRCUIT_Id") = cpyId
            circuits.Tables("OUTPUTMAPPING").Rows.Add(outputCopy)
            circuits.AcceptChanges()
        Next

        ' Copy Spawned
        For Each item In spawned
            Dim spawnedCopy As DataRow = circuits.Tables("SPAWNEDCIRCUIT").NewRow
            For Each col As DataColumn In spawnedCopy.Table.Columns
                spawnedCopy(col.ColumnName) = item(col.ColumnName)
            Next
            spawnedCopy.Item("CIRCUIT_Id") = cpyId
            circuits.Tables("SPAWNEDCIRCUIT").Rows.Add(spawnedCopy)
            circuits.AcceptChanges()
        Next

        ' Copy PrintLink
        For Each item In printlinks
            Dim printLinkCopy As DataRow = circuits.Tables("PRINTLINK").NewRow
            For Each col As DataColumn In printLinkCopy.Table.Columns
                ' Auto-increment columns are skipped so the table gives the copy its own values.
                If Not col.AutoIncrement Then printLinkCopy(col.ColumnName) = item(col.ColumnName)
            Next
            printLinkCopy.Item("CIRCUIT_Id") = cpyId
            circuits.Tables("PRINTLINK").Rows.Add(printLinkCopy)
            circuits.AcceptChanges()

            ' Conditions are looked up by the source link's id but attached to this copy's id, so
            ' each copied link gets its own set of conditions.
            Dim PK_L As Integer = CInt(printLinkCopy.Item("PRINTLINK_Id"))

            'Copy PrintCondition
            For Each condition As DataRow In circuits.Tables("PRINTCONDITION").Select("PRINTLINK_Id=" + item("PRINTLINK_Id").ToString)
                Dim conditionCopy As DataRow = circuits.Tables("PRINTCONDITION").NewRow
                For Each col As DataColumn In conditionCopy.Table.Columns
                    conditionCopy(col.ColumnName) = condition(col.ColumnName)
                Next
                conditionCopy.Item("PRINTLINK_Id") = PK_L
                circuits.Tables("PRINTCONDITION").Rows.Add(conditionCopy)
                circuits.AcceptChanges()
            Next
        Next

    End Sub
End Class
