' Keeps one process-wide tag store that merges tag data from the engine connection and holds a
' fixed internal group of status, reset and colour tags. GetInstance builds the store on first
' use; its constructor seeds the internal group and hooks the type-level tag value-change event so
' the language tag drives the lookup language. A refresh timer calls OnTagRefreshTimer, which
' requests a taglist read when none is pending and raises TagValueUpdatedEvent for the displays.
' Incoming data enters through Update(Object), which is ignored while the override flag is set,
' and flows down through the TagList, TagGroup and Tag overloads. HaltOverrideTagUpdates ends such
' a pause by dropping the engine groups and asking for a fresh read.
Imports FontAwesome.Sharp


Imports TorveTro
Imports System.Threading
Imports AlveZa.Components.Tags
Imports AlveZa

Public Class TagHandler

    Private FirstTagList As Boolean = True


    ' Central tag store
    Public Taglist As TagList

    Public StatusDic As Dictionary(Of String, String)

    ''' <summary>
    ''' Lock object for Monitor in Update(TagList). Only that overload takes it, and it uses
    ''' TryEnter, so no caller ever waits on it.
    ''' </summary>
    Private taglistlock As String = "TAGLIST LOCK"

    ' Singleton Initialization
    Private Shared thInstance As TagHandler = Nothing

    ''' <summary>
    ''' Declared without a type, so it holds a boxed Boolean and is read through CBool. While True,
    ''' Update(Object) drops every incoming object and OnTagRefreshTimer stops requesting reads; the
    ''' typed Update overloads don't check it.
    ''' </summary>
    Private PauseTagUpdatesOverride = False

#Region "Singleton"

    ''' <summary>
    ''' Creates the instance on the first call and returns that same one afterwards; the constructor
    ''' is Protected, so outside code gets the store only through here.
    ''' </summary>
    Public Shared Function GetInstance() As TagHandler
        If thInstance Is Nothing Then
            thInstance = New TagHandler()
        End If
        Return thInstance
    End Function

#End Region

#Region "Core Handlers"

    ''' <summary>
    ''' Seeds the SeldaVex internal group. Each tag is added before Get is called on its name.
    ''' </summary>
    Protected Sub New()

        ' Initialize tag list and static add internal HMI status tags
        Taglist = New TagList()

        ' The internal group has to exist before any tag is added to it. Every accessor below
        ' indexes TagGroups by this same literal group name, so renaming the group means changing
        ' each of them.
        Taglist.TagGroups.Add(New AlveZa.Components.Tags.TagGroup("SeldaVex", "Internal", 0L, ""))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("System Message", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("System Message Status", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.DInt, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("System Connection Status", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.DInt, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Last Response Process Time", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Real, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Last Taglist Read Period", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Real, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Last Write Period", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Real, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Beltador Engine Host/IP", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Beltador Engine Port", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Get("System Message").Value = ""
        Taglist.TagGroups("SeldaVex").Tags.Get("System Message Status").Value = 0
        Taglist.TagGroups("SeldaVex").Tags.Get("System Connection Status").Value = 0
        Taglist.TagGroups("SeldaVex").Tags.Get("Last Response Process Time").Value = 0
        Taglist.TagGroups("SeldaVex").Tags.Get("Last Taglist Read Period").Value = 0
        Taglist.TagGroups("SeldaVex").Tags.Get("Last Write Period").Value = 0
        Taglist.TagGroups("SeldaVex").Tags.Get("Beltador Engine Host/IP").Value = ""
        Taglist.TagGroups("SeldaVex").Tags.Get("Beltador Engine Port").Value = ""

        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("HMI Reset", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Bool, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Reset Step Number", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.DInt, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Scanner Config Changed", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Bool, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Get("HMI Reset").Value = False
        Taglist.TagGroups("SeldaVex").Tags.Get("Scanner Config Changed").Value = False
        Taglist.TagGroups("SeldaVex").Tags.Get("Reset Step Number").Value = 0


        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Inactive Background", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Inactive Foreground", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Active Background", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Active Foreground", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Done Background", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Done Foreground", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Error Background", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag("Error Foreground", "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.Raw, 0, "", Nothing))
        ' Colour tags are Raw and hold Color structures, not integers. The colour properties cast
        ' them back with CType, so storing any other type under these names makes those getters
        ' throw. ColorFromTag on these names returns the default Color, because a Color value is
        ' not numeric.
        Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Background").Value = Color.FromArgb(205, 232, 234)
        Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Foreground").Value = Color.FromArgb(22, 32, 41)
        Taglist.TagGroups("SeldaVex").Tags.Get("Active Background").Value = Color.FromArgb(43, 166, 210)
        Taglist.TagGroups("SeldaVex").Tags.Get("Active Foreground").Value = Color.FromArgb(22, 32, 41)
        Taglist.TagGroups("SeldaVex").Tags.Get("Done Background").Value = Color.FromArgb(39, 174, 96)
        Taglist.TagGroups("SeldaVex").Tags.Get("Done Foreground").Value = Color.FromArgb(22, 32, 41)
        Taglist.TagGroups("SeldaVex").Tags.Get("Error Background").Value = Color.FromArgb(170, 36, 21)
        Taglist.TagGroups("SeldaVex").Tags.Get("Error Foreground").Value = Color.FromArgb(234, 209, 75)

        ' Initialize status message dict
        StatusDic = New Dictionary(Of String, String)

        ' Attached to the type-level ValueChanged event, so it runs for a change on a tag of any
        ' group and matches only by name. A CurrentLanguage value that doesn't parse as an
        ' integer, or args of another type, is swallowed and LanguageIndex keeps its last value.
        AddHandler AlveZa.Components.Tags.Tag.ValueChanged, Sub(sender As Object, args As EventArgs)
                                                                         ' the tag object that changed is located in args.tag
                                                                         Try
                                                                             Dim dsa As TagEventArgs = args
                                                                             If dsa.Tag.Name = "CurrentLanguage" Then
                                                                                 AlveZa.LookupState.LanguageIndex = Integer.Parse(dsa.Tag.Value)
                                                                             End If
                                                                         Catch ex As Exception

                                                                         End Try
                                                                     End Sub
    End Sub

#End Region

#Region "System Internal Tag Access"


    ''' <summary>
    ''' Starts a loop that never ends; each call starts another one. The first pass runs after 10 s,
    ''' then once per second. The BELTADORTAGS group is looked up once, so it must exist by the
    ''' first pass.
    ''' </summary>
    Public Sub HandleUpdateSnifferTestValues(sender As Object)
        Task.Run(Sub()
                     Thread.Sleep(10000)
                     Dim beltadorTagGroup = GetInstance().Taglist.TagGroups("BELTADORTAGS")

                     While (True)
                         ' Re-read on every pass, so switching the enable tag takes effect within
                         ' about a second. Nothing inside the loop catches exceptions, so one
                         ' thrown by a lookup or by a test ends the loop for good.
                         Dim iguideEnabled = beltadorTagGroup.Tags("IGuideSnifferTestEnabled")?.Value = True

                         ' The repository's values are enumerated afresh on each pass, so the set
                         ' of tests handled follows whatever the repository holds at that moment.
                         For Each test As MeldeNor.SnifferTests.SnifferTest In DSEConnectionHandler.getInstance("localhost", 19336).SnifferTestsRepo.Values

                             ' Both paths are handed this store's Taglist. When the flag is set
                             ' the test's own method is used; otherwise the two helpers run,
                             ' actual values first and then the current index.
                             If iguideEnabled Then
                                 test.SetValuesAndIndexFromInficon(Taglist)
                             Else
                                 MeldeNor.SnifferTests.SnifferTestHelpers.SetActualValues(test, Taglist)
                                 MeldeNor.SnifferTests.SnifferTestHelpers.SetCurrentIndex(test, Taglist)
                             End If
                         Next

                         Thread.Sleep(1000)
                     End While
                 End Sub)
    End Sub


    Public Sub SystemMessage(msg As String)
        Taglist.TagGroups("SeldaVex").Tags.Get("System Message").Value = msg
    End Sub

    Public Sub SystemMessageType(t As BeltadorStatusBar.MessageTypes)
        ' Stored as the enum's integer, matching the DInt type the constructor gave this tag.
        Taglist.TagGroups("SeldaVex").Tags.Get("System Message Status").Value = CInt(t)
    End Sub

    Public Sub SystemConnectionStatus(t As BeltadorStatusBar.ConnectionStatuses)
        Taglist.TagGroups("SeldaVex").Tags.Get("System Connection Status").Value = CInt(t)
    End Sub

    Public Sub LastResponseProcessTime(time As Double)
        Try
            ' Failures go to the console and are not rethrown, unlike TimeBetweenWrites below,
            ' whose exceptions reach the caller.
            Taglist.TagGroups("SeldaVex").Tags.Get("Last Response Process Time").Value = time
        Catch
            Console.WriteLine("Identify exception in LastResponseProcessTime.")
        End Try
    End Sub

    Public Sub TimeBetweenTaglistReads(time As Double)
        Try
            Taglist.TagGroups("SeldaVex").Tags.Get("Last Taglist Read Period").Value = time
        Catch
            Console.WriteLine("Identify exception in TimeBetweenTaglistReads.")
        End Try
    End Sub

    Public Sub TimeBetweenWrites(time As Double)
        Taglist.TagGroups("SeldaVex").Tags.Get("Last Write Period").Value = time
    End Sub


    Public Sub Host(msg As String)
        Taglist.TagGroups("SeldaVex").Tags.Get("Beltador Engine Host/IP").Value = msg
    End Sub

    Public Sub Port(msg As String)
        Taglist.TagGroups("SeldaVex").Tags.Get("Beltador Engine Port").Value = msg
    End Sub

    Public Property ResetStepNumber() As Integer
        Get
            ' Returns the stored Object converted to Integer; until something sets it, this is the
            ' 0 the constructor put in.
            Return Taglist.TagGroups("SeldaVex").Tags.Get("Reset Step Number").Value
        End Get
        Set(ByVal value As Integer)
            Taglist.TagGroups("SeldaVex").Tags.Get("Reset Step Number").Value = value
        End Set
    End Property

    Public Property HMIReset() As Boolean
        Get
            Return Taglist.TagGroups("SeldaVex").Tags.Get("HMI Reset").Value
        End Get
        Set(ByVal value As Boolean)
            Taglist.TagGroups("SeldaVex").Tags.Get("HMI Reset").Value = value
        End Set
    End Property


    Public Property ScannerConfigChanged() As Boolean
        Get
            Return Taglist.TagGroups("SeldaVex").Tags.Get("Scanner Config Changed").Value
        End Get
        Set(ByVal value As Boolean)
            ' Only True is stored. Assigning False leaves the tag as it is, so this property can
            ' raise the flag but not clear it; clearing takes a direct write to the tag.
            If value = True Then
                Taglist.TagGroups("SeldaVex").Tags.Get("Scanner Config Changed").Value = True
            End If
        End Set
    End Property

    Public Property InactiveBackgroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Background").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Background").Value = value
        End Set
    End Property

    Public Property InactiveForegroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Foreground").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Inactive Foreground").Value = value
        End Set
    End Property

    Public Property ActiveBackgroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Active Background").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Active Background").Value = value
        End Set
    End Property

    Public Property ActiveForegroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Active Foreground").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Active Foreground").Value = value
        End Set
    End Property

    Public Property ErrorBackgroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Error Background").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Error Background").Value = value
        End Set
    End Property

    Public Property ErrorForegroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Error Foreground").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Error Foreground").Value = value
        End Set
    End Property


    Public Property DoneBackgroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Done Background").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Done Background").Value = value
        End Set
    End Property

    Public Property DoneForegroundColor() As Color
        Get
            Return CType(Taglist.TagGroups("SeldaVex").Tags.Get("Done Foreground").Value, Color)
        End Get
        Set(ByVal value As Color)
            Taglist.TagGroups("SeldaVex").Tags.Get("Done Foreground").Value = value
        End Set
    End Property

#End Region

#Region "Core Taglist Updates"
    ' Update logic - Short lived object to store new taglist values
    ' Works with partial lists and full lists
    Public Sub BeginOverrideTagUpdates()
        ' Only sets the flag. The taglist already held stays as it is until HaltOverrideTagUpdates
        ' clears the engine groups.
        PauseTagUpdatesOverride = True
    End Sub

    ''' <summary>
    ''' Clearing removes every group but the SeldaVex internal group (the engine does not send it) before a
    ''' full taglist read is requested from the engine.
    ''' </summary>
    Public Sub HaltOverrideTagUpdates()
        PauseTagUpdatesOverride = False
        ' The internal group is taken before Clear and re-added after it as the same object, so
        ' its tags and their current values survive and the accessors above keep working.
        Dim internal = Taglist.TagGroups("SeldaVex")
        Taglist.TagGroups.Clear()
        Taglist.TagGroups.Add(internal)
        ' Sent without checking PendingRequests, unlike the timer path.
        DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /Read?TagScope=Taglist")
    End Sub

    ''' <summary>
    ''' Runs on each tick of ControlHandler's refresh timer: asks the engine for the taglist (while no
    ''' request is waiting to be sent) and lets the displays refresh from the values held here. Ticks
    ''' overlap: a handler that waits (a triggered manual operation's prompt) doesn't stop the others.
    ''' </summary>
    Public Sub OnTagRefreshTimer(sender As Object, e As System.Timers.ElapsedEventArgs)
        Dim dseconn = DSEConnectionHandler.getInstance("localhost", 19336)
        ' A tick adds no request while the connection reports one pending. The display refresh
        ' below runs on every tick, even while paused or waiting on a reply.
        If Not CBool(PauseTagUpdatesOverride) AndAlso dseconn.PendingRequests = 0 Then
            dseconn.Write("GET /Read?TagScope=Taglist")
        End If
        ForceUpdateAllTags()
    End Sub

    ' Update with a variant object
    Public Sub Update(updateobject As Object)
        If CBool(PauseTagUpdatesOverride) Then
            Exit Sub
        End If
        ' Dispatch is by runtime type, and each CType picks the matching typed overload at compile
        ' time. Any other type is ignored, and an exception anywhere in the merge is swallowed
        ' here.
        Try
            If TypeOf updateobject Is Tag Then
                Update(CType(updateobject, Tag))
            ElseIf TypeOf updateobject Is TagGroup Then
                Update(CType(updateobject, TagGroup))
            ElseIf TypeOf updateobject Is TagList Then
                Update(CType(updateobject, TagList))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Update Taglist from New Taglist
    Public Sub Update(ntl As TagList)
        ' TryEnter doesn't wait: if another merge holds the lock, this whole list is dropped, not
        ' queued. The Finally releases only a lock taken here. An exception from one group ends
        ' the loop, so the later groups of that list are skipped.
        If Monitor.TryEnter(taglistlock) Then
            Try
                For Each group As TagGroup In ntl.TagGroups
                    Update(group)
                Next
            Catch ex As Exception
            Finally
                Monitor.Exit(taglistlock)
            End Try
        End If
    End Sub

    ' Update Taglist from New Tag group
    Public Sub Update(ntg As TagGroup)

        ' A group unknown to the store is added as the incoming object itself. Each of its tags is
        ' then found in its own group, so Update(Tag) assigns it its own value, and later merges
        ' write into that same object.
        If Object.ReferenceEquals(Taglist.TagGroups(ntg.GroupName), Nothing) Then
            Taglist.TagGroups.Add(ntg)
            If ntg.Tags.Count > 0 Then
                Dim entry As System.Collections.DictionaryEntry
                For Each entry In ntg.Tags
                    Try
                        Update(CType(entry.Value, Tag))
                    Catch ex As Exception
                    End Try
                Next
                Return
            End If
        Else
            Dim entry As System.Collections.DictionaryEntry
            For Each entry In ntg.Tags
                Try
                    Dim incoming As Tag = entry.Value
                    Dim held = Taglist.Tag(incoming.GroupName, incoming.Name)
                    ' A tag missing from the held group, or holding Nothing, always takes the
                    ' incoming value, even Nothing. Otherwise an incoming Nothing is ignored and
                    ' the held value stays.
                    If held Is Nothing OrElse held.Value Is Nothing Then
                        Update(incoming)
                    ElseIf Not Object.ReferenceEquals(incoming.Value, Nothing) Then
                        ' Colours compare by ARGB value: a held FromArgb(39, 174, 96) and an
                        ' incoming Color with the same components give equal ToArgb, so nothing is
                        ' written. An incoming non-Color against a held Color fails the cast and
                        ' is skipped by the Catch.
                        If TypeOf (held.Value) Is Color Then
                            If (incoming.Value IsNot Nothing AndAlso held.Value Is Nothing) OrElse CType(incoming.Value, Color).ToArgb <> CType(held.Value, Color).ToArgb Then
                                Update(incoming)
                            End If
                        Else
                            ' Other values compare late-bound with <>, so only a changed value is
                            ' assigned. A comparison that throws skips that one tag and the loop
                            ' goes on.
                            If (incoming.Value IsNot Nothing AndAlso held.Value Is Nothing) OrElse incoming.Value <> held.Value Then
                                Update(incoming)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ' Update Tag from New Tag
    Public Sub Update(nt As Tag)
        ' Lookup is by group and name. A tag that isn't held is added as the incoming object
        ' itself, so the assignment that follows writes its value onto itself.
        Dim held = Taglist.Tag(nt.GroupName, nt.Name)
        If held Is Nothing Then
            Try
                Taglist.TagGroups(nt.GroupName).Tags.Add(nt)
                held = Taglist.Tag(nt.GroupName, nt.Name)
            Catch ex As Exception
                ' Reached when the Add fails, for instance when no group of that name exists; the
                ' message carries the tag's full name and value.
                AlveZa.[Global].Functions.SubmitRemoteLog(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port, $"There was an issue updating the tag value for '{nt.FullName}' with value '{nt.Value}", 86)
            End Try
            held.Value = nt.Value

        Else
            held.Value = nt.Value
        End If
    End Sub

    ' Update Tag from Beltador
    Public Event TagValueUpdatedEvent(sender As Object)

    ' Retrieve a value from the tag list within the HMI context
    Public Function GetValueForTag(s As String) As Object
        ' Single-string lookup through the TagList. It returns Nothing both for an unknown name
        ' and for a tag whose value is Nothing; TagExists tells the two apart.
        Dim t As Tag = Taglist.Tag(s)
        If Object.ReferenceEquals(t, Nothing) Then
            Return Nothing
        Else
            Return t.Value
        End If
    End Function

    Public Function GetAliasForTag(s As String) As Object
        ' Same lookup as GetValueForTag, returning the tag's alias instead of its value.
        Dim t As Tag = Taglist.Tag(s)
        If Object.ReferenceEquals(t, Nothing) Then
            Return Nothing
        Else
            Return t.Alias
        End If
    End Function

    Public Function GetAllTags() As List(Of Tag)
        ' Flattens every group's tags into one new list. Both collections are enumerated as Object
        ' and cast, and the result selector keeps only the tag. The list is a snapshot: tags added
        ' later are not in it, but the entries are the store's own Tag objects.
        Return Taglist.TagGroups.Cast(Of Object).Select(Function(tg) CType(tg, TagGroup)) _
                                                .SelectMany(Function(tg As TagGroup) tg.Tags.Values.Cast(Of Object).Select(Function(t) CType(t, Tag)),
                                                            Function(tg As TagGroup, t As Tag) t).ToList
    End Function

    ' Check whether a tag exists within the HMI context
    Public Function TagExists(s As String) As Boolean
        Return Taglist.Tag(s) IsNot Nothing
    End Function

    Public Function ColorFromTag(t As String) As Color
        Dim c As Color = Nothing
        ' A tag name wins, and its value must be numeric; it is read as a 32-bit ARGB integer. A
        ' string that isn't a tag name is parsed itself: "255" gives FromArgb(255), alpha 0 and
        ' blue 255. Anything else, including a tag that holds a Color, yields the default Color.
        If TagExists(t) Then
            Dim tColor As Object = GetInstance.GetValueForTag(t)
            If tColor Is Nothing Then Return Nothing
            If IsNumeric(tColor) Then
                c = Color.FromArgb(CInt(tColor))
            End If
        ElseIf IsNumeric(t) Then
            c = Color.FromArgb(CInt(t))
        End If
        Return c
    End Function

    Public Sub ForceUpdateAllTags()
        Try

            ' The event is raised with no sender and only while the refresh timer is enabled. Any
            ' exception, including one thrown by a handler, is swallowed.
            If ControlHandler.GetInstance().RefreshTimer.Enabled Then
                RaiseEvent TagValueUpdatedEvent(Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Creates an STR tag in SeldaVex on first use. An existing key keeps its declared type but
    ''' receives the string value. All errors are swallowed.
    ''' </summary>
    Public Sub UpdateInternalTag(key As String, value As String)
        Try
            ' Contains is checked so a key is created only once. The Get below writes the value
            ' whether the tag was just created or was already held.
            If Not Taglist.TagGroups("SeldaVex").Tags.Contains(key) Then

                Taglist.TagGroups("SeldaVex").Tags.Add(New AlveZa.Components.Tags.Tag(key, "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing))
            End If
            Taglist.TagGroups("SeldaVex").Tags.Get(key).Value = value
        Catch
        End Try
    End Sub

#End Region

End Class
