' Lets callers set or read the waiting message shown by this loading animation user control.
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class LoadingAnimation
  Inherits UserControl

#Region " Public Component Properties "

  ''' <summary>
  ''' Holds no backing field, so the text lives only in the WaitMessage element.
  ''' </summary>
  Public Property WaitingMessage As String
    Get
      Return WaitMessage.Text
    End Get

    Set(value As String)
      WaitMessage.Text = value
    End Set
  End Property

#End Region

End Class
