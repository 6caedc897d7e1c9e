' Holds one notification rule: its name, rule text, message, recipients, mail server, cycle type
' and a basic option with its value. A rule is converted to and from a one-row DataTable whose
' columns RuleTable defines. Load fills fields by column name, and Save writes them back. Clone
' copies every field, including LastEvaluation.
Imports System.Data

Public Class DrameLixRule

#Region "Properties"

    Private sName As String = ""
    Private sDesc As String = ""
    Private sRule As String = ""
    ''' <summary>
    ''' Reset to False whenever Enabled is set, including by the constructors and by Load.
    ''' </summary>
    Public LastEvaluation As Boolean = False
    Public OneShot As Boolean = True
    Private bEnabled As Boolean = True
    Private sMessage As String = ""
    Private sToAddresses As String = ""

    Private sMailServer As String = "Default"
    Private eType As RuleType = RuleType.Other
    Private eOptions As BasicRuleOptions = BasicRuleOptions.None
    Private sOptionValue As String = ""

    Public Enum BasicRuleOptions
        None = 0
        ''' <summary>
        ''' Values are 0, 2 and 4; Save stores the option as its integer value.
        ''' </summary>
        Number_Out_Of_Number = 2
        Replacement = 4
    End Enum

    Public Enum RuleType
        Other = 0
        During_Cycle = 1
        Post_Cycle = 2
    End Enum

#End Region

#Region "Get/Set Properties"

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return sDesc
        End Get
        Set(ByVal value As String)
            sDesc = value
        End Set
    End Property

    Public Property Rule() As String
        Get
            Return sRule
        End Get
        Set(ByVal value As String)
            sRule = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return sMessage
        End Get
        Set(ByVal value As String)
            sMessage = value
        End Set
    End Property

    Public Property WhoToNotify() As String
        Get
            Return sToAddresses
        End Get
        Set(ByVal value As String)
            sToAddresses = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return bEnabled
        End Get
        Set(ByVal value As Boolean)
            bEnabled = value
            ' Changing enablement, even to the same value, clears any previous evaluation result.
            LastEvaluation = False
        End Set
    End Property

    Public Property MailServer() As String
        Get
            Return sMailServer
        End Get
        Set(ByVal value As String)
            sMailServer = value
        End Set
    End Property

    Public Property Type() As RuleType
        Get
            Return eType
        End Get
        Set(ByVal value As RuleType)
            eType = value
        End Set
    End Property

    Public Property BasicOptionType() As BasicRuleOptions
        Get
            Return eOptions
        End Get
        Set(ByVal value As BasicRuleOptions)
            eOptions = value
        End Set
    End Property

    Public Property BasicOptionValue() As String
        Get
            Return sOptionValue
        End Get
        Set(ByVal value As String)
            sOptionValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copies LastEvaluation after construction, because the constructor's Enabled assignment has
    ''' already reset it to False.
    ''' </summary>
    Public ReadOnly Property Clone() As DrameLixRule
        Get
            Dim rule As New DrameLixRule(Name, Me.Rule, OneShot, Message, WhoToNotify, Enabled)
            rule.LastEvaluation = LastEvaluation
            rule.MailServer = MailServer
            rule.Description = Description
            rule.BasicOptionType = BasicOptionType
            rule.BasicOptionValue = BasicOptionValue
            rule.Type = Type
            Return rule
        End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal rulerow As DataRow)
        Load(rulerow)
    End Sub

    Public Sub New(ByVal name As String, ByVal rule As String, ByVal oneshot As Boolean, ByVal message As String, ByVal toaddresses As String, ByVal enabled As Boolean)
        Me.Name = name
        Me.Rule = rule
        Me.OneShot = oneshot
        Me.Message = message
        Me.WhoToNotify = toaddresses
        Me.Enabled = enabled
    End Sub

#End Region

#Region "Save and Load"

    ''' <summary>
    ''' Fills only the fields whose column exists in the row's table and ignores other columns. The
    ''' stored "Addresses" column maps to WhoToNotify and "OptionValue" maps to BasicOptionValue.
    ''' </summary>
    Public Sub Load(ByVal dr As DataRow)
        For Each col As DataColumn In dr.Table.Columns
            Try
                Select Case col.ColumnName
                    Case "Name" : Name = dr(col.ColumnName)
                    Case "Rule" : Rule = dr(col.ColumnName)
                    Case "OneShot" : OneShot = dr(col.ColumnName)
                    Case "Message" : Message = dr(col.ColumnName)
                    Case "Addresses" : WhoToNotify = dr(col.ColumnName)
                    Case "Enabled" : Enabled = dr(col.ColumnName)
                    Case "MailServer" : MailServer = dr(col.ColumnName)
                    Case "Description" : Description = dr(col.ColumnName)
                    Case "Type" : Type = dr(col.ColumnName)
                    Case "BasicOptionType" : BasicOptionType = dr(col.ColumnName)
                    Case "OptionValue" : BasicOptionValue = dr(col.ColumnName)
                End Select
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns a new single-row table in the RuleTable layout, which Load can read back.
    ''' </summary>
    Public Function Save() As DataTable
        Dim dt As DataTable = RuleTable()
        Dim dr As DataRow = dt.NewRow
        dr.SetField(Of String)("Name", Name)
        dr.SetField(Of String)("Rule", Rule)
        dr.SetField(Of Boolean)("OneShot", OneShot)
        dr.SetField(Of String)("Message", Message)
        dr.SetField(Of String)("Addresses", WhoToNotify)
        dr.SetField(Of Boolean)("Enabled", Enabled)

        dr.SetField(Of String)("MailServer", MailServer)
        dr.SetField(Of String)("Description", Description)
        ' RuleTable's columns are untyped, so enum and boolean values are stored as text, for
        ' example Type Post_Cycle as "2" and OneShot as "True". Load converts them back
        ' implicitly.
        dr.SetField(Of Integer)("Type", Type)
        dr.SetField(Of Integer)("BasicOptionType", BasicOptionType)
        dr.SetField(Of String)("OptionValue", BasicOptionValue)

        dt.Rows.Add(dr)

        Return dt
    End Function

    ''' <summary>
    ''' Columns have no DataType set, so every column holds strings. The names match those that Load
    ''' and Save use.
    ''' </summary>
    Public Shared Function RuleTable() As DataTable
        Dim dtable As New DataTable("DrameLixRule")
        dtable.Columns.AddRange({New DataColumn("Name"), New DataColumn("Rule"), New DataColumn("OneShot"),
                                 New DataColumn("Message"), New DataColumn("Addresses"), New DataColumn("Enabled"),
                                 New DataColumn("MailServer"), New DataColumn("Description"), New DataColumn("Type"),
                                 New DataColumn("BasicOptionType"), New DataColumn("OptionValue")})
        Return dtable
    End Function

#End Region


End Class
