Imports System.Runtime.CompilerServices

' The tests reach the Friend HTTP parsing module.
<Assembly: InternalsVisibleTo("015_AlveZa.Tests")>
