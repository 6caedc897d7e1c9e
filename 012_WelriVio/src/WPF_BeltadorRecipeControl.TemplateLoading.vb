Imports AlveZa.FenbeTro
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.Xaml.Behaviors
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports AlveZa
Imports AlveZa.BeltadorGlobal
Imports System.Windows.Media.Animation
Imports AlveZa.TorveTro
Imports AlveZa.DorsaTia
Imports WelriVio.CompareUtils
Imports AlveZa.BeltadorLookup
Imports AlveZa.BeltadorScanning
Imports TelraNix
Imports AlveZa.MeldeNor.SnifferTests.Recipe
Imports AlveZa.PriveTra
Imports System.Net

''' <summary>
''' A Class that hosts the Property Grid and it's associated buttons.
''' </summary>
Partial Public Class WPF_BeltadorRecipeControl
    Inherits UserControl
    ''' <summary>
    ''' Because this is Async Sub, the caller cannot await it and gets control back at the first
    ''' Await, the missing-field warning in the column loop. The new grid is already shown as
    ''' Content by then, but the column checks and the layout pass below may not have run yet.
    ''' </summary>
    Private Async Sub LoadTemplate()
        ''''''''''''''''''''''
        '' Now we need to get the data for this specific recipe.
        '' Once we have it, pick up the template
        '' later, we need to know how many instances of the recipe
        '' we have and enable them.
        '' each time that you load a template, parse it
        ''''''''''''''''''''''''''''''''
        grdLoaded = DirectCast(XamlReader.Parse(sGridXAML), Grid)

        Me.Content = grdLoaded
        '''''''''''''''''''Hack for efficiency'''''''''''''''
        'Dereferencing of context menus and their items is disallowed due to
        'limitations of the load order of WPF items.  These items are very slow 
        'to dereference, and are required often during selection. As such, this
        'assures that these items are derferenced just once per case
        '''''''''''''''''''''''''''''''''''''
        recipeList = LogicalTreeHelper.FindLogicalNode(grdLoaded, "lstRecipes")
        ' For Each casts every entry to MenuItem, so the context menu of lstRecipes must hold only
        ' MenuItems. A Separator or any other element there raises InvalidCastException and ends
        ' the load.
        For Each aItem As MenuItem In recipeList.ContextMenu.Items
            If aItem.Name = "NewRecipeMenuItemContext" Then
                Me.mnuNewRecipe_Context = aItem
            End If
            If aItem.Name = "CopyRecipeMenuItemContext" Then
                Me.mnuCopyRecipe_Context = aItem
            End If
            If aItem.Name = "GlobalPresetRecipeItemContext" Then
                Me.mnuGlobalPreset_Context = aItem
            End If
            If aItem.Name = "DeleteRecipeMenuItemContext" Then
                Me.mnuDeleteRecipe_Context = aItem
            End If
            If aItem.Name = "UpdateMultipleRecipeItemContext" Then
                Me.mnuUpdateMultiple_Context = aItem
            End If
            'and so on for each menu item we wish to dereference.
            'Going down the entire list of context menu items, they are found 
            'as a result of this loop.
        Next aItem
        'Find the recipe menu item objects
        Me.mnuNewRecipe = LogicalTreeHelper.FindLogicalNode(grdLoaded, "NewRecipeMenuItem")
        Me.mnuCopyRecipe = LogicalTreeHelper.FindLogicalNode(grdLoaded, "CopyRecipeMenuItem")
        Me.mnuDeleteRecipe = LogicalTreeHelper.FindLogicalNode(grdLoaded, "DeleteRecipeMenuItem")
        Me.mnuGlobalPreset = LogicalTreeHelper.FindLogicalNode(grdLoaded, "GlobalPresetRecipeItem")
        Me.mnuUpdateMultiple = LogicalTreeHelper.FindLogicalNode(grdLoaded, "UpdateMultipleRecipeItem")

        'Try to add some special menu items for customization
        Try

            'Get the customizations file from the remote DSE via HTTP
            'If coming from remote reciepe display
            If (CustomizationHandler.GetInstance().FilePath = "") Then
                'Construct a web request and pull down the file contents to a temp file
                Dim sCacheDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", sDSEHost + "_" + sDSEPort)
                ' Each host and port pair gets its own cache folder. For example, host "line1" and
                ' port "8080" give Files\line1_8080\Customizations.xml under the application
                ' folder.
                Dim sCacheFile As String = Path.Combine(sCacheDir, "Customizations.xml")

                'save pulled file to temp file
                If Not Directory.Exists(sCacheDir) Then
                    Directory.CreateDirectory(sCacheDir)
                End If

                Dim sCustomizationsXml As String
                Using client As WebClient = New WebClient()

                    ' The path segment is sent to the DSE host exactly as written.
                    sCustomizationsXml = client.DownloadString("http://" + sDSEHost + ":" + sDSEPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%Customizations.xml")
                End Using

                Dim dsCustomizations As New DataSet()
                Dim settings As New XmlReaderSettings()
                ' With DTDs prohibited and no resolver, the downloaded XML cannot pull in external
                ' entities or files while it is parsed.
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                ' The text is parsed into a DataSet and then written back out, so the cached file
                ' holds the DataSet's serialization, not the raw download. Content that does not
                ' parse throws before anything is written.
                dsCustomizations.ReadXml(XmlReader.Create(New StringReader(sCustomizationsXml), settings))
                dsCustomizations.WriteXml(sCacheFile)

                ' FilePath changes only after the download, parse and write all succeed. A failure
                ' leaves the old path in place, so the next load tries again.
                CustomizationHandler.GetInstance().FilePath = sCacheFile
            ElseIf (CustomizationHandler.GetInstance().FilePath.Contains("\Files\") AndAlso Not CustomizationHandler.GetInstance().FilePath.Contains(sDSEHost + "_" + sDSEPort)) Then
                'if customizaitons xml file path already set but not sourced from this current remote DSE
                'Construct a web request and pull down the file contents to a temp file
                Dim sCacheDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", sDSEHost + "_" + sDSEPort)
                ' This branch refetches only when the current file came from the Files cache of a
                ' different host. A path outside Files is left alone.
                Dim sCacheFile As String = Path.Combine(sCacheDir, "Customizations.xml")

                'save pulled file to temp file
                If Not Directory.Exists(sCacheDir) Then
                    Directory.CreateDirectory(sCacheDir)
                End If

                Dim sCustomizationsXml As String
                Using client As WebClient = New WebClient()

                    sCustomizationsXml = client.DownloadString("http://" + sDSEHost + ":" + sDSEPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%Customizations.xml")
                End Using

                Dim dsCustomizations As New DataSet()
                Dim settings As New XmlReaderSettings()
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                dsCustomizations.ReadXml(XmlReader.Create(New StringReader(sCustomizationsXml), settings))
                dsCustomizations.WriteXml(sCacheFile)

                CustomizationHandler.GetInstance().FilePath = sCacheFile

            End If

            ' mnuShowData is rebuilt for each parsed template, so Show Data goes into the menus
            ' of the grid now shown. It is added only when dgOutput, dgCombo and dgLabel are all
            ' in the template.
            Me.mnuShowData = Nothing
            Me.mnuShowData_Context = Nothing
            Me.dgOutput = LogicalTreeHelper.FindLogicalNode(grdLoaded, "dgOutput")
            Me.dgCombo = LogicalTreeHelper.FindLogicalNode(grdLoaded, "dgCombo")
            Me.dgLabel = LogicalTreeHelper.FindLogicalNode(grdLoaded, "dgLabel")

            If Not (dgOutput Is Nothing) AndAlso Not dgCombo Is Nothing AndAlso Not dgLabel Is Nothing Then
                dgCombo.ItemsSource = cblist

                'mnuShowData added to the menu nav 
                Me.mnuShowData = New MenuItem()
                mnuShowData.Header = "Show Data"
                'add context menu item
                Me.mnuShowData_Context = New MenuItem()
                mnuShowData_Context.Header = "Show Data"
                ' The new items go into whatever menu and context menu hold New Recipe, so
                ' both New Recipe items must exist in the template.
                Dim parent As MenuItem = mnuNewRecipe.Parent
                Dim ctx As ContextMenu = mnuNewRecipe_Context.Parent
                parent.Items.Add(mnuShowData)
                ctx.Items.Add(mnuShowData_Context)

                AddHandler mnuShowData.Click, AddressOf ShowDataMenuItem_Click
                AddHandler mnuShowData_Context.Click, AddressOf ShowDataMenuItem_Click

            End If
            ' IsEnabled is checked after FilePath is set above, so it reads this host's
            ' customizations.
            If CustomizationHandler.GetInstance().IsEnabled("OptionCodes") Then
                ' Add the option Code mneu item
                Me.mnuOptionCode = New MenuItem()
                mnuOptionCode.Header = "Modify Option Codes"
                'add context menu item
                Me.mnuOptionCode_Context = New MenuItem()
                mnuOptionCode_Context.Header = "Modify Option Codes"
                Dim parent As MenuItem = mnuNewRecipe.Parent
                Dim ctx As ContextMenu = mnuNewRecipe_Context.Parent
                parent.Items.Add(mnuOptionCode)

                'add context menu item
                ctx.Items.Add(mnuOptionCode_Context)

                AddHandler mnuOptionCode.Click, AddressOf OptionCodeMenuItem_Click
                AddHandler mnuOptionCode_Context.Click, AddressOf OptionCodeMenuItem_Click
            End If
        Catch ex As Exception
            ' Any failure in the download or menu setup is reported here, and loading continues,
            ' so the buttons and overlays below are still wired.
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
        End Try
        cmdNext = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdNext")
        cmdPrevious = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdPrevious")
        cmdSave = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdSave")
        cmdSearch = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdSearch")
        cmdClearSearch = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdClearSearch")
        cmdAbortMulti = LogicalTreeHelper.FindLogicalNode(grdLoaded, "cmdAbortMulti")
        snifferTestSelector = LogicalTreeHelper.FindLogicalNode(grdLoaded, "SnifferTestSelector")
        cKeyComponents = LogicalTreeHelper.FindLogicalNode(grdLoaded, "KeyComponents")
        Me.myLoader = LogicalTreeHelper.FindLogicalNode(grdLoaded, "AdoredLoader")
        myLoader.IsAdornerVisible = True
        Me.myNoRecipeOverlay = LogicalTreeHelper.FindLogicalNode(grdLoaded, "NoRecipeOverlay")
        ' The wait wheel lives in the adorner content, not in the grid's logical tree, so it is
        ' searched for there. The same applies to the message box parts.
        Me.myLoaderContent = LogicalTreeHelper.FindLogicalNode(myLoader.AdornerContent, "WaitWheel")

        Me.MessageBoxPane = LogicalTreeHelper.FindLogicalNode(grdLoaded, "MessageBox")
        Me.TextEntryArea = LogicalTreeHelper.FindLogicalNode(MessageBoxPane.AdornerContent, "txtMessageBoxInput")

        Me.chkApplySister = LogicalTreeHelper.FindLogicalNode(grdLoaded, "chkSister")
        If (Not chkApplySister Is Nothing) Then

            ' With no sister systems the checkbox is collapsed and takes no space. The menu item
            ' and separator below follow the same rule.
            If (colSystems.Count = 0) Then
                chkApplySister.Visibility = Visibility.Collapsed
            Else
                chkApplySister.Visibility = Visibility.Visible 'Make it visible if sister systems are available
            End If

        Else
        End If

        Me.mnuPropagateToSisterSystems = LogicalTreeHelper.FindLogicalNode(grdLoaded, "PropagateToSisterSystems")
        If (Not Me.mnuPropagateToSisterSystems Is Nothing) Then

            If (colSystems.Count = 0) Then
                mnuPropagateToSisterSystems.Visibility = Visibility.Collapsed
            Else
                mnuPropagateToSisterSystems.Visibility = Visibility.Visible 'Make it visible if sister systems are available
            End If


        Else
        End If

        Me.sepSisterSystem = LogicalTreeHelper.FindLogicalNode(grdLoaded, "SisterSystemSeperator")
        If (Not sepSisterSystem Is Nothing) Then

            If (colSystems.Count = 0) Then
                sepSisterSystem.Visibility = Visibility.Collapsed
            Else
                sepSisterSystem.Visibility = Visibility.Visible 'Make it visible if sister systems are available
            End If

        Else
        End If

        Me.OKButton = LogicalTreeHelper.FindLogicalNode(MessageBoxPane.AdornerContent, "OKButt")
        Me.YesButton = LogicalTreeHelper.FindLogicalNode(MessageBoxPane.AdornerContent, "YesButt")
        Me.NoButton = LogicalTreeHelper.FindLogicalNode(MessageBoxPane.AdornerContent, "NoButt")
        ' All three buttons close the message box.
        AddHandler OKButton.Click, AddressOf HideMessageBox
        AddHandler YesButton.Click, AddressOf HideMessageBox
        AddHandler NoButton.Click, AddressOf HideMessageBox

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'The Sniffer test selector is an external user control that can be
        'used generally within the recipe control.  This code segment allows
        'connecting a global sniffer test source (SnifferRepo) to all instances
        'of this control through each instance of a recipe control
        If Not snifferTestSelector Is Nothing Then
            snifferTestSelector.SetSnifferTestRepo(Me.SnifferRepo)
        End If

        'When embedded in other forms, the form utilizes an external Key
        If Not cKeyComponents Is Nothing Then
            cKeyComponents.ModelSelectMode = WPF_KeyComponent_ByRecipe.ModelSelectionMode.External
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        txtCurrentDataPosition = LogicalTreeHelper.FindLogicalNode(grdLoaded, "txtCurrentDataPosition")
        txtSearch = LogicalTreeHelper.FindLogicalNode(grdLoaded, "txtSearch")

        Try
            ' The template may leave out cmdAbortMulti. The empty Catch lets the load go on
            ' without it.
            cmdAbortMulti.Visibility = Visibility.Hidden
        Catch ex As Exception
        End Try


        ''''''''''''''''''''''''''''''''''''''''''''
        'This is to fix a problem with the loaded template disconnecting it's
        'bindings to the data in the program.  Basically, until the template actually
        'assembles, it's not connected to the class data and can't shovel it back completely
        'That's what causes the problem with the first recipe not being completely filled out.
        'This routine takes care of that.
        'The other difference with this is now, the code walks through the template
        'and the datatables and does a compare to find the appropriate control that matches.
        'A control is basically a cell in the display
        ''''''''''''''''''''''''''''''''''''''''''''

        For Each tableCol As DataColumn In dtRecipe.Columns
            Try
                ' Columns are matched to template elements by name. Each column has its own Try,
                ' so one bad column does not stop the others.
                Dim dfCtrl As Media.Visual = LogicalTreeHelper.FindLogicalNode(grdLoaded, tableCol.ColumnName)
                Dim field As AlveZa.FenbeTro.Field = dsTable.Fields(tableCol.ColumnName)
                ' A column with no control is skipped without warning when its field has a
                ' non-empty default value.
                If (dfCtrl Is Nothing AndAlso (Not field Is Nothing AndAlso Not String.IsNullOrEmpty(field.DefaultValue))) Then
                    Continue For
                End If
                ' A column with no control that is also a recipe field triggers the warning. A
                ' column with no control that is not a recipe field is silently ignored.
                If dfCtrl Is Nothing AndAlso Not rcpRecipe.RecipeFields.Item(tableCol.ColumnName) Is Nothing Then
                    Await ShowMessageBox("Error: there is no control on this form for the field '" & tableCol.ColumnName & "'." & vbCrLf & "It is not recommeded that Recipe modification continue.", "OK", "Form XAML Template Incomplete", 0, 0, 0)
                Else

                    If Not dfCtrl Is Nothing Then
                        ' DirectCast throws if the matching element is not a Control, and that
                        ' lands in the Catch below. The resolver keeps the control's original
                        ' foreground and background brushes.
                        myColumnResolver.Add(New WPFColumnResolver(tableCol, dfCtrl, DirectCast(dfCtrl, Control).Foreground, DirectCast(dfCtrl, Control).Background))

                    End If
                End If
            Catch ex As Exception
                MsgBox(tableCol.ColumnName + vbNewLine + ex.Message + ex.StackTrace)
            End Try
        Next

        ''''''''''''''''''''''''''''''''''''''''''''''
        '' Force the template and layout to be applied.
        Me.ApplyTemplate()
        Me.UpdateLayout()

    End Sub
    ''' <summary>
    ''' Opens the option code designer for the current model of this recipe's table.
    ''' </summary>
    Private Sub OptionCodeMenuItem_Click(sender As Object, e As RoutedEventArgs)
        If drCurrent Is Nothing Then Exit Sub
        Dim frmOptionCodes As New PriveTra.OptionCodeDesignerForm(drCurrent(rcpRecipe.LookupField).ToString, rcpRecipe.SourceTable, sDSEHost, CInt(sDSEPort))
        frmOptionCodes.ShowDialog()
    End Sub

End Class
