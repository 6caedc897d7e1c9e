''' <summary>
''' Holds six DmtxChannel objects, created together the first time Channels is read and returned as
''' the same array afterward.
''' </summary>
Public Class DmtxChannelGroup

	Public Sub New()

	End Sub

	Private _channels As DmtxChannel()

	Friend ReadOnly Property Channels() As DmtxChannel()
		Get
			If _channels Is Nothing Then
				' In Visual Basic the bound 5 is the last index, so this makes six elements,
				' indexes 0 through 5.
				_channels = New DmtxChannel(5) {}
				For i As Integer = 0 To _channels.Length - 1
					_channels(i) = New DmtxChannel()
				Next
			End If
			Return _channels
		End Get
	End Property

End Class
