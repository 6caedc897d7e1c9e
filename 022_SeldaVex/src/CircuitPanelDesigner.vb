' Builds multi-state panels for circuits and lets the user set each panel's colours before
' creating it. On load, a background task finds every tag in the "SpecialStreams" group whose name
' ends in ".CircuitState". For each one it stores an Idle, Running and Error display state in
' circuitStates, and it moves all list view and selection work onto the UI thread with Invoke.
' Selecting a circuit copies its states into the preview labels and hex text boxes. The browse and
' text handlers write edited colours back into the selected circuit's states, and the create
' buttons add those states to new panels on the master form.
Imports MeldeNor.HMI
Imports AlveZa
Imports AlveZa.Components.Tags
Imports TorveTro
Imports BeltadorTag.TagHandler
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization

Public Class CircuitPanelDesigner

    ' CONSTANTS
    Public Const IDLE_STATE_NAME As String = "Idle"
    Public Const ERROR_STATE_NAME As String = "Error"
    Public Const RUNNING_STATE_NAME As String = "Running"

    ''' <summary>
    ''' Size used for every panel created by both create buttons.
    ''' </summary>
    Public ReadOnly DEFAULT_SIZE As New Size(50, 50)
    '
    ' INSTANCE VARIABLES
    '
    Private selectedCircuit As Circuit
    ''' <summary>
    ''' Stays Nothing until Reset or the first list load creates it. The keys are Circuit instances,
    ''' which compare by reference because Circuit does not override equality.
    ''' </summary>
    Private circuitStates As ConcurrentDictionary(Of Circuit, DisplayStateCollection)

    ' INSTANCE CONSTRUCTORS
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ' INSTANCE METHODS
    Public Sub Reset()
        selectedCircuit = Nothing
        circuitStates = New ConcurrentDictionary(Of Circuit, DisplayStateCollection)()
    End Sub

    ''' <summary>
    ''' Throws for a null or empty name. When nothing is selected or the state is missing, it
    ''' returns a fresh DisplayState that is not stored, so edits made to it only change the
    ''' preview.
    ''' </summary>
    Private Function getDisplayStateOrDefault(name As String) As DisplayState
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentNullException(NameOf(name))
        ElseIf selectedCircuit Is Nothing Then
            Return New DisplayState()
        ElseIf Not circuitStates.ContainsKey(selectedCircuit) Then
            Return New DisplayState()
        ElseIf Not circuitStates(selectedCircuit).Contains(name) Then
            Return New DisplayState()
        Else
            Return circuitStates(selectedCircuit)(name)
        End If
    End Function

    ''' <summary>
    ''' Keeps the stored state and its preview label in step by writing the same colour to both,
    ''' choosing ForeColor or BackColor by the flag.
    ''' </summary>
    Private Sub updateStatusDislayStateColor(displayState As DisplayState, previewLabel As Label, foregroundColor As Boolean, color As Color)
        If foregroundColor Then
            displayState.Foreground = color
            previewLabel.ForeColor = color
        Else
            displayState.Background = color
            previewLabel.BackColor = color
        End If

    End Sub

    ''' <summary>
    ''' On Cancel, nothing changes. On OK, setting the text box raises its TextChanged handler,
    ''' which parses the new text and applies the same colour a second time.
    ''' </summary>
    Private Sub browseColor(displayState As DisplayState, previewLabel As Label, browseForegroundColor As Boolean, colorTextbox As TextBox)
        ' The selector opens without a start colour, so PickColor does not fit here.
        Using tempColorSelector As New ColorSelector()
            If tempColorSelector.ShowDialog() = DialogResult.OK Then
                updateStatusDislayStateColor(displayState, previewLabel, browseForegroundColor, tempColorSelector.Color)
                colorTextbox.Text = colorToString(tempColorSelector.Color)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Drops alpha and writes each channel as two upper-case hex digits, e.g. R=26, G=43, B=60
    ''' gives "#1A2B3C".
    ''' </summary>
    Private Function colorToString(color As Color) As String
        Return "#" & color.R.ToString("X2") & color.G.ToString("X2") & color.B.ToString("X2")
    End Function

    ''' <summary>
    ''' Accepts "#RRGGBB" and always uses alpha 255, e.g. "#1A2B3C" parses to 26, 43, 60. Characters
    ''' after the sixth hex digit are ignored. Any parse failure returns False with the state and
    ''' preview untouched, including text that is too short, such as "#12", whose Substring throws.
    ''' </summary>
    Private Function updateColorText(displayState As DisplayState, previewLabel As Label, foregroundColor As Boolean, text As String) As Boolean
        Dim currentColor As Color = Color.FromArgb(255, 0, 0, 0)
        If Not text.StartsWith("#") Then
            Return False
        Else
            Try
                Dim red As Integer = Integer.Parse(text.Substring(1, 2), NumberStyles.HexNumber)
                Dim green As Integer = Integer.Parse(text.Substring(3, 2), NumberStyles.HexNumber)
                Dim blue As Integer = Integer.Parse(text.Substring(5, 2), NumberStyles.HexNumber)
                currentColor = Color.FromArgb(255, red, green, blue)
            Catch
                Return False
            End Try
            updateStatusDislayStateColor(displayState, previewLabel, foregroundColor, currentColor)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Marks the text box red while its text cannot be parsed and black once it can.
    ''' </summary>
    Private Sub updateColorText(displayState As DisplayState, previewLabel As Label, foregroundColor As Boolean, textBox As TextBox)
        If updateColorText(displayState, previewLabel, foregroundColor, textBox.Text) Then
            textBox.ForeColor = Color.Black
        Else
            textBox.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Runs on the background task started by HandleLoad, so every control access below goes
    ''' through Invoke. The colours are read before the loop, and the inactive background is passed
    ''' through Darken with 0.5.
    ''' </summary>
    Private Sub updateCircuitList()

        Dim tempCircuits As TagCollection = TagHandler.GetInstance().Taglist.TagGroups("SpecialStreams").Tags
        Dim errorForegroundColor As Color = TagHandler.GetInstance().ErrorForegroundColor
        Dim errorBackgroundColor As Color = TagHandler.GetInstance().ErrorBackgroundColor
        Dim activeForegroundColor As Color = TagHandler.GetInstance().ActiveForegroundColor
        Dim activeBackgroundColor As Color = TagHandler.GetInstance().ActiveBackgroundColor
        Dim inactiveForegroundColor As Color = TagHandler.GetInstance().InactiveForegroundColor
        Dim inactiveBackgroundColor As Color = TagHandler.GetInstance().InactiveBackgroundColor
        inactiveBackgroundColor = inactiveBackgroundColor.Darken(0.5F)

        Me.Invoke(Sub()
                      Me.circuitListView.Items.Clear()
                  End Sub)

        ' Each call makes new Circuit objects, so TryAdd never rejects them as duplicates, and
        ' calling this again adds a second set of keys.
        For i = 0 To tempCircuits.Count - 1
            Dim temp As Tag = tempCircuits(i)
            If temp.Name.EndsWith(".CircuitState") Then
                Dim circuit As New Circuit()
                circuit.Tag = temp
                ' Keeps the text before the last dot as the display name, e.g.
                ' "Pump1.CircuitState" gives "Pump1".
                circuit.Name = temp.Name.Substring(0, temp.Name.LastIndexOf("."))
                ' The watch values map 0 to Idle, 1 to Running and 2 to Error, each with the
                ' matching colours from TagHandler.
                Dim displayStateCollection As DisplayStateCollection = New DisplayStateCollection() From {
                    New DisplayState() With {
                        .WatchValue = 0,
                        .StateName = IDLE_STATE_NAME,
                        .Foreground = inactiveForegroundColor,
                        .Background = inactiveBackgroundColor
                    },
                    New DisplayState() With {
                        .WatchValue = 2,
                        .StateName = ERROR_STATE_NAME,
                        .Foreground = errorForegroundColor,
                        .Background = errorBackgroundColor
                    },
                    New DisplayState() With {
                        .WatchValue = 1,
                        .StateName = RUNNING_STATE_NAME,
                        .Foreground = activeForegroundColor,
                        .Background = activeBackgroundColor
                    }
                }
                ' Creates the dictionary here if Reset has not run yet.
                If circuitStates Is Nothing Then
                    circuitStates = New ConcurrentDictionary(Of Circuit, DisplayStateCollection)()
                End If
                circuitStates.TryAdd(circuit, displayStateCollection)
                Me.Invoke(Sub()
                              Dim listItems() As String = {circuit.Name, circuit.Tag.FullName}
                              Dim item As New ListViewItem(listItems)
                              Me.circuitListView.Items.Add(item)
                          End Sub)

                ' Selects the first matching circuit automatically, so the colour editors have a
                ' stored state to work on without a click.
                If selectedCircuit Is Nothing Then
                    Me.Invoke(Sub()
                                  Me.updateSelectedCircuit(circuit)
                              End Sub)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Must run on the UI thread. Assigning the six colour text boxes raises their TextChanged
    ''' handlers, which parse the text and write the colour back into the same state now selected.
    ''' </summary>
    Private Sub updateSelectedCircuit(circuit As Circuit)
        selectedCircuit = circuit
        Me.circuitName.Text = circuit.Name
        Me.circuitTag.Text = circuit.Tag.FullName

        Dim idleDisplayState As DisplayState = getDisplayStateOrDefault(IDLE_STATE_NAME)
        Me.idlePreview.ForeColor = idleDisplayState.Foreground
        Me.idlePreview.BackColor = idleDisplayState.Background
        Me.idleForegroundColor.Text = colorToString(idleDisplayState.Foreground)
        Me.idleBackgroundColor.Text = colorToString(idleDisplayState.Background)

        Dim errorDisplayState As DisplayState = getDisplayStateOrDefault(ERROR_STATE_NAME)
        Me.errorPreview.ForeColor = errorDisplayState.Foreground
        Me.errorPreview.BackColor = errorDisplayState.Background
        Me.errorForegroundColor.Text = colorToString(errorDisplayState.Foreground)
        Me.errorBackgroundColor.Text = colorToString(errorDisplayState.Background)

        Dim runningDisplayState As DisplayState = getDisplayStateOrDefault(RUNNING_STATE_NAME)
        Me.runningPreview.ForeColor = runningDisplayState.Foreground
        Me.runningPreview.BackColor = runningDisplayState.Background
        Me.runningForegroundColor.Text = colorToString(runningDisplayState.Foreground)
        Me.runningBackgroundColor.Text = colorToString(runningDisplayState.Background)

    End Sub

    ''' <summary>
    ''' Fills the first row of the creation table. "tagfor_WatchTag" binds the panel to the
    ''' circuit's tag, and the name takes ControlHandler's next number. The circuit must be a key in
    ''' circuitStates, or the lookup below throws.
    ''' </summary>
    Private Sub createCircuitPanel(size As Size, location As Point, circuit As Circuit)
        Dim creationFields = BeltadorMultiStatePanel.CreationFields()
        creationFields.Rows(0).Item("name") = "BeltadorMultiStatePanel_" & ControlHandler.GetInstance().NextNameNumber
        creationFields.Rows(0).Item("controltype") = "BeltadorMultiStatePanel"
        creationFields.Rows(0).Item("parent") = ControlHandler.GetInstance().MasterForm.Name
        creationFields.Rows(0).Item("x") = location.X
        creationFields.Rows(0).Item("y") = location.Y
        creationFields.Rows(0).Item("zorder") = 0
        creationFields.Rows(0).Item("width") = size.Width
        creationFields.Rows(0).Item("height") = size.Height
        creationFields.Rows(0).Item("InFront") = True
        creationFields.Rows(0).Item("BorderStyle") = 0
        creationFields.Rows(0).Item("tagfor_WatchTag") = circuit.Tag.FullName
        ' The control is saved to a table and that table is fed back through UpdateTagFields
        ' before the display states are added and the control is registered.
        Dim control = DirectCast(BeltadorMultiStatePanel.Create(creationFields), BeltadorMultiStatePanel)
        Dim table = control.Save()
        control.UpdateTagFields(table)
        For Each state In circuitStates(circuit)
            control.DisplayStates.Add(state)
        Next
        ControlHandler.GetInstance().Add(control, True, True)
    End Sub

    ''' <summary>
    ''' Does nothing without a selection and otherwise places one default-size panel at (50, 50).
    ''' </summary>
    Private Sub createCircuitPanel()
        If selectedCircuit Is Nothing Then
            Return
        End If
        createCircuitPanel(DEFAULT_SIZE, New Point(50, 50), selectedCircuit)
    End Sub

    ''' <summary>
    ''' Stacks one panel per stored circuit downward with a 5-pixel gap, e.g. y = 50, 105, 160. The
    ''' order follows the dictionary's key enumeration, which may differ from the list view.
    ''' </summary>
    Private Sub createCircuitPanels()
        If circuitStates Is Nothing Then
            Return
        End If
        Dim size = DEFAULT_SIZE
        Dim location As New Point(50, 50)
        For Each circuit In circuitStates.Keys
            createCircuitPanel(size, location, circuit)
            location.Y += size.Height + 5
        Next
    End Sub

    ''' <summary>
    ''' Loading the circuits off the UI thread keeps the form responsive, and updateCircuitList
    ''' marshals back with Invoke.
    ''' </summary>
    Private Sub HandleLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Task.Run(Sub()
                     Me.updateCircuitList()
                 End Sub)
    End Sub

    Private Sub HandleCreatePanel(sender As Object, e As EventArgs) Handles createPanel.Click
        Me.createCircuitPanel()
    End Sub

    Private Sub HandleCreateAllPanels(sender As Object, e As EventArgs) Handles createAllPanels.Click
        Me.createCircuitPanels()
    End Sub

    ''' <summary>
    ''' Clearing the selection makes later colour edits go to the detached default states.
    ''' </summary>
    Private Sub HandleCircuitListViewSelectionChanged(sender As Object, e As EventArgs) Handles circuitListView.SelectedIndexChanged
        If circuitListView.SelectedItems.Count <= 0 Then
            selectedCircuit = Nothing
            Return
        End If

        Dim item As ListViewItem = CType(sender, ListView).SelectedItems(0)

        ' Because the keys compare by reference, the clicked row is matched back to its Circuit by
        ' comparing both the name and the full tag name.
        For Each circuit In circuitStates.Keys
            If circuit.Name = item.SubItems(0).Text AndAlso circuit.Tag.FullName = item.SubItems(1).Text Then
                updateSelectedCircuit(circuit)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each browse handler fetches its state at click time, so the colour goes to whichever circuit
    ''' is selected then.
    ''' </summary>
    Private Sub HandleIdleForegroundColorBrowse(sender As Object, e As EventArgs) Handles idleForegroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(IDLE_STATE_NAME), idlePreview, True, idleForegroundColor)
    End Sub

    Private Sub HandleIdleBackgroundColorBrowse(sender As Object, e As EventArgs) Handles idleBackgroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(IDLE_STATE_NAME), idlePreview, False, idleBackgroundColor)
    End Sub

    Private Sub HandleErrorForegroundColorBrowse(sender As Object, e As EventArgs) Handles errorForegroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(ERROR_STATE_NAME), errorPreview, True, errorForegroundColor)
    End Sub

    Private Sub HandleErrorBackgroundColorBrowse(sender As Object, e As EventArgs) Handles errorBackgroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(ERROR_STATE_NAME), errorPreview, False, errorBackgroundColor)
    End Sub

    Private Sub HandleRunningForegroundColorBrowse(sender As Object, e As EventArgs) Handles runningForegroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(RUNNING_STATE_NAME), runningPreview, True, runningForegroundColor)
    End Sub

    Private Sub HandleRunningBackgroundColorBrowse(sender As Object, e As EventArgs) Handles runningBackgroundColorBrowse.Click
        browseColor(getDisplayStateOrDefault(RUNNING_STATE_NAME), runningPreview, False, runningBackgroundColor)
    End Sub

    ''' <summary>
    ''' Each TextChanged handler applies the parsed colour to the selected circuit's matching state
    ''' and preview.
    ''' </summary>
    Private Sub HandleIdleForegroundColorChanged(sender As Object, e As EventArgs) Handles idleForegroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(IDLE_STATE_NAME), idlePreview, True, idleForegroundColor)
    End Sub

    Private Sub HandleIdleBackgroundColorChanged(sender As Object, e As EventArgs) Handles idleBackgroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(IDLE_STATE_NAME), idlePreview, False, idleBackgroundColor)
    End Sub

    Private Sub HandleErrorForegroundColorChanged(sender As Object, e As EventArgs) Handles errorForegroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(ERROR_STATE_NAME), errorPreview, True, errorForegroundColor)
    End Sub

    Private Sub HandleErrorBackgroundColorChanged(sender As Object, e As EventArgs) Handles errorBackgroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(ERROR_STATE_NAME), errorPreview, False, errorBackgroundColor)
    End Sub

    Private Sub HandleRunningForegroundColorChanged(sender As Object, e As EventArgs) Handles runningForegroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(RUNNING_STATE_NAME), runningPreview, True, runningForegroundColor)
    End Sub

    Private Sub HandleRunningBackgroundColorChanged(sender As Object, e As EventArgs) Handles runningBackgroundColor.TextChanged
        updateColorText(getDisplayStateOrDefault(RUNNING_STATE_NAME), runningPreview, False, runningBackgroundColor)
    End Sub

    ''' <summary>
    ''' Pairs a circuit-state tag with the name shown in the list. With no equality override, two
    ''' instances for the same tag are separate dictionary keys.
    ''' </summary>
    Private Class Circuit
        Public Property Tag As Tag
        Public Property Name As String
    End Class
End Class
