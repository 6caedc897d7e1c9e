''' <summary>
''' Builds configured operations, either from rows of a DataSet or directly in code, and keeps them
''' in collections. The DataRow constructor of Operation uses the row's OPERATION_Id to gather
''' related rows from sibling tables: spawn operations, fields, read/write tag and tag-group names,
''' table names and an optional prompt. OperationField extends PromptField, which extends a Field
''' base class, so a field carries name, display, data type, required flag and value, plus source,
''' destination and direction. The collections wrap CollectionBase and guard adds and index access
''' with a per-instance lock. Name lookups scan linearly and return Nothing when nothing matches.
''' </summary>
<Serializable()> Public Class OperationCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Each collection instance has its own lock object, so locking one collection never blocks
    ''' another.
    ''' </summary>
    Private objSyncLock As New Object
    Public Overridable Function Add(ByVal value As Operation) As Integer
        SyncLock objSyncLock
            Return MyBase.List.Add(value)
        End SyncLock
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Operation
        Get
            SyncLock objSyncLock
                Return CType(MyBase.List(index), Operation)
            End SyncLock
        End Get
        Set(ByVal Value As Operation)
            SyncLock objSyncLock
                MyBase.List(index) = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Matches names case-insensitively under the current culture, so "Start" and "START" are the
    ''' same key; the getter returns the first match.
    ''' </summary>
    Default Public Overridable Property Item(ByVal name As String) As Operation
        Get
            SyncLock objSyncLock
                Dim i As Integer
                For i = 0 To Me.Count - 1
                    ' Me.Item(i) takes objSyncLock again while this getter already holds it;
                    ' SyncLock is re-entrant on the same thread, so this does not deadlock.
                    If String.Equals(Me.Item(i).Name, name, StringComparison.CurrentCultureIgnoreCase) Then
                        Return Me.Item(i)
                    End If
                Next i
                Return Nothing
            End SyncLock
        End Get
        Set(ByVal Value As Operation)
            SyncLock objSyncLock
                Dim i As Integer
                For i = 0 To Me.Count - 1
                    ' The match is against the names of existing items, not Value.Name. Every
                    ' matching item is replaced, not just the first. When no name matches, nothing
                    ' is added.
                    If String.Equals(Me.Item(i).Name, name, StringComparison.CurrentCultureIgnoreCase) Then
                        MyBase.List(i) = Value
                    End If
                Next
            End SyncLock
        End Set
    End Property
    Public Overridable Sub Remove(ByVal value As Operation)
        SyncLock objSyncLock
            ' CollectionBase removes the first item equal to value and throws ArgumentException if
            ' the value is not in the list.
            MyBase.List.Remove(value)
        End SyncLock
    End Sub
End Class

''' <summary>
''' One configured step: its kind, how it is triggered, the prompt it shows, the fields it
''' exchanges, and the operations it spawns.
''' </summary>
<Serializable()> Public Class Operation
    Private sName As String
    Private dstType As OperationType
    Private sDisplay As String
    Private ttTriggerType As TriggerTypes
    Private sTrigger As String
    Private oTriggerValue As Object
    Private oLastTriggerValue As Object
    ''' <summary>
    ''' Both collections are created at declaration, so either constructor starts with empty,
    ''' non-Nothing collections.
    ''' </summary>
    Private colSpawnOperations As New SpawnOperationCollection
    Private colOperationFields As New OperationFieldCollection
    ''' <summary>
    ''' The name arrays stay Nothing unless the DataRow constructor finds matching rows, so callers
    ''' must check for Nothing before reading them.
    ''' </summary>
    Private sReadTags() As String
    Private sReadTagGroups() As String
    Private sWriteTags() As String
    Private sWriteTagGroups() As String
    Private sTables() As String
    Private pPrompt As Prompt
    Private sSequence As String = ""
    ''' <summary>
    ''' Only the code-path constructor assigns a GUID; operations read from a DataRow keep this
    ''' empty string.
    ''' </summary>
    Private sCommandGUID As String = ""
    Private bOnTheFly As Boolean = False
    Private sSpecificScreen As String = ""
    ''' <summary>
    ''' NonSerialized keeps event subscribers out of the serialized state of an Operation.
    ''' </summary>
    <NonSerialized()> Public Event RequiredFieldNotSupplied(sender As Object, F As OperationField)

    Public Property OnTheFly As Boolean
        Get
            Return bOnTheFly
        End Get
        Set
            bOnTheFly = Value
        End Set
    End Property
    Public Property CommandGUID As String
        Get
            Return sCommandGUID
        End Get
        Set
            sCommandGUID = Value
        End Set
    End Property
    Public Property Sequence As String
        Get
            Return sSequence
        End Get
        Set
            sSequence = Value
        End Set
    End Property
    ''' <summary>
    ''' Only Input fields marked Required are checked, and only Value Is Nothing counts as missing;
    ''' an empty string or DBNull passes. The loop stops at the first missing field, so the event
    ''' fires at most once per read. Reading this property can therefore call handlers. With no
    ''' required inputs, the result stays True.
    ''' </summary>
    Public ReadOnly Property RequiredFieldsSatisfied As Boolean
        Get
            RequiredFieldsSatisfied = True
            For Each F As OperationField In colOperationFields
                If F.Direction = OperationField.OperationFieldDirection.Input And F.Required Then
                    If F.Value Is Nothing Then
                        RaiseEvent RequiredFieldNotSupplied(Me, F)
                        Return False
                    End If
                End If
            Next
        End Get
    End Property
    Public Property SpawnOperations As SpawnOperationCollection
        Get
            Return colSpawnOperations
        End Get
        Set
            colSpawnOperations = Value
        End Set
    End Property
    Public Property OperationFields As OperationFieldCollection
        Get
            Return colOperationFields
        End Get
        Set
            colOperationFields = Value
        End Set
    End Property
    Public Property Tables As String()
        Get
            Return sTables
        End Get
        Set
            sTables = Value
        End Set
    End Property
    Public Property WriteTagGroups As String()
        Get
            Return sWriteTagGroups
        End Get
        Set
            sWriteTagGroups = Value
        End Set
    End Property
    Public Property ReadTagGroups As String()
        Get
            Return sReadTagGroups
        End Get
        Set
            sReadTagGroups = Value
        End Set
    End Property
    Public Property WriteTags As String()
        Get
            Return sWriteTags
        End Get
        Set
            sWriteTags = Value
        End Set
    End Property
    Public Property ReadTags As String()
        Get
            Return sReadTags
        End Get
        Set
            sReadTags = Value
        End Set
    End Property
    Public Property TriggerValue As Object
        Get
            Return oTriggerValue
        End Get
        Set
            oTriggerValue = Value
        End Set
    End Property
    Public Property LastTriggerValue As Object
        Get
            Return oLastTriggerValue
        End Get
        Set
            oLastTriggerValue = Value
        End Set
    End Property
    Public Property Trigger As String
        Get
            Return sTrigger
        End Get
        Set
            sTrigger = Value
        End Set
    End Property
    Public Property TriggerType As TriggerTypes
        Get
            Return ttTriggerType
        End Get
        Set
            ttTriggerType = Value
        End Set
    End Property
    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set
            sDisplay = Value
        End Set
    End Property
    Public Property SpecificScreen As String
        Get
            Return sSpecificScreen
        End Get
        Set
            sSpecificScreen = Value
        End Set
    End Property
    Public Property Type As OperationType
        Get
            Return dstType
        End Get
        Set
            dstType = Value
        End Set
    End Property
    Public Property Name As String
        Get
            Return sName
        End Get
        Set
            sName = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter never returns Nothing. A missing prompt is replaced by an empty Information
    ''' prompt on first read, and that prompt is then kept. Setting Nothing just restores this lazy
    ''' default.
    ''' </summary>
    Public Property Prompt() As Prompt
        Get
            If pPrompt Is Nothing Then
                pPrompt = New Prompt("", Prompt.PromptTypes.Information)
            End If
            Return pPrompt
        End Get
        Set(ByVal Value As Prompt)
            pPrompt = Value
        End Set
    End Property
    ''' <summary>
    ''' Values follow declaration order, starting at 0. The DataRow constructor casts stored
    ''' integers to this type, so inserting or reordering members changes how existing data is read.
    ''' The same holds for TriggerTypes, PromptTypes and OperationFieldDirection.
    ''' </summary>
    Public Enum OperationType
        Prompt_OK
        PLCRead
        PLCWrite
        DatabaseRead
        DatabaseWrite
        PerformCustomAction
        AnalogCalibration
        Prompt_OK_Cancel
        Prompt_Yes_No
        Prompt_PasswordYes_No
        Prompt_PasswordYes_PasswordNo
        Prompt_Yes_PasswordNo
        Delay
        DisplayScreen
        RunSequence
    End Enum
    Public Enum TriggerTypes
        UserInitiated
        PLCValue
        ParentOperation
        UserInitiated_NoMenu
        UserInitiated_PasswordProtected
    End Enum
    ''' <summary>
    ''' Needs the row's table to belong to a DataSet that contains the SpawnOperation,
    ''' OperationField, ReadTag, ReadTagGroup, WriteTag, WriteTagGroup, Table and Prompt tables. A
    ''' missing table or column throws here.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        sName = dr("Name").ToString
        ' DirectCast unboxes the stored value directly to the enum, so the column must hold a
        ' boxed value of the enum's underlying type; DBNull or another numeric type throws
        ' InvalidCastException.
        dstType = DirectCast(dr("Type"), OperationType)
        sDisplay = dr("Display").ToString
        ttTriggerType = DirectCast(dr("TriggerType"), TriggerTypes)
        sTrigger = dr("Trigger").ToString
        ' Kept exactly as stored, so this can be DBNull.
        oTriggerValue = dr("TriggerValue")
        Dim SpawnOperationRows() As DataRow
        ' The filter is built from the id text. For OPERATION_Id 7 it becomes "OPERATION_Id=7",
        ' which matches rows in the child table whose OPERATION_Id equals 7.
        SpawnOperationRows = dr.Table.DataSet.Tables("SpawnOperation").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        Dim i As Integer
        For i = 0 To SpawnOperationRows.Length - 1
            colSpawnOperations.Add(New SpawnOperation(SpawnOperationRows(i)))
        Next
        Dim drFields() As DataRow = dr.Table.DataSet.Tables("OperationField").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        For i = 0 To drFields.Length - 1
            colOperationFields.Add(New OperationField(drFields(i)))
        Next
        Dim drReadTag() As DataRow = dr.Table.DataSet.Tables("ReadTag").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        ' When there are no matching rows the array is left Nothing rather than made empty.
        If drReadTag.Length > 0 Then FillStringArrayFromDataRows(drReadTag, sReadTags, "Name")

        Dim drReadTagGroup() As DataRow = dr.Table.DataSet.Tables("ReadTagGroup").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        If drReadTagGroup.Length > 0 Then FillStringArrayFromDataRows(drReadTagGroup, sReadTagGroups, "Name")

        Dim drWriteTag() As DataRow = dr.Table.DataSet.Tables("WriteTag").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        If drWriteTag.Length > 0 Then FillStringArrayFromDataRows(drWriteTag, sWriteTags, "Name")

        Dim drWriteTagGroup() As DataRow = dr.Table.DataSet.Tables("WriteTagGroup").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        If drWriteTagGroup.Length > 0 Then FillStringArrayFromDataRows(drWriteTagGroup, sWriteTagGroups, "Name")

        Dim drTable() As DataRow = dr.Table.DataSet.Tables("Table").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        If drTable.Length > 0 Then FillStringArrayFromDataRows(drTable, sTables, "Name")

        Dim drPrompt() As DataRow = dr.Table.DataSet.Tables("Prompt").Select("OPERATION_Id=" & dr("OPERATION_Id").ToString)
        ' A prompt is taken only when exactly one row matches. With zero or several rows, pPrompt
        ' stays Nothing and the Prompt getter later supplies its empty default.
        If drPrompt.Length = 1 Then
            pPrompt = New Prompt(drPrompt(0))
        End If

        ' SpecificScreen is optional. If the column is absent or the value is DBNull, the field
        ' keeps its "" default.
        If dr.Table.Columns.Contains("SpecificScreen") Then
            If Not IsDBNull(dr("SpecificScreen")) Then
                SpecificScreen = CStr(dr("SpecificScreen"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the DataRow constructor, this one leaves spawn operations, fields and name arrays
    ''' empty or Nothing, and always assigns a new GUID.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal type As OperationType, ByVal display As String, ByVal triggertype As TriggerTypes, ByVal triggertag As String, ByVal triggervalue As Object, ByVal prompt As String, ByVal prompttype As Prompt.PromptTypes, Optional ByVal sscreen As String = "")
        sName = name
        dstType = type
        sDisplay = display
        ttTriggerType = triggertype
        sTrigger = triggertag
        oTriggerValue = triggervalue
        CommandGUID = System.Guid.NewGuid.ToString
        ' A Prompt_OK operation always gets a prompt, even with empty text; other types get one
        ' only when text is given. VB treats a Nothing string as "" here, so a Delay operation
        ' with prompt Nothing gets no prompt until the getter creates the default.
        If type = OperationType.Prompt_OK OrElse prompt <> "" Then
            pPrompt = New Prompt(prompt, prompttype)
        End If
        SpecificScreen = sscreen
    End Sub
    ''' <summary>
    ''' The array is ByRef so the caller's field is replaced with a new array sized to the rows.
    ''' ToString turns a DBNull name into "".
    ''' </summary>
    Private Sub FillStringArrayFromDataRows(ByVal dr() As DataRow, ByRef sArray As String(), ByVal sCol As String)
        ReDim sArray(dr.Length - 1)
        Dim i As Integer
        For i = 0 To dr.Length - 1
            sArray(i) = dr(i).Item(sCol).ToString
        Next
    End Sub

End Class

<Serializable()> Public Class OperationFieldCollection
    Inherits CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As OperationField) As Integer
        SyncLock objSyncLock
            Return MyBase.List.Add(value)
        End SyncLock

    End Function
    Default Public Overridable Property Item(ByVal index As Integer) As OperationField
        Get
            SyncLock objSyncLock
                Return CType(MyBase.List(index), OperationField)
            End SyncLock
        End Get
        Set(ByVal Value As OperationField)
            SyncLock objSyncLock
                MyBase.List(index) = Value
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Compares names with the = operator instead of the culture-insensitive match used by
    ''' OperationCollection, takes no lock, and returns the first match or Nothing.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal key As String) As OperationField
        Get
            Dim i As Integer
            For i = 0 To List.Count - 1
                If CType(Me.List(i), OperationField).Name = key Then
                    Return CType(MyBase.List(i), OperationField)
                End If
            Next i
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' A prompt field that also records where its value comes from and goes to, and in which direction
''' it flows.
''' </summary>
<Serializable()> Public Class OperationField
    Inherits PromptField
    Private sSource As String
    Private sDestination As String
    Private fdDirection As OperationFieldDirection
    Private sLookupList As String = ""

    Public Property Destination As String
        Get
            Return sDestination
        End Get
        Set
            sDestination = Value
        End Set
    End Property
    Public Property Source As String
        Get
            Return sSource
        End Get
        Set
            sSource = Value
        End Set
    End Property
    Public Property Direction As OperationFieldDirection
        Get
            Return fdDirection
        End Get
        Set
            fdDirection = Value
        End Set
    End Property
    Public Property LookupList As String
        Get
            Return sLookupList
        End Get
        Set
            sLookupList = Value
        End Set
    End Property
    ''' <summary>
    ''' The base constructor reads the shared columns, including Required, before the columns
    ''' specific to this class are read.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        sSource = dr("Source").ToString
        sDestination = dr("Destination").ToString
        fdDirection = DirectCast(dr("Direction"), OperationFieldDirection)
        sLookupList = dr("LookupList").ToString
    End Sub
    ''' <summary>
    ''' Base members are set after the parameterless base constructor runs. Value stays Nothing, so
    ''' a required Input field built here fails RequiredFieldsSatisfied until a value is assigned.
    ''' </summary>
    Public Sub New(ByVal sSource As String, ByVal sDestination As String, ByVal fdDirection As OperationFieldDirection, ByVal sLookupList As String, ByVal sDisplay As String, ByVal bRequired As Boolean, ByVal sName As String, ByVal dtDataType As Type)
        Me.sSource = sSource
        Me.sDestination = sDestination
        Me.fdDirection = fdDirection
        Me.sLookupList = sLookupList
        Me.Display = sDisplay
        Me.Required = bRequired
        Me.Name = sName
        Me.DataType = dtDataType
    End Sub

    ''' <summary>
    ''' Only Input is considered by Operation.RequiredFieldsSatisfied; Output, HMI and Set fields
    ''' are never checked for a value.
    ''' </summary>
    Public Enum OperationFieldDirection
        Input
        Output
        HMI
        [Set]
    End Enum
End Class

<Serializable()> Public Class Prompt
    Private sDisplay As String
    ''' <summary>
    ''' Neither constructor adds fields, so this collection starts empty whether the prompt comes
    ''' from a row or from code.
    ''' </summary>
    Private pfPromptFields As New PromptFieldCollection
    Private ptPromptType As PromptTypes
    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set
            sDisplay = Value
        End Set
    End Property

    Public Property PromptType As PromptTypes
        Get
            Return ptPromptType
        End Get
        Set
            ptPromptType = Value
        End Set
    End Property
    Public Property PromptFields As PromptFieldCollection
        Get
            Return pfPromptFields
        End Get
        Set
            pfPromptFields = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads only Display and PromptType. PromptType is unboxed with DirectCast, so it must be
    ''' stored as the enum's underlying integer type.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        sDisplay = dr("Display").ToString
        ptPromptType = DirectCast(dr("PromptType"), PromptTypes)
    End Sub
    Public Sub New(ByVal display As String, ByVal type As PromptTypes)
        sDisplay = display
        ptPromptType = type
    End Sub
    Public Enum PromptTypes
        Information
        Critical
        YesNo
        Operation
        PasswordYes_No
        PasswordNo_Yes
        PasswordYes_PasswordNo
        NONE
        OK_CANCEL
    End Enum

End Class


<Serializable()> Public Class PromptFieldCollection
    Inherits CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As PromptField) As Integer
        SyncLock objSyncLock
            Return MyBase.List.Add(value)
        End SyncLock

    End Function
    Default Public Overridable Property Item(ByVal index As Integer) As PromptField
        Get
            SyncLock objSyncLock
                Return CType(MyBase.List(index), PromptField)
            End SyncLock
        End Get
        Set(ByVal Value As PromptField)
            SyncLock objSyncLock
                MyBase.List(index) = Value
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Same linear, first-match, unlocked lookup as OperationFieldCollection, using the = operator.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal key As String) As PromptField
        Get
            Dim i As Integer
            For i = 0 To List.Count - 1
                If CType(Me.List(i), PromptField).Name = key Then
                    Return CType(MyBase.List(i), PromptField)
                End If
            Next i
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' Adds a runtime value and a required flag to the base Field. Value is what
''' RequiredFieldsSatisfied inspects.
''' </summary>
<Serializable()> Public Class PromptField
    Inherits AlveZa.FenbeTro.Field
    Private oValue As Object
    Private bRequired As Boolean

    Public Property Value As Object
        Get
            Return oValue
        End Get
        Set
            oValue = Value
        End Set
    End Property
    Public Property Required As Boolean
        Get
            Return bRequired
        End Get
        Set
            bRequired = Value
        End Set
    End Property

    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        ' CType converts the stored value to Boolean; a DBNull in Required throws.
        bRequired = CType(dr("Required"), Boolean)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub

End Class
