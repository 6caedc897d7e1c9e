''' <summary>
''' Gets and sets option info as a string, rebalances, and raises OptionUpdated with itself.
''' </summary>
Public Interface RuleOptionInterface
    Function GetOptionInfo() As String
    Function SetOptionInfo(str As String) As Boolean
    Sub ReBalance()
    Event OptionUpdated(ByVal sender As RuleOptionInterface)
End Interface
