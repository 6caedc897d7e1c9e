' The class declares no members, so it adds no behaviour in code.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects

Public Class WPF_SPCMetrics

End Class
