' Reads single HTTP header values directly from the raw request bytes without decoding the whole
' request. Each function finds a fixed marker with ByteIndexOf, skips a fixed byte count past it
' and reads up to a delimiter. A missing content type falls back to URL-encoded form data, while a
' missing length or boundary throws FormatException.
Option Explicit On 
Option Strict On

Imports System.Text
Imports AlveZa.Components.Communications.Request
Imports AlveZa.Global.Functions
Imports AlveZa.Global.Constants


Friend Module modHTTP
#Region " HTTP Request Parsing "

    Public Function GetContentType(ByVal btRequest() As Byte) As PostContentTypes
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim btContent() As Byte

        iStart = ByteIndexOf(btRequest, btCONTENT_TYPE, 0)

        ' A request with no content-type marker at all is treated as URL-encoded form data.
        If iStart = -1 Then
            Return PostContentTypes.FormURLEncoded
        End If

        iStart += 14
        ' The value ends at a semicolon, else at a line break, else at the end of the buffer, so
        ' any parameters after the semicolon are dropped before the comparison.
        iEnd = ByteIndexOf(btRequest, btSEMI_COLON, iStart)

        If iEnd = -1 Then
            iEnd = ByteIndexOf(btRequest, btVBCRLF, iStart)
        End If

        If iEnd = -1 Then
            iEnd = btRequest.Length
        End If

        btContent = GetSubBytes(btRequest, iStart, iEnd - iStart)

        ' The comparison is exact and case-sensitive, so any other spelling falls back to
        ' URL-encoded.
        If Encoding.UTF8.GetString(btContent) = Encoding.UTF8.GetString(btMULTIPART_FORM_DATA) Then
            Return PostContentTypes.MultipartFormData
        Else
            Return PostContentTypes.FormURLEncoded
        End If

    End Function

    Public Function GetContentLength(ByVal btRequest() As Byte) As Integer
        Dim iPos As Integer
        Dim sLength As String
        Dim iLength As Integer


        iPos = ByteIndexOf(btRequest, btCONTENT_LENGTH, 0)

        If iPos = -1 Then
            Throw New FormatException()
        End If

        iPos += 16
        sLength = ""

        ' Only consecutive ASCII digit bytes are collected, so digits 512 followed by a line break
        ' give 512. If there are no digits, or the number is beyond Integer range, TryParse fails
        ' and the function throws.
        Do While iPos < btRequest.Length _
          AndAlso btRequest(iPos) >= 48 _
          AndAlso btRequest(iPos) <= 57

            sLength &= Chr(btRequest(iPos))

            iPos += 1
        Loop

        If Not Integer.TryParse(sLength, iLength) Then
            Throw New FormatException()
        End If

        Return iLength
    End Function

    Public Function GetBoundary(ByVal btRequest() As Byte) As Byte()
        Dim iStart As Integer
        Dim iEnd As Integer

        iStart = ByteIndexOf(btRequest, btBOUNDARY, 0)

        If iStart = -1 Then
            Throw New FormatException()
        End If

        ' The boundary runs from 9 bytes past the marker to the line break or the end of the
        ' buffer, and is returned as raw bytes.
        iStart += 9
        iEnd = ByteIndexOf(btRequest, btVBCRLF, iStart)

        If iEnd = -1 Then
            iEnd = btRequest.Length
        End If

        Return GetSubBytes(btRequest, iStart, iEnd - iStart)
    End Function
#End Region

End Module
