''' <summary>
''' What MelremexDataVac's SelectionMade hands on: whether a sales order was chosen and the chosen text
''' ("CANCEL" when not).
''' </summary>
Public Class SalesOrderChoiceEvenArgs
    Inherits EventArgs

    Public Enum SalesOrderResponseType
        Ok
        Failed
    End Enum

    Public ReadOnly Property ResponseType As SalesOrderResponseType
    Public ReadOnly Property Response As String

    Public Sub New(responseType As SalesOrderResponseType, response As String)
        Me.ResponseType = responseType
        Me.Response = response
    End Sub
End Class
