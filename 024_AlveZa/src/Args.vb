' Parses the process command line once into a shared dictionary of upper-cased switch names and
' their values. The dictionary is built lazily the first time Mappings is read. Setting Mappings
' to Nothing makes the next read parse the command line again.
Imports System.Collections.Generic

Namespace [Global]
    Public Class Args
        Private Shared ArgMappings As Dictionary(Of String, String) = Nothing

        Public Shared Property Mappings As Dictionary(Of String, String)
            Get
                If ArgMappings Is Nothing Then
                    ArgMappings = New Dictionary(Of String, String)

                    InitializeCommandArgs()
                End If

                Return ArgMappings
            End Get
            Set(value As Dictionary(Of String, String))
                ArgMappings = value
            End Set
        End Property

        Public Shared Sub InitializeCommandArgs()
            ' Mappings that are already filled are kept, so repeat calls do not parse again.
            If (Not ArgMappings Is Nothing) AndAlso ArgMappings.Count > 0 Then Exit Sub

            Dim crArgs() As String = System.Environment.GetCommandLineArgs() '## Okay, this is really odd behavior, but the calling assembly gets wrapped completely inside Args()
            Dim listArgs As List(Of String) = crArgs.[Select](Function(s) s).ToList()

            If listArgs.Count > 0 Then
                ' Drops the first entry, which is the program's own path.
                listArgs.RemoveAt(0)

                For i = 0 To listArgs.Count - 1
                    Dim cArgument As String = listArgs(i)
                    Dim sParts() As String

                    If cArgument.Contains(":") Then
                        ' Splits only at the first colon, so "/xmlpath:C:\data" gives key XMLPATH
                        ' and value "C:\data".
                        sParts = cArgument.Split(New Char() {":"c}, 2)
                    Else
                        ' A bare switch such as "-verbose" is stored with the value "true".
                        sParts = New String() {cArgument, "true"}
                    End If

                    If sParts(0).StartsWith("-") OrElse sParts(0).StartsWith("/") Then sParts(0) = sParts(0).Substring(1)
                    Dim sKey As String = sParts(0).ToUpper()
                    Dim sValue As String = sParts(1)

                    ' A repeated switch keeps its last value.
                    If ArgMappings.ContainsKey(sKey) Then
                        ArgMappings(sKey) = sValue
                    Else
                        ArgMappings.Add(sKey, sValue)
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace
