' Builds an in-memory rule tree from a DataSet that holds RULE, LOCATION, PARAMETER and CRITERIA
' tables. A Rule is built from its row, selects its LOCATION rows by RULE_Id and builds a Location
' from each. Each Location then selects PARAMETER and CRITERIA rows by its LOCATION_Id and builds
' Parameter and WatchdogCriterion objects from them, so constructing one Rule loads its whole
' subtree. The typed collections wrap CollectionBase, casting on read so callers get the element
' type without conversions. Exceptions are built only through their own constructors and are not
' read from the DataSet here.
Imports System.Data.OleDb
Imports System.Security.Cryptography
''' <summary>
''' A collection of WatchdogCriterion objects
''' </summary>
<Serializable()> _
   Public Class WatchdogCriterionCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Returns the zero-based position the new item took, which the integer indexer can use later.
    ''' </summary>
    Public Overridable Function Add(ByVal value As WatchdogCriterion) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As WatchdogCriterion
        Get
            ' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the underlying
            ' list.
            Return CType(List.Item(index), WatchdogCriterion)
        End Get
        Set(ByVal Value As WatchdogCriterion)
            List.Item(index) = Value
        End Set
    End Property
End Class

''' <summary>
''' Represents a Watchdog Criterion.
''' </summary>
<Serializable()> _
  Public Class WatchdogCriterion

    Private sCriterion As String = ""

    Public Property Criterion() As String
        Get
            Return sCriterion
        End Get
        Set(ByVal Value As String)
            sCriterion = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal dr As DataRow)
        ' Assigns the column straight to a String, so the CRITERIA row must have a non-null
        ' Criterion value or the conversion throws.
        sCriterion = dr("Criterion")
    End Sub

End Class

''' <summary>
''' A collection of exceptions
''' </summary>
<Serializable()> _
    Public Class ExceptionCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Inside this namespace, Exception resolves to IxvoNix.Exception, so this collection holds
    ''' rule exceptions and not System.Exception. Code here that means the system type must qualify
    ''' it.
    ''' </summary>
    Public Overridable Function Add(ByVal value As Exception) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Exception
        Get
            Return CType(List.Item(index), Exception)
        End Get
        Set(ByVal Value As Exception)
            List.Item(index) = Value
        End Set
    End Property
End Class

''' <summary>
''' An exception (specific entries in the allowed range) to the base criterion
''' within a location
''' </summary>
<Serializable()> _
Public Class [Exception]
    ''' <summary>
    ''' Both IDs start at -1 until the parameterized constructor or a setter assigns them, so -1
    ''' marks an exception that was never given an ID.
    ''' </summary>
    Private iExceptionID As Integer = -1
    Private iLocationID As Integer = -1
    Private sException As String = ""

    Public Property ExceptionID() As Integer
        Get
            Return iExceptionID
        End Get
        Set(ByVal Value As Integer)
            iExceptionID = Value
        End Set
    End Property

    Public Property LocationID() As Integer
        Get
            Return iLocationID
        End Get
        Set(ByVal Value As Integer)
            iLocationID = Value
        End Set
    End Property

    Public Property [Exception]() As String
        Get
            Return sException
        End Get
        Set(ByVal Value As String)
            sException = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal NewExceptionID As Integer, ByVal NewLocationID As Integer, ByVal NewExceptionText As String)
        ' Chains to the empty constructor before overwriting all three fields with the given ID,
        ' location and text.
        Me.New()
        iExceptionID = NewExceptionID
        iLocationID = NewLocationID
        sException = NewExceptionText
    End Sub
End Class

''' <summary>
''' A collection of Locations
''' </summary>
<Serializable()> Public Class LocationCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As Location) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Location
        Get
            Return CType(List.Item(index), Location)
        End Get
        Set(ByVal Value As Location)
            List.Item(index) = Value
        End Set
    End Property
End Class

''' <summary>
''' Represents a Location. A Location is a single database table where we want
''' to check criterion. Contains a variety of Parameter objects.
''' </summary>
<Serializable()> Public Class Location
    Private sBeltadorTable As String
    Private sName As String
    Private sSortField As String
    Private sSortDirection As String
    Private sFieldList As String

    ''' <summary>
    ''' All three collections are created with the object, so a Location built from a row starts
    ''' with empty, non-null collections even when no child rows match. Only the setters can replace
    ''' them.
    ''' </summary>
    Private colCriterion As WatchdogCriterionCollection = New WatchdogCriterionCollection
    Private colParameters As ParameterCollection = New ParameterCollection
    Private colExceptions As ExceptionCollection = New ExceptionCollection

    Public Property Exceptions() As ExceptionCollection
        Get
            Return colExceptions
        End Get
        Set(ByVal Value As ExceptionCollection)
            colExceptions = Value
        End Set
    End Property

    Public Property WatchdogCriteria() As WatchdogCriterionCollection
        Get
            Return colCriterion
        End Get
        Set(ByVal Value As WatchdogCriterionCollection)
            colCriterion = Value
        End Set
    End Property

    Public Property Parameters() As ParameterCollection
        Get
            Return colParameters
        End Get
        Set(ByVal Value As ParameterCollection)
            colParameters = Value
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

    Public Property BeltadorTable() As String
        Get
            Return sBeltadorTable
        End Get
        Set(ByVal Value As String)
            sBeltadorTable = Value
        End Set
    End Property

    Public Property FieldList() As String
        Get
            Return sFieldList
        End Get
        Set(ByVal Value As String)
            sFieldList = Value
        End Set
    End Property

    Public Property SortField() As String
        Get
            Return sSortField
        End Get
        Set(ByVal Value As String)
            sSortField = Value
        End Set
    End Property

    Public Property SortDirection() As String
        Get
            Return sSortDirection
        End Get
        Set(ByVal Value As String)
            sSortDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' The row must belong to a DataSet that also holds PARAMETER and CRITERIA tables with a
    ''' LOCATION_Id column. Name, BeltadorTable, FieldList, SortField and SortDirection must not be
    ''' DBNull, because assigning DBNull to a String throws InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        ' These fields are read first, before any child rows, so a bad column fails the
        ' constructor before any Parameter or criterion is built.
        sName = dr("Name")
        sBeltadorTable = dr("BeltadorTable")
        sFieldList = dr("FieldList")
        sSortField = dr("SortField")
        sSortDirection = dr("SortDirection")

        'Load Parameters
        For Each ParameterRow As DataRow In dr.Table.DataSet.Tables("PARAMETER").Select("LOCATION_Id=" & dr("LOCATION_Id").ToString)
            ' Each matching row goes to the Parameter row constructor, which needs Name, ScanItem,
            ' Direction, DataType and UsedInQuery columns.
            Me.colParameters.Add(New IxvoNix.Parameter(ParameterRow))
        Next

        'Load Criteria
        For Each CriterionRow As DataRow In dr.Table.DataSet.Tables("CRITERIA").Select("LOCATION_Id=" & dr("LOCATION_Id").ToString)
            Me.colCriterion.Add(New WatchdogCriterion(CriterionRow))
        Next

    End Sub
End Class

''' <summary>
''' A collection of Parameter objects
''' </summary>
<Serializable()> Public Class ParameterCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As Parameter) As Integer
        Return List.Add(value)
    End Function

    ''' <summary>
    ''' Integer indexer for position-based access; the string overload below takes a name instead.
    ''' </summary>
    Default Public Overridable Property Item(ByVal index As Integer) As Parameter
        Get
            Return CType(List.Item(index), Parameter)
        End Get
        Set(ByVal Value As Parameter)
            List.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks a parameter up by name, so p("Account") and p(0) both resolve through the default
    ''' property.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal sIndex As String) As Parameter
        Get
            For Each ParameterDetail As Parameter In List
                ' Compares upper-cased names, so "account" matches "ACCOUNT". With duplicate names
                ' the first one added wins. A Nothing key or a Parameter with a Nothing name
                ' throws NullReferenceException here.
                If ParameterDetail.Name.ToUpper = sIndex.ToUpper Then
                    Return ParameterDetail
                End If
            Next
            ' Returns Nothing rather than throwing when no name matches, so callers must test the
            ' result.
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' Represents a Parameter.
''' </summary>
<Serializable()> Public Class Parameter

    ''' <summary>
    ''' Each constructor sets this to True, so a parameter is used in the query unless told
    ''' otherwise.
    ''' </summary>
    Private bUsedInQuery As Boolean

    Public Property UsedInQuery() As Boolean
        Get
            Return bUsedInQuery
        End Get
        Set(ByVal Value As Boolean)
            bUsedInQuery = Value
        End Set
    End Property

    Private sName As String
    Private sScanItem As String
    Private oValue As Object
    ''' <summary>
    ''' Starts empty; the row constructor leaves it empty, the five-argument constructor sets "=",
    ''' and the six-argument one takes the caller's operator.
    ''' </summary>
    Private sEvalOperator As String = ""
    Private dDirection As ParameterDirection
    Private dtDataType As Type

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property EvalOperator() As String
        Get
            Return sEvalOperator
        End Get
        Set(ByVal Value As String)
            sEvalOperator = Value
        End Set
    End Property

    Public Property ScanItem() As String
        Get
            Return sScanItem
        End Get
        Set(ByVal Value As String)
            sScanItem = Value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return oValue
        End Get
        Set(ByVal Value As Object)
            oValue = Value
        End Set
    End Property

    Public Property Direction() As ParameterDirection
        Get
            Return dDirection
        End Get
        Set(ByVal Value As ParameterDirection)
            dDirection = Value
        End Set
    End Property

    Public Property DataType() As Type
        Get
            Return dtDataType
        End Get
        Set(ByVal Value As Type)
            dtDataType = Value
        End Set
    End Property

    Public Sub New()
        ' Without this the Boolean field would default to False.
        bUsedInQuery = True
    End Sub

    Public Sub New(ByVal dr As DataRow)
        bUsedInQuery = True
        sName = dr("Name")
        sScanItem = dr("ScanItem")
        ' Relies on implicit conversion of the column value to the ParameterDirection enumeration,
        ' so the column must hold one of its numeric values.
        dDirection = dr("Direction")
        ' The column holds a type name such as "System.Int32". Type.GetType returns Nothing for a
        ' name it cannot resolve, so DataType can be Nothing after construction.
        dtDataType = Type.GetType(dr("DataType").ToString)
        ' A null UsedInQuery column keeps the default of True; any other value is converted to
        ' Boolean.
        If dr("UsedInQuery") IsNot DBNull.Value Then
            bUsedInQuery = dr("UsedInQuery")
        End If
    End Sub

    Public Sub New(ByVal parmName As String, ByVal parmScanItem As String, ByVal parmValue As Object, ByVal parmDirection As System.Data.ParameterDirection, ByVal parmType As Type)
        bUsedInQuery = True
        sName = parmName
        sScanItem = parmScanItem
        dDirection = parmDirection
        dtDataType = parmType
        oValue = parmValue
        ' Without an explicit operator, the parameter compares by equality.
        sEvalOperator = "="
    End Sub

    ''' <summary>
    ''' Same as the five-argument constructor, except that the comparison operator comes from the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal parmName As String, ByVal parmScanItem As String, ByVal parmValue As Object, ByVal parmEvalOperator As String, ByVal parmDirection As System.Data.ParameterDirection, ByVal parmType As Type)
        bUsedInQuery = True
        sName = parmName
        sScanItem = parmScanItem
        dDirection = parmDirection
        dtDataType = parmType
        oValue = parmValue
        sEvalOperator = parmEvalOperator
    End Sub

End Class

''' <summary>
''' A collection of Rules
''' </summary>
<Serializable()> Public Class RuleCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As Rule) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Rule
        Get
            Return CType(List.Item(index), Rule)
        End Get
        Set(ByVal Value As Rule)
            List.Item(index) = Value
        End Set
    End Property

End Class

''' <summary>
''' Represents a Rule. A rule is a collection of Locations.
''' </summary>
<Serializable()> Public Class Rule
    ''' <summary>
    ''' Created with the object and then filled by the row constructor, so Locations is empty, not
    ''' Nothing, for a rule without LOCATION rows.
    ''' </summary>
    Dim colLocations As LocationCollection = New LocationCollection()
    Dim sRuleName As String
    ''' <summary>
    ''' Processed starts False and changes only through its setter.
    ''' </summary>
    Dim bProcessed As Boolean = False
    Dim bIsSatisfied As Boolean = False
    Dim bActive As Boolean = False
    ''' <summary>
    ''' Defaults to Ignore; the row constructor reads neither Action nor Prompt, so both keep their
    ''' defaults until set.
    ''' </summary>
    Dim raAction As Rule.RuleActions = RuleActions.Ignore
#Region "Defined Actions"
    Public Enum RuleActions
        Ignore = 0
        Fail = 1
        Prompt = 2
        PasswordPrompt = 3
        Fail_Notice = 4
    End Enum
#End Region

    Dim sPrompt As String
#Region "Enumerations of Status"

    Public Enum RuleCheckStatus
        Unevaluated = 0
        Pass = 1
        Fail = 2
        Bypassed = 3
    End Enum

    Public Enum RuleDatabaseStatus
        Unknown = -1
        Success = 1
        SQLError = 2
    End Enum

    ''' <summary>
    ''' Starts at Unknown and is readable only through LastDBStatus.
    ''' </summary>
    Dim CurrentResult As RuleDatabaseStatus = RuleDatabaseStatus.Unknown

#End Region


    Public Sub New(ByVal drRule As DataRow)
        ' Name and Active must be non-null in the RULE row; Active is converted to Boolean, so
        ' DBNull throws.
        sRuleName = drRule("Name")
        bActive = drRule("Active")

        ' Builds a filter such as "RULE_Id=3". Each Location constructor in turn loads its own
        ' parameters and criteria from the same DataSet.
        For Each LocationRow As DataRow In drRule.Table.DataSet.Tables("LOCATION").Select("RULE_Id=" & drRule("RULE_Id").ToString)
            Me.colLocations.Add(New Location(LocationRow))
        Next
    End Sub

    Public Property Action() As RuleActions
        Get
            Return raAction
        End Get
        Set(ByVal Value As RuleActions)
            raAction = Value
        End Set
    End Property

    Public Property Prompt() As String
        Get
            Return sPrompt
        End Get
        Set(ByVal Value As String)
            sPrompt = Value
        End Set
    End Property

    Public ReadOnly Property LastDBStatus() As RuleDatabaseStatus
        Get
            Return CurrentResult
        End Get
    End Property

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal Value As Boolean)
            bActive = Value
        End Set
    End Property

    Public Property Processed() As Boolean
        Get
            Return bProcessed
        End Get
        Set(ByVal Value As Boolean)
            bProcessed = Value
        End Set
    End Property

    Public Property RuleName() As String
        Get
            Return sRuleName
        End Get
        Set(ByVal Value As String)
            sRuleName = Value
        End Set
    End Property

    Public Property Locations() As LocationCollection
        Get
            Return colLocations
        End Get
        Set(ByVal Value As LocationCollection)
            colLocations = Value
        End Set
    End Property

End Class
