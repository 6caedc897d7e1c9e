' Loads the manual-operation sequences and ID lookup lists from files handed over by FileHandler,
' turns prompt-type operations into BeltadorManualOperation controls, and shows them from a
' main-screen menu, on request, or when a PLC tag reaches its trigger value. LoadFiles parses both
' XML files and sets the Ready flags, then queues ProcessManualOperations, which builds menu items
' and the PromptList and subscribes UpdateValues to tag updates. On each tag update, UpdateValues
' checks configured and built-in prompts against their trigger expressions and calls
' ShowManualOperation, which shows either a PromptForm or a hosting Form on the main screen's
' thread. When a PromptForm closes, Prompt_Close writes the user's answer back through the engine
' connection, and separate lock objects keep file processing, built-in prompt creation and trigger
' checks from overlapping.
Imports System.String
Imports System.Windows.Forms.Screen
Imports SeldaVex.ControlHandler
Imports SeldaVex.BeltadorManualOperation
Imports System.Threading
Imports AlveZa
Imports Operation = AlveZa.Operation

''' <summary>
''' Outside code reaches the single instance through getInstance, because New is Protected; every
''' list, flag and lock below is therefore shared by all callers of that one instance, from the UI
''' thread and from thread-pool threads alike.
''' </summary>
Public Class ManualOperationHandler

    ''' <summary>
    ''' Holds one named lookup list read from IdLookups.xml. Because it is a Structure, adding it to
    ''' Lookups copies it, but sources and items still refer to the same List and Dictionary objects
    ''' created in CreateIdLookupsMap.
    ''' </summary>
    Private Structure LookupList

        ''' <summary>
        ''' GetLookupMap matches this value with = against the name the caller passes in.
        ''' </summary>
        Public description As String

        ''' <summary>
        ''' Holds the path values of the SOURCE rows that share this list's LOOKUPLIST_Id.
        ''' </summary>
        Public sources As List(Of String)

        ''' <summary>
        ''' Keyed by LookupItem.Value; when two ITEM rows carry the same value, the first one read
        ''' is kept and later ones are skipped.
        ''' </summary>
        Public items As Dictionary(Of String, LookupItem)

    End Structure


    ''' <summary>
    ''' One selectable entry of a lookup list, handed to callers inside the dictionary that
    ''' GetLookupMap returns.
    ''' </summary>
    Public Class LookupItem
        Public Property Value As String

        Public Property Display As String

        ''' <summary>
        ''' False when the isDefault column is absent or the row's cell is DBNull.
        ''' </summary>
        Public Property IsDefault As Boolean


        ''' <summary>
        ''' True when the isSubmitable column is absent or the row's cell is DBNull, so items are
        ''' submittable unless the file says otherwise.
        ''' </summary>
        Public Property IsSubmitable As Boolean

    End Class

    ''' <summary>
    ''' File name requested from FileHandler for the sequence definitions; the same name is passed
    ''' back to FileFailure when parsing fails.
    ''' </summary>
    Private Const MANUALOPERATION_PATH As String = "ManualOperation.xml"

    ''' <summary>
    ''' File name requested from FileHandler for the lookup lists; read only after
    ''' ManualOperation.xml has loaded successfully.
    ''' </summary>
    Private Const IDLOOKUPS_PATH As String = "IdLookups.xml"

    ''' <summary>
    ''' Replaced with a fresh collection at the start of every LoadFiles call, and Nothing until the
    ''' first call.
    ''' </summary>
    Private SeqCol As SequenceCollection

    ''' <summary>
    ''' CreateIdLookupsMap appends to this list; GetLookupMap returns the first entry whose
    ''' description matches.
    ''' </summary>
    Private Lookups As New List(Of LookupList)

    ''' <summary>
    ''' Every control built by ProcessManualOperations, whatever its trigger type; FindManOpControl
    ''' searches it by operation name, and it is cleared and rebuilt on each processing run.
    ''' </summary>
    Private OperationControlList As New List(Of BeltadorManualOperation)

    ''' <summary>
    ''' Its TagValueUpdatedEvent is what drives UpdateValues once ProcessManualOperations has
    ''' attached the handler.
    ''' </summary>
    Private WithEvents TagHandler As TagHandler = SeldaVex.TagHandler.GetInstance


    ''' <summary>
    ''' Only the controls whose operation has a PLCValue trigger; UpdateValues checks these on every
    ''' tag update.
    ''' </summary>
    Private PromptList As New List(Of BeltadorManualOperation)

    ''' <summary>
    ''' Prompts created in code by BuiltInPrompts rather than read from ManualOperation.xml, keyed
    ''' by operation name; Prompt_Close uses membership here to re-arm a prompt after it closes.
    ''' </summary>
    Private BuiltInPromptList As New Dictionary(Of String, BeltadorManualOperation)

    ''' <summary>
    ''' Set by LoadFiles; Ready needs both this and the lookup flag.
    ''' </summary>
    Private bManOpXMLLoaded As Boolean = False

    ''' <summary>
    ''' Set only after IdLookups.xml has been parsed and turned into lookup maps.
    ''' </summary>
    Private bIDLookXMLLoaded As Boolean = False

    ''' <summary>
    ''' Set to True before the circuit file is read, so the per-circuit prompts are attempted once
    ''' per instance, even when that attempt fails.
    ''' </summary>
    Private bCircuitFailurePromptsCreated As Boolean = False

    ''' <summary>
    ''' Maps each per-circuit prompt name to the function key that Prompt_Close writes as =1 when
    ''' the user acknowledges that prompt.
    ''' </summary>
    Private CircuitHistoryFailurePrompts As New Dictionary(Of String, String)


    ''' <summary>
    ''' Font settings applied to every prompt control; each property setter below reapplies them at
    ''' once through ApplyFont.
    ''' </summary>
    Private _manopFont_Family As String = "Arial"

    Private _manopFont_Size As Integer = 16

    ''' <summary>
    ''' Stored as a Single and cast back to FontStyle whenever a Font is built; the default is Bold.
    ''' </summary>
    Private _manopFont_Style As Single = FontStyle.Bold

    ''' <summary>
    ''' Used with Monitor.TryEnter in UpdateValues, so a configured prompt is skipped for an update
    ''' when another thread is already checking, instead of waiting.
    ''' </summary>
    Private objSyncLock As New Object()

    ''' <summary>
    ''' The same TryEnter pattern as objSyncLock, but for the built-in prompt pass.
    ''' </summary>
    Private objSyncLockBuiltIn As New Object()

    ''' <summary>
    ''' Serializes ShowOnTheFlyOperation calls.
    ''' </summary>
    Private objSyncLockOnTheFly As New Object()

    ''' <summary>
    ''' Serializes ProcessManualOperations runs, which clear and refill the shared control lists.
    ''' </summary>
    Private objSyncLockFileProcess As New Object()
    ''' <summary>
    ''' Serializes whole LoadFiles calls.
    ''' </summary>
    Private objSyncLockLoadFiles As New Object()

    ''' <summary>
    ''' Serializes creation and refresh of BuiltInPromptList in BuiltInPrompts.
    ''' </summary>
    Private builtinpromptlist_lock As New Object()

    ' CR35689 - Created module level variable and use this everywhere.
    Private ManOpLastShownTimeList As New Dictionary(Of String, Date)


    '// SINGLETON REQUIREMENT
    ' Use a private shared variable to hold a reference 
    ' to one instance of the singleton class
    Private Shared mohInstance As ManualOperationHandler = Nothing

    ' Define a shared method to create a new instance
    ' if one doesn't already esist, otherwise return
    ' a reference to the existing instance.
    '
    ' Note that multi-threading code would have to 
    ' worry about "race conditions" here.
    Public Shared Function getInstance() As ManualOperationHandler

        ' This code could be moved into the variable initialization above
        ' (e.g.:  logHandler As logHandler = Nothing)
        If (mohInstance Is Nothing) Then mohInstance = New ManualOperationHandler()

        ' Return a reference to the instance
        Return mohInstance

    End Function

    ''' <summary>
    ''' Returns the collection built by the last LoadFiles call; a later load assigns a new object,
    ''' so a caller holding an earlier reference keeps the earlier sequences.
    ''' </summary>
    Public ReadOnly Property Sequences As SequenceCollection
        Get
            Return SeqCol
        End Get
    End Property

    ''' <summary>
    ''' True only once both XML files have been parsed; when IdLookups.xml is missing, this stays
    ''' False even though the sequences are loaded.
    ''' </summary>
    Public ReadOnly Property Ready() As Boolean
        Get
            Return (bManOpXMLLoaded And bIDLookXMLLoaded)
        End Get
    End Property

    ''' <summary>
    ''' Changing the family rebuilds the font of every built-in and PLC-triggered prompt control at
    ''' once.
    ''' </summary>
    Public Property ManopFont_Family As String
        Get
            Return _manopFont_Family
        End Get
        Set(value As String)
            _manopFont_Family = value
            ApplyFont()
        End Set
    End Property

    ''' <summary>
    ''' Changing the size rebuilds the font of every built-in and PLC-triggered prompt control at
    ''' once.
    ''' </summary>
    Public Property ManopFont_Size As Integer
        Get
            Return _manopFont_Size
        End Get
        Set(value As Integer)
            _manopFont_Size = value
            ApplyFont()
        End Set
    End Property

    ''' <summary>
    ''' Changing the style rebuilds the font of every built-in and PLC-triggered prompt control at
    ''' once; the value must be castable to FontStyle.
    ''' </summary>
    Public Property ManopFont_Style As Single
        Get
            Return _manopFont_Style
        End Get
        Set(value As Single)
            _manopFont_Style = value
            ApplyFont()
        End Set
    End Property


    ''' <summary>
    ''' Protected so that outside code goes through getInstance.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Builds a new Font for each built-in and PLC-triggered control from the three stored
    ''' settings. Controls that open from the menu get their font when ProcessMenuItemLoad shows
    ''' them, so those controls are not updated here.
    ''' </summary>
    Private Sub ApplyFont()
        For Each prompt As BeltadorManualOperation In BuiltInPromptList.Values
            prompt.DisplayFont = New Font(_manopFont_Family, _manopFont_Size, CType(_manopFont_Style, FontStyle))
        Next

        For Each prompt As BeltadorManualOperation In PromptList
            prompt.DisplayFont = New Font(_manopFont_Family, _manopFont_Size, CType(_manopFont_Style, FontStyle))
        Next
    End Sub

    ''' <summary>
    ''' Searches every sequence in load order and returns the first operation whose Name equals str,
    ''' or Nothing when none matches. The schema's unique constraint on OPERATION Name allows at
    ''' most one match within a successful load.
    ''' </summary>
    Public Function GetOperation(ByVal str As String) As Operation

        For Each seq As Sequence In SeqCol
            For Each op As Operation In seq.Operations
                If op.Name = str Then
                    Return op

                End If
            Next

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the items dictionary of the first lookup list whose description equals str, or
    ''' Nothing. The dictionary is returned by reference, so a change made by the caller is seen by
    ''' every later caller.
    ''' </summary>
    Public Function GetLookupMap(ByVal str As String) As Dictionary(Of String, LookupItem)

        For Each lst As LookupList In Lookups

            If lst.description = str Then
                Return lst.items
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Rebuilds the menu items, OperationControlList and PromptList from SeqCol. It detaches
    ''' UpdateValues first, so no new tag update starts walking PromptList while it is cleared and
    ''' refilled, and it attaches the handler again at the end.
    ''' </summary>
    Private Sub ProcessManualOperations()

        SyncLock objSyncLockFileProcess
            frmMainScreen.getInstance.ClearManualOperationMenuItems()
            RemoveHandler Me.TagHandler.TagValueUpdatedEvent, AddressOf UpdateValues
            OperationControlList.Clear()
            PromptList.Clear()

            For Each seq As Sequence In SeqCol
                For Each op As Operation In seq.Operations

                    ' Keeps an operation when it names no screen, or when it names the main
                    ' screen's initial run screen file, ignoring case; for example, SpecificScreen
                    ' "Line2.xml" matches an initial run screen of "line2.xml".
                    If String.IsNullOrEmpty(op.SpecificScreen) OrElse String.Equals(op.SpecificScreen, frmMainScreen.getInstance.InitialRunScreenFile, StringComparison.CurrentCultureIgnoreCase) Then

                        ' Only the six prompt types get a control; DisplayScreen and RunSequence
                        ' are matched but nothing is built for them.
                        Select Case op.Type

                            Case Operation.OperationType.Prompt_OK,
            Operation.OperationType.Prompt_OK_Cancel,
            Operation.OperationType.Prompt_PasswordYes_No,
            Operation.OperationType.Prompt_PasswordYes_PasswordNo,
            Operation.OperationType.Prompt_Yes_No,
            Operation.OperationType.Prompt_Yes_PasswordNo

                                ' A control is created for each kept prompt operation before the
                                ' trigger type is examined, so FindManOpControl can find menu,
                                ' no-menu and PLC-triggered operations alike.
                                Dim operationControl As New BeltadorManualOperation(op)

                                OperationControlList.Add(operationControl)

                                ' User-initiated operations, with or without a password, get a
                                ' menu item. UserInitiated_NoMenu operations are reachable only
                                ' through RequestUserInitiatedManOpShow, and PLCValue operations
                                ' go to PromptList for UpdateValues.
                                Select Case op.TriggerType

                                    Case Operation.TriggerTypes.UserInitiated, Operation.TriggerTypes.UserInitiated_PasswordProtected

                                        Dim menuItem As New System.Windows.Forms.ToolStripMenuItem(op.Display)
                                        ' ProcessMenuItemLoad reads this Tag back to find the
                                        ' matching control when the item is clicked.
                                        menuItem.Tag = op.Name

                                        AddHandler menuItem.Click, AddressOf Me.ProcessMenuItemLoad

                                        frmMainScreen.getInstance.AddManualOperationMenuItem(menuItem)

                                    Case Operation.TriggerTypes.UserInitiated_NoMenu

                                    Case Operation.TriggerTypes.PLCValue
                                        PromptList.Add(operationControl)

                                End Select

                            Case Operation.OperationType.DisplayScreen

                            Case Operation.OperationType.RunSequence

                        End Select
                    End If
                Next
            Next

            ' Reattaches the tag handler once the lists are complete.
            AddHandler Me.TagHandler.TagValueUpdatedEvent, AddressOf UpdateValues

        End SyncLock

    End Sub

    ''' <summary>
    ''' Runs on every UpdateValues pass. The first call creates the built-in prompts; later calls
    ''' re-read their trigger tag and value, so changes to the environment tags take effect without
    ''' a reload.
    ''' </summary>
    Private Sub BuiltInPrompts()
        SyncLock builtinpromptlist_lock

            ' Creates the general history-write failure prompt, with its trigger tag and trigger
            ' value read from environment tags; placeholder text stands in when either tag returns
            ' Nothing.
            If Not BuiltInPromptList.Keys.Contains("FailedToWriteHistoryData") Then
                Dim builtin_HistoryWriteFail_Tag As String = CType(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::FailedToWriteHistoryPromptTag"), String)
                If builtin_HistoryWriteFail_Tag Is Nothing Then builtin_HistoryWriteFail_Tag = "FailedToWriteHistoryPromptTag Does Not Exist"

                Dim builtin_HistoryWriteFail_Value As String = CType(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::FailedToWriteHistoryPromptValue"), String)
                If builtin_HistoryWriteFail_Value Is Nothing Then builtin_HistoryWriteFail_Value = "FailedToWriteHistoryPromptValue Does Not Exist"

                ' This is a Prompt_OK operation with a PLCValue trigger and a YesNo prompt type,
                ' so ShowManualOperation shows it with Yes/No buttons.
                Dim manOpCycleHistoryFail As New Operation("FailedToWriteHistoryData", Operation.OperationType.Prompt_OK, "Failed to Write History Data Prompt", Operation.TriggerTypes.PLCValue, builtin_HistoryWriteFail_Tag, builtin_HistoryWriteFail_Value, $"Beltador Lost Communication With The PLC During The Previous Cycle. Cycle History WAS NOT Written, do you understand there is no record for the previous cycle?", Prompt.PromptTypes.YesNo, "")
                Dim operationControl As New BeltadorManualOperation(manOpCycleHistoryFail)
                Try
                    ' Checked again inside the lock-protected block; any exception from Add is
                    ' ignored.
                    If Not BuiltInPromptList.ContainsKey("FailedToWriteHistoryData") Then
                        BuiltInPromptList.Add("FailedToWriteHistoryData", operationControl)
                    End If
                Catch ex As Exception

                End Try
            Else
                ' On later passes, only Trigger and TriggerValue are refreshed from the
                ' environment tags; the prompt text set at creation is kept.
                BuiltInPromptList("FailedToWriteHistoryData").Operation.Trigger = CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::FailedToWriteHistoryPromptTag"))
                BuiltInPromptList("FailedToWriteHistoryData").Operation.TriggerValue = SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::FailedToWriteHistoryPromptValue")
            End If

            ' Per-circuit history failure prompts are built once, from the circuit configuration
            ' file.
            If Not bCircuitFailurePromptsCreated Then

                ' Create Prompts for each Circuit, if they have a Failed to Process History Data tag.
                Try
                    bCircuitFailurePromptsCreated = True

                    ' Gives the CIRCUITS/CIRCUIT layout so the three FailedToWriteHistoryPrompt
                    ' columns exist with empty-string defaults, and declares a unique constraint
                    ' on circuit Name.
                    Dim circuitSchemaString As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                        "  <xs:element name=""CIRCUITS"">" &
                        "    <xs:complexType>" &
                        "      <xs:sequence>" &
                        "        <xs:element name=""CIRCUIT"">" &
                        "          <xs:complexType>" &
                        "            <xs:sequence>" &
                        "              <xs:element name=""Name"" type=""xs:string"" />" &
                        "              <xs:element name=""Cycle"" type=""xs:string"" />" &
                        "              <xs:element name=""StartOn"" type=""xs:string"" />" &
                        "              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />" &
                        "              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />" &
                        "              <xs:element name=""StepNumberTag"" type=""xs:string"" />" &
                        "              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />" &
                        "              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />" &
                        "              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />" &
                        "              <xs:element name=""Recipe"" type=""xs:string"" />" &
                        "              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />" &
                        "              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />" &
                        "              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />" &
                        "              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />" &
                        "              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />" &
                        "              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">" &
                        "                <xs:complexType>" &
                        "                  <xs:sequence>" &
                        "                    <xs:element name=""Name"" type=""xs:string"" />" &
                        "                  </xs:sequence>" &
                        "                </xs:complexType>" &
                        "              </xs:element>" &
                        "              <xs:element name=""PRINTLINK"">" &
                        "                <xs:complexType>" &
                        "                  <xs:sequence>" &
                        "                    <xs:element name=""name"" type=""xs:string"" />" &
                        "                    <xs:element name=""PRINTCONDITION"">" &
                        "                      <xs:complexType>" &
                        "                        <xs:sequence>" &
                        "                          <xs:element name=""condition"" type=""xs:string"" />" &
                        "                        </xs:sequence>" &
                        "                      </xs:complexType>" &
                        "                    </xs:element>" &
                        "                  </xs:sequence>" &
                        "                </xs:complexType>" &
                        "              </xs:element>" &
                        "              <xs:element name=""FILETEMPLATE"">" &
                        "                <xs:complexType>" &
                        "                  <xs:sequence>" &
                        "                    <xs:element name=""name"" type=""xs:string"" />" &
                        "                    <xs:element name=""FILESAVECONDITION"">" &
                        "                      <xs:complexType>" &
                        "                        <xs:sequence>" &
                        "                          <xs:element name=""condition"" type=""xs:string"" />" &
                        "                        </xs:sequence>" &
                        "                      </xs:complexType>" &
                        "                    </xs:element>" &
                        "                  </xs:sequence>" &
                        "                </xs:complexType>" &
                        "              </xs:element>" &
                        "              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">" &
                        "                <xs:complexType>" &
                        "                  <xs:sequence>" &
                        "                    <xs:element name=""Name"" type=""xs:string"" />" &
                        "                    <xs:element name=""SpawnStyle"" type=""xs:int"" />" &
                        "                  </xs:sequence>" &
                        "                </xs:complexType>" &
                        "              </xs:element>" &
                        "            </xs:sequence>" &
                        "          </xs:complexType>" &
                        "        </xs:element>" &
                        "      </xs:sequence>" &
                        "    </xs:complexType> " &
                        "<xs:unique name=""Constraint2"">
              <xs:selector xpath="".//CIRCUIT"" />
              <xs:field xpath=""Name"" />
              </xs:unique> " &
                        "</xs:element>" &
                        "</xs:schema>"

                    ' Reads the circuit file through AlveZa.Files.ReadDataSet, using the schema
                    ' above and a base path built from the engine connection's host and port
                    ' followed by a configuration-path token.
                    Dim circuitds As DataSet = AlveZa.Files.ReadDataSet(AlveZa.Files.CIRCUIT, circuitSchemaString,
                                                         "HTTP://" + DSEConnectionHandler.getInstance("localhost", 19336).Host + ":" +
                                                         DSEConnectionHandler.getInstance("localhost", 19336).Port + "/" + "%%SPECIAL::CONFIGURATIONDATAPATH%%")

                    For Each cirRow As DataRow In circuitds.Tables("CIRCUIT").Rows

                        ' A circuit gets a prompt only when its tag, value and function cells all
                        ' exist and are non-empty; for example, a row with a tag and value but an
                        ' empty function is skipped.
                        If cirRow.Table.Columns.Contains("FailedToWriteHistoryPromptTag") AndAlso
                        Not IsDBNull(cirRow("FailedToWriteHistoryPromptTag")) AndAlso
                        Not String.IsNullOrEmpty(CStr(cirRow("FailedToWriteHistoryPromptTag"))) Then

                            If cirRow.Table.Columns.Contains("FailedToWriteHistoryPromptValue") AndAlso
                        Not IsDBNull(cirRow("FailedToWriteHistoryPromptValue")) AndAlso
                        Not String.IsNullOrEmpty(CStr(cirRow("FailedToWriteHistoryPromptValue"))) Then


                                If cirRow.Table.Columns.Contains("FailedToWriteHistoryPromptFunction") AndAlso
                                Not IsDBNull(cirRow("FailedToWriteHistoryPromptFunction")) AndAlso
                                Not String.IsNullOrEmpty(CStr(cirRow("FailedToWriteHistoryPromptFunction"))) Then


                                    Try

                                        Dim circuit_HistoryWriteFail_Tag As String = CStr(cirRow("FailedToWriteHistoryPromptTag"))
                                        Dim circuit_HistoryWriteFail_Value As String = CStr(cirRow("FailedToWriteHistoryPromptValue"))
                                        ' The name is derived from the circuit Name, so circuit
                                        ' "Oven1" gives "FailedToWriteHistoryData_Circuit_Oven1";
                                        ' Prompt_Close recognises these prompts through
                                        ' CircuitHistoryFailurePrompts.
                                        Dim circuit_HistoryWriteFail_Name As String = $"FailedToWriteHistoryData_Circuit_{cirRow("Name")}"

                                        ' Records or overwrites the function key that
                                        ' acknowledging this prompt will write.
                                        If Not CircuitHistoryFailurePrompts.ContainsKey(circuit_HistoryWriteFail_Name) Then
                                            CircuitHistoryFailurePrompts.Add(circuit_HistoryWriteFail_Name, CStr(cirRow("FailedToWriteHistoryPromptFunction")))
                                        Else
                                            CircuitHistoryFailurePrompts(circuit_HistoryWriteFail_Name) = CStr(cirRow("FailedToWriteHistoryPromptFunction"))
                                        End If

                                        ' Same shape as the general history prompt (Prompt_OK,
                                        ' PLCValue trigger, YesNo), with the circuit's own tag,
                                        ' value and name in the text.
                                        Dim manOpCriticalFail As New Operation(circuit_HistoryWriteFail_Name, Operation.OperationType.Prompt_OK, "Failed to Write History Data Prompt", Operation.TriggerTypes.PLCValue,
                                                                           circuit_HistoryWriteFail_Tag, circuit_HistoryWriteFail_Value, $"The PLC has indicated that Beltador failed to write history data for the last Circuit of '{cirRow("Name")}'. Do you acknowledge that no history was writen for this cycle?", Prompt.PromptTypes.YesNo, "")
                                        Dim operationControl As New BeltadorManualOperation(manOpCriticalFail)
                                        Try
                                            ' An existing entry with this name is kept, so the
                                            ' first prompt built for a name stays in the list.
                                            If Not BuiltInPromptList.ContainsKey(circuit_HistoryWriteFail_Name) Then
                                                BuiltInPromptList.Add(circuit_HistoryWriteFail_Name, operationControl)
                                            End If
                                        Catch ex As Exception
                                            ' Failures are logged at Info level and the loop
                                            ' continues with the next circuit.
                                            Log.GetInstance.AddLogItem("Failure adding circuit based History Failure Prompt.", LogItem.BeltadorEvents.LoadConfigFailed, ex.Message, ex.StackTrace, LogLevel.Info)
                                        End Try
                                    Catch ex As Exception
                                        Log.GetInstance.AddLogItem("Failure adding circuit based History Failure Prompt.", LogItem.BeltadorEvents.LoadConfigFailed, ex.Message, ex.StackTrace, LogLevel.Info)
                                    End Try
                                End If
                            End If
                        End If
                    Next

                Catch ex As Exception
                    ' A failure to read the circuit file is logged; because the flag was already
                    ' set, the read is not retried.
                    Log.GetInstance.AddLogItem("Failure adding circuit based History Failure Prompt.", LogItem.BeltadorEvents.LoadConfigFailed, ex.Message, ex.StackTrace, LogLevel.Info)
                End Try
            End If


            ' The IllegalCircuitAbort prompt triggers when the notification-active tag equals
            ' literal 1, and takes its text from the notification message tag, falling back to
            ' "Failed To Process Message".
            If Not BuiltInPromptList.Keys.Contains("IllegalCircuitAbort") Then
                Dim display As String = CType(RegularExpression.Parse("TAGGROUP::NOTIFICATION::TAG::Notification Message", "Failed To Process Message"), String)
                Dim illegalAbortOperation As New Operation("IllegalCircuitAbort", Operation.OperationType.Prompt_OK, "Circuit Illegally Aborted", Operation.TriggerTypes.PLCValue, "TAGGROUP::NOTIFICATION::TAG::Notification Active", "LITERAL::1", display, Prompt.PromptTypes.Critical, "")
                ' Name is set to the operation name because ShowManualOperation tests manop.Name
                ' to refresh this prompt's text at show time.
                Dim operationControl As New BeltadorManualOperation(illegalAbortOperation) With {.Name = "IllegalCircuitAbort"}

                Try

                    BuiltInPromptList.Add("IllegalCircuitAbort", operationControl)

                Catch ex As Exception

                End Try
            Else
                ' On later passes the trigger is set again and the prompt text is refreshed from
                ' the current notification message.
                BuiltInPromptList("IllegalCircuitAbort").Operation.Trigger = "TAGGROUP::NOTIFICATION::TAG::Notification Active"
                BuiltInPromptList("IllegalCircuitAbort").Operation.TriggerValue = "LITERAL::1"
                If Not BuiltInPromptList("IllegalCircuitAbort").Operation.Prompt Is Nothing Then
                    BuiltInPromptList("IllegalCircuitAbort").Operation.Prompt.Display = CType(RegularExpression.Parse("TAGGROUP::NOTIFICATION::TAG::Notification Message", "Failed To Process Message"), String)
                End If


            End If
        End SyncLock


    End Sub

    ''' <summary>
    ''' Passes the operation name as the sender, which ProcessMenuItemLoad treats as a lookup key.
    ''' An unknown name returns silently, and since ProcessMenuItemLoad is an Async Sub, only
    ''' exceptions raised before its first Await reach this Catch.
    ''' </summary>
    Public Sub RequestUserInitiatedManOpShow(ByVal name As String)

        Try
            ProcessMenuItemLoad(name, Nothing)
        Catch ex As Exception

            MessageBox.Show($"Could not show operation at this time, please close and try again. {ex.Message}")
        End Try


    End Sub

    ''' <summary>
    ''' Shows a configured operation's control in a new modal Form. A ToolStripMenuItem sender means
    ''' a menu click, where the control is found through the item's Tag; a String sender is an
    ''' operation name from RequestUserInitiatedManOpShow or ShowManualOperation, and only that path
    ''' gets the close guard.
    ''' </summary>
    Private Async Sub ProcessMenuItemLoad(ByVal sender As Object, ByVal e As EventArgs)

        Dim manOpControl As BeltadorManualOperation = Nothing

        ' A name that matches nothing leaves manOpControl as Nothing, and the method returns a few
        ' lines further on.
        If TypeOf sender Is String Then

            manOpControl = FindManOpControl(CType(sender, String))

        End If

        ' When the control belongs to another thread, the whole call is re-run on that thread with
        ' the same arguments, and this call ends.
        If Not manOpControl Is Nothing AndAlso manOpControl.InvokeRequired Then

            manOpControl.Invoke(New MethodInvoker(
                Sub() ProcessMenuItemLoad(sender, e)))
            Return

        ElseIf Not TypeOf sender Is ToolStripMenuItem AndAlso manOpControl Is Nothing Then

            ' A string sender whose name matched no control leaves nothing to show.
            Return
        End If

        ' A new hosting Form is built for each showing, while the control itself is the reused
        ' instance from OperationControlList.
        Dim manOpForm As New Form

        ' Menu-click path: the control is found from the item's Tag, and no FormClosing guard is
        ' attached.
        If manOpControl Is Nothing Then

            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            manOpControl = FindManOpControl(CType(item.Tag, String))


        Else
            ' Name-based path, typically reached from a PLC trigger: the close box stays
            ' available, but the FormClosing handler below may refuse the close.
            manOpForm.ControlBox = True

            ' Captured by the handler below and kept across repeated close attempts on the same
            ' form.
            Dim closeMessage As BeltadorMessaging.MessageDisplay = Nothing
            Dim closeAllowed As Boolean = False

            ' Cancels closing a non-user-initiated operation while its trigger condition still
            ' holds and the control has not reported a successful response, showing an error
            ' message instead.
            AddHandler manOpForm.FormClosing, Sub(f As Form, closeevent As FormClosingEventArgs)

                                                  Dim tagValue = SeldaVex.TagHandler.GetInstance.GetValueForTag(manOpControl.Operation.Trigger)

                                                  ' Evaluates "Trigger = TriggerValue" as one
                                                  ' expression; with trigger "TAGGROUP::A::TAG::B" and
                                                  ' value "LITERAL::1", the text parsed is
                                                  ' "TAGGROUP::A::TAG::B = LITERAL::1". notTriggered
                                                  ' is True once that condition no longer holds.
                                                  Dim notTriggered = Not RegularExpression.Parse(manOpControl.Operation.Trigger & " = " & manOpControl.Operation.TriggerValue, Nothing)

                                                  Dim triggerCleared As Boolean = False
                                                  If notTriggered Then
                                                      triggerCleared = True
                                                  End If

                                                  ' All four conditions must hold to block the close:
                                                  ' no successful response, the trigger is still
                                                  ' active, and the trigger type is none of the three
                                                  ' user-initiated ones.
                                                  If Not manOpControl.ResponseSuccess AndAlso
                                                      Not triggerCleared AndAlso
                                                      manOpControl.Operation.TriggerType <> Operation.TriggerTypes.UserInitiated AndAlso
                                                      manOpControl.Operation.TriggerType <> Operation.TriggerTypes.UserInitiated_NoMenu AndAlso
                                                      manOpControl.Operation.TriggerType <> Operation.TriggerTypes.UserInitiated_PasswordProtected Then

                                                      closeMessage = New BeltadorMessaging.MessageDisplay()
                                                      ' Shows the refusal message, then disposes it,
                                                      ' ignoring any error from Dispose.
                                                      closeMessage.NowShowForm("Cannot Close", "Triggered Operation Cannot Close Without Successful Write, PLC Would Be Left In Inconsistent State.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)

                                                      Try
                                                          closeMessage.Dispose()
                                                      Catch ex As Exception
                                                      End Try

                                                      closeMessage = Nothing

                                                      ' The close is cancelled unless closeAllowed has
                                                      ' already been set to True.
                                                      If closeAllowed Then
                                                          closeevent.Cancel = False
                                                      Else
                                                          closeevent.Cancel = True
                                                      End If

                                                  ElseIf Not closeMessage Is Nothing Then
                                                      closeAllowed = True
                                                      closeMessage.Close()

                                                      Try
                                                          closeMessage.Dispose()
                                                      Catch ex As Exception
                                                      End Try

                                                      closeMessage = Nothing
                                                  End If

                                              End Sub
        End If

        ' Asks the login screen for permission named "PreformManOp-" plus the operation name, so
        ' operation "Purge" checks "PreformManOp-Purge". A denial returns before the form is
        ' shown, and the rest of the method runs after the Await completes.
        If manOpControl.Operation.TriggerType = Operation.TriggerTypes.UserInitiated_PasswordProtected Then

            If Not Await MeldeNor.LoginScreen.HasPermissions($"PreformManOp-{manOpControl.Operation.Name}", frmMainScreen.getInstance()) Then
                Return
            End If
        End If

        ' Form_Close resets the control's fields, so the reused control starts empty the next time
        ' it is shown.
        AddHandler manOpForm.FormClosed, AddressOf Form_Close
        AddHandler manOpForm.Load, Sub(f As Form, ev As EventArgs)
                                       f.MaximizeBox = False
                                       f.MinimizeBox = False
                                   End Sub

        ' This Name is replaced by the longer " Display Form." name further down once the control
        ' is added.
        manOpForm.Name = manOpControl.Operation.Name

        If Not manOpControl Is Nothing Then

            manOpControl.Location = New Point(0, 0)

            manOpForm.Controls.Add(manOpControl)
            manOpForm.FormBorderStyle = FormBorderStyle.FixedDialog

            ' Half the horizontal border width plus 8 pixels; a form 316 wide with a 300-wide
            ' client area gives 8 + 8 = 16.
            Dim edgeOffset As Integer = (manOpForm.Width - manOpForm.ClientSize.Width) / 2 + 8

            ' What is left of the non-client height after removing two edge offsets; with Height
            ' 339, ClientSize.Height 300 and edgeOffset 16, this gives 39 - 32 = 7.
            Dim titleBarOffset As Integer = manOpForm.Height - manOpForm.ClientSize.Height - 2 * edgeOffset

            manOpForm.Name = manOpControl.Operation.Name + " Display Form."

            ' Reads the font settings through the singleton properties, so the latest values apply
            ' to each showing.
            manOpControl.DisplayFont = New Font(getInstance().ManopFont_Family, getInstance().ManopFont_Size, CType(getInstance().ManopFont_Style, FontStyle))

            ' Starts at 10% of the main screen height, or at 90% when the control is display-only
            ' or has any image field.
            Dim sHeight As Double = frmMainScreen.getInstance().Height * 0.1
            Dim hasImages As Boolean = manOpControl.OpFiPanels.Where(Function(opfi) opfi.DisplayType = OperationFieldPanel.DisplayTypes.Image).Select(Function(opfi) opfi).ToArray.Count > 0
            If manOpControl.displayOnly Or hasImages Then
                sHeight = frmMainScreen.getInstance().Height * 0.9
            End If

            ' A one-line label height plus 4 pixels for the name panel; each field panel is two
            ' such lines of the display font plus 3 pixels, so a text height of 25 gives (25 + 4)
            ' * 2 + 3 = 61.
            Dim namepanelHeight As Integer = TextRenderer.MeasureText("TestString", manOpControl.NameLabel.Font).Height + 4
            Dim fieldpanelHeight As Integer = (TextRenderer.MeasureText("TestString", manOpControl.DisplayFont).Height + 4) * 2 + 3

            ' Grows the height to fit every field panel plus two spare rows and the name panel.
            ' With 4 fields, field panels of 61 and a name panel of 29, that is 61 * 6 + 29 = 395;
            ' on a 1080-high main screen the starting 108 grows to 395, well under the 972 cap.
            If (fieldpanelHeight * (manOpControl.OpFiPanels.Count + 2)) + namepanelHeight > sHeight Then
                sHeight = (fieldpanelHeight * (manOpControl.OpFiPanels.Count + 2)) + namepanelHeight
            End If
            ' Caps the height at 90% of the main screen height; anything beyond that must fit
            ' inside the control's own layout.
            If sHeight > frmMainScreen.getInstance().Height * 0.9 Then
                sHeight = frmMainScreen.getInstance().Height * 0.9
            End If

            manOpForm.Size = New Size(manOpControl.Width + edgeOffset, sHeight + titleBarOffset)

            ' Called directly so the control lays itself out for the new form size before the form
            ' is shown.
            manOpControl.Me_Resize(Nothing, Nothing)

            manOpForm.StartPosition = FormStartPosition.CenterScreen
            manOpForm.TopMost = True

            ' Centres the control horizontally in the client area; the vertical offset uses the
            ' form's outer Height.
            manOpControl.Location = New Point(((manOpForm.ClientSize.Width - manOpControl.Width) / 2), ((manOpForm.Height - manOpControl.Height) / 2))


            Try

                ' Invoke needs the main screen's window handle, so this thread polls every 250 ms
                ' until the handle exists, blocking for as long as that takes.
                While frmMainScreen.getInstance().IsHandleCreated = False
                    Thread.Sleep(250)
                End While

                ' IsShowing stays True while the dialog is open, because Invoke waits until
                ' ShowDialog returns; UpdateValues and ShowManualOperation read this flag.
                manOpControl.IsShowing = True
                frmMainScreen.getInstance().Invoke(New MethodInvoker(
                    Sub() manOpForm.ShowDialog(frmMainScreen.getInstance())
                    ))
                manOpControl.IsShowing = False
            Catch ex As Exception
                ' Any failure while waiting or showing is reported with a generic message box.
                MessageBox.Show("Could not show operation at this time, please close and try again.")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Linear search of OperationControlList returning the first control whose operation Name
    ''' equals name, or Nothing when none matches or before ProcessManualOperations has run.
    ''' </summary>
    Private Function FindManOpControl(name As String) As BeltadorManualOperation

        For Each operationControl As BeltadorManualOperation In OperationControlList

            If operationControl.Operation.Name = name Then
                Return operationControl
            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Reads ManualOperation.xml against a fixed schema into SeqCol, then IdLookups.xml with an
    ''' inferred schema into Lookups, and finally queues ProcessManualOperations. Each missing or
    ''' unreadable file ends the load early, so none of the steps after it run.
    ''' </summary>
    Public Sub LoadFiles()
        ' The engine's files arrive on several threads at once: one load at a time, so a load that
        ' began before IdLookups.xml arrived cannot clear Ready after a later load has set it.
        SyncLock objSyncLockLoadFiles

        ' Replaced before anything is read, so a load that fails leaves Sequences empty rather
        ' than holding the previous sequences.
        SeqCol = New SequenceCollection()

        Dim ds As New DataSet

        ' Fixes the SEQUENCEOFOPERATIONS layout, so Type and TriggerType are read as integers,
        ' SpecificScreen defaults to empty, and OPERATION Name is unique; a file with two
        ' operations of the same Name fails in ReadXml and goes to the Catch below.
        Dim schemastring As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""SEQUENCEOFOPERATIONS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element maxOccurs=""unbounded"" name=""SEQUENCE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element minOccurs=""0"" name=""Name"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""EntryPoint"" type=""xs:string"" />" &
            "              <xs:element name=""OPERATION"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""Type"" type=""xs:int"" />" &
            "                    <xs:element name=""Display"" type=""xs:string"" />" &
            "                    <xs:element name=""TriggerType"" type=""xs:int"" />" &
            "                    <xs:element name=""Trigger"" type=""xs:string"" />" &
            "                    <xs:element name=""TriggerValue"" type=""xs:string"" />" &
            "                    <xs:element name=""SpecificScreen"" type=""xs:string"" default="""" />" &
            "                    <xs:element minOccurs=""0"" name=""Table"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element minOccurs=""0"" name=""ReadTag"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element minOccurs=""0"" name=""ReadTagGroup"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element minOccurs=""0"" name=""WriteTag"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element name=""WriteTagGroup"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element maxOccurs=""unbounded"" name=""OperationField"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                          <xs:element name=""Display"" type=""xs:string"" />" &
            "                          <xs:element name=""DataType"" type=""xs:string"" />" &
            "                          <xs:element name=""LookupList"" type=""xs:string"" />" &
            "                          <xs:element name=""Required"" type=""xs:boolean"" />" &
            "                          <xs:element name=""Direction"" type=""xs:int"" />" &
            "                          <xs:element name=""Source"" type=""xs:string"" />" &
            "                          <xs:element name=""Destination"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element minOccurs=""0"" maxOccurs=""unbounded"" name=""SpawnOperation"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Name"" type=""xs:string"" />" &
            "                          <xs:element name=""TriggerType"" type=""xs:string"" />" &
            "                          <xs:element name=""Trigger"" type=""xs:string"" />" &
            "                          <xs:element name=""TriggerValue"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                    <xs:element minOccurs=""0"" name=""Prompt"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""Display"" type=""xs:string"" />" &
            "                          <xs:element name=""PromptType"" type=""xs:int"" />" &
            "                          <xs:element name=""Field"">" &
            "                            <xs:complexType>" &
            "                              <xs:sequence>" &
            "                                <xs:element name=""Name"" type=""xs:string"" />" &
            "                                <xs:element name=""Display"" type=""xs:string"" />" &
            "                                <xs:element name=""DataType"" type=""xs:string"" />" &
            "                                <xs:element name=""Required"" type=""xs:boolean"" />" &
            "                              </xs:sequence>" &
            "                            </xs:complexType>" &
            "                          </xs:element>" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> " &
            "<xs:unique name=""Constraint2"">
              <xs:selector xpath="".//OPERATION"" />
              <xs:field xpath=""Name"" />
              </xs:unique> " &
            " </xs:element>" &
            "</xs:schema>"

        ' Nothing from FileHandler means the file is not available yet; the flag is cleared and
        ' the lookups are not read either.
        Dim fi As AlveZa.BeltaDorFile = FileHandler.getInstance.GetFile(MANUALOPERATION_PATH)

        If fi Is Nothing Then

            bManOpXMLLoaded = False
            Return
        End If

        Try

            ' The schema is loaded before the data, so ReadXml uses it instead of inferring one.
            ds.ReadXmlSchema(New IO.StringReader(schemastring))

            ds.ReadXml(New IO.MemoryStream(fi.FileBytes))


        Catch ex As Exception

            ' Reports the parse error to FileHandler and stops without changing either Ready flag.
            FileHandler.getInstance.FileFailure(MANUALOPERATION_PATH, ex.Message)

            Return
        End Try

        ' Each SEQUENCE row becomes a Sequence built from that row.
        For Each dr As DataRow In ds.Tables("SEQUENCE").Rows

            SeqCol.Add(New Sequence(dr))

        Next

        ' Set before the lookups are read, so the sequences count as loaded even if IdLookups.xml
        ' is missing or unreadable.
        bManOpXMLLoaded = True

        Dim idds As New DataSet

        Dim idfi As AlveZa.BeltaDorFile = FileHandler.getInstance.GetFile(IDLOOKUPS_PATH)

        If idfi Is Nothing Then
            bIDLookXMLLoaded = False

            Return
        End If

        Try

            ' No schema is given, so DataSet infers the tables and adds the LOOKUPLIST_Id columns
            ' that link SOURCE and ITEM rows to their parent list.
            idds.ReadXml(New IO.MemoryStream(idfi.FileBytes))


        Catch ex As Exception

            ' Reports the parse error and leaves bIDLookXMLLoaded unchanged.
            FileHandler.getInstance.FileFailure(IDLOOKUPS_PATH, ex.Message)

            Return
        End Try

        ' The maps are built before the flag is set, so Ready only turns True once the lookups
        ' exist.
        CreateIdLookupsMap(idds)

        bIDLookXMLLoaded = True

        ' Runs ProcessManualOperations on the thread pool after a 3-second pause, outside
        ' objSyncLockLoadFiles; objSyncLockFileProcess serializes it instead.
        ThreadPool.QueueUserWorkItem(Sub()
                                         ' Give time for Data Handler to load List of Manual Operations.
                                         System.Threading.Thread.Sleep(3000)
                                         ProcessManualOperations()
                                     End Sub)

        End SyncLock
    End Sub

    ''' <summary>
    ''' Builds one LookupList per LOOKUPLIST row, collecting that list's SOURCE paths and ITEM
    ''' entries by their shared LOOKUPLIST_Id. No LOOKUPLIST table means nothing is added.
    ''' </summary>
    Private Sub CreateIdLookupsMap(ByVal ds As System.Data.DataSet)
        If Not ds.Tables("LOOKUPLIST") Is Nothing Then
            For Each lkp As DataRow In ds.Tables("LOOKUPLIST").Rows

                Dim lookup As New LookupList

                lookup.sources = New List(Of String)
                lookup.items = New Dictionary(Of String, LookupItem)

                ' The description becomes the key that GetLookupMap compares against.
                lookup.description = CStr(lkp("description"))

                ' The id is the inferred relation value, used in the row filters below, for
                ' example "LOOKUPLIST_Id = 0".
                Dim id As String = CStr(lkp("LOOKUPLIST_Id"))

                ' Lists are added only inside this branch, so a file without any SOURCE element
                ' yields no lookup lists at all.
                If ds.Tables.Contains("SOURCE") Then

                    Dim drsources() As DataRow = ds.Tables("SOURCE").Select("LOOKUPLIST_Id = " & id)

                    For Each r As DataRow In drsources

                        lookup.sources.Add(CStr(r("path")))

                    Next

                    Dim drItems() As DataRow = ds.Tables("ITEM").Select("LOOKUPLIST_Id = " & id)

                    For Each r As DataRow In drItems

                        ' A value already present is skipped, so the first ITEM row with a given
                        ' value wins.
                        If lookup.items.ContainsKey(CStr(r("value"))) Then
                            Continue For
                        End If
                        ' An error building one item, such as a non-boolean isDefault, drops that
                        ' item silently and the loop moves on.
                        Try


                            Dim li As New LookupItem()
                            li.Value = CStr(r("value"))
                            li.Display = CStr(r("display"))
                            'If I need to change ISDEFAULT for ISSUBMITABLE need a boolean switch then build the values accordingly.
                            If r.Table.Columns.Contains("isDefault") Then
                                ' A missing or null isDefault means False.
                                If r("isDefault") Is DBNull.Value Then
                                    li.IsDefault = False
                                Else
                                    li.IsDefault = CType(r("isDefault"), Boolean)
                                End If
                            Else
                                li.IsDefault = False
                            End If

                            If r.Table.Columns.Contains("isSubmitable") Then
                                ' A missing or null isSubmitable means True.
                                If r("isSubmitable") Is DBNull.Value Then
                                    li.IsSubmitable = True
                                Else
                                    li.IsSubmitable = CType(r("isSubmitable"), Boolean)
                                End If
                            Else
                                li.IsSubmitable = True
                            End If

                            lookup.items.Add(li.Value, li)
                        Catch ex As Exception

                        End Try

                    Next

                    ' Appended even when the list ends up with no items.
                    Lookups.Add(lookup)

                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' Handles each tag update in two passes: first the configured PLC-triggered prompts in
    ''' PromptList, then the built-in prompts.
    ''' </summary>
    Private Sub UpdateValues(ByVal tupdate As Object)

        For Each manop As BeltadorManualOperation In PromptList

            ' A prompt already showing is closed once its trigger expression no longer holds, and
            ' then falls through to the check below in the same pass; while the trigger still
            ' holds, it is skipped so it is not shown a second time.
            If manop.IsShowing Then

                Dim tagValue = SeldaVex.TagHandler.GetInstance.GetValueForTag(manop.Operation.Trigger)

                If Not RegularExpression.Parse(manop.Operation.Trigger & " = " & manop.Operation.TriggerValue, Nothing) Then

                    manop.Close()
                Else

                    Continue For
                End If

            End If


            ' If another thread holds the lock, this prompt is skipped for this update instead of
            ' waiting.
            If Monitor.TryEnter(objSyncLock) Then

                Try

                    ' trigValue is the raw tag value, used for edge detection; opValue is whether
                    ' the full "Trigger = TriggerValue" expression holds.
                    Dim trigValue = SeldaVex.TagHandler.GetInstance.GetValueForTag(manop.Operation.Trigger)

                    Dim opValue = RegularExpression.Parse(manop.Operation.Trigger & " = " & manop.Operation.TriggerValue, Nothing)

                    If Not trigValue Is Nothing Then

                        If opValue = True Then

                            ' Shows the prompt only on a change: the first time there is a value,
                            ' or when the raw value differs from the last one seen. With
                            ' TriggerValue LITERAL::1, a tag going 0 to 1 shows once, staying at 1
                            ' does not show again, and 1 to 0 to 1 shows again.
                            If manop.Operation.LastTriggerValue Is Nothing OrElse
                              (Not manop.Operation.LastTriggerValue Is Nothing AndAlso Not manop.Operation.LastTriggerValue.Equals(trigValue)) Then
                                ShowManualOperation(manop)

                            End If
                        End If
                    End If

                    ' Recorded on every pass, whether or not the prompt was shown, so the next
                    ' update compares against the latest value.
                    manop.Operation.LastTriggerValue = trigValue

                Catch ex As Exception

                Finally
                    ' Pulse is called while the lock is still held, as Monitor requires, and the
                    ' lock is then released.
                    Monitor.Pulse(objSyncLock)

                    Monitor.Exit(objSyncLock)

                End Try

            End If
        Next

        ' Creates the built-in prompts on the first update and refreshes their triggers on later
        ' updates.
        BuiltInPrompts()

        For i = 0 To BuiltInPromptList.Keys.Count - 1

            Dim manop = BuiltInPromptList.Item(BuiltInPromptList.Keys(i))

            ' Built-in prompts that are already showing are left alone here; the watcher tasks in
            ' ShowManualOperation and the delayed reset in Prompt_Close handle them.
            If Not manop.IsShowing Then
                If Monitor.TryEnter(objSyncLockBuiltIn) Then

                    Try
                        Dim trigValue = SeldaVex.TagHandler.GetInstance.GetValueForTag(manop.Operation.Trigger)

                        If Not trigValue Is Nothing Then

                            ' Compares the raw tag value with the parsed TriggerValue, rather than
                            ' evaluating a "Trigger = TriggerValue" expression as the configured
                            ' pass does.
                            If trigValue = RegularExpression.Parse(CStr(manop.Operation.TriggerValue), Nothing) Then

                                If manop.Operation.LastTriggerValue Is Nothing OrElse
                                  (Not manop.Operation.LastTriggerValue Is Nothing AndAlso Not manop.Operation.LastTriggerValue.Equals(trigValue)) Then
                                    ShowManualOperation(manop)
                                    ' Marked as showing after ShowManualOperation returns, so
                                    ' UpdateValues skips this prompt until Prompt_Close's delayed
                                    ' reset clears the flag.
                                    manop.IsShowing = True

                                End If
                            End If
                        End If

                        ' Recorded on every pass, which gives built-in prompts the same
                        ' change-only behaviour as configured ones.
                        manop.Operation.LastTriggerValue = trigValue

                    Catch ex As Exception

                    Finally
                        Monitor.Pulse(objSyncLockBuiltIn)

                        Monitor.Exit(objSyncLockBuiltIn)

                    End Try
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Resets the fields of the control hosted as the form's first child, so the reused control
    ''' opens empty next time; any error is ignored.
    ''' </summary>
    Private Sub Form_Close(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim frm As Form = CType(sender, Form)

            If frm.Controls.Count > 0 AndAlso TypeOf frm.Controls(0) Is BeltadorManualOperation Then

                CType(frm.Controls(0), BeltadorManualOperation).ResetFields()

            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Handles FormClosed for PromptForms opened by ShowManualOperation, which carry their
    ''' Operation in data, and sends one request to the engine chosen by the operation's name.
    ''' </summary>
    Private Sub Prompt_Close(ByVal sender As Object, e As EventArgs)
        If TypeOf sender Is PromptForm Then
            Dim pf = CType(sender, PromptForm)

            Dim op As Operation = DirectCast(pf.data, Operation)

            ' For the general history failure prompt, only OK or Yes writes anything: the
            ' environment's function key set to 1. Function "ClearFail" with GUID "g1" gives "GET
            ' /Write?WRITESTYLE=KEYPAIR&ClearFail=1&GUID=g1".
            If op.Name = "FailedToWriteHistoryData" Then
                If pf.result = DialogResult.OK OrElse pf.result = DialogResult.Yes Then

                    ' Read when the prompt closes, so the current environment value is used;
                    ' placeholder text is written when the tag returns Nothing.
                    Dim environmentItem_FailedHistoryData_Function As String = CStr(SeldaVex.TagHandler.GetInstance.GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::FailedToWriteHistoryPromptFunction"))
                    If environmentItem_FailedHistoryData_Function Is Nothing Then
                        environmentItem_FailedHistoryData_Function = "FailedToWriteHistoryPromptFunction Not Set correctly in environment."
                    End If

                    Dim sb As New Text.StringBuilder

                    sb.Append("GET /Write?WRITESTYLE=KEYPAIR&")
                    sb.Append(environmentItem_FailedHistoryData_Function)
                    sb.Append("=1")
                    sb.Append("&")
                    sb.Append("GUID=" + op.CommandGUID)

                    DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString())

                End If
            ElseIf CircuitHistoryFailurePrompts.ContainsKey(op.Name) Then
                ' Per-circuit prompts write their own stored function key in the same key-pair
                ' form, again only on OK or Yes.
                If pf.result = DialogResult.OK OrElse pf.result = DialogResult.Yes Then

                    Dim circuitSpecific_ClearPromptFunction As String = CircuitHistoryFailurePrompts(op.Name)
                    If circuitSpecific_ClearPromptFunction Is Nothing Then
                        circuitSpecific_ClearPromptFunction = "FailedToWriteHistoryPromptFunction Not Set correctly in environment."
                    End If

                    Dim sb As New Text.StringBuilder

                    sb.Append("GET /Write?WRITESTYLE=KEYPAIR&")
                    sb.Append(circuitSpecific_ClearPromptFunction)
                    sb.Append("=1")
                    sb.Append("&")
                    sb.Append("GUID=" + op.CommandGUID)

                    DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString())

                End If
            ElseIf op.Name = "IllegalCircuitAbort" Then
                ' On OK or Yes, acknowledges the notification by writing the Notification
                ' Acknowledged tag as 1.
                If pf.result = DialogResult.OK OrElse pf.result = DialogResult.Yes Then

                    Dim sb As New Text.StringBuilder

                    sb.Append("GET /Write?WRITESTYLE=KEYPAIR&")
                    sb.Append("TAGGROUP::NOTIFICATION::TAG::Notification Acknowledged")
                    sb.Append("=1")
                    sb.Append("&")
                    sb.Append("GUID=" + op.CommandGUID)

                    DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString())


                End If
            Else

                ' Any other prompt reports its result whatever button was pressed: operation
                ' "Purge" answered Yes (6) by user "op1" gives "GET
                ' /Purge?Result=6&User=op1&GUID=…".
                Dim sb As New Text.StringBuilder

                sb.Append("GET /")
                sb.Append(op.Name)
                sb.Append("?")

                sb.Append("Result=")
                sb.Append(CInt(pf.result))
                sb.Append("&")
                sb.Append("User=")
                sb.Append(pf.user)
                sb.Append("&")
                sb.Append("GUID=" + op.CommandGUID)

                DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString())
            End If

            ' Built-in prompts are re-armed two seconds after closing by clearing IsShowing;
            ' UpdateValues still needs the tag value to change before it shows them again.
            If BuiltInPromptList.ContainsKey(op.Name) Then

                ThreadPool.QueueUserWorkItem(Async Sub()

                                                 Await Task.Delay(2000)

                                                 BuiltInPromptList(op.Name).IsShowing = False

                                             End Sub)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows an Operation passed in by the caller rather than one from the loaded configuration.
    ''' AnalogCalibration operations open the calibration form, an operation whose Display is
    ''' exactly "Enter Additional Scan Items" opens the scan-item form, and any other operation gets
    ''' a new control shown through ShowManualOperation.
    ''' </summary>
    Public Sub ShowOnTheFlyOperation(ByVal op As Operation)


        If op.Type = Operation.OperationType.AnalogCalibration Then
            ' BeginInvoke queues the form on the main screen's thread and returns without waiting.
            frmMainScreen.getInstance.BeginInvoke(
                New MethodInvoker(Sub()
                                      ' The calibration form reads AnalogCalibration.xml from
                                      ' FileHandler's active file path and talks to the engine's
                                      ' host and port.
                                      Dim strFolderPath As String = IO.Path.Combine(FileHandler.getInstance.ACTIVE_FILE_PATH, "AnalogCalibration.xml")
                                      Dim frmAnalogCalibration As New frmRunAnalogCalibration()
                                      frmAnalogCalibration.StartPosition = FormStartPosition.CenterParent
                                      frmAnalogCalibration.TopMost = True
                                      frmAnalogCalibration.ShowForm(DSEConnectionHandler.getInstance("localhost", 19336).Host, CInt(DSEConnectionHandler.getInstance("localhost", 19336).Port), strFolderPath, op.Name)
                                  End Sub))
            Return
        ElseIf op.Display.Equals("Enter Additional Scan Items") Then
            ' The match on Display is exact and case-sensitive.
            frmMainScreen.getInstance.BeginInvoke(New MethodInvoker(
                                                  Sub()
                                                      Dim frmPrompt As New frmRunConditionalIncomingScanItemPrompt()

                                                      frmPrompt.StartPosition = FormStartPosition.CenterParent
                                                      frmPrompt.TopMost = True
                                                      frmPrompt.ShowForm(DSEConnectionHandler.getInstance("localhost", 19336).Host, CInt(DSEConnectionHandler.getInstance("localhost", 19336).Port), op, ControlHandler.GetInstance.ScannerBox.TextFont, frmMainScreen.getInstance)
                                                  End Sub))
            Return
        End If

        ' A new control is made on each call, so an on-the-fly operation never shares field state
        ' with the configured controls.
        Dim manop As New BeltadorManualOperation(op)

        ' A second call waits here until the first one's prompt or form has been dismissed,
        ' because ShowManualOperation blocks while it shows either one.
        SyncLock objSyncLockOnTheFly

            ShowManualOperation(manop)

        End SyncLock

    End Sub

    ''' <summary>
    ''' Operations with a Prompt whose type is not Operation are shown as a PromptForm, whose answer
    ''' Prompt_Close sends back; all other operations host their control in a modal Form. Both paths
    ''' skip a repeat of the same name within one second and start background tasks that close
    ''' PLC-triggered displays once the trigger clears.
    ''' </summary>
    Private Sub ShowManualOperation(ByVal manop As BeltadorManualOperation)
        Dim op As Operation = manop.Operation


        ' Logs the showing to the engine asynchronously, without waiting.
        DSEConnectionHandler.getInstance("localhost", 19336).LogToEngineAsync($"Showing Manual Operation: {op.Name}", 64)

        ' PromptForm path.
        If Not op.Prompt Is Nothing AndAlso Not op.Prompt.PromptType = Prompt.PromptTypes.Operation Then

            ' PLC-triggered password prompts stay on the PromptForm path; otherwise, when a
            ' configured control exists under this name, the full control is shown through
            ' ProcessMenuItemLoad, with its close guard, and this method returns.
            If op.TriggerType = Operation.TriggerTypes.PLCValue AndAlso
                (op.Type = Operation.OperationType.Prompt_PasswordYes_No OrElse
                op.Type = Operation.OperationType.Prompt_PasswordYes_PasswordNo OrElse
                op.Type = Operation.OperationType.Prompt_Yes_PasswordNo) Then
            ElseIf Not FindManOpControl(op.Name) Is Nothing Then

                ' Load manual Operation, so no repeat requests are processed form PLC Value. 

                ProcessMenuItemLoad(op.Name, Nothing)


                Return
            End If

            ' The Operation travels in data so that Prompt_Close knows what to report.
            Dim manOpPrompt As New PromptForm
            manOpPrompt.data = op
            manOpPrompt.TopMost = True
            AddHandler manOpPrompt.FormClosed, AddressOf Prompt_Close
            ' Set before the form is shown so the watcher task below sees the prompt as showing.
            manop.IsShowing = True
            manOpPrompt.StartPosition = FormStartPosition.CenterParent

            Dim promptType As PromptForm.PromptType = PromptForm.PromptType.OK

            ' Critical and Information both use a plain OK button; types not listed keep the OK
            ' default.
            Select Case op.Prompt.PromptType

                Case Prompt.PromptTypes.YesNo
                    promptType = PromptForm.PromptType.Yes_No
                Case Prompt.PromptTypes.Critical
                    promptType = PromptForm.PromptType.OK
                Case Prompt.PromptTypes.Information
                    promptType = PromptForm.PromptType.OK
                Case Prompt.PromptTypes.PasswordYes_No
                    promptType = PromptForm.PromptType.PasswordYes_No
                Case Prompt.PromptTypes.Operation
                    Throw New NotImplementedException("This Prompt Type, 'Operation', is currently unsupported.")

            End Select

            'CR61403
            System.Threading.Thread.Sleep(1500)

            ' Fallback text used for IllegalCircuitAbort when the notification message is blank.
            Dim displayString As String = "No Message Supplied."

            ' The IllegalCircuitAbort text is read again from the notification message at show
            ' time, so the prompt shows the current message rather than the one captured when it
            ' was created.
            If manop.Name = "IllegalCircuitAbort" Then

                displayString = CType(RegularExpression.Parse("TAGGROUP::NOTIFICATION::TAG::Notification Message", "Failed To Process Message"), String)

                If String.IsNullOrWhiteSpace(displayString) Then
                    displayString = "No Message Supplied."
                End If
                If Not manop.Operation.Prompt Is Nothing Then
                    manop.Operation.Prompt.Display = displayString
                End If

            ElseIf String.IsNullOrEmpty(op.Prompt.Display) Then

                ' With no prompt text, the operation's Display is shown instead, and the button
                ' set is taken from the operation type; Prompt_Yes_No, for example, gives Yes/No
                ' buttons.
                manop.Operation.Prompt.Display = op.Display

                Select Case op.Type
                    Case Operation.OperationType.Prompt_OK
                        manop.Operation.Prompt.PromptType = Prompt.PromptTypes.Information
                        promptType = PromptForm.PromptType.OK

                    Case Operation.OperationType.Prompt_Yes_No
                        promptType = PromptForm.PromptType.Yes_No
                        manop.Operation.Prompt.PromptType = Prompt.PromptTypes.YesNo

                    Case Operation.OperationType.Prompt_PasswordYes_No
                        promptType = PromptForm.PromptType.PasswordYes_No
                        manop.Operation.Prompt.PromptType = Prompt.PromptTypes.PasswordYes_No

                    Case Operation.OperationType.Prompt_PasswordYes_PasswordNo
                        promptType = PromptForm.PromptType.PasswordYes_PasswordNo
                        manop.Operation.Prompt.PromptType = Prompt.PromptTypes.PasswordYes_PasswordNo

                    Case Else
                        manop.Operation.Prompt.PromptType = Prompt.PromptTypes.Information
                End Select

            End If

            ' For PLC-triggered prompts, a background task waits 3 seconds and then watches the
            ' trigger, closing the prompt once Trigger and TriggerValue no longer parse to the
            ' same value.
            If manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue Then

                Task.Run(Sub()

                             Try

                                 Dim showLastShownDisplayString As Boolean = True

                                 Thread.Sleep(3000)

                                 ' showLastShownDisplayString becomes False after the first close
                                 ' request, ending the loop.
                                 While manop.IsShowing AndAlso
                                     manOpPrompt.Visible AndAlso
                                     Not manOpPrompt Is Nothing AndAlso
                                     showLastShownDisplayString AndAlso
                                     manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue

                                     If Not RegularExpression.Parse(manop.Operation.Trigger, Nothing) = RegularExpression.Parse(CStr(manop.Operation.TriggerValue), Nothing) Then

                                         showLastShownDisplayString = False

                                         ' Close is marshalled to the prompt's own thread when
                                         ' needed.
                                         If manOpPrompt.InvokeRequired Then

                                             manOpPrompt.Invoke(New MethodInvoker(
                                   Sub()

                                       manOpPrompt.Close()
                                   End Sub))

                                         Else

                                             manOpPrompt.Close()
                                         End If
                                     End If
                                 End While

                             Catch ex As Exception
                             End Try


                         End Sub)
            End If

            'CR35689 - Show the message to the user only once, lets not spam them.
            'Logic structure is a little complicated but I hope you can follow what I'm doing here.
            If ManOpLastShownTimeList.Keys.Contains(manop.Name) Then 'Yes, dictionary already has an entry for this manual operation.
                ' A repeat of the same name within 1000 ms is not shown: 800 ms after the last
                ' showing it is skipped, 1200 ms after it is shown. When skipped, IsShowing keeps
                ' the value set above.
                If (Now.Subtract(ManOpLastShownTimeList.Item(manop.Name)).TotalMilliseconds > 1000) Then 'Last time inserted came more than 1 second ago, then gewt the displayed string and then update the timer on the dictionary.

                    ' Update the Time in the dictionary for the machine.
                    ManOpLastShownTimeList.Item(manop.Name) = Now

                    ' Blocks this thread by waiting on what ShowPrompt returns, then clears
                    ' IsShowing.
                    Dim displayThread = manOpPrompt.ShowPrompt(manop.Operation.Prompt.Display, "Operation", promptType, PromptForm.PromptThemes.Info)
                    displayThread.Wait()
                    manop.IsShowing = False
                End If
            Else ' Machine is not most recent machine inserted into the dictionary, add it and get the display string.

                ' First showing of this name: the time is recorded and the prompt shown.
                ManOpLastShownTimeList.Add(manop.Name, Now)
                ManOpLastShownTimeList.Item(manop.Name) = Now

                Dim displayThread = manOpPrompt.ShowPrompt(manop.Operation.Prompt.Display, "Operation", promptType, PromptForm.PromptThemes.Info)
                displayThread.Wait()
                manop.IsShowing = False
            End If

            ' A second watcher polls every 500 ms while the control is still marked as showing,
            ' and closes the control when the raw tag value differs from the parsed TriggerValue.
            If manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue Then

                Task.Run(Sub()

                             Try

                                 While manop.IsShowing AndAlso
                                     manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue

                                     If Not SeldaVex.TagHandler.GetInstance.GetValueForTag(manop.Operation.Trigger) = RegularExpression.Parse(CStr(manop.Operation.TriggerValue), Nothing) Then

                                         manop.Close()

                                     End If

                                     Thread.Sleep(500)

                                 End While

                             Catch ex As Exception

                             End Try

                         End Sub)

            End If
            ' Ends the PromptForm path.
            Return
        End If

        ' Form path: the control is hosted in a new form limited to half the main screen's width
        ' and 90% of its height, with scrolling for anything larger.
        Dim manOpForm As New Form

        manOpForm.MaximumSize = New Size(frmMainScreen.getInstance().Width / 2, frmMainScreen.getInstance().Height * 0.9)

        manOpForm.AutoScroll = True

        manOpForm.Name = manop.Operation.Name

        ' Form_Close resets the hosted control's fields when the form closes.
        AddHandler manOpForm.FormClosed, AddressOf Form_Close

        AddHandler manOpForm.Load, Sub(sender As Form, e As EventArgs)
                                       sender.MaximizeBox = False
                                       sender.MinimizeBox = False
                                   End Sub

        manop.Location = New Point(0, 0)

        manOpForm.Controls.Add(manop)
        ' Uses a tool-window border, where ProcessMenuItemLoad uses a dialog border.
        manOpForm.FormBorderStyle = FormBorderStyle.FixedToolWindow

        ' The sizing arithmetic below matches ProcessMenuItemLoad: the same edge and title
        ' offsets, and the same height rules with a 10% or 90% start and a 90% cap.
        Dim edgeOffset As Integer = (manOpForm.Width - manOpForm.ClientSize.Width) / 2 + 8

        Dim titleBarOffset As Integer = manOpForm.Height - manOpForm.ClientSize.Height - 2 * edgeOffset


        Dim sHeight As Double = frmMainScreen.getInstance().Height * 0.1

        Dim hasImages As Boolean = manop.OpFiPanels.Where(Function(opfi) opfi.DisplayType = OperationFieldPanel.DisplayTypes.Image).Select(Function(opfi) opfi).ToArray.Count > 0
        If manop.displayOnly Or hasImages Then
            sHeight = frmMainScreen.getInstance().Height * 0.9
        End If

        Dim namepanelHeight As Integer = TextRenderer.MeasureText("TestString", manop.NameLabel.Font).Height + 4
        Dim fieldpanelHeight As Integer = (TextRenderer.MeasureText("TestString", manop.DisplayFont).Height + 4) * 2 + 3

        If (fieldpanelHeight * (manop.OpFiPanels.Count + 2)) + namepanelHeight > sHeight Then
            sHeight = (fieldpanelHeight * (manop.OpFiPanels.Count + 2)) + namepanelHeight
        End If
        If sHeight > frmMainScreen.getInstance().Height * 0.9 Then
            sHeight = frmMainScreen.getInstance().Height * 0.9
        End If

        ' The computed size is still bounded by the MaximumSize set above.
        manOpForm.Size = New Size(manop.Width + edgeOffset, sHeight + titleBarOffset)

        manop.Me_Resize(Nothing, Nothing)

        ' Set before the watcher starts so its loop runs.
        manop.IsShowing = True
        manOpForm.StartPosition = FormStartPosition.CenterParent

        ' After 1.5 seconds, a background task polls every 500 ms and closes the control once the
        ' tag no longer matches the parsed TriggerValue; errors go to the console.
        If manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue Then

            Task.Run(Sub()

                         Thread.Sleep(1500)

                         Try

                             While manop.IsShowing AndAlso
                                 manop.Operation.TriggerType = Operation.TriggerTypes.PLCValue

                                 If SeldaVex.TagHandler.GetInstance.GetValueForTag(manop.Operation.Trigger) <> RegularExpression.Parse(CStr(manop.Operation.TriggerValue), Nothing) Then
                                     manop.Close()
                                 End If

                                 Thread.Sleep(500)

                             End While

                         Catch ex As Exception

                             System.Console.WriteLine(ex.Message)

                         End Try

                     End Sub)
        End If


        ' Runs on the main screen's UI thread with manOpForm passed in as f; Invoke blocks the
        ' caller until the delegate returns, which includes the whole modal ShowDialog.
        frmMainScreen.getInstance.Invoke(Sub(ByRef f As Form)

                                             ' TopMost keeps the form above the main screen while
                                             ' it is modal.
                                             f.TopMost = True


                                             'CR35689 - Show the message to the user only once, lets not spam them.
                                             'Logic structure is a little complicated but I hope you can follow what I'm doing here.
                                             If ManOpLastShownTimeList.Keys.Contains(manop.Name) Then 'Yes, dictionary already has an entry for this manual operation.
                                                 ' Same one-second repeat rule as the prompt path; a
                                                 ' skipped repeat never shows the form.
                                                 If (Now.Subtract(ManOpLastShownTimeList.Item(manop.Name)).TotalMilliseconds > 1000) Then 'Last time inserted came more than 1 second ago, then gewt the displayed string and then update the timer on the dictionary.

                                                     ' Update the Time in the dictionary for the machine.
                                                     ManOpLastShownTimeList.Item(manop.Name) = Now
                                                     f.StartPosition = FormStartPosition.CenterParent
                                                     ' Shown modally without an owner; IsShowing is
                                                     ' cleared once the user closes it.
                                                     f.ShowDialog()
                                                     manop.IsShowing = False
                                                 End If
                                             Else ' Machine is not most recent machine inserted into the dictionary, add it and get the display string.

                                                 ' First showing of this name records the time before
                                                 ' the form opens.
                                                 ManOpLastShownTimeList.Add(manop.Name, Now)
                                                 f.StartPosition = FormStartPosition.CenterParent
                                                 f.ShowDialog()
                                                 manop.IsShowing = False
                                             End If

                                         End Sub, manOpForm)


    End Sub

End Class
