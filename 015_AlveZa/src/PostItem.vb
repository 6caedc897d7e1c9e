' Parses one multipart form part from raw bytes into a name, file name, content type and value.
' The constructor splits the input at the first header terminator into a header block and a body.
' It then searches the header block for the name, file-name and content-type markers. A part with
' a file-name marker keeps its body as a byte array, and any other part has its body decoded as
' UTF-8 text. The properties expose the parsed fields and let callers overwrite them.
Option Explicit On 
Option Strict On
Imports System.Text
Imports AlveZa.Global.Functions
Imports AlveZa.Global.Constants


Public Class PostItem
    Private sContentDisposition As String
    Private sName As String
    Private oValue As Object
    Private sFileName As String
    Private sContentType As String

    Public Sub New(ByVal btIn() As Byte)
        Dim iHead As Integer
        Dim iTail As Integer

        Dim btHead() As Byte
        Dim btTail() As Byte

        Dim iStart As Integer
        Dim iEnd As Integer


        ' The body starts 4 bytes after the terminator match and leaves out the last 4 bytes of
        ' the input. For example, 100 bytes with the terminator at 20 give a body of bytes 24 to
        ' 95, which is 72 bytes.
        iHead = ByteIndexOf(btIn, btEND_OF_PACKET, 0)
        iTail = iHead + 4

        ' Input with no terminator, or too short to hold both 4-byte skips, throws here instead of
        ' reaching GetSubBytes with a negative length.
        If iHead = -1 OrElse btIn.Length - iTail - 4 < 0 Then
            Throw New FormatException()
        End If

        btHead = GetSubBytes(btIn, 0, iHead)
        btTail = GetSubBytes(btIn, iTail, btIn.Length - iTail - 4)

        sContentDisposition = "form-data"

        iStart = ByteIndexOf(btHead, btNAME, 0)

        If iStart = -1 Then
            sName = ""
        Else
            ' The name starts a fixed 6 bytes past the marker and runs to the next double-quote
            ' byte, or to the end of the header if there is none.
            iStart += 6
            iEnd = ByteIndexOf(btHead, btCHR34, iStart)

            If iEnd = -1 Then
                iEnd = btHead.Length
            End If

            sName = Encoding.UTF8.GetString(GetSubBytes(btHead, iStart, iEnd - iStart))
        End If


        ' A miss returns -1, and adding 10 turns it into 9, so the test below is true only when
        ' the file-name marker was found.
        iStart = ByteIndexOf(btHead, btPOST_FILENAME, 0) + 10

        If iStart > 9 Then
            iEnd = ByteIndexOf(btHead, btCHR34, iStart)

            If iEnd = -1 Then
                iEnd = btHead.Length
            End If

            sFileName = Encoding.UTF8.GetString(GetSubBytes(btHead, iStart, iEnd - iStart))

            If iEnd < btHead.Length Then
                ' The content type is searched for only after the file name's closing quote, and
                ' its value runs to the end of the header block.
                iStart = ByteIndexOf(btHead, btCONTENT_TYPE, iEnd)
            Else
                iStart = -1
            End If

            If iStart = -1 Then
                sContentType = ""
            Else
                iStart += 14
                sContentType = Encoding.UTF8.GetString(GetSubBytes(btHead, iStart, btHead.Length - iStart))
            End If

            ' File parts hold a Byte() while plain fields hold a String, so callers must check the
            ' runtime type of Value before using it.
            oValue = btTail
        Else
            sFileName = ""
            sContentType = ""

            oValue = Encoding.UTF8.GetString(btTail)
        End If

    End Sub

    Public Property ContentType() As String
        Get
            Return sContentType
        End Get
        Set(ByVal Value As String)
            sContentType = Value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return oValue
        End Get
        Set(ByVal Value As Object)
            oValue = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return sFileName
        End Get
        Set(ByVal Value As String)
            sFileName = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Public Property ContentDisposition() As String
        Get
            Return sContentDisposition
        End Get
        Set(ByVal Value As String)
            sContentDisposition = Value
        End Set
    End Property

End Class
