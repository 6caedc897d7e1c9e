' Edits which parts are allowed for each key component, per recipe and per model, and saves the
' result as one XML dataset on a configuration server. SetHost queues background loads of the
' recipe list, the table list and the key-component dataset. LoadKeyComponent binds the master
' component list to dgParts and raises DoneLoading once both recipes and tables are present.
' Setting RecipeName fills lstModels, and picking a model builds that model's component view.
' Change handlers write each grid or checkbox edit into dsKeyComponents and repeat it in every
' cached per-model view. Dirty compares the dataset with the snapshot taken at load or last save.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports AlveZa.FenbeTro
Imports AlveZa.FenbeTro.BeltadorDataExtensions
Imports LanvoVo
Imports AlveZa.ValleTro
Imports AlveZa.Global
Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.IO
Imports System.Xaml
Imports System.Windows.Markup
Imports System.Data
Imports AlveZa

''' <summary>
''' Code-behind for the XAML view; ModelColumn, KeyComponentLabel, SaveButtonRow, Parts, dgParts,
''' lstModels, lstComponents and the row definitions used below are elements named in that markup.
''' </summary>
Public Class WPF_KeyComponent_ByRecipe

    ''' <summary>
    ''' Model lists keyed by source table name, so recipes that share a source table reuse one list
    ''' and the server is asked for that table's rows only once.
    ''' </summary>
    Private myDisplayRecipes As New Dictionary(Of String, DisplayRecipeCollection)

    ''' <summary>
    ''' Either assigned from outside through the Recipes and Tables properties or filled by
    ''' LoadRecipes and LoadTables; SetHost skips the load for any collection already set.
    ''' </summary>
    Dim myRecipes As RecipeCollection
    Dim myTables As AlveZa.FenbeTro.TableCollection

    ''' <summary>
    ''' Working copy that every edit handler writes into; the _Original copy is only replaced at
    ''' load and after a save the server confirms.
    ''' </summary>
    Private dsKeyComponents As DataSet
    Private dsKeyComponents_Original As DataSet


    ''' <summary>
    ''' Outer key is the recipe name, inner key the model number; every DisplayKeyComponent ever
    ''' built lives here, which is why component and part-number edits walk all of it to keep each
    ''' view in step with the dataset.
    ''' </summary>
    Private dictComponentsByRecipeAndModel As New Dictionary(Of String, Dictionary(Of String, DisplayKeyComponent))
    ''' <summary>
    ''' Points at the inner dictionary of the current recipe; the RecipeName setter swaps it, so
    ''' models built under one recipe are never reused for another.
    ''' </summary>
    Private dictModelComponents As New Dictionary(Of String, DisplayKeyComponent)
    ''' <summary>
    ''' Master component list shown in dgParts; its CollectionChanged handler is attached only after
    ''' the initial fill in LoadKeyComponent.
    ''' </summary>
    Private WithEvents ocComponents As New ObservableCollection(Of DisplayComponent)

    Private sCurrentRecipeName As String
    ''' <summary>
    ''' Old component name captured by GetChangingComponent and consumed by SetComponent; an empty
    ''' value means the last change did not touch the name.
    ''' </summary>
    Private sComponentNameChanging As String = ""

    ''' <summary>
    ''' Host and port are kept as text and joined into request addresses; the port goes through CInt
    ''' only when saving.
    ''' </summary>
    Private sHost As String
    Private sPort As String

    ''' <summary>
    ''' Raised from a thread-pool thread in LoadKeyComponent, so handlers that touch UI elements
    ''' must marshal to the dispatcher themselves.
    ''' </summary>
    Public Event DoneLoading(sender As Object, e As EventArgs)
    Public Enum ModelSelectionMode
        Internal
        External
    End Enum
    Private myModelSelectionMode As ModelSelectionMode = ModelSelectionMode.Internal

    ''' <summary>
    ''' External hides the model list, its label and the save row, leaving the public
    ''' SetComponentsByModel and SaveKeyComponents overloads as the way to pick a model and save;
    ''' Internal restores a 35-star column and a 25-pixel save row.
    ''' </summary>
    Public Property ModelSelectMode As ModelSelectionMode
        Get
            Return myModelSelectionMode
        End Get
        Set(value As ModelSelectionMode)
            myModelSelectionMode = value
            If myModelSelectionMode = ModelSelectionMode.External Then
                ModelColumn.Width = New GridLength(0)
                KeyComponentLabel.Visibility = Visibility.Collapsed
                SaveButtonRow.Height = New GridLength(0)
            Else
                ModelColumn.Width = New GridLength(35, GridUnitType.Star)
                KeyComponentLabel.Visibility = Visibility.Visible
                SaveButtonRow.Height = New GridLength(25)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compares the full XML text of the working and original datasets, so any value edit, added or
    ''' removed row shows as dirty, while row states set by AcceptChanges play no part; before the
    ''' first load completes it reports False.
    ''' </summary>
    Public ReadOnly Property Dirty As Boolean
        Get
            If Not dsKeyComponents Is Nothing AndAlso Not dsKeyComponents_Original Is Nothing Then
                Return dsKeyComponents.GetXml <> dsKeyComponents_Original.GetXml
            End If
            Return False
        End Get
    End Property
    Public Property Recipes As RecipeCollection
        Get
            Return myRecipes
        End Get
        Set(value As RecipeCollection)
            myRecipes = value
        End Set
    End Property
    Public Property Tables As TableCollection
        Get
            Return myTables
        End Get
        Set(value As TableCollection)
            myTables = value
        End Set
    End Property
    ''' <summary>
    ''' Setting a recipe name creates its empty model dictionary on first use, makes it current,
    ''' then starts FillRecipeData, which is an Async Sub, so the setter returns before lstModels is
    ''' filled; it touches UI elements and expects Recipes and Tables to be loaded.
    ''' </summary>
    Public Property RecipeName As String
        Get
            Return sCurrentRecipeName
        End Get
        Set(value As String)
            sCurrentRecipeName = value
            If Not dictComponentsByRecipeAndModel.ContainsKey(sCurrentRecipeName) Then
                dictComponentsByRecipeAndModel.Add(sCurrentRecipeName, New Dictionary(Of String, DisplayKeyComponent))
            End If
            dictModelComponents = dictComponentsByRecipeAndModel(sCurrentRecipeName)
            FillRecipeData()
        End Set
    End Property

    ''' <summary>
    ''' Queues up to three independent loads that can finish in any order; the key-component load
    ''' always runs, while recipes and tables load only when not supplied beforehand.
    ''' </summary>
    Public Sub SetHost(sHost As String, sPort As String)
        Me.sHost = sHost
        Me.sPort = sPort

        ' If a loader fails, RunLoader shows the error and the collection stays Nothing, so the
        ' wait loop in LoadKeyComponent keeps polling and DoneLoading is not raised.
        If myRecipes Is Nothing Then System.Threading.ThreadPool.QueueUserWorkItem(Sub() RunLoader(AddressOf LoadRecipes))

        If myTables Is Nothing Then System.Threading.ThreadPool.QueueUserWorkItem(Sub() RunLoader(AddressOf LoadTables))

        System.Threading.ThreadPool.QueueUserWorkItem(Sub() RunLoader(AddressOf LoadKeyComponent))

    End Sub

    ''' <summary>
    ''' Catches any loader exception on the worker thread and reports it in a message box instead of
    ''' letting it escape a thread-pool work item, which would end the process.
    ''' </summary>
    Private Sub RunLoader(loader As Action)
        Try
            loader()
        Catch ex As Exception
            MsgBox("Could not load configuration data from Server: " & ex.Message, MsgBoxStyle.Critical, "Beltador Engine Communication Error")
        End Try
    End Sub

    ''' <summary>
    ''' Routed-event handler that saves and shows the success message.
    ''' </summary>
    Private Sub SaveKeyComponents(sender As Object, e As RoutedEventArgs)
        SaveKeyComponents(True)
    End Sub


    ''' <summary>
    ''' Writes the dataset to a temporary file, wraps it as a file named KeyComponent.xml, sends it
    ''' base64-encoded in a PutFile request and reads the reply into a dataset; bMessagebox only
    ''' controls the success message, failures always show.
    ''' </summary>
    Public Sub SaveKeyComponents(bMessagebox As Boolean)
        ' GetTempFileName creates an empty file whose path is reused by WriteXml and removed at
        ' the end.
        Dim sTempXMLFileLoc As String = System.IO.Path.GetTempFileName

        dsKeyComponents.WriteXml(sTempXMLFileLoc)
        Dim myDSFile As New BeltaDorFile(sTempXMLFileLoc)
        myDSFile.Name = "KeyComponent.xml"

        Dim sSend As String = "GET /PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(myDSFile)

        Dim myResponseDS As New DataSet
        ' Loading the response schema first gives typed columns, so ResponseStatus is read as an
        ' integer and ObjectData carries the server's message.
        myResponseDS.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            AlveZa.Extensions.ReadBeltadorEngineXML(myResponseDS, Me.sHost, CInt(Me.sPort), sSend, 0)

            ' A status of 1 counts as success; any other value shows the ObjectData text and
            ' leaves the snapshot untouched, so Dirty stays True.
            If myResponseDS.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                If bMessagebox Then MsgBox("Key Component Data Saved", MsgBoxStyle.Information, "Data Saved")
                ' Taking the snapshot only after a confirmed save makes Dirty report False until
                ' the next edit.
                dsKeyComponents_Original = dsKeyComponents.Copy
            Else
                MsgBox("Could not save Key Component data to Server: " & myResponseDS.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Critical, "Beltador Engine Error")
            End If
        Catch ex As Exception
            MsgBox("Could not save Key Component data to Server: " & ex.Message, MsgBoxStyle.Critical, "Beltador Engine Communication Error")
        End Try

        Try
            ' The temporary file is removed whether the save worked or not; a failed delete is
            ' ignored.
            System.IO.File.Delete(sTempXMLFileLoc)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub HandleMicrosoftException(sender As Object, e As DataGridRowEditEndingEventArgs)
        MsgBox("Still TIme")
    End Sub

    ''' <summary>
    ''' When the parts grid is hidden it is shown and both rows get equal 200-star weights; when
    ''' shown, the key-component row gets a star weight of the parts row's actual height minus 25
    ''' and the parts row drops to zero height, e.g. a 300-pixel parts row gives a 275-star
    ''' key-component row.
    ''' </summary>
    Private Sub ToggleExpand(sender As Object, e As RoutedEventArgs)
        If Parts.Visibility = Visibility.Collapsed Then
            Parts.Visibility = Visibility.Visible
            KeyComponentRow.Height = New GridLength(200, GridUnitType.Star)
            PartRow.Height = New GridLength(200, GridUnitType.Star)
            cmdPartToggle.Content = "Hide Parts"
        Else
            ' ActualHeight can be NaN before layout has run; the collapse is skipped in that case.
            If Not Double.IsNaN(PartRow.ActualHeight) Then
                KeyComponentRow.Height = New GridLength(PartRow.ActualHeight - 25, GridUnitType.Star)
                PartRow.Height = New GridLength(0)
                Parts.Visibility = Visibility.Collapsed
                cmdPartToggle.Content = "Show Parts"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relies on PropertyChanged_WithValues firing before PropertyChanged for the same edit, so
    ''' SetComponent can still find the dataset row under the old name.
    ''' </summary>
    Private Sub GetChangingComponent(sender As Object, e As PropertyChangedWithValuesEventArgs)
        sComponentNameChanging = e.OldValue
    End Sub

    ''' <summary>
    ''' Applies a name or display edit from the parts grid: finds the COMPONENT row by the old name,
    ''' writes both values, then renames every same-named copy in the cached model views. Example:
    ''' renaming Motor to Drive stores Motor first, selects NAME='Motor', sets it to Drive, and each
    ''' cached Motor becomes Drive.
    ''' </summary>
    Private Sub SetComponent(sender As Object, e As PropertyChangedEventArgs)
        Dim mySender As DisplayComponent = sender

        Dim sChangingComponent As String

        ' With no captured old name the current name still matches the row, as happens when only
        ' the display text changed.
        If sComponentNameChanging = "" Then
            sChangingComponent = mySender.Name
        Else
            sChangingComponent = sComponentNameChanging
        End If
        ' Cleared at once so the next property change is not taken as a rename of the same
        ' component.
        sComponentNameChanging = ""

        ' Single quotes are doubled for the DataTable.Select filter syntax, e.g. O'Ring becomes
        ' 'O''Ring'; exactly one row is expected, and myRows(0) throws when none match.
        Dim myRows() As DataRow = dsKeyComponents.Tables("COMPONENT").Select("NAME='" & Replace(sChangingComponent, "'", "''") & "'")
        Dim myRow As DataRow = myRows(0)
        myRow("NAME") = mySender.Name
        myRow("DISPLAY") = mySender.Display

        ' Cached model views hold their own DisplayComponent objects, so they are updated by name
        ' here rather than through the grid item.
        For Each kcbm As Dictionary(Of String, DisplayKeyComponent) In dictComponentsByRecipeAndModel.Values
            For Each kc As DisplayKeyComponent In kcbm.Values
                For Each dc As DisplayComponent In kc.Components
                    If dc.Name = sChangingComponent Then
                        dc.Name = mySender.Name
                        dc.Display = mySender.Display
                    End If
                Next
            Next
        Next
        Return

    End Sub

    ''' <summary>
    ''' Fires when a part's valid flag is ticked or cleared in the model view; the ValidComponent is
    ''' found by reference among the current recipe's models, then written back under
    ''' sCurrentRecipeName and sCurrentModel, and the search stops at the first match.
    ''' </summary>
    Private Sub SetComponentNumbers(sender As Object, e As PropertyChangedEventArgs)
        Dim VP As ValidComponent = sender

        For i As Integer = 0 To dictModelComponents.Count - 1
            For Each dc As DisplayComponent In dictModelComponents(dictModelComponents.Keys(i)).Components
                For Each vc As ValidComponent In dc.ValidNumbers
                    If VP Is vc Then
                        ReconcileValidComponentsWithXML(vc, dc)
                        Return
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Keeps the MODEL to KEYCOMPONENT to VALIDVALUE chain for the current recipe and model.
    ''' Ticking part 123 of Motor for model A with no prior data adds MODEL(A), KEYCOMPONENT(Motor)
    ''' and VALIDVALUE(123); unticking it removes VALIDVALUE, then the now-empty KEYCOMPONENT, then
    ''' the now-empty MODEL.
    ''' </summary>
    Private Sub ReconcileValidComponentsWithXML(VP As ValidComponent, DC As DisplayComponent)

        ' DC = Display Component
        ' VP = Valid Part

        Dim myModelRows() As DataRow = dsKeyComponents.Tables("MODEL").Select("RECIPE='" & sCurrentRecipeName & "' AND MODELNUMBER='" & sCurrentModel & "'")
        Dim myKeyComponentRows() As DataRow = Nothing
        Dim myKeyComponentRow As DataRow = Nothing
        Dim myModelRow As DataRow = Nothing

        ' Without a model row myKeyComponentRows stays Nothing, which forces a new KEYCOMPONENT
        ' row below.
        If myModelRows.Length = 0 Then
            'Model Doesn't exist...  See if it needs to...
            Dim DR As DataRow = dsKeyComponents.Tables("MODEL").NewRow
            DR("RECIPE") = sCurrentRecipeName
            DR("MODELNUMBER") = sCurrentModel
            dsKeyComponents.Tables("MODEL").Rows.Add(DR)
            ' MODEL_Id is the key column the DataSet generates for the nested schema; the new row
            ' gets its value on Add, and it is read back for the child row.
            dsKeyComponents.AcceptChanges()
            myModelRow = DR
        Else
            myModelRow = myModelRows(0)
            myKeyComponentRows = dsKeyComponents.Tables("KEYCOMPONENT").Select("MODEL_Id=" & myModelRows(0)("MODEL_Id").ToString & " AND NAME='" & Replace(DC.Name, "'", "''") & "'")
        End If

        ' Exactly one match is reused; zero matches, or more than one, lead to a new KEYCOMPONENT
        ' row.
        If Not myKeyComponentRows Is Nothing AndAlso myKeyComponentRows.Length = 1 Then
            'Nothing should happen here...  KeyComponent already exists...
            myKeyComponentRow = myKeyComponentRows(0)
        Else
            Dim DR As DataRow = dsKeyComponents.Tables("KEYCOMPONENT").NewRow
            DR("MODEL_Id") = myModelRow("MODEL_Id")
            DR("NAME") = DC.Name
            dsKeyComponents.Tables("KEYCOMPONENT").Rows.Add(DR)
            dsKeyComponents.AcceptChanges()
            myKeyComponentRow = DR
        End If

        ' Value True means the part was just ticked, so a VALIDVALUE row is added under this key
        ' component.
        If VP.Value = True Then
            'VP was added as a valid value...
            Dim DR As DataRow = dsKeyComponents.Tables("VALIDVALUE").NewRow
            DR("KEYCOMPONENT_Id") = myKeyComponentRow("KEYCOMPONENT_Id")
            DR("PARTNUMBER") = VP.Key
            dsKeyComponents.Tables("VALIDVALUE").Rows.Add(DR)
        Else
            'VP was removed as a valid value, we need to remove it, and then examine to see if the KC is now empty...  If so, remove that MODEL too.
            Dim bFound As Boolean = False
            Dim myRows() As DataRow = dsKeyComponents.Tables("VALIDVALUE").Select("KEYCOMPONENT_Id=" & myKeyComponentRow("KEYCOMPONENT_Id").ToString & " AND PARTNUMBER='" & VP.Key & "'")
            ' Only a single exact match is removed; when none is found nothing is pruned.
            If myRows.Length = 1 Then
                bFound = True
                dsKeyComponents.Tables("VALIDVALUE").Rows.Remove(myRows(0))
            End If
            If bFound Then
                ' Now that we have removed the row, see if we need to remove the KEYCOMPONENT as well...
                If dsKeyComponents.Tables("VALIDVALUE").Select("KEYCOMPONENT_Id=" & myKeyComponentRow("KEYCOMPONENT_Id")).Length = 0 Then
                    dsKeyComponents.Tables("KEYCOMPONENT").Rows.Remove(myKeyComponentRow)
                End If
                If dsKeyComponents.Tables("KEYCOMPONENT").Select("MODEL_Id=" & myModelRow("MODEL_Id")).Length = 0 Then
                    dsKeyComponents.Tables("MODEL").Rows.Remove(myModelRow)
                End If
            End If

        End If

        ' Commits all row states; Dirty looks at XML content only, so this does not clear it.
        dsKeyComponents.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Exactly one selected model shows its components; any other selection count empties the
    ''' component list.
    ''' </summary>
    Private Sub SetComponentsByModel(sender As Object, e As SelectionChangedEventArgs)

        If lstModels.SelectedItems.Count = 1 Then
            ' The DisplayRecipe's RecipeNumber is the model key used for MODELNUMBER and for
            ' dictModelComponents.
            Dim sModel As String = DirectCast(lstModels.SelectedItems(0), DisplayRecipe).RecipeNumber

            SetComponentsByModel(sModel)
        Else
            lstComponents.ItemsSource = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Model key that ReconcileValidComponentsWithXML uses to find or create the MODEL row.
    ''' </summary>
    Dim sCurrentModel As String = ""
    ''' <summary>
    ''' Builds the component view for a model of the current recipe on first visit and caches it, so
    ''' later visits show the same objects and their ticked states. Each COMPONENT row yields a
    ''' DisplayComponent given the KEYCOMPONENT rows of the same name under this model.
    ''' </summary>
    Public Sub SetComponentsByModel(sModel As String)
        sCurrentModel = sModel
        If Not dictModelComponents.ContainsKey(sModel) Then

            ' Stays -1 unless exactly one MODEL row matches; the generated ids count up from zero,
            ' so -1 finds no KEYCOMPONENT rows and each component starts with nothing selected.
            Dim sModelID As String = "-1"
            Dim myModelDataSetRows() As DataRow = dsKeyComponents.Tables("MODEL").Select("RECIPE='" & sCurrentRecipeName & "' AND MODELNUMBER='" & sModel & "'")
            If myModelDataSetRows.Length = 1 Then
                sModelID = myModelDataSetRows(0)("MODEL_Id").ToString
            End If

            Dim myKeyComponent As New DisplayKeyComponent(sModel)
            For Each DR As DataRow In dsKeyComponents.Tables("COMPONENT").Rows
                ' The component name is quote-escaped for the filter; MODEL_Id is numeric and goes
                ' in unquoted.
                Dim myKeyComponentsDataSetRows() As DataRow = dsKeyComponents.Tables("KEYCOMPONENT").Select("NAME='" & Replace(DR("NAME"), "'", "''") & "' AND MODEL_Id=" & sModelID)
                myKeyComponent.Components.Add(New DisplayComponent(DR, myKeyComponentsDataSetRows))
            Next

            For Each C As DisplayComponent In myKeyComponent.Components
                For Each VP As ValidComponent In C.ValidNumbers
                    ' Hooked only when the view is first built; cached views already carry these
                    ' handlers.
                    AddHandler VP.PropertyChanged, AddressOf SetComponentNumbers
                Next
            Next

            dictModelComponents.Add(sModel, myKeyComponent)

        End If

        lstComponents.ItemsSource = dictModelComponents(sModel).Components
    End Sub

    ''' <summary>
    ''' On Add, waits 250 ms on a worker and then, on the UI thread, swaps the grid's new item for
    ''' MyNewComponent, so the current CollectionChanged notification completes before the
    ''' collection changes again. On Remove it reconciles at once; Replace, Move and Reset only show
    ''' a message.
    ''' </summary>
    Private Sub PartsChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)

        If e.Action = Specialized.NotifyCollectionChangedAction.Add Then
            Dim MyNewComponent As DisplayComponent = AlveZa.Global.Functions.Clone(e.NewItems(0))
            System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                              ' Simulate a Background process...

                                                              System.Threading.Thread.Sleep(250)

                                                              Me.Dispatcher.Invoke(Sub()

                                                                                       ' Detached so the Remove and Add of the swap do not
                                                                                       ' re-enter this handler.
                                                                                       RemoveHandler ocComponents.CollectionChanged, AddressOf PartsChanged
                                                                                       ocComponents.Remove(e.NewItems(0))
                                                                                       ocComponents.Add(MyNewComponent)
                                                                                       dgParts.Items.Refresh()
                                                                                       ' Passes the original arguments, whose Action is
                                                                                       ' Add, so the Add branch runs for MyNewComponent; it
                                                                                       ' may rename it with _2 before the handlers below
                                                                                       ' are attached.
                                                                                       ReconcilePartsWithXMLAndLocalCollections(MyNewComponent, e)
                                                                                       AddHandler ocComponents.CollectionChanged, AddressOf PartsChanged

                                                                                       dgParts.SelectedItem = MyNewComponent

                                                                                       ' Handlers are wired after the reconcile so its
                                                                                       ' possible rename does not reach SetComponent.
                                                                                       AddHandler MyNewComponent.ValidNumbers.CollectionChanged, AddressOf PartNumbersChanged
                                                                                       AddHandler MyNewComponent.PropertyChanged, AddressOf SetComponent
                                                                                       AddHandler MyNewComponent.PropertyChanged_WithValues, AddressOf GetChangingComponent

                                                                                       dgParts.CanUserAddRows = False
                                                                                       dgParts.CanUserAddRows = True
                                                                                   End Sub)

                                                          End Sub)
        ElseIf e.Action = Specialized.NotifyCollectionChangedAction.Remove Then
            ' Only the first removed item is handled.
            ReconcilePartsWithXMLAndLocalCollections(e.OldItems(0), e)
        Else
            MsgBox("Unsupported action occured in 'PartsChanged' routine, action was: " & e.Action.ToString)
        End If
    End Sub


    Private Sub CheckEdit(sender As Object, e As DataGridRowEditEndingEventArgs)


    End Sub

    ''' <summary>
    ''' Add writes a new COMPONENT row and its PARTNUMBER rows, then appends a copy to every cached
    ''' model view; Remove deletes the COMPONENT row by name and drops same-named components from
    ''' every cached view.
    ''' </summary>
    Private Sub ReconcilePartsWithXMLAndLocalCollections(DP As DisplayComponent, e As Specialized.NotifyCollectionChangedEventArgs)

        ' DP = Display Part

        ' Since we added a new component to the parts, lets update the XML
        If e.Action = Specialized.NotifyCollectionChangedAction.Add Then

            ' The check runs before the new row is added: adding Motor when one Motor row exists
            ' renames the new one Motor_2.
            If dsKeyComponents.Tables("COMPONENT").Select("NAME='" & Replace(DP.Name, "'", "''") & "'").Length = 1 Then DP.Name &= "_2"

            Dim DR As DataRow = dsKeyComponents.Tables("COMPONENT").NewRow
            DR("NAME") = DP.Name
            DR("DISPLAY") = DP.Display
            dsKeyComponents.Tables("COMPONENT").Rows.Add(DR)
            dsKeyComponents.AcceptChanges()

            ' COMPONENT_Id is the generated key of the row just added and links the PARTNUMBER
            ' rows to it.
            Dim iPartID As Integer = CInt(DR("COMPONENT_Id"))

            For Each sPart In DP.ValidNumbers
                DR = dsKeyComponents.Tables("PARTNUMBER").NewRow
                DR("COMPONENT_Id") = iPartID
                DR("NUMBER") = sPart.Key
                dsKeyComponents.Tables("PARTNUMBER").Rows.Add(DR)
            Next

            For Each kcbm As Dictionary(Of String, DisplayKeyComponent) In dictComponentsByRecipeAndModel.Values
                For Each MyKC As DisplayKeyComponent In kcbm.Values
                    ' Each model view gets its own copy so ticked states stay separate per model.
                    Dim NewPart As DisplayComponent = AlveZa.Global.Functions.Clone(DP)
                    MyKC.Components.Add(NewPart)
                    AddHandler NewPart.PropertyChanged, AddressOf SetComponent
                Next
            Next

        ElseIf e.Action = Specialized.NotifyCollectionChangedAction.Remove Then
            Dim myRole_Rows() As DataRow = dsKeyComponents.Tables("COMPONENT").Select("NAME='" & Replace(DP.Name, "'", "''") & "'")
            dsKeyComponents.Tables("COMPONENT").Rows.Remove(myRole_Rows(0))

            For Each kcbm As Dictionary(Of String, DisplayKeyComponent) In dictComponentsByRecipeAndModel.Values
                For Each MyKC As DisplayKeyComponent In kcbm.Values
                    ' Walks backwards so RemoveAt does not shift items still to be checked.
                    For i As Integer = MyKC.Components.Count - 1 To 0 Step -1
                        If MyKC.Components(i).Name = DP.Name Then MyKC.Components.RemoveAt(i)
                    Next
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Routes Add and Remove of part numbers; other actions are ignored here.
    ''' </summary>
    Private Sub ReconcilePartNumbersWithXMLAndLocalCollections(DP As DisplayComponent, e As Specialized.NotifyCollectionChangedEventArgs)

        ' DP = Display Part

        If e.Action = Specialized.NotifyCollectionChangedAction.Add Then

            AddComponentPartsToList(DP, e.NewItems)

        ElseIf e.Action = Specialized.NotifyCollectionChangedAction.Remove Then

            RemoveComponentPartsFromList(DP, e.OldItems)

        End If

    End Sub

    ''' <summary>
    ''' The owning component is found by reference to its ValidNumbers collection. The reconcile
    ''' runs on the UI thread, inside this handler.
    ''' </summary>
    Private Sub PartNumbersChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)

        ' VComp = the ValidComponents that has changed...
        ' DComp = the DisplayComponent that holds the ValidComponents that has changed...

        If e.Action = Specialized.NotifyCollectionChangedAction.Add OrElse e.Action = Specialized.NotifyCollectionChangedAction.Remove Then

            ' Only components in the master list are searched, so collections belonging to cached
            ' model views never match here.
            Dim VComp As ObservableCollection(Of ValidComponent) = sender
            For Each DComp As DisplayComponent In ocComponents
                If DComp.ValidNumbers Is VComp Then
                    ReconcilePartNumbersWithXMLAndLocalCollections(DComp, e)
                    Return
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Handles a part number edited in the parts grid: the PARTNUMBER row under that component
    ''' changes from the old to the new value, then the same-named component in each cached model
    ''' view gets the key change on a worker thread. Example: 123 to 124 updates the row and every
    ''' cached ValidComponent keyed 123.
    ''' </summary>
    Private Sub ValidNumberChanged(sender As Object, e As PropertyChangedWithValuesEventArgs)

        Dim VC As ValidComponent = sender


        ' Find the Display Component
        For Each DC In ocComponents
            ' The outer loop is not left after a match, so every master component holding this
            ' ValidComponent is processed.
            If DC.ValidNumbers.Contains(VC) Then

                'Found the DisplayComponent that has the changing ValidComponent...

                ' Change the dsKeyComponent DataSet first...
                Dim myComponents() As DataRow = dsKeyComponents.Tables("COMPONENT").Select("NAME='" & Replace(DC.Name, "'", "''") & "'")
                ' The first PARTNUMBER row with the old value under this component is changed;
                ' none found makes myParts(0) throw.
                Dim myParts() As DataRow = dsKeyComponents.Tables("PARTNUMBER").Select("COMPONENT_Id=" & myComponents(0)("COMPONENT_Id").ToString & " AND NUMBER='" & e.OldValue.ToString & "'")
                Dim myPart As DataRow = myParts(0)
                myPart("NUMBER") = e.NewValue


                ' Find the same DisplayComponent in the keycomponent world...

                For Each KCBM In dictComponentsByRecipeAndModel.Values
                    For Each KC As DisplayKeyComponent In KCBM.Values
                        For Each DCinKC As DisplayComponent In KC.Components
                            If DCinKC.Name = DC.Name Then
                                For Each VCinKC As ValidComponent In DCinKC.ValidNumbers
                                    If VCinKC.Key = e.OldValue Then
                                        'We found the component number changing, lets implement the change here and set values to the XML file
                                        System.Threading.ThreadPool.QueueUserWorkItem(Sub() VCinKC.Key = e.NewValue)
                                        ' Exit For leaves only the valid-number loop; the one
                                        ' below leaves the component loop, so just the first
                                        ' same-named component per model view is updated.
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    Next
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' For each removed part number, deletes the first matching PARTNUMBER row under the component,
    ''' then removes every ValidComponent with that key from the first same-named component in each
    ''' cached model view.
    ''' </summary>
    Private Sub RemoveComponentPartsFromList(DP As DisplayComponent, OldItems As IList)

        ' DP = DisplayPart


        ' Determine which part number has been removed...

        For j = 0 To OldItems.Count - 1

            Dim VP As ValidComponent = OldItems(j)

            ' Remove it from the XML...

            Dim myComponentRows() As DataRow = dsKeyComponents.Tables("COMPONENT").Select("name='" & Replace(DP.Name, "'", "''") & "'")
            Dim myPartsRows() As DataRow = dsKeyComponents.Tables("PARTNUMBER").Select("COMPONENT_Id=" & myComponentRows(0)("COMPONENT_Id"))

            ' Only the first row with the number is removed, so duplicates of a part number keep
            ' their other rows.
            For i = 0 To myPartsRows.Length - 1
                If myPartsRows(i)("NUMBER") = VP.Key Then
                    dsKeyComponents.Tables("PARTNUMBER").Rows.Remove(myPartsRows(i))
                    Exit For
                End If
            Next

            ' Need to update every Component widget...
            For Each kcbm In dictComponentsByRecipeAndModel.Values
                For Each KC In kcbm.Values
                    For Each DC In KC.Components
                        If DC.Name = DP.Name Then

                            For vc = DC.ValidNumbers.Count - 1 To 0 Step -1
                                If DC.ValidNumbers(vc).Key = VP.Key Then
                                    ' Dispatcher.Invoke waits for the removal, so the loop index
                                    ' captured by the lambda is still the one just tested.
                                    Me.Dispatcher.Invoke(Sub() DC.ValidNumbers.RemoveAt(vc))
                                End If
                            Next
                            Exit For
                        End If
                    Next
                Next
            Next

        Next

        Return

    End Sub

    ''' <summary>
    ''' For each added part number, hooks ValidNumberChanged so later edits to its text are tracked,
    ''' adds a PARTNUMBER row under the component, and gives the first same-named component in each
    ''' cached model view an unticked ValidComponent wired to SetComponentNumbers.
    ''' </summary>
    Private Sub AddComponentPartsToList(DP As DisplayComponent, NewItems As IList)

        ' DP = DisplayPart

        For j As Integer = 0 To NewItems.Count - 1

            Dim VP As ValidComponent = NewItems(j)

            AddHandler VP.PropertyChanged_WithValues, AddressOf ValidNumberChanged

            ' Add it to the XML...

            Dim myComponentRows() As DataRow = dsKeyComponents.Tables("COMPONENT").Select("NAME='" & Replace(DP.Name, "'", "''") & "'")
            Dim myDR As DataRow = dsKeyComponents.Tables("PARTNUMBER").NewRow
            myDR("COMPONENT_Id") = myComponentRows(0)("COMPONENT_Id").ToString
            myDR("NUMBER") = VP.Key
            dsKeyComponents.Tables("PARTNUMBER").Rows.Add(myDR)

            ' Need to update every Component widget...
            For Each kcbm In dictComponentsByRecipeAndModel.Values
                For Each KC In kcbm.Values
                    For i2 = 0 To KC.Components.Count - 1
                        If KC.Components(i2).Name = DP.Name Then
                            ' Invoke runs synchronously, so i2 and VP are read while they still
                            ' hold this iteration's values.
                            Me.Dispatcher.Invoke(Sub()
                                                     Dim NewValidNumber As New ValidComponent(VP.Key, False)
                                                     AddHandler NewValidNumber.PropertyChanged, AddressOf SetComponentNumbers
                                                     KC.Components(i2).ValidNumbers.Add(NewValidNumber)
                                                 End Sub)

                            Exit For
                        End If
                    Next
                Next
            Next

        Next

        Return

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread through RunLoader. The schema's nested elements become
    ''' COMPONENT, PARTNUMBER, MODEL, KEYCOMPONENT and VALIDVALUE tables joined by the generated
    ''' COMPONENT_Id, MODEL_Id and KEYCOMPONENT_Id columns that the filters in this class use.
    ''' </summary>
    Private Sub LoadKeyComponent()

        ' Load dsKeyCOmponents from xml file...
        dsKeyComponents = New DataSet
        dsKeyComponents.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""VALLETRO"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""COMPONENT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""NAME"" type=""xs:string"" />              <xs:element name=""DISPLAY"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""PARTNUMBER"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""NUMBER"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element maxOccurs=""unbounded"" name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""RECIPE"" type=""xs:string"" />              <xs:element name=""MODELNUMBER"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""KEYCOMPONENT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""NAME"" type=""xs:string"" />                    <xs:element maxOccurs=""unbounded"" name=""VALIDVALUE"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""PARTNUMBER"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' Reads the file over HTTP from the stored host and port; any failure is reported by
        ' RunLoader and leaves the grid unbound.
        dsKeyComponents.ReadXml("http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%KeyComponent.xml")

        ' Snapshot taken before any edit so Dirty starts False.
        dsKeyComponents_Original = dsKeyComponents.Copy

        ' The list is filled before it is bound to the grid, so it can be built on this worker
        ' thread.
        For Each MyDR As Object In dsKeyComponents.Tables("COMPONENT").Rows
            Dim NewComp As New DisplayComponent(MyDR, Nothing)

            AddHandler NewComp.ValidNumbers.CollectionChanged, AddressOf PartNumbersChanged
            AddHandler NewComp.PropertyChanged, AddressOf SetComponent
            AddHandler NewComp.PropertyChanged_WithValues, AddressOf GetChangingComponent

            ocComponents.Add(NewComp)

            For Each VP As ValidComponent In NewComp.ValidNumbers
                AddHandler VP.PropertyChanged_WithValues, AddressOf ValidNumberChanged
            Next

        Next
        ' Attached only after the initial fill, so loading does not run the add reconcile for
        ' existing components.
        AddHandler ocComponents.CollectionChanged, AddressOf PartsChanged

        ' Binding touches the grid, so it runs on the UI thread.
        Me.Dispatcher.Invoke(Sub() dgParts.ItemsSource = ocComponents)

        ' Polls every 100 ms until both recipe and table collections are assigned, then raises
        ' DoneLoading on this worker thread.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                          Do While myRecipes Is Nothing OrElse myTables Is Nothing
                                                              System.Threading.Thread.Sleep(100)
                                                          Loop
                                                          RaiseEvent DoneLoading(Me, Nothing)
                                                      End Sub)

    End Sub

    ''' <summary>
    ''' Builds Table objects from Table.xml, each with its Field and KeyField rows matched by the
    ''' generated Table_Id.
    ''' </summary>
    Private Sub LoadTables()

        Dim newTables As New TableCollection

        Dim TDS As New DataSet
        TDS.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        TDS.ReadXml("http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%Table.xml")

        For i = 0 To TDS.Tables("Table").Rows.Count - 1
            Dim DR As DataRow = TDS.Tables("Table").Rows(i)
            Dim FieldRows() As DataRow = TDS.Tables("Field").Select("Table_Id=" & DR("Table_Id"))
            Dim KeyFieldRows() As DataRow = TDS.Tables("KeyField").Select("Table_Id=" & DR("Table_Id"))

            newTables.Add(New Table(DR, FieldRows, KeyFieldRows))

        Next

        ' Assigned only once complete, so code waiting on myTables never sees a partly filled
        ' collection.
        myTables = newTables
        Return
    End Sub


    ''' <summary>
    ''' Builds Recipe objects from Recipe.xml, each with its RecipeField rows matched by the
    ''' generated RECIPE_Id.
    ''' </summary>
    Private Sub LoadRecipes()

        Dim newRecipes As New RecipeCollection

        Dim myTable As New DataSet
        myTable.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>"))
        myTable.ReadXml("http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%Recipe.xml")

        For i = 0 To myTable.Tables("RECIPE").Rows.Count - 1
            Dim DR As DataRow = myTable.Tables("RECIPE").Rows(i)
            Dim FieldRows() As DataRow = myTable.Tables("RecipeField").Select("RECIPE_Id=" & DR("RECIPE_Id"))
            newRecipes.Add(New Recipe(DR, FieldRows))
        Next

        ' Assigned only once complete, for the same reason as in LoadTables.
        myRecipes = newRecipes
        Return
    End Sub

    ''' <summary>
    ''' Resolves the current recipe's source table, reuses that table's cached model list or awaits
    ''' a fetch off the UI thread, wraps each row as a DisplayRecipe keyed by the recipe's
    ''' LookupField and binds it; the await resumes on the UI thread's context, where lstModels is
    ''' set.
    ''' </summary>
    Private Async Sub FillRecipeData()

        If Not myRecipes Is Nothing AndAlso Not myTables Is Nothing Then
            Dim myRecipe As Recipe = myRecipes(sCurrentRecipeName)
            Dim myTable As Table = myTables(myRecipe.SourceTable)

            ' An unknown source table leaves lstModels as it was.
            If Not myTable Is Nothing Then

                If myDisplayRecipes.ContainsKey(myTable.Name) Then
                    lstModels.ItemsSource = myDisplayRecipes.Item(myTable.Name)
                Else
                    Dim myRDS As DataSet = Await GetRecipeDataset(myTable, myRecipe)
                    Dim myTableDisplayRecipes As New DisplayRecipeCollection
                    ' A Nothing result is not cached, so the next call asks the server again.
                    If Not myRDS Is Nothing Then
                        For Each DR As DataRow In myRDS.Tables(0).Rows
                            myTableDisplayRecipes.Add(New DisplayRecipe(DR, DR(myRecipe.LookupField)))
                        Next

                        myDisplayRecipes(myTable.Name) = myTableDisplayRecipes
                        lstModels.ItemsSource = myTableDisplayRecipes
                    End If
                End If
            End If
        Else
            If myRecipes Is Nothing Then MsgBox("Recipe Collection is NOTHING")
            If myTables Is Nothing Then MsgBox("tABLE Collection is NOTHING")
        End If

    End Sub

    ''' <summary>
    ''' Runs the request on a thread-pool thread and returns the source table's rows sorted
    ''' ascending by the recipe's lookup field.
    ''' </summary>
    Private Async Function GetRecipeDataset(myTable As Table, myRecipe As Recipe) As System.Threading.Tasks.Task(Of DataSet)

        Return Await System.Threading.Tasks.Task(Of DataSet).Run(Function()

                                                                              Dim returnDS = New DataSet

                                                                              returnDS.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))

                                                                              Return modWPFGlobals.GetTableDataFromDataservEngine("http://" & Me.sHost & ":" & Me.sPort & "/GETDATA?Table=" & myTable.Name & "&SortField=" & myRecipe.LookupField & "&SortDirection=ASC")

                                                                          End Function)

    End Function

End Class
