''' <summary>
''' Holds named output mappings, each tying a destination Table to source-to-destination field pairs
''' built from DataRows. The collection locks on a private object for Add and index access, while
''' lookup by name scans the list without locking. Each OutputMapping checks its input rows one by
''' one, logging and skipping bad ones rather than failing as a whole.
''' </summary>
<Serializable()>
Public Class OutputMappingCollection
    Inherits CollectionBase
    Private objSyncLock As New Object

    Public Overridable Function Add(ByVal value As OutputMapping) As Integer
        SyncLock objSyncLock
            Return (MyBase.List.Add(value))
        End SyncLock
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As OutputMapping
        Get
            SyncLock objSyncLock
                Return DirectCast(MyBase.List(index), OutputMapping)
            End SyncLock
        End Get
        Set(ByVal value As OutputMapping)
            SyncLock objSyncLock
                MyBase.List(index) = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Linear scan in list order; the first mapping whose Name equals sName is returned, and
    ''' Nothing when none matches.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal sName As String) As OutputMapping
        Get
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                If DirectCast(MyBase.List.Item(i), OutputMapping).Name = sName Then
                    Return DirectCast(MyBase.List.Item(i), OutputMapping)
                End If
            Next i
            Return Nothing
        End Get
    End Property
End Class

<Serializable()>
Public Class OutputMapping
    Private tDestinationTable As Table
    Private sName As String
    ''' <summary>
    ''' Typed as Object, so the Add call in the constructor is late-bound; the property exposes it
    ''' as FieldMappingCollection.
    ''' </summary>
    Private fmFieldMappings As Object = New FieldMappingCollection

    Sub New(ByVal newTable As Table, ByVal newName As String, ByVal drMappings() As DataRow)
        Try
            ' With no table the constructor logs and returns at once, leaving Name and
            ' DestinationTable unset and FieldMappings empty.
            If newTable Is Nothing Then
                Log.GetInstance.AddLogItem(String.Format("Output Mapping `{0}` has an invalid table", newName), LogItem.BeltadorEvents.BeltadorError, LogLevel.Emergency)
                Exit Sub
            End If
            tDestinationTable = newTable
            sName = newName

            For i = 0 To drMappings.Length - 1
                Dim drMapping As DataRow = drMappings(i)

                ' A row that is Nothing or has a null Source or Destination is logged with its
                ' index and skipped, and the loop goes on with the next row.
                If drMapping Is Nothing Then
                    Log.GetInstance.AddLogItem(String.Format("Output Mapping at index {0} is null", i), LogItem.BeltadorEvents.BeltadorError, LogLevel.Emergency)
                ElseIf drMapping.IsNull("Source") OrElse drMapping.IsNull("Destination") Then
                    Log.GetInstance.AddLogItem(String.Format("Output Mapping at index {0} has null internal values", i), LogItem.BeltadorEvents.BeltadorError, LogLevel.Emergency)
                Else
                    If Not tDestinationTable Is Nothing Then
                        ' Source is kept as text, while the Destination value is used as the key
                        ' into the destination table's Fields to pick the target field.
                        fmFieldMappings.Add(New FieldMapping(drMapping("Source").ToString, tDestinationTable.Fields.Item(drMapping("Destination"))))
                    Else
                        Log.GetInstance.AddLogItem(String.Format("Output Mapping at index {0} has a missing table", i), LogItem.BeltadorEvents.BeltadorError, LogLevel.Emergency)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An exception stops processing of the remaining rows, but mappings already added stay
            ' in the collection.
            Log.GetInstance().AddLogItem("Issue with Output Mappings", LogItem.BeltadorEvents.BeltadorError, LogLevel.Emergency)
        End Try

    End Sub

    Public Property DestinationTable() As Table
        Get
            Return tDestinationTable
        End Get
        Set(ByVal Value As Table)
            tDestinationTable = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property FieldMappings() As FieldMappingCollection
        Get
            Return fmFieldMappings
        End Get
        Set(ByVal Value As FieldMappingCollection)
            fmFieldMappings = Value
        End Set
    End Property
End Class
