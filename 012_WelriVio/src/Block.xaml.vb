Imports System.Windows.Controls

Partial Public Class Block
    Inherits UserControl
End Class
