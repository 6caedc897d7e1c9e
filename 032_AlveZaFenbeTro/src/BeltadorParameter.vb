''' <summary>
''' Holds one named parameter: its name, display text, value, direction and .NET type, set one by
''' one after the empty constructor or all at once through the five-argument constructor.
''' </summary>
Public Class BeltadorParameter
	Public Property Name As String
	Public Property Display As String
	Public Property Value As Object
	Public Property Direction As System.Data.ParameterDirection
	Public Property DataType As System.Type

	Public Sub New()
	End Sub

	Public Sub New(ByVal sNewName As String, ByVal sNewDisplay As String, ByVal oNewValue As Object, ByVal dNewDirection As System.Data.ParameterDirection, ByVal dtNewDataType As System.Type)
		Me.New()
		Name = sNewName
		Display = sNewDisplay
		Value = oNewValue
		Direction = dNewDirection
		DataType = dtNewDataType
	End Sub
End Class
