' Models the visual states an element can take, and a list of them keyed by name. Each
' DisplayState holds a name, the tag and value it watches, display text, a write tag and value,
' color tags and a hide flag. StateFromWatchValue walks the list in order and returns the first
' state whose watch value matches an incoming value, or the shared UnknownState if none does. Both
' classes persist through a flat text form: a state saves as comma-separated key=value pairs, the
' list wraps each state in square brackets, and Load reverses both steps. Clone in both classes is
' a round trip through that text form.
Option Explicit On
Option Infer On


Imports System.Text

''' <summary>
''' List order matters: it decides which state wins in StateFromWatchValue and in name lookups when
''' names repeat.
''' </summary>
Public Class DisplayStateCollection
    Inherits List(Of DisplayState)
    Implements ICloneable

    ''' <summary>
    ''' Looks a state up by StateName. A null or absent name yields Nothing, and with duplicate
    ''' names only the first match is read or replaced. The setter does nothing for an unknown name,
    ''' so it can never add a state.
    ''' </summary>
    Default Public Overloads Property Item(ByVal name As String) As DisplayState
        Get
            If name Is Nothing Then
                Return Nothing
            End If

            If Not Contains(name) Then
                Return Nothing
            End If

            Return Me.FirstOrDefault(Function(d) d.StateName = name)
        End Get
        Set(ByVal value As DisplayState)
            If name Is Nothing Then
                Return
            End If

            If Not Contains(name) Then
                Return
            End If

            ' FirstOrDefault returns the stored instance, so IndexOf finds its slot by reference
            ' even though DisplayState.Equals is shadowed rather than overridden.
            MyBase.Item(Me.IndexOf(Me.FirstOrDefault(Function(d) d.StateName = name))) = value
        End Set
    End Property

    ''' <summary>
    ''' Overloads the inherited Contains(DisplayState) with a name test that uses case-sensitive
    ''' string equality.
    ''' </summary>
    Public Function Contains(ByVal s As String) As Boolean
        Return Me.Any(Function(d) d.StateName = s)
    End Function

    ''' <summary>
    ''' Returns the first state, in list order, that matches value, so earlier states take
    ''' precedence. An exception inside one state's test, such as a Nothing WatchValue reaching
    ''' ToString, only skips that state.
    ''' </summary>
    Public Function StateFromWatchValue(value As Object) As DisplayState
        For Each state In Me
            Try
                ' Numeric watch values, and TRUE or FALSE in any case with spaces trimmed, are
                ' compared directly with value through late-bound equality. For example,
                ' WatchValue "5" matches an incoming 5.
                If IsNumeric(state.WatchValue) OrElse state.WatchValue.ToString.Trim.ToUpper.Equals("TRUE") OrElse state.WatchValue.Trim.ToString.ToUpper.Equals("FALSE") Then
                    'just equate them because the cast straight  to a double parse would fail
                    If state.WatchValue = value Then
                        Return state
                    End If
                Else
                    ' Any other watch value goes through RegularExpression.Parse with no context,
                    ' and the type of the result decides how it is used.
                    Dim parse = SeldaVex.RegularExpression.Parse(state.WatchValue, Nothing)

                    If TypeOf (parse) Is Boolean Then
                        ' A parse that evaluates to True selects this state whatever value is.
                        If CType(parse, Boolean) = True Then
                            Return state
                        End If
                    ElseIf IsNumeric(parse) Then
                        If state.WatchValue = value Then
                            Return state
                        End If
                    ElseIf parse Is Nothing Then
                        ' When the parse yields Nothing, the value and the watch text are joined
                        ' as "LITERAL::", then value, a space and the watch text. The state
                        ' matches only if that expression evaluates to True, so a Nothing value
                        ' never matches here.
                        If Not value Is Nothing Then
                            Dim comparison = SeldaVex.RegularExpression.Parse(String.Format("LITERAL::{0} {1}", value, state.WatchValue), Nothing)

                            If TypeOf (comparison) Is Boolean Then
                                If CType(comparison, Boolean) = True Then
                                    Return state
                                End If
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception

            End Try

        Next

        ' This is one shared instance: every caller without a match gets the same object, so a
        ' change made to it is seen by all of them.
        Return DisplayState.UnknownState
    End Function

    ''' <summary>
    ''' Wraps each state's text in square brackets, so two states give
    ''' "[StateName=A,...][StateName=B,...]", which Load splits on those brackets.
    ''' </summary>
    Public Function Save() As String
        Dim sb = New StringBuilder
        For Each dState In Me
            sb.Append("[")
            sb.Append(dState.Save())
            sb.Append("]")
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clears the list first, so it ends up holding only the parsed states. Fields that Save writes
    ''' raw (StateName, WriteValue and the color tags) must not contain brackets, or one state would
    ''' be split into several.
    ''' </summary>
    Public Sub Load(ByVal loadstring As String)
        Me.Clear()

        For Each nextstate In loadstring.Split(New Char() {"["c, "]"c}, StringSplitOptions.RemoveEmptyEntries)
            Me.Add(DisplayState.Load(nextstate))
        Next
    End Sub

    ''' <summary>
    ''' Copies through the text form, so the clone holds new DisplayState objects rather than the
    ''' original instances.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim result = New DisplayStateCollection
        result.Load(Save)
        Return result
    End Function

End Class

''' <summary>
''' Holds one state's settings as plain fields. The color properties turn their tags into colors
''' through TagHandler on every read.
''' </summary>
Public Class DisplayState
    Implements ICloneable

#Region "Local Variables"
    ''' <summary>
    ''' Fields start as empty strings, and any field missing from a saved string keeps that default
    ''' after Load.
    ''' </summary>
    Private sName As String = ""
    Private sWatchTag As String = ""
    Private sWatchValue As String = ""
    Private sDisplayText As String = ""
    Private sWriteTag As String = ""
    Private sWriteValue As String = ""
    Private sBackgroundTag As String = ""
    Private sForegroundTag As String = ""
    Private sHidesElement As Boolean = False
#End Region

#Region "Members"
    Public Property HidesElement() As Boolean
        Get
            Return sHidesElement
        End Get
        Set(ByVal value As Boolean)
            sHidesElement = value
        End Set
    End Property

    Public Property StateName() As String
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property

    Public Property WatchTag() As String
        Get
            Return sWatchTag
        End Get
        Set(ByVal value As String)
            sWatchTag = value
        End Set
    End Property

    Public Property WatchValue() As String
        Get
            Return sWatchValue
        End Get
        Set(ByVal value As String)
            sWatchValue = value
        End Set
    End Property

    Public Property DisplayText() As String
        Get
            Return sDisplayText
        End Get
        Set(ByVal value As String)
            sDisplayText = value
        End Set
    End Property

    Public Property WriteTag() As String
        Get
            Return sWriteTag
        End Get
        Set(ByVal value As String)
            sWriteTag = value
        End Set
    End Property

    Public Property WriteValue() As String
        Get
            Return sWriteValue
        End Get
        Set(ByVal value As String)
            sWriteValue = value
        End Set
    End Property

    Public Property BackgroundTag() As String
        Get
            Return sBackgroundTag
        End Get
        Set(ByVal value As String)
            sBackgroundTag = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves BackgroundTag through TagHandler on each read, and falls back to the inactive
    ''' background color when the result is the empty Color. The setter stores the color as its
    ''' decimal ARGB integer, so Color.Red becomes "-65536".
    ''' </summary>
    Public Property Background() As System.Drawing.Color
        Get
            Dim result = TagHandler.GetInstance().ColorFromTag(BackgroundTag)
            If result = Nothing Then
                result = TagHandler.GetInstance().InactiveBackgroundColor
            End If

            Return result
        End Get
        Set(ByVal value As System.Drawing.Color)
            BackgroundTag = value.ToArgb().ToString()
        End Set
    End Property

    Public Property ForegroundTag() As String
        Get
            Return sForegroundTag
        End Get
        Set(ByVal value As String)
            sForegroundTag = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same scheme as Background, falling back to the inactive foreground color.
    ''' </summary>
    Public Property Foreground() As System.Drawing.Color
        Get
            Dim result = TagHandler.GetInstance().ColorFromTag(ForegroundTag)
            If result = Nothing Then
                result = TagHandler.GetInstance().InactiveForegroundColor
            End If

            Return result
        End Get
        Set(ByVal value As System.Drawing.Color)
            ForegroundTag = value.ToArgb().ToString()
        End Set
    End Property

    ''' <summary>
    ''' StateFromWatchValue returns this when nothing matches. Its color tags are Nothing and it
    ''' does not hide the element. StyleManager.GetChildStyle maps the child name UnknownState
    ''' straight to the parent style.
    ''' </summary>
    Public Shared UnknownState As New DisplayState("UnknownState", "nothing", "nothing", "UnknownState", "nothing", "nothing", Nothing, Nothing, False)

#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Arguments are assigned in order. tforegroundcolor feeds ForegroundTag, so it expects a tag
    ''' string rather than a Color.
    ''' </summary>
    Public Sub New(ByVal tname As String, ByVal twatchtag As String, ByVal twatchvalue As String, ByVal tdisplaytext As String, ByVal twritetag As String, ByVal twritevalue As String, ByVal tbackgroundtag As String, ByVal tforegroundcolor As String, ByVal hidesElement As Boolean)

        StateName = tname
        WatchTag = twatchtag
        WatchValue = twatchvalue
        DisplayText = tdisplaytext
        WriteTag = twritetag
        WriteValue = twritevalue
        BackgroundTag = tbackgroundtag
        ForegroundTag = tforegroundcolor
        Me.HidesElement = hidesElement
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns a string that is used to save and load the display state instanceinto a flat text file.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Save() As String
        ' Pairs are written as key=value and separated by commas. WatchTag, WatchValue,
        ' DisplayText and WriteTag go through EncodeForSaving; the other fields are written raw,
        ' so they must not contain commas or Load would cut them short.
        Dim savestring = New StringBuilder
        savestring.Append("StateName=" & StateName & ",")
        savestring.Append("WatchTag=" & RegularExpression.EncodeForSaving(WatchTag) & ",")
        savestring.Append("WatchValue=" & RegularExpression.EncodeForSaving(WatchValue) & ",")
        savestring.Append("DisplayText=" & RegularExpression.EncodeForSaving(DisplayText) & ",")
        savestring.Append("WriteTag=" & RegularExpression.EncodeForSaving(WriteTag) & ",")
        savestring.Append("WriteValue=" & WriteValue & ",")
        savestring.Append("BackgroundTag=" & BackgroundTag & ",")
        savestring.Append("ForegroundTag=" & ForegroundTag & ",")
        ' Boolean.ToString writes True or False, which Boolean.Parse in Load reads back.
        savestring.Append("HidesElement=" & HidesElement.ToString())

        Return savestring.ToString()
    End Function

    ''' <summary>
    ''' Returns a display state instance from a string that was serialized.
    ''' </summary>
    ''' <param name="savestring"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal savestring As String) As DisplayState
        ' Starts from a default state, so keys absent from savestring leave empty strings and
        ' False.
        Dim newDisplayState As New DisplayState

        ' Splits the text into pairs, then splits each pair at its first '=' only, so a value may
        ' itself contain '='. Pieces with no '=' are skipped.
        Dim kvps = savestring.Split(","c)
        For index As Integer = 0 To kvps.Length - 1
            Dim kvp = kvps(index)
            If kvp.Contains("=") Then
                Dim key = kvp.Split(New Char() {"="c}, 2)(0)
                Dim value = kvp.Split(New Char() {"="c}, 2)(1).Trim

                ' Keys match case-insensitively and unknown keys are ignored. Only the four fields
                ' that Save encodes are decoded here, mirroring Save.
                Select Case key.ToUpper
                    Case "STATENAME"
                        newDisplayState.StateName = value
                    Case "WATCHTAG"
                        newDisplayState.WatchTag = RegularExpression.DecodeFromSave(value)
                    Case "WATCHVALUE"
                        newDisplayState.WatchValue = RegularExpression.DecodeFromSave(value)
                    Case "DISPLAYTEXT"
                        newDisplayState.DisplayText = RegularExpression.DecodeFromSave(value)
                    Case "WRITETAG"
                        newDisplayState.WriteTag = RegularExpression.DecodeFromSave(value)
                    Case "WRITEVALUE"
                        newDisplayState.WriteValue = value
                    Case "BACKGROUNDTAG"
                        newDisplayState.BackgroundTag = value
                    Case "FOREGROUNDTAG"
                        newDisplayState.ForegroundTag = value
                    Case "HIDESELEMENT"
                        ' Boolean.Parse throws on anything other than True or False, and that
                        ' exception propagates out of Load.
                        newDisplayState.HidesElement = Boolean.Parse(value)
                End Select
            End If
        Next

        Return newDisplayState
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Copies through the text form, so the clone shares no reference with the original.
        Return Load(Save)
    End Function

    ''' <summary>
    ''' Compares all nine fields with VB string equality, under which Nothing and an empty string
    ''' count as equal. Because it shadows rather than overrides Object.Equals, only calls through a
    ''' DisplayState-typed reference reach it.
    ''' </summary>
    Public Shadows Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = True

        If Not TypeOf obj Is DisplayState Then
            result = False
        Else
            Dim state = CType(obj, DisplayState)

            If Not state.sName = sName Then
                result = False
            ElseIf Not state.sWatchTag = sWatchTag Then
                result = False
            ElseIf Not state.sWatchValue = sWatchValue Then
                result = False
            ElseIf Not state.sDisplayText = sDisplayText Then
                result = False
            ElseIf Not state.sWriteTag = sWriteTag Then
                result = False
            ElseIf Not state.sWriteValue = sWriteValue Then
                result = False
            ElseIf Not state.sBackgroundTag = sBackgroundTag Then
                result = False
            ElseIf Not state.sForegroundTag = sForegroundTag Then
                result = False
            ElseIf Not state.sHidesElement = sHidesElement Then
                result = False
            End If
        End If

        Return result
    End Function
#End Region
End Class
