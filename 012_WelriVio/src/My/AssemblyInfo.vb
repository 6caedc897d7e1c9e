Imports System.Runtime.CompilerServices

' The tests reach modWPFGlobals (a Friend module) as the controls do.
<Assembly: InternalsVisibleTo("012_WelriVio.Tests")>
