Imports System.Text

Module RegularExpression

    ''' <summary>
    ''' Walks the text with 0-based IndexOf and 1-based Mid. For "ab%%X|F2%%cd" it appends "ab",
    ''' evaluates "X" with the format "{0:F2}", then carries on with "cd". Each insert needs a
    ''' closing "%%".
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
                sbOutput.Append(Mid(sBaseText,iSearchLoc,i - iSearchLoc + 1))
                sBaseText = Mid(sBaseText,i + 3, sBaseText.Length - i - 2)
                j = sBaseText.IndexOf("%%")
                Dim sTemp As String = Mid(sBaseText,1,j)
                Dim sFormat As String = "{0}"
                If sTemp.contains("|") Then
                    Dim sSplit() As String = sTemp.Split("|"c)
                    sTemp = sSplit(0)
                    sFormat = "{0:" & sSplit(1) & "}"
                End If
                sBaseText = Mid(sBaseText,j + 3, sBaseText.Length - j -2)
                Dim o As Object = Parse(sTemp, Nothing)
                Dim t As Type = If(o Is Nothing, Nothing, o.GetType)
                select case t
                    Case GetType(AlveZa.Components.Tags.Tag)
                        ' Tag values are appended without the format, which applies only to String
                        ' and numeric results.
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
        ' Nothing gives the text "Nothing", not an empty string.
        If displaystring Is Nothing Then Return "Nothing"
        If Not displaystring.Contains("%%") Then
            Return displaystring
        End If
        Dim builder As StringBuilder  =New StringBuilder()
        ' After splitting on "%%", odd indexes are inside markers: "A %%X%% B" gives "A ", "X" and
        ' " B".
        Dim parts() As String = displaystring.Split(New String() {"%%"}, StringSplitOptions.None)
        For i As Integer = 0 To parts.Length - 1
            If (i And 1) <> 0 Then
                Dim tag As String = parts(i)
                Dim format As String = "{0}"
                ' The first "|" always starts a format, so an insert cannot use the "|" operator.
                ' "A|B" is looked up as "A" with the format "{0:B}", so use OR(...) here.
                If tag.Contains("|") Then
                    ' Split the tag path and format
                    Dim opts() As String = tag.Split("|"c)
                    tag = opts(0)
                    format = "{0:" & opts(1) & "}"
                End If
                ' Handle if the tag exists
                If TagHandler.getInstance.TagExists(tag) Then
                    Dim val = TagHandler.getInstance.GetValueForTag(tag)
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
                    ' Unresolved inserts stay visible as "<NotFound>name</>".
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
        ' Names come back in order of appearance, with duplicates kept and formats removed.
        ' Nothing gives an empty list.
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

    Function Parse(str As String, Optional objDefault As Object = nothing) As Object
        'Exit if the string is Nothing
        If str is Nothing Then Return objDefault
        Dim ret As Object = nothing
        Dim tempStr As String = ""
        dim bParsed As Boolean = False
        For index As Integer = 0 To str.Length - 1
            Dim c As Char = str(index)
            Select Case c
                Case "("c
                    ' The arguments run from the first "(" to the last ")", and the name is
                    ' whatever came before the "(". For "ADD(1,2)" the "(" is at 3 and the last
                    ' ")" at 7, so the arguments are "1,2" and the name is "ADD".
                    Dim funArgs As String = str.Substring(str.IndexOf("(")+1,str.Length - str.IndexOf("(") - (str.Length - str.LastIndexOf(")")) - 1)
                    Dim RunningResult = parseFunc(tempStr,funArgs)
                    'Concat any string after the function argument close for literals
                    If (tempStr.Length + funArgs.Length + 2 < str.Length) Then
                        If TypeOf RunningResult Is AlveZa.Components.Tags.Tag Then
                            RunningResult = RunningResult.value
                        Else
                            RunningResult = RunningResult
                        End If
                        bParsed = True
                        Return Parse(String.Format("LITERAL::{0}{1}", RunningResult, str.Substring(tempStr.Length + funArgs.Length + 2)))
                    Else
                        bParsed = True
                        return RunningResult
                    End If
                Case "!"c
                    ret = parseNot(str)
                    Exit For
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
                    tempStr &= str(index)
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

    Function parseFunc(funName As String, S0 As String) As Object
        Dim ret As Object  = nothing
        ' Names match in any case. Arguments are split at top-level commas before dispatch, and an
        ' unknown name gives Nothing.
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
    ''' True only for "-1", "1" or "TRUE" in any case, after a tag or environment item is unwrapped
    ''' to its Value. Parse("-1") gives the Double -1, which matches through ToString. Nothing gives
    ''' False.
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


    Function runExp(exp As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim p0 As Object = Parse(sArgs(0))
        Dim p1 As Object = Parse(sArgs(1))
        ' If either argument parses to Nothing, the result is Nothing, not False.
        If p0 is nothing Then Return result
        If p1 is nothing Then Return result
        Select Case p0.GetType
            Case GetType(AlveZa.Components.Tags.Tag)
                p0 = DirectCast(p0,AlveZa.Components.Tags.Tag).Value
            Case GetType(Boolean)
                p0 = p0.ToString
        End Select
        Select Case p1.GetType
            Case GetType(AlveZa.Components.Tags.Tag)
                p1 = DirectCast(p1,AlveZa.Components.Tags.Tag).Value
            Case GetType(Boolean)
                p1 = p1.ToString
        End Select
        If p0.GetType is GetType(Boolean) Then
            p0 = p0.ToString
        End If
        If p1.GetType is GetType(Boolean) Then
            p1 = p1.ToString
        End If
        ' Tag values and numeric text become Double so comparisons are numeric. Booleans were
        ' turned into "True"/"False" text first, so they are never read as numbers here.
        Dim rDub As Double = Double.MinValue
        If Double.TryParse(p0, rDub) Then p0 = rDub
        Dim rDubb As Double = Double.MinValue
        If Double.TryParse(p1, rDubb) Then p1 = rDubb

        Try
        Select case exp.ToUpper.trim
            Case "EQUALS", "EQUAL"
                'If the types are boolean, run a special check to set a vb6 style boolean notation to comply with CompareObjectEqual
                CheckBooleansForVB6Notation(p0,p1)
                result = p0.Equals(p1)
            Case "LESSTHAN"
                result = p0 < p1
            Case "LESSTHANOREQUAL", "LESSTHANOREQUALS"
                result = p0 <= p1
            Case "GREATERTHAN"
                result = p0 > p1
            Case "GREATERTHANOREQUAL", "GREATERTHANOREQUALS"
                result = p0 >= p1
            Case "NOTEQUAL", "NOTEQUALS"
                CheckBooleansForVB6Notation(p0,p1)
                result = Not (p0.Equals(p1))
            Case "AND"
                result = p0 And p1
            Case "OR"
                result = p0 Or p1
            Case "XOR"
                result = p0 Xor p1
        End Select
        Catch ex As Exception
            ' Any failure, such as "<" between text and a number, gives False.
            result = False
        End Try

        Return result
    End Function

    Function runLogic(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim b0 As Object = Parse(sArgs(0))
        Dim b1 As Object = Parse(sArgs(1))
        Try
           ' CBool turns 0 into False and any other number into True. If a conversion throws, the
           ' values stay as parsed and And/Or/Xor act on them unchanged.
           b0 = CBool(b0)
           b1 = CBool(b1)
        Catch ex As Exception
        End Try
        Select case op 
            Case "AND"
                result = b0 And b1
            Case "OR"
                result = b0 Or b1
            Case "XOR"
                result = b0 Xor b1
        End Select

        Return result
    End Function

    ''' <summary>
    ''' The format argument goes through Parse too, so a text format needs LITERAL::.
    ''' FORMAT(LITERAL::3.14159,LITERAL::F2) gives "3.14". Numeric text and numeric tag values
    ''' become Double first so that numeric formats apply.
    ''' </summary>
    Function runFormat(sArgs() As String) As String
        Dim p0 As Object = Parse(sArgs(0))
        Dim p1 As Object = Parse(sArgs(1))

        Try
            If TypeOf p0 Is String AndAlso IsNumeric(p0)
                p0 = Convert.ToDouble(p0)
            ElseIf TypeOf p0 Is AlveZa.Components.Tags.Tag AndAlso IsNumeric(p0.Value)
                p0 = Convert.ToDouble(p0.Value)
            End If
        Catch
        End Try

        Return [String].Format("{0:" & p1 & "}", p0)
    End Function


    ''' <summary>
    ''' Compares the first argument's text with each other argument's text and stops at the first
    ''' match. The first argument must be a tag or text. Anything else, including a bare number
    ''' (which Parse returns as Double), throws NotImplementedException.
    ''' </summary>
    Function runIn(sArgs() As String) As Object
        Dim bRet As Boolean = False
        Dim p1 As Object = Parse(sArgs(0))
        For i As Integer = 1 To sArgs.Length - 1
            If TypeOf p1 Is AlveZa.Components.Tags.Tag Then
                Dim oCand As Object = Parse(sArgs(i))
                If oCand Is Nothing OrElse DirectCast(p1,AlveZa.Components.Tags.Tag).Value.ToString <> oCand.ToString Then Continue For
                bRet = True
                Exit For
            ElseIf TypeOf p1 Is String Then
                Dim oCand As Object = Parse(sArgs(i))
                If oCand Is Nothing OrElse p1.ToString <> oCand.ToString Then Continue For
                bRet = True
                Exit For
            Else
                Throw new System.NotImplementedException("Must implement type " & p1.GetType.ToString & "to 'IN' formula parsing.")
            End If

        Next
        Return bRet
    End Function

    Function runMath(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim op0 As Object = Parse(sArgs(0))
        Dim op1 As Object = Parse(sArgs(1))
        If op0 Is Nothing OrElse op1 Is Nothing Then return result
        If TypeOf op0 Is AlveZa.Components.Tags.Tag Then op0 = DirectCast(op0,AlveZa.Components.Tags.Tag).Value
        If TypeOf op1 Is AlveZa.Components.Tags.Tag Then op1 = DirectCast(op1,AlveZa.Components.Tags.Tag).Value
        Dim n As Double
        ' Both operands, after tag unwrapping, must parse as Double, otherwise the result is
        ' Nothing.
        If Not Double.TryParse(op0,n) Then return result
        op0 = n
        Dim n0 As Double
        If Not Double.TryParse(op1, n0) Then return result
        op1 = n0

        Try
            Select Case op
                Case "ADD"
                    result = op0 + op1
                Case "SUB"
                    result = op0 - op1
                Case "MULTI"
                    result = op0 * op1
                Case "DIV"
                    ' Zero in either operand gives 0 instead of dividing, so DIV(5,0) is 0.
                    If op0 = 0 Or op1 = 0 Then
                        result = 0
                    Else
                        result = op0 / op1
                    End If
                Case "FLOOR"
                    result = Math.Floor(op0)
                Case "CEILING"
                    result = Math.Ceiling(op0)
                Case "MOD"
                    result = op0 Mod op1
                Case "ABS"
                    result = Math.Abs(op0)
            End Select
        Catch
            result = Nothing
        End Try

        Return result
    End Function

    Function runMathUnary(op As String, sArgs() As String) As Object
        Dim result As Object = nothing
        Dim op0 As Object = Parse(sArgs(0))
        If op0 Is Nothing Then return result
        If TypeOf op0 Is AlveZa.Components.Tags.Tag Then op0 = DirectCast(op0,AlveZa.Components.Tags.Tag).Value
        Dim n As Double
        If Not Double.TryParse(op0,n) Then return result
        op0 = n

        Try
            Select Case op
                Case "FLOOR"
                    result = Math.Floor(op0)
                Case "CEILING"
                    result = Math.Ceiling(op0)
                Case "ABS"
                    result = Math.Abs(op0)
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
                For Each s As String In sArgs
                    ' An argument that parses to Nothing adds nothing, so unresolved pieces drop
                    ' out of CONCAT without a trace.
                    pgt &= Parse(s)
                Next
                Return pgt
            ' LEFT, RIGHT and MID are the 1-based VB functions, while INDEXOF is 0-based and gives
            ' -1 when absent. MID(LITERAL::abcdef,2,3) is "bcd", and
            ' INDEXOF(LITERAL::abcdef,LITERAL::cd) is 2.
            Case "LEFT"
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
                Return CStr(Parse(sArgs(0))).IndexOf(Parse(sArgs(1)))
        End Select
        Return result
    End Function

    Function parseExp(exp As String) As Object
        Dim result As Object = Nothing
        ' Only the first and last pieces are operands. The operator is whatever is left after
        ' removing them, so "a<=b" gives "<=" and "a<>b" gives "<>".
        Dim eSplit() As String  = exp.Split(New Char() {"<"c, "="c, ">"c, "&"c, "^"c, "|"c}, StringSplitOptions.RemoveEmptyEntries)
        If eSplit.Length = 1 Then Return result
        Dim p0 As String = eSplit(0)
        Dim p1 As String = eSplit(eSplit.Length - 1)
        Dim comp As String = exp.Substring(exp.IndexOf(p0) + p0.Length, exp.LastIndexOf(p1) - exp.IndexOf(p0) - p0.Length).Trim()

        Dim eval0 As Object = parse(p0.Trim)
        Dim eval1 As Object = parse(p1.Trim)
        ' Operands that read as numbers compare as Double, so "LITERAL::10>9" compares 10 with 9
        ' rather than as text.
        Dim rDub As Double = Double.MinValue
        If Double.TryParse(eval0, rDub) Then eval0 = rDub
        Dim rDubb As Double = Double.MinValue
        If Double.TryParse(eval1, rDubb) Then eval1 = rDubb

        Select Case comp
            Case "="
                Return eval0 = eval1
            Case "<"
                Return eval0 < eval1
            Case "<="
                Return eval0 <= eval1
            Case ">"
                Return eval0 > eval1
            Case ">="
                Return eval0 >= eval1
            Case "<>"
                Return eval0  <> eval1
            Case "&"
                Return eval0 And eval1
            Case "|"
                Return eval0 Or eval1
            Case "^"
                Return eval0 Xor eval1
        End Select

        Return result
    End Function

    ''' <summary>
    ''' "!" applies to everything after it: "!1=1" evaluates 1=1 to True and returns False. Only
    ''' Boolean results are negated; anything else gives Nothing.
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
        Dim segments() As String = val.Split(new string(){"::"},StringSplitOptions.None)
        Dim i As Integer = 0
        
        While i < segments.Length
            Dim keyword As String = segments(i).ToUpper
            i+=1
            ' Every keyword needs a value segment, even TOUTC, e.g. a trailing "TOUTC::". An odd
            ' number of segments reads past the end of segments and throws IndexOutOfRangeException.
            Dim value As String = segments(i)
            i+=1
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
                    If result Is nothing Then
                        result = TagHandler.getInstance.GetValueForTag(value)
                    Else
                        ' With a group in result, the tag is looked up by its full
                        ' "TAGGROUP::group::TAG::name" path.
                        result = TagHandler.getInstance.GetValueForTag("TAGGROUP::" & DirectCast(result, AlveZa.Components.Tags.TagGroup).GroupName & "::TAG::" & value)
                    End If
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

    Function runIIF(sArgs() As String) As Object
        ' Only the chosen branch is parsed, so the other branch's tag reads and functions never
        ' run.
        If Parse(sArgs(0)) = True Then
            Return Parse(sArgs(1))
        Else
            Return Parse(sArgs(2))
        End If
    End Function

    ''' <summary>
    ''' Splits only on commas outside parentheses: "1,ADD(2,3)" gives "1" and "ADD(2,3)". A comma
    ''' inside a LITERAL value is not protected and splits it. Empty input gives one empty argument,
    ''' so index 0 always exists.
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


    Function EncodeForSaving(Original As String) As String
        ' DecodeFromSave reverses this, and none of these four characters are left in the saved
        ' text.
        EncodeForSaving = Original.Replace(",","<0x2c>").Replace("=","<0x3d>").Replace("[","<0x5b>").Replace("]","<0x5d>")
    End Function

    Function DecodeFromSave(Encoded As String) As String
        DecodeFromSave = Encoded.Replace("<0x2c>",",").Replace("<0x3d>","=").Replace("<0x5b>","[").Replace("<0x5d>","]")
    End Function

    ''' <summary>
    ''' Both values are changed in place (ByRef) when either is the text "True" or "False". "True"
    ''' and "False" become Booleans, -1, 1, "-1" and "1" become True, and 0 and "0" become False. So
    ''' EQUAL(ISTRUE(x),1) compares True with True. Other numbers stay as numbers and never equal a
    ''' Boolean.
    ''' </summary>
    Private Function CheckBooleansForVB6Notation(ByRef p1 As Object, ByRef p2 As Object) As boolean
        Dim bSuccess As Boolean = False
        If (p1.GetType Is GetType(String) AndAlso p1.Equals("True")) OrElse
            p1.Equals("False") OrElse
        (p2.GetType Is GetType(String) AndAlso p2.Equals("True")) OrElse
        p2.Equals("False") Then
            Dim p1Bool, p2Bool As Boolean
            If Boolean.TryParse(p1, p1Bool) Then
                p1 = p1Bool
            End If
            If Boolean.TryParse(p2, p2Bool) Then
                p2 = p2Bool
            End If
            If p1.Equals("-1") OrElse p1.Equals("1") OrElse p1.Equals(Convert.ToDouble(-1)) OrElse p1.Equals(Convert.ToDouble(1)) Then
                p1 = True
            ElseIf p1.Equals("0") OrElse p1.Equals(Convert.ToDouble(0)) Then
                p1 = False
            End If

            If p2.Equals("-1") OrElse p2.Equals("1") OrElse p2.Equals(Convert.ToDouble(-1)) OrElse p2.Equals(Convert.ToDouble(1)) Then
                p2 = True
            ElseIf p2.Equals("0") OrElse p2.Equals(Convert.ToDouble(0)) Then
                p2 = False
            End If
            bSuccess  = True
        End If
        Return bSuccess
    End Function

End Module
