''' <summary>
''' Keeps BeltadorParameter objects in an ordered, non-generic list and exposes them by position,
''' which can be read or replaced, or by name, which is read-only, returns the first case-sensitive
''' match and gives Nothing when none matches.
''' </summary>
Public Class BeltadorParameterCollection
	Inherits System.Collections.CollectionBase

	Public Overridable Function Add(ByVal value As BeltadorParameter) As Integer
		Return List.Add(value)
	End Function

	Default Public Overridable Property Item(ByVal index As Integer) As BeltadorParameter
		Get
			Return CType(List(index), BeltadorParameter)
		End Get
		Set(ByVal value As BeltadorParameter)
			List(index) = value
		End Set
	End Property

	Default Public Overridable ReadOnly Property Item(ByVal sIndex As String) As BeltadorParameter
		Get
			For Each m As BeltadorParameter In List
				If m.Name = sIndex Then
					Return m
				End If
			Next
			Return Nothing
		End Get
	End Property
End Class
