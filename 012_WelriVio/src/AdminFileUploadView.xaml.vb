Imports AlveZa.BeltadorLookup.Lookup
Public Partial Class AdminFileUploadView : Inherits System.Windows.Controls.UserControl
End Class
