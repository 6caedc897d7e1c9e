' Defines one parse operation from a string to an object, with an optional default result.
Namespace Interfaces
Public Interface IRegularExpression
    Function Parse(value As String, Optional defaultResult As Object = Nothing) As Object


End Interface
End Namespace
