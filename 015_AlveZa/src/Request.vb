Imports System.Collections.Specialized
Imports System.Text

Namespace Components.Communications

    ''' <summary>
    ''' One request received from a connection: a request line such as "GET /Path?A=1&amp;B=2 HTTP/1.1"
    ''' or just "/Path?A=1". Each request gets its own GUID; the query string values are unescaped
    ''' ("+" stays "+") and looked up by name without regard to case.
    ''' </summary>
    Public Class Request

        Public Enum PostContentTypes
            FormURLEncoded
            MultipartFormData
        End Enum

        Private gGUID As Guid = Guid.NewGuid()
        Private cConnection As UserConnection
        Private nvQueryString As New NameValueCollection(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal cClient As UserConnection, ByVal btRequest() As Byte)
            cConnection = cClient
            Dim sLine As String = Encoding.UTF8.GetString(btRequest).Split(New Char() {ControlChars.Cr, ControlChars.Lf})(0)
            Dim sParts() As String = sLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If sParts.Length = 0 Then Exit Sub
            ' Without a method the path is the first word.
            Dim sPath As String = If(sParts.Length > 1 AndAlso Not sParts(0).StartsWith("/"), sParts(1), sParts(0))
            Dim iQuery As Integer = sPath.IndexOf("?"c)
            If iQuery = -1 Then Exit Sub
            For Each sPair As String In sPath.Substring(iQuery + 1).Split(New Char() {"&"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim iEquals As Integer = sPair.IndexOf("="c)
                If iEquals = -1 Then
                    nvQueryString.Add(Uri.UnescapeDataString(sPair), "")
                Else
                    nvQueryString.Add(Uri.UnescapeDataString(sPair.Substring(0, iEquals)), Uri.UnescapeDataString(sPair.Substring(iEquals + 1)))
                End If
            Next
        End Sub

        Public ReadOnly Property GUID() As Guid
            Get
                Return gGUID
            End Get
        End Property

        Public ReadOnly Property QueryString() As NameValueCollection
            Get
                Return nvQueryString
            End Get
        End Property

    End Class

End Namespace
