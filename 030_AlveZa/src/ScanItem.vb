''' <summary>A collection of scan items, found by index or by name</summary>
<Serializable()>
Public Class ScanItemCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As ScanItem) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As ScanItem
        Get
            Return CType(List.Item(index), ScanItem)
        End Get
        Set(ByVal value As ScanItem)
            List.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Names match case-insensitively and the first match wins. No match returns Nothing.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal sName As String) As ScanItem
        Get
            For Each oScanItem As ScanItem In List
                If String.Equals(oScanItem.Name, sName, StringComparison.OrdinalIgnoreCase) Then
                    Return oScanItem
                End If
            Next
            Return Nothing
        End Get
    End Property

End Class

''' <summary>
''' One item of the scanner configuration (a ScanItem row and its Validation rows) with the value
''' scanned or derived for it.
''' </summary>
<Serializable()>
Public Class ScanItem

#Region "Members"

    ''' <summary>
    ''' How Start, Stop and Length cut a sub item's value out of its source. The SubstringType
    ''' column stores these numbers.
    ''' </summary>
    Public Enum ScanItemSubstringTypes
        Fixed = 0
        Delimeted = 1
        DelimeterIndex = 2
        Identifier = 3
        ConditionalConcatenation = 4
        Regex = 5
    End Enum

    Private sName As String
    Private sType As String
    Private sSource As String
    Private sStart As String
    Private sStop As String
    Private sLength As String
    Private sBranchConditional As String
    Private sBranchResult As String = ""
    Private sValue As String = ""
    Private stSubstringType As ScanItemSubstringTypes
    Private colValidations As New List(Of ScanItemValidation)
    Private iActionToPerform As ScanItemValidation.ValidationAction = ScanItemValidation.ValidationAction.Ignore

#End Region

#Region "Constructor"

    ''' <summary>
    ''' drScanItem is a row of the ScanItem table, drValidations its rows of the Validation table.
    ''' </summary>
    Public Sub New(ByVal drScanItem As DataRow, ByVal drValidations() As DataRow)
        sName = drScanItem("Name").ToString
        sType = drScanItem("Type").ToString
        sSource = drScanItem("Source").ToString
        sStart = drScanItem("Start").ToString
        sStop = drScanItem("Stop").ToString
        sLength = drScanItem("Length").ToString
        sBranchConditional = drScanItem("BranchConditional").ToString
        ' Without a stored substring type, outgoing items are cut at fixed positions and the
        ' others by delimiters.
        If drScanItem("SubstringType") Is DBNull.Value Then
            stSubstringType = If(sType.ToUpper = "OUTGOING", ScanItemSubstringTypes.Fixed, ScanItemSubstringTypes.Delimeted)
        Else
            stSubstringType = drScanItem("SubstringType")
        End If
        For Each drValidation As DataRow In drValidations
            colValidations.Add(New ScanItemValidation(drValidation))
        Next
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Name() As String
        Get
            Return sName
        End Get
    End Property

    Public ReadOnly Property Type() As String
        Get
            Return sType
        End Get
    End Property

    Public ReadOnly Property Source() As String
        Get
            Return sSource
        End Get
    End Property

    Public ReadOnly Property BranchConditional() As String
        Get
            Return sBranchConditional
        End Get
    End Property

    Public ReadOnly Property SubstringType() As ScanItemSubstringTypes
        Get
            Return stSubstringType
        End Get
    End Property

    Public ReadOnly Property Validations() As List(Of ScanItemValidation)
        Get
            Return colValidations
        End Get
    End Property

    Public Property BranchResult() As String
        Get
            Return sBranchResult
        End Get
        Set(ByVal value As String)
            sBranchResult = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return sValue
        End Get
        Set(ByVal value As String)
            sValue = value
        End Set
    End Property

    ''' <summary>The Action of the rule that failed the last Validate; Ignore when all passed.</summary>
    Public ReadOnly Property ActionToPerform() As ScanItemValidation.ValidationAction
        Get
            Return iActionToPerform
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>Validates the item's own Value.</summary>
    Public Function Validate() As Boolean
        Return Validate(sValue)
    End Function

    ''' <summary>
    ''' Every rule must pass. The first rule that fails sets ActionToPerform. An item without rules
    ''' accepts any value.
    ''' </summary>
    Public Function Validate(ByVal sText As String) As Boolean
        iActionToPerform = ScanItemValidation.ValidationAction.Ignore
        For Each oValidation As ScanItemValidation In colValidations
            If Not oValidation.Validate(sText) Then
                iActionToPerform = oValidation.Action
                Return False
            End If
        Next
        Return True
    End Function

    Public Function GetSubItemValue(ByVal oSubItem As ScanItem) As String
        Return GetSubItemValue(oSubItem, oSubItem.SubstringType)
    End Function

    ''' <summary>
    ''' The part of this item's Value that oSubItem's Start, Stop and Length describe, read as
    ''' stType. "" when the value does not hold it.
    ''' </summary>
    Public Function GetSubItemValue(ByVal oSubItem As ScanItem, ByVal stType As ScanItemSubstringTypes) As String
        Dim sText As String = If(sValue, "")
        With oSubItem
            Select Case stType
                Case ScanItemSubstringTypes.DelimeterIndex
                    ' Start is the delimiter, Stop the 0-based index of the piece.
                    Dim asParts() As String = Split(sText, .sStart)
                    Return If(CInt(.sStop) < asParts.Length, asParts(CInt(.sStop)), "")
                Case ScanItemSubstringTypes.ConditionalConcatenation
                    ' Start is the delimiter, Stop a list of piece indexes such as "0,2". The pieces
                    ' the value holds are joined; missing ones are left out.
                    Dim asParts() As String = Split(sText, .sStart)
                    Dim sResult As String = ""
                    For Each sIndex As String In Split(.sStop, ",")
                        If CInt(sIndex) < asParts.Length Then sResult &= asParts(CInt(sIndex))
                    Next
                    Return sResult
                Case ScanItemSubstringTypes.Identifier
                    ' Start is the ISO 15434 data identifier, e.g. "1P".
                    Return ParseIso15434_06_v2(sText, .sStart)
                Case ScanItemSubstringTypes.Regex
                    ' Start is the pattern, Stop the 0-based index of the match.
                    Dim mcMatches As MatchCollection = System.Text.RegularExpressions.Regex.Matches(sText, .sStart)
                    Return If(CInt(.sStop) < mcMatches.Count, mcMatches(CInt(.sStop)).Value, "")
                Case Else
                    ' Fixed and Delimeted: from Start up to Stop, or Length characters when Stop is
                    ' empty, or to the end when both are.
                    Dim iStart As Integer = If(.sStart = "", 0, FindIndex(sText, .sStart, False))
                    Dim iStop As Integer = sText.Length
                    If .sStop <> "" Then
                        iStop = FindIndex(sText, .sStop, True)
                    ElseIf .sLength <> "" Then
                        iStop = iStart + CInt(.sLength)
                    End If
                    iStop = Math.Min(iStop, sText.Length)
                    If iStart < 0 OrElse iStart > iStop Then Return ""
                    Return sText.Substring(iStart, iStop - iStart)
            End Select
        End With
    End Function

    ''' <summary>
    ''' A 0-based index, END for the end of the text, or FIRST/SECOND/LASTINDEX followed by
    ''' INCLUDING(s) or EXCLUDING(s): where s is found, kept inside or outside the cut. -1 when s is
    ''' not found.
    ''' </summary>
    Private Shared Function FindIndex(ByVal sText As String, ByVal sIndex As String, ByVal bStop As Boolean) As Integer
        If IsNumeric(sIndex) Then Return CInt(sIndex)
        If sIndex.ToUpper = "END" Then Return sText.Length
        Dim mIndex As Match = System.Text.RegularExpressions.Regex.Match(sIndex, "^(FIRST|SECOND|LAST)INDEX(INCLUDING|EXCLUDING)\((.*)\)$", RegexOptions.IgnoreCase)
        If Not mIndex.Success Then Return -1
        Dim sFind As String = mIndex.Groups(3).Value
        Dim iFound As Integer
        Select Case mIndex.Groups(1).Value.ToUpper
            Case "FIRST"
                iFound = sText.IndexOf(sFind)
            Case "SECOND"
                iFound = sText.IndexOf(sFind)
                If iFound >= 0 Then iFound = sText.IndexOf(sFind, iFound + sFind.Length)
            Case Else
                iFound = sText.LastIndexOf(sFind)
        End Select
        If iFound < 0 Then Return -1
        ' A start that excludes s, or a stop that includes it, lies just past s.
        If (mIndex.Groups(2).Value.ToUpper = "EXCLUDING") <> bStop Then iFound += sFind.Length
        Return iFound
    End Function

#End Region

End Class
