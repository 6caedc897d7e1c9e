Namespace Validation
    ''' <summary>Edits one FileUploadConfiguration of the admin file-upload view.</summary>
    Partial Public Class FileUploadConfigurationControl
        Inherits System.Windows.Controls.UserControl
    End Class
End Namespace
