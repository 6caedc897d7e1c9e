''' <summary>
''' Evaluates a small rule language held in text. ParseInserts finds %%token%% spans and replaces
''' each with the value Parse computes for it. Parse scans for the first '(', operator character or
''' '!' and hands off to parseFunc, parseExp or parseNot; these split their pieces and call Parse
''' again on each, so evaluation is recursive. Plain pieces end in parseVal, which resolves
''' literals, global info, aliases and data source reads. Each data source read records a hash in
''' HashList for ValidateRun to compare, and the string "CouldNotProcessValue" marks a failed read,
''' which runMath and parseExp pass upward instead of a value.
''' </summary>
Public Class RegularExpression

    ''' <summary>
    ''' Maps each data source name to every hash returned by reads from it through this instance.
    ''' Entries are added only in parseVal, and nothing in this class removes them.
    ''' </summary>
    Private HashList As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Copies text through, replacing each %%token%% with Parse(token), or with [NULL] when Parse
    ''' returns Nothing. For "Hi %%TIME%% now", "Hi " is copied, "TIME" is evaluated, and " now" is
    ''' left for the next pass. An opening %% with no closing one is copied through as text,
    ''' including the %%.
    ''' </summary>
    Public Function ParseInserts(ByVal sBaseText As String) As String
        Dim sbReturnVal As New System.Text.StringBuilder("")
        Dim StartIndex As Integer = 1
        While sBaseText.Length <> 0
            Dim nextIndex As Integer = sBaseText.IndexOf("%%")
            If nextIndex = -1 Then
                sbReturnVal.Append(sBaseText)
                sBaseText = ""
            Else
                ' IndexOf is zero-based but Mid is one-based, so Mid(s, 1, nextIndex) takes
                ' exactly the text before the %%, and nextIndex + 3 is the first character after
                ' it.
                sbReturnVal.Append(Mid(sBaseText, StartIndex, nextIndex - StartIndex + 1))
                sBaseText = Mid(sBaseText, nextIndex + 3, sBaseText.Length - nextIndex - 2)
                Dim lastIndex As Integer = sBaseText.IndexOf("%%")
                If lastIndex = -1 Then
                    sbReturnVal.Append("%%" & sBaseText)
                    Exit While
                End If
                Dim sInsertToken As String = Mid(sBaseText, 1, lastIndex)
                sBaseText = Mid(sBaseText, lastIndex + 3, sBaseText.Length - lastIndex - 2)
                Dim tokenValue As Object = Parse(sInsertToken)
                If Not tokenValue Is Nothing Then
                    sbReturnVal.Append(tokenValue.ToString)
                Else
                    sbReturnVal.Append("[NULL]")
                End If
            End If
        End While
        Return sbReturnVal.ToString
    End Function

    Public Function FuncParse(ByVal str As String, ByVal dic As Dictionary(Of String, Object)) As Object
        Return Parse(str, dic)
    End Function

    ''' <summary>
    ''' Dispatches on the first special character met while scanning left to right. A '(' means a
    ''' function call named by the text before it, an operator character means a binary expression
    ''' over the whole string, and '!' means a negation. With none of these, the text is a single
    ''' value for parseVal, and objDefault is returned only when that value is Nothing.
    ''' </summary>
    Public Function Parse(ByVal str As String, Optional ByVal objDefault As Object = Nothing) As Object

        Dim parseVal As Object = Nothing
        Dim tempVal As String = ""
        For i As Integer = 0 To str.Length - 1
            Dim val As Char = str(i)
            Select Case val
                Case "("
                    ' Takes everything between the first "(" and its matching ")" as the argument
                    ' list; the length works out to close - first - 1, so for "ADD(1,2)" it is
                    ' "1,2".
                    Dim openIndex As Integer = str.IndexOf("(")
                    Dim nextStr As String = str.Substring(openIndex + 1, FindClosingParen(str, openIndex) - openIndex - 1)
                    Dim parseFuncVal = parseFunc(tempVal, nextStr)
                    ' Text left after the closing parenthesis is evaluated again with the
                    ' function's result as a literal in front. "ADD(1,2)=3" becomes
                    ' "LITERAL::3=3", which parseExp compares as 3 = 3, returning True.
                    If Not (tempVal.Length + nextStr.Length + 2) >= str.Length Then
                        Return Parse(String.Format("LITERAL::{0}{1}", parseFuncVal, str.Substring(tempVal.Length + nextStr.Length + 2)))
                    End If
                    Return parseFuncVal
                Case "<", ">", "=", "&", "|", "^"
                    Return parseExp(str)
                Case "!"
                    Return parseNot(str)
            End Select
            tempVal &= str(i)
        Next

        parseVal = Me.parseVal(str)

        If parseVal Is Nothing Then
            parseVal = objDefault
        End If

        Return parseVal
    End Function

    ''' <summary>
    ''' Counts nesting from the opening parenthesis and returns the index of the one that brings the
    ''' depth back to zero. For "IIF(ADD(1,2)&gt;2,A,B)" that is the final character, not the ')'
    ''' after 2. With unbalanced input it falls back to the last ')' in the string.
    ''' </summary>
    Private Function FindClosingParen(ByVal s As String, ByVal openIndex As Integer) As Integer
        Dim depth As Integer = 0
        For j As Integer = openIndex To s.Length - 1
            If s(j) = "("c Then
                depth += 1
            ElseIf s(j) = ")"c Then
                depth -= 1
                If depth = 0 Then Return j
            End If
        Next
        Return s.LastIndexOf(")")
    End Function

    ''' <summary>
    ''' Returns True when, for every data source, each recorded hash equals the first one recorded
    ''' for it, so repeated reads gave the same value. With no reads recorded, it returns True.
    ''' </summary>
    Public Function ValidateRun() As Boolean
        For Each key As String In Me.HashList.Keys
            Dim expected As String = Me.HashList(key)(0)
            For Each val As String In Me.HashList(key)
                If val <> expected Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Upper-cases the name so calls are case-insensitive, splits the argument text at top-level
    ''' commas and routes to the matching runner. An unknown name yields Nothing, and NOT uses only
    ''' its first argument.
    ''' </summary>
    Public Function parseFunc(ByVal funName As String, ByVal S0 As String) As Object
        Dim parseVal As Object = Nothing
        funName = funName.ToUpper()
        Dim args() As String = splitFunctionArgs(S0)
        Select Case funName
            Case "IIF"
                Return runIIF(args)

            Case "ADD", "SUB", "MULTI", "DIV"
                Return runMath(funName, args)

            Case "CONCAT", "LEFT", "RIGHT", "MID", "INDEXOF"
                Return runString(funName, args)

            Case "AND", "OR", "XOR"
                Return runLogic(funName, args)

            Case "NOT"
                Return runNot(args(0))

            Case Else
                Return parseVal
        End Select
    End Function

    ''' <summary>
    ''' Evaluates the first two arguments and tries to convert both to Boolean; extra arguments are
    ''' ignored. If a conversion fails, the operands keep their parsed values and And, Or or Xor is
    ''' applied to them late-bound.
    ''' </summary>
    Public Function runLogic(ByVal op As String, ByVal sArgs() As String) As Object
        Dim parseVal As Object = Nothing
        Dim leftOperand As Object = Parse(sArgs(0))
        Dim rightOperand As Object = Parse(sArgs(1))
        Try
            leftOperand = CType(leftOperand, Boolean)
            rightOperand = CType(rightOperand, Boolean)
        Catch ex As Exception

        End Try
        Select Case op
            Case "AND"
                parseVal = leftOperand And rightOperand
            Case "OR"
                parseVal = leftOperand Or rightOperand
            Case "XOR"
                parseVal = leftOperand Xor rightOperand
        End Select
        Return parseVal
    End Function

    ''' <summary>
    ''' Only the first two arguments count. If either evaluates to the failed-read marker, the
    ''' marker itself is returned so callers further up can see that the read failed.
    ''' </summary>
    Public Function runMath(ByVal op As String, ByVal sArgs() As String) As Object
        Dim parseVal As Object = Nothing
        Dim leftOperand As Object = Parse(sArgs(0))
        Dim rightOperand As Object = Parse(sArgs(1))
        'A data source not read yet gives no number: the rule waits for the read
        If (TypeOf leftOperand Is String AndAlso leftOperand = "CouldNotProcessValue") OrElse (TypeOf rightOperand Is String AndAlso rightOperand = "CouldNotProcessValue") Then
            Return "CouldNotProcessValue"
        End If
        ' When both convert, the arithmetic is done in Decimal, so ADD of 0.1 and 0.2 is exactly
        ' 0.3. When a conversion fails, the operator works on the parsed values as they are.
        Try
            leftOperand = CType(leftOperand, Decimal)
            rightOperand = CType(rightOperand, Decimal)
        Catch ex As Exception
        End Try
        Select Case op
            Case "ADD"
                parseVal = leftOperand + rightOperand
            Case "SUB"
                parseVal = leftOperand - rightOperand
            Case "MULTI"
                parseVal = leftOperand * rightOperand
            Case "DIV"
                parseVal = leftOperand / rightOperand
        End Select
        Return parseVal
    End Function

    ''' <summary>
    ''' CONCAT joins any number of evaluated arguments, and LEFT and RIGHT take an evaluated count
    ''' of characters. MID uses a one-based start with an optional length, while INDEXOF returns a
    ''' zero-based position, or -1 when absent. Any other name returns Nothing.
    ''' </summary>
    Private Function runString(ByVal fun As String, ByVal sArgs() As String) As Object
        Dim ReturnValue As Object = Nothing
        Select Case fun
            Case "CONCAT"
                Dim returnStr As String = ""
                For Each sArg In sArgs
                    returnStr &= Parse(sArg)
                Next
                Return returnStr

            Case "LEFT"
                Return Left(Parse(sArgs(0)), Parse(sArgs(1)))

            Case "RIGHT"
                Return Right(Parse(sArgs(0)), Parse(sArgs(1)))

            Case "MID"
                If sArgs.Length >= 3 Then
                    Return Mid(Parse(sArgs(0)), Parse(sArgs(1)), Parse(sArgs(2)))
                Else
                    Return Mid(Parse(sArgs(0)), Parse(sArgs(1)))
                End If
            Case "INDEXOF"
                Return CStr(Parse(sArgs(0))).IndexOf(Parse(sArgs(1)))

        End Select
        Return ReturnValue
    End Function

    Public Function parseExp(ByVal exp As String) As Object
        Dim returnValue As Object = Nothing
        Dim scoreVals() As String = exp.Split(New Char() {"<", "=", ">", "&", "|", "^"})
        Dim firstScore As String = scoreVals(0)
        Dim lastScore As String = scoreVals(scoreVals.Length - 1)
        ' Everything before the first operator character is the left operand and everything after
        ' the last is the right, so the operator is the text between them. For "5<=10" the pieces
        ' are "5", "" and "10", and Mid(exp, 2, 5 - 1 - 2) gives "<=". With two operators, as in
        ' "1<2&3<4", the text between is "<2&3<", which matches no case, so Nothing is returned.
        Dim Op As String = Mid(exp, firstScore.Length + 1, Math.Max(0, exp.Length - firstScore.Length - lastScore.Length)).Trim()

        Dim leftOperand As Object = Parse(firstScore)
        Dim rightOperand As Object = Parse(lastScore)
        'Check to ensure that the values are not datasources

        If TypeOf leftOperand Is String AndAlso leftOperand = "CouldNotProcessValue" Then
            Return False
        ElseIf TypeOf rightOperand Is String AndAlso rightOperand = "CouldNotProcessValue" Then
            Return False
        End If

        'Convert boolean values to string for conditional evaluation
        If TypeOf leftOperand Is Boolean Then
            leftOperand = CType(leftOperand, String)
        End If

        If TypeOf rightOperand Is Boolean Then
            rightOperand = CType(rightOperand, String)
        End If

        Dim leftIsNumeric As Boolean = IsNumeric(leftOperand)
        Dim rightIsNumeric As Boolean = IsNumeric(rightOperand)

        ' A number is never compared with non-numeric text; such mixed pairs give False for every
        ' operator, including <>.
        If Not leftIsNumeric = rightIsNumeric Then
            Return False
        End If

        ' Two numbers compare by value; as text "9" would come after "36".
        If leftIsNumeric Then
            leftOperand = CDbl(leftOperand)
            rightOperand = CDbl(rightOperand)
        End If


        Select Case Op
            Case "="
                returnValue = leftOperand = rightOperand
            Case "<"
                returnValue = leftOperand < rightOperand
            Case "<="
                returnValue = leftOperand <= rightOperand
            Case ">"
                returnValue = leftOperand > rightOperand
            Case ">="
                returnValue = leftOperand >= rightOperand
            Case "<>"
                returnValue = leftOperand <> rightOperand
            Case "&"
                returnValue = leftOperand And rightOperand
            Case "|"
                returnValue = leftOperand Or rightOperand
            Case "^"
                returnValue = leftOperand Xor rightOperand
            Case Else

        End Select
        Return returnValue
    End Function


    ''' <summary>
    ''' Everything after the '!' is evaluated, with empty pieces from repeated '!' dropped, and
    ''' negated only if it is Boolean. "!1&lt;2" evaluates "1&lt;2" to True and returns False. Plain
    ''' text such as "TRUE" stays a String from parseVal, so it gives Nothing.
    ''' </summary>
    Public Function parseNot(ByVal exp As String) As Object
        Dim notVal() As String = exp.Split(New Char() {"!"}, StringSplitOptions.RemoveEmptyEntries)
        Dim val As Object = Parse(notVal(0))
        If TypeOf val Is Boolean Then
            Return Not val
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Applies the parseNot rule to the argument of NOT(...): only a Boolean result is negated, and
    ''' anything else gives Nothing.
    ''' </summary>
    Public Function runNot(ByVal exp As String) As Object
        Dim val As Object = Parse(exp)
        If TypeOf val Is Boolean Then
            Return Not val
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Resolves one trimmed value by its prefix, tested case-insensitively. The order is a data
    ''' source read, LITERAL text, GLOBALINFO keys, the bare keys MACHINENAME, COMPANYNAME and TIME,
    ''' the DS:: shorthand, then an alias. Anything else is returned as the trimmed text itself.
    ''' </summary>
    Public Function parseVal(ByVal val As String) As Object

        Dim returnVal As New Object

        val = val.Trim()

        'Check to see if the value is a datasource.
        If val.ToUpper().StartsWith("DATASOURCE::") Then
            Dim sourceText As String = val.Substring("DATASOURCE::".Length)
            ' Expects "name::VALUENAME::query". For "DATASOURCE::Db1::VALUENAME::SELECT x" the
            ' name is "Db1", and removing VALUENAME:: and the leading "::" leaves the query
            ' "SELECT x". The VALUENAME:: removal is case-sensitive, unlike the prefix test.
            Dim dsName As String = sourceText.Substring(0, sourceText.IndexOf("::"))
            Dim sql As String = sourceText.Substring(dsName.Length).Replace("VALUENAME::", "")
            sql = sql.Remove(0, 2)

            'The data source validation struct will give the value and hash of the value returned. 
            If DrameLix.DataSourceManager.getInstance().DataSources(dsName) IsNot Nothing Then
                Dim dsVL As DataSource.ValidationStruct = DrameLix.DataSourceManager.getInstance().DataSources(dsName).GetValue(sql)
                returnVal = dsVL.value

                'Add to the hash list so that the values can be checked. 
                If Not HashList.Keys.Contains(dsName) Then
                    HashList.Item(dsName) = New List(Of String)
                End If
                HashList.Item(dsName).Add(dsVL.hash)
            Else
                DrameLix_Info.getInstance.LogEvent("DataSource: " & dsName & " does not exist, please correct the rule.", DrameLix_Info.LogLevel.ErrorEvent, False)
                ' Returns the marker string that runMath and parseExp test for, in place of a
                ' value.
                Return "CouldNotProcessValue"
            End If

        ElseIf val.ToUpper().StartsWith("LITERAL") Then
            ' The whole value is upper-cased first, so "literal::abc" yields "ABC". The pattern
            ' removes LITERAL plus one or more colons only at the start.
            returnVal = Text.RegularExpressions.Regex.Replace(val.ToUpper(), "^LITERAL:+", "")

        ElseIf val.ToUpper().StartsWith("GLOBALINFO") Then
            returnVal = Text.RegularExpressions.Regex.Replace(val.ToUpper(), "^GLOBALINFO:+", "")
            ' A key not listed here keeps its upper-cased name as the value.
            Select Case returnVal
                Case "TIME"
                    returnVal = "Date: " & Date.Now.ToString("yyyy-MM-dd") & " Time: " & Date.Now.ToString("HH:mm:ss")
                Case "MACHINENAME"
                    returnVal = BeltadorMailManager.getInstance().DefaultMachine
                Case "COMPANYNAME"
                    returnVal = BeltadorMailManager.getInstance().DefaultCompany
            End Select

        ElseIf val.ToUpper().Equals("MACHINENAME") Then
            returnVal = BeltadorMailManager.getInstance().DefaultMachine
        ElseIf val.ToUpper().Equals("COMPANYNAME") Then
            returnVal = BeltadorMailManager.getInstance().DefaultCompany
        ElseIf val.ToUpper().Equals("TIME") Then
            returnVal = "Date: " & Date.Now.ToString("yyyy-MM-dd") & " Time: " & Date.Now.ToString("HH:mm:ss")
        ElseIf val.ToUpper().StartsWith("A::") Then

        ElseIf val.ToUpper().StartsWith("DS::") Then
            Try
                ' Rewrites the shorthand to the long form. If the lookup throws, for example when
                ' no "::" follows the name, the original text is used as the value.
                returnVal = parseVal("DATASOURCE::" & val.Substring(4))
            Catch ex As Exception
                returnVal = val
            End Try
        Else
            ' An alias name is replaced by its stored text, which is then resolved again, so an
            ' alias can stand for a data source read or a literal.
            If DataSourceManager.getInstance.ContainsAlias(val) Then
                returnVal = parseVal(DataSourceManager.getInstance.GetAlias(val))
            Else
                returnVal = val
            End If
        End If
        Return returnVal
    End Function


    ''' <summary>
    ''' Only the branch chosen by the first argument is evaluated, so data source reads and their
    ''' hash records happen only in that branch. The test is a late-bound comparison with True.
    ''' </summary>
    Public Function runIIF(ByVal sArgs() As String) As Object
        If Parse(sArgs(0)) = True Then
            Return Parse(sArgs(1))
        Else
            Return Parse(sArgs(2))
        End If
    End Function


    ''' <summary>
    ''' Splits at commas only at parenthesis depth zero, so "IIF(A,B),C" gives "IIF(A,B)" and "C".
    ''' Pieces are not trimmed here; parseVal trims them later. An empty input gives one empty
    ''' argument, and a trailing comma adds an empty last one.
    ''' </summary>
    Public Function splitFunctionArgs(ByVal s0 As String) As String()
        Dim sReturnVal As New List(Of String)
        Dim bInParens As Integer = 0
        Dim sTempArg As String = ""
        For Each c As Char In s0
            If CStr(c) = "," And bInParens = 0 Then
                sReturnVal.Add(sTempArg)
                sTempArg = ""
            ElseIf CStr(c) = "(" Then
                sTempArg &= CStr(c)
                bInParens += 1
            ElseIf CStr(c) = ")" Then
                sTempArg &= CStr(c)
                bInParens -= 1
            Else
                sTempArg &= CStr(c)
            End If

        Next
        sReturnVal.Add(sTempArg)
        Return sReturnVal.ToArray
    End Function


End Class
