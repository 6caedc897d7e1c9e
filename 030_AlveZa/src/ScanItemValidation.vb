' Checks one scanned value against a single text rule and reports either a pass/fail result or a
' readable failure message. The rule text and an action setting come from a data row or are given
' directly, and are kept in two fields that both checking methods read. Validate and
' ValidateReason parse the rule the same way and walk the same branches, so a value that fails
' Validate gets a message from ValidateReason, and one that passes gets Nothing. The action
' setting is only stored and exposed; neither checking method reads it.
Imports System
Imports System.Text.RegularExpressions

''' <summary>
''' Marks instances as serializable by the runtime formatters; the state is just a string and an
''' enum.
''' </summary>
<Serializable()>
Public Class ScanItemValidation


#Region "Members"

    ''' <summary>
    ''' The explicit numeric values let a numeric Action column in a data row convert straight to a
    ''' member in the DataRow constructor.
    ''' </summary>
    Public Enum ValidationAction
        Ignore = 0
        Prompt = 1
        Correct = 2
        Discard = 3
    End Enum

    Private sValidationText As String
    Private iAction As ValidationAction

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Needs Rule and Action columns in the row's table, or Item throws; Action must hold a value
    ''' convertible to ValidationAction, so a DBNull there fails the conversion.
    ''' </summary>
    Sub New(ByVal dr As DataRow)
        sValidationText = dr.Item("Rule")
        iAction = dr.Item("Action")
    End Sub

    ''' <summary>
    ''' A rule built from text alone defaults its action to Ignore.
    ''' </summary>
    Sub New(ByVal ValidationString As String)
        sValidationText = ValidationString
        iAction = ValidationAction.Ignore
    End Sub

#End Region

#Region "Properties"

    Public Property ValidationText() As String
        Get
            Return sValidationText
        End Get
        Set(ByVal Value As String)
            sValidationText = Value
        End Set
    End Property

    Public Property Action() As ValidationAction
        Get
            Return iAction
        End Get
        Set(ByVal Value As ValidationAction)
            iAction = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' sValue is typed Object, so Length, StartsWith and EndsWith are resolved at run time and the
    ''' caller is expected to pass a string. The result starts True, so an unknown rule kind or an
    ''' unknown LENGTH operator lets every non-empty value pass.
    ''' </summary>
    Function Validate(ByVal sValue As Object) As Boolean
        Validate = True

        ' Empty values fail before any rule is parsed. This also means the single-character Mid
        ' reads below always get one character, so Asc never receives an empty string there.
        If sValue = "" Then
            Validate = False
            Exit Function
        End If

        ' Rules have the form KIND:ARG[:ARG...], split on every colon; a REGEX pattern is the whole
        ' text after its first colon. An unknown KIND matches no case and the value passes.
        Dim asRule() As String = Split(sValidationText, ":")
        ' Keywords are upper-cased, so "length:=:8" works too. A rule missing a part its kind
        ' needs, such as "LENGTH:=", throws IndexOutOfRangeException instead of failing the value.
        Select Case asRule(0).ToUpper
            Case "LENGTH"
                Select Case asRule(1).ToUpper
                    Case "="
                        ' CInt runs on every call, so a non-numeric bound in the rule throws here
                        ' rather than at construction.
                        If sValue.Length <> CInt(asRule(2)) Then
                            Validate = False
                        End If
                    Case ">"
                        If Not sValue.Length > CInt(asRule(2)) Then
                            Validate = False
                        End If
                    Case "<"
                        If Not sValue.Length < CInt(asRule(2)) Then
                            Validate = False
                        End If
                    Case "<="
                        If Not sValue.Length <= CInt(asRule(2)) Then
                            Validate = False
                        End If
                    Case ">="
                        If Not sValue.Length >= CInt(asRule(2)) Then
                            Validate = False
                        End If
                    Case "<>"
                        If sValue.length = CInt(asRule(2)) Then
                            Validate = False
                        End If
                    ' The allowed lengths are a comma list in the third part. For example,
                    ' "LENGTH:IN:8,12,13" passes a 12-character value; each entry goes through
                    ' CInt, so a blank or non-numeric entry throws.
                    Case "IN"
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(2), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            If sValue.Length = CInt(asValues(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Validate = False
                        End If
                End Select
            Case "ISNUMERIC"
                If Not IsNumeric(sValue) Then
                    Validate = False
                End If
            Case "STARTSWITH"
                Select Case asRule(1).ToUpper
                    Case "NUMERIC"
                        ' Only the first character is tested; the rest of the value may be
                        ' anything.
                        If Not IsNumeric(Mid(sValue, 1, 1)) Then
                            Validate = False
                        End If
                    Case "ALPHA"
                        Dim iCode As Integer = Asc(Mid(sValue, 1, 1))
                        ' Passes only when the first character's code lies in 65 to 90 inclusive.
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Validate = False
                        End If
                    ' Any second part other than the two keywords is a comma list of prefixes, for
                    ' example "STARTSWITH:AB,CD" passes "CD123". StartsWith is case-sensitive
                    ' here. The keywords are matched after ToUpper, so a list spelled "numeric" is
                    ' treated as the keyword, not as a prefix.
                    Case Else
                        Dim found As Boolean = False
                        Dim asPrefixes() As String = Split(asRule(1), ",")
                        For c As Integer = 0 To asPrefixes.Length - 1
                            If sValue.StartsWith(asPrefixes(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Validate = False
                        End If
                End Select
            Case "ENDSWITH"
                Select Case asRule(1).ToUpper
                    Case "NUMERIC"
                        ' Mid at position Length reads the last character.
                        If Not IsNumeric(Mid(sValue, sValue.Length, 1)) Then
                            Validate = False
                        End If
                    Case "ALPHA"
                        Dim iCode As Integer = Asc(Mid(sValue, sValue.Length, 1))
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Validate = False
                        End If
                    Case Else
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(1), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            ' EndsWith is case-sensitive, as with STARTSWITH.
                            If sValue.EndsWith(asValues(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Validate = False
                        End If
                End Select
            Case "SUBSTRING"
                ' SUBSTRING:start:length:test uses 1-based Mid positions. For example,
                ' SUBSTRING:3:2:NUMERIC on "AB12CD" tests "12" and passes. The test word sits in
                ' asRule(3), and the Case Else list is also read from asRule(3).
                Select Case asRule(3).ToUpper
                    Case "NUMERIC"
                        ' Mid converts the start and length parts to Integer. A start past the end
                        ' gives "", which IsNumeric rejects; a start below 1 makes Mid throw.
                        If Not IsNumeric(Mid(sValue, asRule(1), asRule(2))) Then
                            Validate = False
                        End If
                    Case "ALPHA"
                        ' Asc reads only the first character of the slice, so a longer slice is
                        ' judged by its first character. An empty slice maps to 0 so it fails
                        ' instead of making Asc throw.
                        Dim iCode As Integer = If(Mid(sValue, asRule(1), asRule(2)) = "", 0, Asc(Mid(sValue, asRule(1), asRule(2))))
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Validate = False
                        End If
                    Case Else
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(3), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            ' Unlike STARTSWITH and ENDSWITH, this comparison upper-cases both
                            ' sides, so "SUBSTRING:1:2:ab" matches a value starting "AB".
                            If Mid(sValue, asRule(1), asRule(2)).ToUpper = asValues(c).ToUpper Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Validate = False
                        End If
                End Select
            Case "REGEX"
                ' A new Regex is built on every call, and IsMatch succeeds on a match anywhere in
                ' the value unless the pattern is anchored. For example "REGEX:^\d{4}$" passes
                ' "1234" and fails "12345".
                Validate = New Regex(Split(sValidationText, ":", 2)(1)).IsMatch(sValue)
        End Select

        Exit Function
    End Function

    ''' <summary>
    ''' Returns Nothing when the value passes; otherwise it returns a message for the first failing
    ''' check, built in the same branch Validate would take.
    ''' </summary>
    Function ValidateReason(ByVal sValue As Object) As String
        ValidateReason = Nothing

        If sValue = "" Then
            ' Mirrors Validate's empty check, so callers get a reason without a parse that would
            ' fail on the rule.
            Return "Empty"
        End If

        Dim asRule() As String = Split(sValidationText, ":")
        Select Case asRule(0).ToUpper
            Case "LENGTH"
                Select Case asRule(1).ToUpper
                    Case "="
                        If sValue.Length <> CInt(asRule(2)) Then
                            ' For example, "LENGTH:=:8" on "12345" gives "Length is '5', expected
                            ' '8'".
                            Return String.Format("Length is '{0}', expected '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case ">"
                        If Not sValue.Length > CInt(asRule(2)) Then
                            Return String.Format("Length is '{0}', expected greater than '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case "<"
                        If Not sValue.Length < CInt(asRule(2)) Then
                            Return String.Format("Length is '{0}', expected less than '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case "<="
                        If Not sValue.Length <= CInt(asRule(2)) Then
                            Return String.Format("Length is '{0}', expected less than or equal to '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case ">="
                        If Not sValue.Length >= CInt(asRule(2)) Then
                            Return String.Format("Length is '{0}', expected greater than or equal to '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case "<>"
                        If sValue.length = CInt(asRule(2)) Then
                            Return String.Format("Length is '{0}', expected greater than or less than '{1}'", sValue.Length, CInt(asRule(2)))
                        End If
                    Case "IN"
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(2), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            If sValue.Length = CInt(asValues(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            ' Echoes the raw comma list from the rule rather than the parsed
                            ' numbers.
                            Return String.Format("Length is '{0}', expected one of: '{1}'", sValue.Length, asRule(2))
                        End If
                End Select
            Case "ISNUMERIC"
                If Not IsNumeric(sValue) Then
                    Return String.Format("Value: '{0}', is not numeric", sValue)
                End If
            Case "STARTSWITH"
                Select Case asRule(1).ToUpper
                    Case "NUMERIC"
                        If Not IsNumeric(Mid(sValue, 1, 1)) Then
                            ' The message shows only the first character, because that is all the
                            ' check looked at.
                            Return String.Format("Value: '{0}', is not numeric", Mid(sValue, 1, 1))
                        End If
                    Case "ALPHA"
                        Dim iCode As Integer = Asc(Mid(sValue, 1, 1))
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Return String.Format("Value: '{0}', is not an alpha character", Mid(sValue, 1, 1))
                        End If
                    Case Else
                        Dim found As Boolean = False
                        Dim asPrefixes() As String = Split(asRule(1), ",")
                        For c As Integer = 0 To asPrefixes.Length - 1
                            If sValue.StartsWith(asPrefixes(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            ' The whole value is shown here, with the prefix list exactly as
                            ' written in the rule.
                            Return String.Format("Value: '{0}', does not start with one of the following: '{1}'", sValue, asRule(1))
                        End If
                End Select
            Case "ENDSWITH"
                Select Case asRule(1).ToUpper
                    Case "NUMERIC"
                        If Not IsNumeric(Mid(sValue, sValue.Length, 1)) Then
                            Return String.Format("Value: '{0}', does not end with a number", Mid(sValue, sValue.Length, 1))
                        End If
                    Case "ALPHA"
                        Dim iCode As Integer = Asc(Mid(sValue, sValue.Length, 1))
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Return String.Format("Value: '{0}', does not end with an alpha character", Mid(sValue, sValue.Length, 1))
                        End If
                    Case Else
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(1), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            If sValue.EndsWith(asValues(c)) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            Return String.Format("Value: '{0}', does not end with one of the following: '{1}'", sValue, asRule(1))
                        End If
                End Select
            Case "SUBSTRING"
                Select Case asRule(3).ToUpper
                    Case "NUMERIC"
                        If Not IsNumeric(Mid(sValue, asRule(1), asRule(2))) Then
                            Return String.Format("Value: '{0}' is not numeric", (Mid(sValue, asRule(1), asRule(2))))
                        End If
                    Case "ALPHA"
                        ' Same empty-slice guard as Validate, so an out-of-range start reports a
                        ' failure instead of throwing.
                        Dim iCode As Integer = If(Mid(sValue, asRule(1), asRule(2)) = "", 0, Asc(Mid(sValue, asRule(1), asRule(2))))
                        If Not (iCode >= 65 And iCode <= 90) Then
                            Return String.Format("Value: '{0}' is not an alpha character", (Mid(sValue, asRule(1), asRule(2))))
                        End If
                    Case Else
                        Dim found As Boolean = False
                        Dim asValues() As String = Split(asRule(3), ",")
                        For c As Integer = 0 To asValues.Length - 1
                            If Mid(sValue, asRule(1), asRule(2)).ToUpper = asValues(c).ToUpper Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            ' The message shows the slice that was compared, in its original case,
                            ' even though the comparison ignored case.
                            Return String.Format("Value: '{0}' is not equal to any of: '{1}'", (Mid(sValue, asRule(1), asRule(2))), asRule(3))
                        End If
                End Select
            Case "REGEX"
                ' Splitting with a limit of 2 keeps any colons inside the pattern.
                Dim rxRule As New Regex(Split(sValidationText, ":", 2)(1))
                If Not rxRule.IsMatch(sValue) Then
                    ' Formatting rxRule prints its pattern, because Regex.ToString returns the
                    ' pattern text.
                    Return String.Format("Value: '{0}' has no match in: '{1}'", sValue, rxRule)
                End If
        End Select

        ' Reached only when no branch returned a message, so the result stays Nothing and means
        ' the value passed.
        Exit Function
    End Function

#End Region

End Class
