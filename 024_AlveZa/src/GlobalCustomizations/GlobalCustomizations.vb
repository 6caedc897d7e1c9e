' Computes a one-digit check character for a barcode string from a position-weighted sum of its
' characters.
Namespace GlobalCustomizations
Public Module GlobalCustomizations


    Public Function GenerateDrariviaCheckDigit(sBarcodeIn As String) As String
        Dim sScrubbedBarcode As String
        ' Tildes are dropped before weighting, so they neither score nor shift positions. A
        ' Nothing result becomes an empty string, which gives a total of 0 and the digit "0".
        sScrubbedBarcode = If(Replace(sBarcodeIn, "~", ""), "")

        Dim iStartBarcodeLen As Integer
        Dim iTotalCount As Integer
        Dim iTempVal As Integer
        Dim iPlace As Integer

        Dim iCheckDigit As Integer

        iStartBarcodeLen = sScrubbedBarcode.Length
        iTotalCount = 0

        For ix As Integer = 1 To sScrubbedBarcode.Length
            Dim sTempDigit As String
            sTempDigit = Mid(sScrubbedBarcode, ix, 1)
            If IsNumeric(sTempDigit) Then
                iTempVal = Integer.Parse(sTempDigit)
            Else
                ' Letters score their alphabet position, with A=1 through Z=26 and case ignored.
                ' Any character that is neither a digit nor a letter scores 1.
                If Asc(sTempDigit.ToUpper) >= Asc("A") And Asc(sTempDigit.ToUpper) <= Asc("Z") Then
                    iTempVal = Asc(sTempDigit.ToUpper) - 64
                Else
                    iTempVal = 1
                End If
            End If

            iTotalCount = iTotalCount + (iTempVal * ix)

        Next

        ' An odd length adds 1 before the last decimal digit is taken. For example, "12C" gives
        ' 1×1+2×2+3×3=14, plus 1 is 15, so the result is "5".
        iTotalCount = iTotalCount + (iStartBarcodeLen Mod 2)
        iCheckDigit = iTotalCount Mod 10

        Return (iCheckDigit.ToString)

    End Function
End Module
End Namespace
