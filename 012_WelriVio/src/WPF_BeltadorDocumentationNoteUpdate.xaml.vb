Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

Partial Public Class WPF_BeltadorDocumentationNoteUpdate

#Region " Variables and properties "


    Private sLabelText As String = "Notes for "
    Private sTextBoxText As String = ""
    Private sFilename As String = ""
    Private bCancel As Boolean = False


    ''' <summary>
    ''' Raised by both buttons, and wasacancel is True only for Cancel. The control never closes
    ''' itself, so the handler decides.
    ''' </summary>
    Public Event WantsToClose(ByVal itself As WPF_BeltadorDocumentationNoteUpdate, ByVal wasacancel As Boolean)
    ''' <summary>
    ''' A "safe" method of accessing the current Filename without having to worry about the label text.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Filename() As String
        Get
            Return sFilename
        End Get
        Set(ByVal Value As String)
            sFilename = Value
            ' The title shows "Notes for " plus the filename, e.g. "Notes for A.txt", while
            ' Filename keeps the bare value.
            LabelText = Value
        End Set
    End Property
    ''' <summary>
    ''' The label above the textbox - "Date/Shift/Line/Machine/Station/Item"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LabelText() As String
        Get
            Return sLabelText
        End Get
        Set(ByVal Value As String)
            ' The prefix is added on every set, so the getter always returns the prefixed text.
            sLabelText = "Notes for " + Value
            TitleLabel.Content = sLabelText
        End Set
    End Property
    ''' <summary>
    ''' The reason why you came to this window in the first place - the note itself.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TextBoxText() As String
        Get
            Return sTextBoxText
        End Get
        Set(ByVal Value As String)
            sTextBoxText = Value
            NoteTextBox.Text = Value
        End Set
    End Property

#End Region


#Region " Class-specific methods "


    ''' <summary>
    ''' Change the note text and check to see if this bugger's ready to close.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TryToClose()
        ' Runs before the event even on Cancel, so handlers reading TextBoxText always get the
        ' edited box text.
        TextBoxText = NoteTextBox.Text
        RaiseEvent WantsToClose(Me, bCancel)
    End Sub


#End Region


#Region " UI events "


    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        bCancel = False
        TryToClose()
    End Sub

    Private Sub Button_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        bCancel = True
        TryToClose()
    End Sub


#End Region


End Class
