''' <summary>
''' A view model whose hosting window asks it before closing (OnClosing returns False to keep the
''' window open) and which can ask its host to close (CloseRequested).
''' </summary>
Public Interface IClosableViewModel
    Event CloseRequested()
    Function OnClosing() As Boolean
End Interface
