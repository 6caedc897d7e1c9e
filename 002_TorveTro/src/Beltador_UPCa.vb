''' <summary>
''' UPC-A generator for 11 digits: the check digit is worked out here and ZXing lays out the guard
''' and digit modules (a UPC-A code is the EAN-13 code with a leading 0).
''' </summary>
Public Class Beltador_UPCa
    ''' <summary>
    ''' The UPC check digit of 11 digits: three times the sum of the digits in odd positions plus the
    ''' sum of those in even positions, and the digit that brings the total to a multiple of 10. For
    ''' "03600029145" that is 3 * 14 + 4 = 46, so "2".
    ''' </summary>
    Public Function GetCheckSum(ByVal sDigits As String) As String
        Dim iSum As Integer = 0
        For i As Integer = 0 To sDigits.Length - 1
            iSum += CInt(sDigits.Substring(i, 1)) * If(i Mod 2 = 0, 3, 1)
        Next
        Return CStr((10 - (iSum Mod 10)) Mod 10)
    End Function

    Public Function GetBarcode(ByVal sBarcodeText As String, ByVal sLabelText As String, ByVal iCharHeight As Integer, ByVal iBarWidth As Integer, ByVal TextFont As Font, ByVal clrFore As Color, ByVal clrBack As Color, ByVal clrTextFore As Color, ByVal clrTextBack As Color, ByVal TextAlign As GraphicsGlobal.TextLocations) As Bitmap
        Return Beltador_Code128.DrawModules(New ZXing.OneD.EAN13Writer().encode("0" & sBarcodeText & GetCheckSum(sBarcodeText)), sLabelText, iCharHeight, iBarWidth, TextFont, clrFore, clrBack, clrTextFore, clrTextBack, TextAlign)
    End Function
End Class
