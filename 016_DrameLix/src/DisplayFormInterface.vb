' Contract with one member, DisplayForm, taking no arguments and returning nothing.
Imports TormeMex.ConnectionProviders

Public Interface DisplayFormInterface
    Sub DisplayForm()
End Interface
