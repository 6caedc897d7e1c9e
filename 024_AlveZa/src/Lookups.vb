''' <summary>
''' One state of a lookup list: a value with its display text, Spanish text and colours, from an
''' ITEM or UNKNOWNSTATE row of IDLookups.xml.
''' </summary>
<Serializable>
Public Class LookupState
    ''' <summary>
    ''' Interface language, numbered as the CurrentLanguage setting (1 English, 2 Spanish).
    ''' </summary>
    Public Shared Property LanguageIndex As Integer = 1

    Public Property Value As Decimal
    Public Property Display As String
    Public Property Spanish As String
    Public Property ForeColor As Color
    Public Property BackColor As Color

    Public Sub New(ByVal value As Decimal, ByVal display As String, ByVal foreColor As Color, ByVal backColor As Color, Optional ByVal spanish As String = "")
        Me.Value = value
        Me.Display = display
        Me.ForeColor = foreColor
        Me.BackColor = backColor
        Me.Spanish = spanish
    End Sub

    Public Sub New(ByVal dr As DataRow)
        Me.New(If(dr.Table.Columns.Contains("value"), CDec(dr("value")), 0D), CStr(dr("display")),
               Color.FromArgb(CInt(dr("forecolor"))), Color.FromArgb(CInt(dr("backcolor"))), dr("spanish").ToString)
    End Sub

    ''' <summary>
    ''' The text in the current language; the display text when there is none.
    ''' </summary>
    Public ReadOnly Property BaseText As String
        Get
            If LanguageIndex = 2 AndAlso Not String.IsNullOrEmpty(Spanish) Then Return Spanish
            Return Display
        End Get
    End Property
End Class

''' <summary>
''' Where a lookup list applies (for example "TABLE::Output::FIELD::CompletionCode"), with the
''' fields that fill its %1 and %2.
''' </summary>
<Serializable>
Public Class LookupSource
    Public Property Source As String
    Public Property Paramemter1 As String
    Public Property Paramemter2 As String

    Public Sub New(ByVal path As String, ByVal parameter1 As String, ByVal parameter2 As String)
        Source = path
        Paramemter1 = parameter1
        Paramemter2 = parameter2
    End Sub
End Class

<Serializable>
Public Class LookupSourceCollection
    Inherits List(Of LookupSource)
End Class

''' <summary>
''' One LOOKUPLIST of IDLookups.xml: its states, its unknown state and the sources it serves.
''' </summary>
<Serializable>
Public Class LookupList
    Public Property Description As String
    Public Property LookupStates As New List(Of LookupState)
    Public Property UnknownState As LookupState
    Public Property Sources As LookupSourceCollection

    Public Sub New(ByVal drStates() As DataRow, ByVal drItems() As DataRow, ByVal lsSources As LookupSourceCollection, ByVal sDescription As String)
        Description = sDescription
        Sources = lsSources
        If drStates.Length > 0 Then UnknownState = New LookupState(drStates(0))
        For Each dr As DataRow In drItems
            LookupStates.Add(New LookupState(dr))
        Next
    End Sub

    ''' <summary>
    ''' The state holding this value, or the unknown state.
    ''' </summary>
    Public ReadOnly Property CurrentState(ByVal dValue As Decimal) As LookupState
        Get
            Return If(LookupStates.FirstOrDefault(Function(s) s.Value = dValue), UnknownState)
        End Get
    End Property
End Class

<Serializable>
Public Class LookupListCollection
    Inherits System.Collections.ObjectModel.Collection(Of LookupList)

    ''' <summary>
    ''' The list serving this source path (compared without case), or Nothing.
    ''' </summary>
    Public ReadOnly Property LookupListFor(ByVal sSource As String) As LookupList
        Get
            Return Me.FirstOrDefault(Function(l) l.Sources.Any(Function(s) String.Equals(s.Source, sSource, StringComparison.OrdinalIgnoreCase)))
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal sSource As String) As LookupList
        Get
            Return LookupListFor(sSource)
        End Get
    End Property

    Public Function LookupSource(ByVal sSource As String) As Global.AlveZa.LookupSource
        Return Me.SelectMany(Function(l) l.Sources).FirstOrDefault(Function(s) String.Equals(s.Source, sSource, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function LookupValue(ByVal sSource As String, ByVal value As Decimal) As LookupState
        Dim ll As LookupList = LookupListFor(sSource)
        Return If(ll Is Nothing, Nothing, ll.CurrentState(value))
    End Function
End Class

''' <summary>
''' A named foreground/background pair from LookupColor.xml.
''' </summary>
<Serializable>
Public Class LookupColor
    Public Property Name As String
    Public Property ForegroundColor As Color
    Public Property BackgroundColor As Color

    Public Sub New(ByVal sName As String, ByVal clrFore As Color, ByVal clrBack As Color)
        Name = sName
        ForegroundColor = clrFore
        BackgroundColor = clrBack
    End Sub

    Public Sub New(ByVal dr As DataRow)
        Me.New(CStr(dr("Name")), Color.FromArgb(CInt(dr("Foreground"))), Color.FromArgb(CInt(dr("Background"))))
    End Sub
End Class

<Serializable>
Public Class LookupColorCollection
    Inherits List(Of LookupColor)

    Public ReadOnly Property Items As LookupColor()
        Get
            Return Me.ToArray
        End Get
    End Property
End Class
