' Tests each ScanItemValidation rule string against a passing and a failing value, and tests the
' two ISO 15434 format 06 field parsers.
Imports Xunit

Public Class ScanValidationTests

    <Theory>
    <InlineData("LENGTH:=:5", "12345", "1234", "Length is '4', expected '5'")>
    <InlineData("ISNUMERIC", "42", "4x", "Value: '4x', is not numeric")>
    <InlineData("STARTSWITH:AB,CD", "CD9", "XY9", "Value: 'XY9', does not start with one of the following: 'AB,CD'")>
    <InlineData("ENDSWITH:NUMERIC", "AB1", "1AB", "Value: 'B', does not end with a number")>
    <InlineData("SUBSTRING:3:2:NUMERIC", "AB12CD", "ABC1D", "Value: 'C1' is not numeric")>
    <InlineData("SUBSTRING:3:1:ALPHA", "ABCD", "AB", "Value: '' is not an alpha character")>
    <InlineData("REGEX:^\d{2}:\d{2}$", "12:34", "1234", "Value: '1234' has no match in: '^\d{2}:\d{2}$'")>
    Public Sub Rule_PassesGoodValue_FailsBadWithReason(sRule As String, sGood As String, sBad As String, sReason As String)
        ' ValidateReason returns Nothing on a pass and the failure message otherwise; SUBSTRING's
        ' start is 1-based, so 3:2 on ABC1D gives C1, and on AB it gives an empty value.
        Dim rule As New ScanItemValidation(sRule)
        Assert.True(rule.Validate(sGood))
        Assert.Null(rule.ValidateReason(sGood))
        Assert.False(rule.Validate(sBad))
        Assert.Equal(sReason, rule.ValidateReason(sBad))
    End Sub

    <Fact>
    Public Sub Iso15434Format06_BothParsersFindTheField()
        ' GS separates the fields of the 06 envelope and RS closes it before the EOT trailer; each
        ' field begins with its data identifier, such as S or 1P.
        Dim gs As String = Chr(29), rs As String = Chr(30)
        Dim sScan As String = "[)>" & rs & "06" & gs & "1PAB-100" & gs & "S4711" & gs & "Q5" & rs & Chr(4)
        Assert.Equal("4711", ParseIso15434_06_v2(sScan, "S"))
        Assert.Equal("AB-100", ParseIso15434_06_v2(sScan, "1P"))
        ' The two parsers spell the not-found result differently: UNKNOWN here, Unknown below.
        Assert.Equal("UNKNOWN", ParseIso15434_06_v2(sScan, "2P"))
        Assert.Equal("4711", ISO15434_06Parse(sScan, "S"))
        Assert.Equal("AB-100", ISO15434_06Parse(sScan, "1P"))
        Assert.Equal("Unknown", ISO15434_06Parse(sScan, "2P"))
    End Sub

End Class
