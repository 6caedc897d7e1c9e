Imports System.Net.Http

''' <summary>
''' Requests to the engine's HTTP side that carry form fields.
''' </summary>
Public NotInheritable Class DSESystem

    ''' <summary>
    ''' POSTs the fields URL-encoded and returns the answer's text.
    ''' </summary>
    Public Shared Async Function MakeAsyncPostWebRequest(url As String, fields As Dictionary(Of String, String)) As Task(Of String)
        Using client As New HttpClient()
            Dim response = Await client.PostAsync(url, New FormUrlEncodedContent(fields))
            Return Await response.Content.ReadAsStringAsync()
        End Using
    End Function

End Class
