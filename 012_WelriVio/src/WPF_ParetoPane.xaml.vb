' Copies the Pareto graph held by the pane's SPCParetoDisplay data context to the clipboard,
' converted to a bitmap, when the image menu is clicked.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Effects

Public Class WPF_ParetoPane


    Private Sub ImageMenu_Click(sender As Object, e As RoutedEventArgs)
        Dim myPareto As BeltadorSPC.SPCParetoDisplay = DataContext
        Clipboard.SetDataObject(modWPFGlobals.ConvertBitmapSourceToBitmap(myPareto.ParetoGraph))
    End Sub

End Class
