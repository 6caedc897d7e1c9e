' Evaluates a small formula language embedded in display text, where each insert sits between a
' pair of "%%" markers and may end in "|format" for String.Format. ParseDisplayText and
' ParseInserts cut the text apart and hand each insert to Parse; ParseDisplayText first tries a
' tag lookup through the shared TagHandler.getInstance. Parse picks one branch by the first "(" or
' operator character it meets. A call NAME(args) goes to parseFunc, whose run helpers split their
' arguments with splitFunctionArgs and pass each back to Parse, so formulas nest. Text with "::"
' is read by parseVal as keyword::value pairs, bare numbers become Double, and Tag results are
' unwrapped to their Value before comparison or arithmetic.
Imports System.Text

Module RegularExpression

    ''' <summary>
    ''' Walks the text marker by marker, copying plain text and replacing each "%%insert%%" with the
    ''' value Parse gives for it, with no tag lookup first. Trace for "A %%X%% B": i is 2, "A " is
    ''' copied, the rest becomes "X%% B", j is 1, the insert is "X" and the loop goes on with " B".
    ''' An opening "%%" needs a closing one, since j is used as a Mid length.
    ''' </summary>
    Function ParseInserts(sBaseText As String) As String
        Dim sbOutput As New StringBuilder("")
        Dim iSearchLoc As Integer = 1
        Dim j As Integer
        while sBaseText.Length <> 0
            Dim i As Integer = sBaseText.IndexOf("%%")
            If i = -1 then
                sbOutput.Append(sBaseText)
                sBaseText = ""
            Else
                ' Mid is 1-based and iSearchLoc stays 1, so this copies the i characters before
                ' the marker; start i + 3 on the next line skips both "%" signs.
                sbOutput.Append(Mid(sBaseText,iSearchLoc,i - iSearchLoc + 1))
                sBaseText = Mid(sBaseText,i + 3, sBaseText.Length - i - 2)
                j = sBaseText.IndexOf("%%")
                Dim sTemp As String = Mid(sBaseText,1,j)
                Dim sFormat As String = "{0}"
                ' Only the piece after the first "|" is used, so "%%X|N2%%" formats with "{0:N2}";
                ' any later "|" pieces are dropped.
                If sTemp.contains("|") Then
                    Dim sSplit() As String = sTemp.Split("|"c)
                    sTemp = sSplit(0)
                    sFormat = "{0:" & sSplit(1) & "}"
                End If
                sBaseText = Mid(sBaseText,j + 3, sBaseText.Length - j -2)
                ' An insert Parse cannot resolve gives Nothing, so t is Nothing, no Case matches
                ' and the insert disappears from the output.
                Dim o As Object = Parse(sTemp, Nothing)
                Dim t As Type = If(o Is Nothing, Nothing, o.GetType)
                select case t
                    ' A Tag's Value is appended as it is; the format after "|" is not applied to
                    ' it.
                    Case GetType(AlveZa.Components.Tags.Tag)
                        sbOutput.Append(DirectCast(o,AlveZa.Components.Tags.Tag).Value)
                    Case GetType(String)
                        sbOutput.Append(String.Format(sFormat, DirectCast(o,String).ToString))
                    Case GetType(Integer), GetType(Long), GetType(Single), GetType(Double), GetType(Decimal), GetType(Date)
                        sbOutput.Append(String.Format(sFormat, o))
                    Case GetType(Boolean)
                        ' Should never happen. Done for safety and completeness.
                        sbOutput.Append(o.ToString)
                End Select

            End If
        End While
        Return sbOutput.ToString
    End Function


    ''' <summary>
    ''' EG : 
    ''' displaystring: "Hello, I am %%USER.LOGINID%%, calling from @ %%NOW%%"
    ''' returns "Hello, I am &lt;login id&gt;, calling from @ 3/22/2018"
    ''' </summary>
    ''' <param name="displaystring"></param>
    ''' <returns></returns>
    Function ParseDisplayText(displaystring As String) As String
        ' Nothing input gives the text "Nothing", not an empty string, and text without markers
        ' comes back unchanged.
        If displaystring Is Nothing Then Return "Nothing"
        If Not displaystring.Contains("%%") Then
            Return displaystring
        End If
        Dim builder As StringBuilder  =New StringBuilder()
        ' Splitting on "%%" puts inserts at odd indices: "Hi %%A%% x" gives "Hi ", "A", " x". With
        ' an unpaired final marker the last piece still lands at an odd index and is treated as an
        ' insert.
        Dim parts() As String = displaystring.Split(New String() {"%%"}, StringSplitOptions.None)
        For i As Integer = 0 To parts.Length - 1
            If (i And 1) <> 0 Then
                Dim tag As String = parts(i)
                Dim format As String = "{0}"
                ' Because "|" marks the format here, an insert cannot use the "|" Or operator of
                ' parseExp; OR(...) avoids the clash.
                If tag.Contains("|") Then
                    ' Split the tag path and format
                    Dim opts() As String = tag.Split("|"c)
                    tag = opts(0)
                    format = "{0:" & opts(1) & "}"
                End If
                ' Handle if the tag exists
                If TagHandler.getInstance.TagExists(tag) Then
                    Dim val = TagHandler.getInstance.GetValueForTag(tag)
                    ' A format that does not fit the value throws, and the raw value is appended
                    ' instead of failing the whole text.
                    Try
                        builder.Append(String.Format(format, val))
                    Catch ex As Exception
                        builder.Append(val)
                    End Try
                    ' Handle if the tag is a function
                Else If Parse(tag, Nothing) IsNot Nothing Then
                    Dim val = Parse(tag, Nothing)
                    Try
                        builder.Append(String.Format(format, val))
                    Catch ex As Exception
                        builder.Append(val)
                    End Try
                    ' The tag was not found
                Else
                    ' Unresolved inserts stay visible in the output, wrapped as
                    ' "<NotFound>name</>".
                    builder.Append("<NotFound>" & tag & "</>")
                End If
            Else
                builder.Append(parts(i))
            End If
        Next
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Isolates the tag inserts from a string
    ''' </summary>
    ''' <param name="displaystring"></param>
    ''' <returns></returns>
    Function ParseDisplayTextTags(displaystring As String) As List(Of String)
        ' Returns insert names in order of appearance with any "|format" removed, using the same
        ' odd-index rule as ParseDisplayText; duplicates are kept and Nothing gives an empty list.
        Dim list As New List(Of String)
        If displaystring Is Nothing Then Return list
        Dim parts() As String = displaystring.Split(New String() {"%%"}, StringSplitOptions.None)
        For i As Integer = 0 To parts.Length - 1
            If (i And 1) <> 0 Then
                Dim tag As String = parts(i)
                If tag.Contains("|") Then
                    Dim opts() As String = tag.Split("|"c)
                    tag = opts(0)
                End If
                list.Add(tag)
            End If
        Next
        Return list
    End Function

    Function FuncParse(str As String) As Object
        Return Parse(str)
    End Function

    ''' <summary>
    ''' Returns the value of a formula, or objDefault when nothing applies. Scanning stops at the
    ''' first "(" or operator character, so that character alone picks the branch: in "A=ADD(1,2)"
    ''' the "=" comes first and parseExp handles the whole text. A bare word or quoted string is no
    ''' literal and yields objDefault; literals are written "LITERAL::text".
    ''' </summary>
    Function Parse(str As String, Optional objDefault As Object = nothing) As Object
        'Exit if the string is Nothing
        If str is Nothing Then Return objDefault
        Dim ret As Object = nothing
        Dim functionName As String = ""
        dim bParsed As Boolean = False
        ' Characters before the first special one build functionName; ":" is not special, so
        ' "TAG::x" reaches the "::" check below untouched.
        For index As Integer = 0 To str.Length - 1
            Dim c As Char = str(index)
            Select Case c
                Case "("c
                    ' Takes the text between the first "(" and the last ")", so nested calls stay
                    ' inside: "ADD(1,MULTI(2,3))" gives "1,MULTI(2,3)". A ")" must follow the "("
                    ' or the computed length goes negative.
                    Dim funArgs As String = str.Substring(str.IndexOf("(")+1,str.Length - str.IndexOf("(") - (str.Length - str.LastIndexOf(")")) - 1)
                    Dim RunningResult = parseFunc(functionName,funArgs)
                    'Concat any string after the function argument close for literals
                    If (functionName.Length + funArgs.Length + 2 < str.Length) Then
                        If TypeOf RunningResult Is AlveZa.Components.Tags.Tag Then
                            RunningResult = RunningResult.value
                        Else
                            RunningResult = RunningResult
                        End If
                        bParsed = True
                        Return Parse(String.Format("LITERAL::{0}{1}", RunningResult, str.Substring(functionName.Length + funArgs.Length + 2)))
                    Else
                        bParsed = True
                        return RunningResult
                    End If
                ' "!" before any other operator sends the whole text to parseNot, so "A!=B"
                ' returns Nothing rather than an inequality; parseExp uses "<>" for that.
                Case "!"c
                    ret = parseNot(str)
                    Exit For
                ' Each comparison and logic character hands the whole string to parseExp, which
                ' finds the operator itself.
                Case "="c
                    ret = parseExp(str)
                    Exit For
                Case "<"c
                    ret = parseExp(str)
                    Exit For
                Case ">"c
                    ret = parseExp(str)
                    Exit For
                Case "&"c
                    ret = parseExp(str)
                    Exit For
                Case "|"c
                    ret = parseExp(str)
                    Exit For
                Case "^"c
                    ret = parseExp(str)
                    Exit For
                Case Else
                    functionName &= str(index)
            End Select
        Next

        'Clause for string compares "Hello"="World"
        If ret Is Nothing Then

            'ensure :: only triggers on tidy values
            If Not bParsed AndAlso str.Contains("::") Then
                ret = parseVal(str)
            End If

            'ensure numeric valued values never trigger to allow literal "1" values
            If IsNumeric(str) Then
                ret = CDbl(str)
            End If
        End If
        'Assign a default value
        If ret Is Nothing Then
            ret = objDefault
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Dispatches by upper-cased name, so "add(1,2)" works; unknown names, including one with a
    ''' space before "(", give Nothing. Each helper gets raw argument text and parses it itself, and
    ''' ISTRUE returns its Boolean directly.
    ''' </summary>
    Function parseFunc(funName As String, S0 As String) As Object
        Dim ret As Object  = nothing
        funName = funName.ToUpper
        Dim fArgs() As String = splitFunctionArgs(S0)

        Select Case funName
            Case "IIF"
                ret = runIIF(fArgs)
            Case "ADD","SUB","MULTI","DIV","MOD"
                ret = runMath(funName, fArgs)
            Case "FLOOR","CEILING","ABS"
                ret = runMathUnary(funName, fArgs)
            Case "CONCAT","LEFT","RIGHT","MID","INDEXOF"
                ret = runString(funName,fArgs)
            Case "AND","OR","XOR"
                ret = runLogic(funName,fArgs)
            Case "IN"
                ret = runIn(fArgs)
            Case "EQUAL","EQUALS","GREATERTHAN","LESSTHAN","NOTEQUAL","NOTEQUALS","GREATERTHANOREQUAL","GREATERTHANOREQUALS","LESSTHANOREQUAL","LESSTHANOREQUALS"
                ret = runExp(funName,fArgs)
            Case "FORMAT"
                ret = runFormat(fArgs)
            Case "ISTRUE"
                Return RunTruthCheck(fArgs)
            Case Else
                ret = Nothing
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Treats one argument as true when its upper-cased text is "-1", "1" or "TRUE". Parse turns
    ''' "1.0" into the Double 1 whose text is "1", so it counts as true; Boolean True gives "TRUE".
    ''' Tag and CalveVelItem are judged by their Value, and Nothing gives False.
    ''' </summary>
    Function RunTruthCheck( args() as String) As Boolean
        Dim [single] As Object = Parse(args(0))
        If IsNothing([single]) Then
            return False
        End If
        Dim comp As Object
        Select Case [single].GetType
            Case GetType(AlveZa.CalveVelItem)
                comp  = DirectCast( [single], AlveZa.CalveVelItem ).Value.ToString.ToUpper
            Case GetType(AlveZa.Components.Tags.Tag)
                comp = DirectCast( [single], AlveZa.Components.Tags.Tag ).Value.ToString.ToUpper
            Case Else
                comp = [single].ToString.ToUpper
        End Select
        return comp IsNot Nothing AndAlso
               ( comp = "-1" OrElse
                comp = "1" OrElse
                comp = "TRUE" )
    End Function


    ''' <summary>
    ''' Compares two parsed arguments and returns a Boolean, or Nothing when either side is Nothing.
    ''' </summary>
    Function runExp(exp As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim left As Object = Parse(sArgs(0))
        Dim right As Object = Parse(sArgs(1))
        If left is nothing Then Return result
        If right is nothing Then Return result
        ' Tags are unwrapped to Value and Booleans become "True"/"False" text so
        ' CheckBooleansForVB6Notation can spot them; the second pair of checks catches a Tag whose
        ' Value was itself Boolean.
        Select Case left.GetType
            Case GetType(AlveZa.Components.Tags.Tag)
                left = DirectCast(left,AlveZa.Components.Tags.Tag).Value
            Case GetType(Boolean)
                left = left.ToString
        End Select
        Select Case right.GetType
            Case GetType(AlveZa.Components.Tags.Tag)
                right = DirectCast(right,AlveZa.Components.Tags.Tag).Value
            Case GetType(Boolean)
                right = right.ToString
        End Select
        If left.GetType is GetType(Boolean) Then
            left = left.ToString
        End If
        If right.GetType is GetType(Boolean) Then
            right = right.ToString
        End If
        ' A side whose text parses as Double becomes Double, so a Tag value "5" and a literal 5
        ' compare as numbers.
        Dim leftNumber As Double = Double.MinValue
        If Double.TryParse(left, leftNumber) Then left = leftNumber
        Dim rightNumber As Double = Double.MinValue
        If Double.TryParse(right, rightNumber) Then right = rightNumber

        Try
        Select case exp.ToUpper.trim
            ' Equals needs matching types, so a String against a Double is never equal; hence the
            ' conversions before it. Example: left "True" and right 1.0 both become True and
            ' EQUALS returns True.
            Case "EQUALS", "EQUAL"
                'If the types are boolean, run a special check to set a vb6 style boolean notation to comply with CompareObjectEqual
                CheckBooleansForVB6Notation(left,right)
                result = left.Equals(right)
            Case "LESSTHAN"
                result = left < right
            Case "LESSTHANOREQUAL", "LESSTHANOREQUALS"
                result = left <= right
            Case "GREATERTHAN"
                result = left > right
            Case "GREATERTHANOREQUAL", "GREATERTHANOREQUALS"
                result = left >= right
            Case "NOTEQUAL", "NOTEQUALS"
                CheckBooleansForVB6Notation(left,right)
                result = Not (left.Equals(right))
            Case "AND"
                result = left And right
            Case "OR"
                result = left Or right
            Case "XOR"
                result = left Xor right
        End Select
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Converts both parsed sides with CBool; if a conversion throws, that side keeps its parsed
    ''' value and And, Or or Xor runs late-bound on what is left. Parse gives 1.0 for "1" and 0.0
    ''' for "0", which CBool turns into True and False.
    ''' </summary>
    Function runLogic(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim left As Object = Parse(sArgs(0))
        Dim right As Object = Parse(sArgs(1))
        Try
           left = CBool(left)
           right = CBool(right)
        Catch ex As Exception
        End Try
        Select case op 
            Case "AND"
                result = left And right
            Case "OR"
                result = left Or right
            Case "XOR"
                result = left Xor right
        End Select

        Return result
    End Function

    ''' <summary>
    ''' The format argument is parsed too, so a plain "N2" parses to Nothing and yields "{0:}";
    ''' write it as "LITERAL::N2". Numeric text from a literal or a Tag's Value becomes Double first
    ''' so numeric formats apply: FORMAT(LITERAL::3,LITERAL::0.00) gives "3.00" with the current
    ''' culture's separator. A comma in the format text splits it into extra arguments.
    ''' </summary>
    Function runFormat(sArgs() As String) As String
        Dim value As Object = Parse(sArgs(0))
        Dim formatText As Object = Parse(sArgs(1))

        Try
            If TypeOf value Is String AndAlso IsNumeric(value)
                value = Convert.ToDouble(value)
            ElseIf TypeOf value Is AlveZa.Components.Tags.Tag AndAlso IsNumeric(value.Value)
                value = Convert.ToDouble(value.Value)
            End If
        Catch
        End Try

        Return [String].Format("{0:" & formatText & "}", value)
    End Function


    ''' <summary>
    ''' True when the first argument's text equals the text of any later argument; comparison is by
    ''' ToString, so IN(LITERAL::5,5) matches the Double 5. With no candidates the result is False.
    ''' A bare number as first argument parses to Double and raises NotImplementedException.
    ''' </summary>
    Function runIn(sArgs() As String) As Object
        Dim bRet As Boolean = False
        Dim value As Object = Parse(sArgs(0))
        For i As Integer = 1 To sArgs.Length - 1
            If TypeOf value Is AlveZa.Components.Tags.Tag Then
                Dim oCand As Object = Parse(sArgs(i))
                If oCand Is Nothing OrElse DirectCast(value,AlveZa.Components.Tags.Tag).Value.ToString <> oCand.ToString Then Continue For
                bRet = True
                Exit For
            ElseIf TypeOf value Is String Then
                Dim oCand As Object = Parse(sArgs(i))
                If oCand Is Nothing OrElse value.ToString <> oCand.ToString Then Continue For
                bRet = True
                Exit For
            Else
                Throw new System.NotImplementedException("Must implement type " & value.GetType.ToString & "to 'IN' formula parsing.")
            End If

        Next
        Return bRet
    End Function

    ''' <summary>
    ''' Parses both arguments, unwraps Tags and needs both to read as Double, otherwise returns
    ''' Nothing; at least two arguments are required.
    ''' </summary>
    Function runMath(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim left As Object = Parse(sArgs(0))
        Dim right As Object = Parse(sArgs(1))
        If left Is Nothing OrElse right Is Nothing Then return result
        If TypeOf left Is AlveZa.Components.Tags.Tag Then left = DirectCast(left,AlveZa.Components.Tags.Tag).Value
        If TypeOf right Is AlveZa.Components.Tags.Tag Then right = DirectCast(right,AlveZa.Components.Tags.Tag).Value
        Dim leftNumber As Double
        If Not Double.TryParse(left,leftNumber) Then return result
        left = leftNumber
        Dim rightNumber As Double
        If Not Double.TryParse(right, rightNumber) Then return result
        right = rightNumber

        Try
            Select Case op
                Case "ADD"
                    result = left + right
                Case "SUB"
                    result = left - right
                Case "MULTI"
                    result = left * right
                Case "DIV"
                    ' DIV returns 0 when either side is 0, so DIV(5,0) and DIV(0,5) both give 0
                    ' rather than Infinity or NaN.
                    If left = 0 Or right = 0 Then
                        result = 0
                    Else
                        result = left / right
                    End If
                Case "FLOOR"
                    result = Math.Floor(left)
                Case "CEILING"
                    result = Math.Ceiling(left)
                Case "MOD"
                    result = left Mod right
                Case "ABS"
                    result = Math.Abs(left)
            End Select
        Catch
            result = Nothing
        End Try

        Return result
    End Function

    ''' <summary>
    ''' One-argument counterpart of runMath: FLOOR(-2.5) gives -3, CEILING(-2.5) gives -2, ABS(-2.5)
    ''' gives 2.5, and a non-numeric operand gives Nothing.
    ''' </summary>
    Function runMathUnary(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim operand As Object = Parse(sArgs(0))
        If operand Is Nothing Then return result
        If TypeOf operand Is AlveZa.Components.Tags.Tag Then operand = DirectCast(operand,AlveZa.Components.Tags.Tag).Value
        Dim number As Double
        If Not Double.TryParse(operand,number) Then return result
        operand = number

        Try
            Select Case op
                Case "FLOOR"
                    result = Math.Floor(operand)
                Case "CEILING"
                    result = Math.Ceiling(operand)
                Case "ABS"
                    result = Math.Abs(operand)
            End Select
        Catch
            result = Nothing
        End Try

        Return result
    End Function

    Private Function runString(fun As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Select Case fun
            Case "CONCAT"
                Dim pgt As String = ""
                ' Each argument is parsed and appended; Nothing adds nothing and numbers appear as
                ' Double text, so CONCAT(LITERAL::a,1) gives "a1" while CONCAT(a,b) gives "".
                For Each s As String In sArgs
                    pgt &= Parse(s)
                Next
                Return pgt
            Case "LEFT"
                ' LEFT, RIGHT and MID use the VB string functions, so MID counts from 1:
                ' MID(LITERAL::Hello,2,3) gives "ell". Counts arrive as Double and are converted
                ' late-bound.
                Return Left(Parse(sArgs(0)), Parse(sArgs(1)))
            Case "RIGHT"
                Return Right(Parse(sArgs(0)), Parse(sArgs(1)))
            Case "MID"
                If sArgs.Length >= 3 Then
                    Return Mid(Parse(sArgs(0)), Parse(sArgs(1)), Parse(Sargs(2)))
                Else
                    Return Mid(Parse(sArgs(0)), Parse(sArgs(1)))
                End If
            Case "INDEXOF"
                ' INDEXOF is 0-based and -1 when absent: INDEXOF(LITERAL::Hello,LITERAL::l) gives
                ' 2.
                Return CStr(Parse(sArgs(0))).IndexOf(Parse(sArgs(1)))
        End Select
        Return result
    End Function

    Function parseExp(exp As String) As Object
        Dim result As Object = Nothing
        ' Splitting on all six operator characters and dropping empty pieces leaves the operands;
        ' text with an operator only at one end gives one piece and Nothing.
        Dim eSplit() As String  = exp.Split(New Char() {"<"c, "="c, ">"c, "&"c, "^"c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
        If eSplit.Length = 1 Then Return result
        Dim leftText As String = eSplit(0)
        Dim rightText As String = eSplit(eSplit.Length - 1)
        ' The operator is the trimmed text between the first and last operand: in "A <= 5" it is
        ' "<=". With three operands, as in "1<2<3", the middle operand becomes part of that text,
        ' no Case matches and Nothing is returned.
        Dim comp As String = exp.Substring(exp.IndexOf(leftText) + leftText.Length, exp.LastIndexOf(rightText) - exp.IndexOf(leftText) - leftText.Length).Trim()

        Dim left As Object = parse(leftText.Trim)
        Dim right As Object = parse(rightText.Trim)
        Dim leftNumber As Double = Double.MinValue
        If Double.TryParse(left, leftNumber) Then left = leftNumber
        Dim rightNumber As Double = Double.MinValue
        If Double.TryParse(right, rightNumber) Then right = rightNumber

        ' "=" and "<>" use VB late-bound comparison, unlike the Equals in runExp; "&", "|" and "^"
        ' do And, Or and Xor. Doubled forms such as "==" or "&&" match no Case and give Nothing.
        Select Case comp
            Case "="
                Return left = right
            Case "<"
                Return left < right
            Case "<="
                Return left <= right
            Case ">"
                Return left > right
            Case ">="
                Return left >= right
            Case "<>"
                Return left  <> right
            Case "&"
                Return left And right
            Case "|"
                Return left Or right
            Case "^"
                Return left Xor right
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Drops every "!" and negates only the first remaining piece: "!A=B" negates the Boolean from
    ''' "A=B" and "!!X" negates once. A non-Boolean operand, such as the Double from "!1", gives
    ''' Nothing.
    ''' </summary>
    Function parseNot(exp As String) As Object
        Dim sPlit() As String = exp.Split(New Char() {"!"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim operand As Object = Parse(sPlit(0))
        If TypeOf operand Is Boolean Then
            Return Not operand
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads "keyword::value" pairs from left to right, and each pair sees the result of the one
    ''' before in result. "TAGGROUP::G::TAG::T" finds the group and then the tag in it.
    ''' "SPECIAL::NOW::DATEFORMAT::HH:mm" formats the current time.
    ''' </summary>
    Function parseVal(val As String) As Object
        Dim result  = nothing
        ' Splitting on "::" leaves single colons inside values, so "HH:mm" survives; keywords are
        ' trimmed and upper-cased while values stay as written.
        Dim segments() As String = val.Split(new string(){"::"},StringSplitOptions.None)
        Dim i As Integer = 0
        
        While i < segments.Length
            Dim keyword As String = segments(i).ToUpper
            i+=1
            ' Every keyword needs a value segment, even TOUTC, e.g. a trailing "TOUTC::". An odd
            ' number of segments reads past the end of segments and throws IndexOutOfRangeException.
            Dim value As String = segments(i)
            i+=1
            ' Unknown keywords are skipped and leave result as it was.
            Select Case keyword.Trim
                Case "DATEFORMAT"
                    ' DATEFORMAT, TOUTC and TOLOCALTIME parse result back from its text, so they must
                    ' follow a pair that already set result to a date.
                    Dim parsedTime As DateTime = DateTime.Parse(CStr(result))
                    result = parsedTime.ToString(value)
                Case "TOUTC" 
                    Dim parsedTime As DateTime = DateTime.Parse(CStr(result))
                    result = parsedTime.ToUniversalTime
                Case "TOLOCALTIME"
                    Dim parsedTime As DateTime = DateTime.Parse(CStr(result))
                    result = parsedTime.ToLocalTime                    
                Case "LITERAL"
                    ' LITERAL replaces any earlier result, and its text cannot hold "::" since
                    ' that would start a new pair.
                    result = value
                Case "TAGGROUP"
                    ' TAGGROUP after any other pair resets result to Nothing, so it only works as the
                    ' first pair.
                    If result Is nothing Then
                        result = TagHandler.getInstance.Taglist.TagGroups(value)
                    Else
                        result = nothing
                    End If
                Case "TAG"
                    ' When result holds anything other than a TagGroup, such as a LITERAL string,
                    ' the DirectCast in the Else branch fails.
                    If result Is nothing Then
                        result = TagHandler.getInstance.GetValueForTag(value)
                    Else
                        ' With a group in result, the tag is looked up by its full
                        ' "TAGGROUP::group::TAG::name" path.
                        result = TagHandler.getInstance.GetValueForTag("TAGGROUP::" & DirectCast(result, AlveZa.Components.Tags.TagGroup).GroupName & "::TAG::" & value)
                    End If
                ' SPECIAL names are matched upper-cased and unknown names leave result unchanged;
                ' NOW gives a Date, NOW.TICKS a Long and NOW.SHORT date and time as text.
                Case "SPECIAL"
                    Select Case value.ToUpper
                        Case "NOW.TICKS"
                            result = Now.Ticks
                        Case "NOW.SHORT"
                            result = Now.ToShortDateString & " " & Now.ToShortTimeString
                        Case "NOW"
                            result = Now    
                        Case "COMPUTERNAME"
                            result  = Environment.MachineName
                        Case "CONFIGURATIONDATAPATH"
                    End Select
            End Select
        End While

        return result 
    End Function

    ''' <summary>
    ''' Only the chosen branch is parsed, so the other branch's formula never runs; the else branch
    ''' needs a third argument.
    ''' </summary>
    Function runIIF(sArgs() As String) As Object
        If Parse(sArgs(0)) = True Then
            Return Parse(sArgs(1))
        Else
            Return Parse(sArgs(2))
        End If
    End Function

    ''' <summary>
    ''' Splits on commas at parenthesis depth 0, so "ADD(1,2),3" gives "ADD(1,2)" and "3". Pieces
    ''' are not trimmed, and an empty input gives one empty piece.
    ''' </summary>
    Function splitFunctionArgs(s0 As String) As String()
        Dim ret As New List(Of String)
        Dim level As Integer = 0
        Dim toPush As New StringBuilder

        For Each c As Char In s0
            If c = "," And level = 0 Then
                ret.Add(toPush.ToString)
                toPush.Clear()
            ElseIf c = "(" Then
                toPush.Append(c)
                level += 1
            ElseIf c = ")" Then
                toPush.Append(c)
                level -= 1
            Else
                toPush.Append(c)
            End If
        Next
        ret.Add(toPush.ToString)

        Return ret.toArray
    End Function


    ''' <summary>
    ''' Swaps ",", "=", "[" and "]" for "&lt;0x..&gt;" placeholders so the result holds none of
    ''' those four characters; DecodeFromSave reverses it. Text already holding a placeholder such
    ''' as "&lt;0x2c&gt;" comes back from the round trip as the character instead.
    ''' </summary>
    Function EncodeForSaving(Original As String) As String
        EncodeForSaving = Original.Replace(",","<0x2c>").Replace("=","<0x3d>").Replace("[","<0x5b>").Replace("]","<0x5d>")
    End Function

    Function DecodeFromSave(Encoded As String) As String
        DecodeFromSave = Encoded.Replace("<0x2c>",",").Replace("<0x3d>","=").Replace("<0x5b>","[").Replace("<0x5d>","]")
    End Function

    ''' <summary>
    ''' Turns both ByRef arguments into Boolean when either side is the exact text "True" or
    ''' "False", as runExp makes from Booleans. Numeric 1 or -1, as Double or text, becomes True and
    ''' 0 becomes False, so "True" against Parse("1") compares equal. Other values pass through, and
    ''' the return value tells whether conversion ran.
    ''' </summary>
    Private Function CheckBooleansForVB6Notation(ByRef left As Object, ByRef right As Object) As boolean
        Dim bSuccess As Boolean = False
        If (left.GetType Is GetType(String) AndAlso left.Equals("True")) OrElse
            left.Equals("False") OrElse
        (right.GetType Is GetType(String) AndAlso right.Equals("True")) OrElse
        right.Equals("False") Then
            Dim leftBool, rightBool As Boolean
            If Boolean.TryParse(left, leftBool) Then
                left = leftBool
            End If
            If Boolean.TryParse(right, rightBool) Then
                right = rightBool
            End If
            If left.Equals("-1") OrElse left.Equals("1") OrElse left.Equals(Convert.ToDouble(-1)) OrElse left.Equals(Convert.ToDouble(1)) Then
                left = True
            ElseIf left.Equals("0") OrElse left.Equals(Convert.ToDouble(0)) Then
                left = False
            End If

            If right.Equals("-1") OrElse right.Equals("1") OrElse right.Equals(Convert.ToDouble(-1)) OrElse right.Equals(Convert.ToDouble(1)) Then
                right = True
            ElseIf right.Equals("0") OrElse right.Equals(Convert.ToDouble(0)) Then
                right = False
            End If
            bSuccess  = True
        End If
        Return bSuccess
    End Function

End Module
