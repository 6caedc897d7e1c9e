' Extension methods that fill a DataSet from XML fetched over TCP with hand-built GET requests,
' plus colour brightness helpers and a serialization-based deep copy. Each fetch builds a request
' line ending in a blank line, connects, sends it, reads the reply and hands the bytes or text to
' ReadXml or ReadXmlSchema. The socket variants read until the reply ends in CR LF CR LF or the
' peer closes. ReadBeltadorEngineXMLFromHttp instead parses status line and headers and uses
' Content-Length to size the body. No state is shared between calls, and every fetch opens and
' closes its own connection.
Imports System.IO
Imports System.IO.Compression
Imports System.Security
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports LZ4
Public Module Extensions

	''' <summary>
	''' Converts a String to a Stream object
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ToStream(ByVal str As String) As Stream
		' The writer is flushed but not disposed, because disposing it would also close the
		' MemoryStream being returned; rewinding lets callers read from the start.
		Dim mstr As New MemoryStream
		Dim writer As New StreamWriter(mstr)
		writer.Write(str)
		writer.Flush()
		mstr.Position = 0
		Return mstr
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Sub ReadBeltadorEngineXML(ds As System.Data.DataSet, sHost As String, iPort As Integer, sCommand As String, Optional ByVal RecieveTimeout As Integer = 0)
		' "status" becomes "/status", so the request line always carries an absolute path.
		If Not sCommand.StartsWith("/") Then sCommand = "/" & sCommand

		' The request is a bare request line with no protocol version or headers, ended by an
		' empty line.
		Dim sHeader As String = "GET " & sCommand & vbCrLf & vbCrLf

		Dim clientSocket As New System.Net.Sockets.Socket(System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
		clientSocket.Connect(sHost, iPort)
		clientSocket.Send(System.Text.Encoding.UTF8.GetBytes(sHeader))

		Dim sTimer As New Stopwatch
		sTimer.Start()
		Dim stringReceived As Boolean = False
		Dim sError = ""

		Dim lBufferData As New List(Of Byte)
		Try

		' Waits in 10 ms steps for the first bytes; a readable socket with nothing available means
		' the peer closed. With RecieveTimeout 0 this only ends on data or close.
		While clientSocket.Available <= 0
			System.Threading.Thread.Sleep(10)
			If clientSocket.Poll(0, System.Net.Sockets.SelectMode.SelectRead) AndAlso clientSocket.Available <= 0 Then Exit While
			If RecieveTimeout > 0 Then
				If sTimer.ElapsedMilliseconds > RecieveTimeout Then
					sError = "Initial Timeout, no data."
					' Setting stringReceived here marks the timeout and also skips the read loop
					' below.
					stringReceived = True
					Exit While
				End If
			End If
		End While

		While stringReceived = False
			Dim iAvail As Integer = clientSocket.Available
			Select Case iAvail
				Case Is > 0
					' Restarting on every chunk makes the timeout measure idle time since the last
					' data, not total transfer time.
					sTimer.Reset()
					sTimer.Start()

					Dim bytes(iAvail - 1) As Byte
					clientSocket.Receive(bytes, iAvail, System.Net.Sockets.SocketFlags.None)
					lBufferData.AddRange(bytes)

					' The reply is complete when the buffer ends in bytes 13, 10, 13, 10; the
					' terminator is only seen if it arrives at the end of a received chunk.
					If lBufferData(lBufferData.Count - 1) = 10 Then
						If lBufferData(lBufferData.Count - 2) = 13 Then
							If lBufferData(lBufferData.Count - 3) = 10 Then
								If lBufferData(lBufferData.Count - 4) = 13 Then
									Exit While
								End If
							End If
						End If
					End If
				Case Else
					' Poll waits up to 10000 microseconds (10 ms); readable with nothing available
					' means the server closed, ending the loop with whatever was buffered.
					If clientSocket.Poll(10000, System.Net.Sockets.SelectMode.SelectRead) AndAlso clientSocket.Available <= 0 Then Exit While
			End Select
			If RecieveTimeout > 0 Then
				If sTimer.ElapsedMilliseconds > RecieveTimeout Then
					' A timeout after partial data keeps the buffer and puts its text in the error
					' message.
					sError = String.Format("Post Data Timeout, incomplete data. Data '{0}'", AlveZa.Global.Functions.BytesToString(lBufferData.ToArray()))
					stringReceived = True
					Exit While
				End If
			End If
		End While

		clientSocket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
		Finally
		' Runs even if a receive throws, so the socket is always released.
		clientSocket.Close()
		clientSocket.Dispose()
		End Try
		sTimer.Stop()

		' No bytes with a timeout throws TimeoutException; bytes with a timeout are still parsed,
		' and a parse failure becomes ArgumentException carrying the timeout text; a normal end
		' parses directly, letting ReadXml errors propagate.
		If lBufferData.Count = 0 AndAlso stringReceived Then
			Throw New TimeoutException(String.Format("Recieving Data Took Longer Than Expected. {0}", sError))
		Else
			If lBufferData.Count > 0 AndAlso stringReceived Then
				Try
					ds.ReadXml(New MemoryStream(lBufferData.ToArray()))
				Catch ex As Exception
					Throw New ArgumentException(String.Format("Response from DSE Malformed. {0}", sError))
				End Try
			Else
				ds.ReadXml(New MemoryStream(lBufferData.ToArray()))

			End If
		End If


	End Sub

	''' <summary>
	''' Takes a dataset and filles it from a Direct request to a alveZa XML datamap
	''' </summary>
	''' <param name="ds"></param>
	''' <param name="sPath"></param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub ReadBeltadorEngineXML(ds As System.Data.DataSet, sPath As String)
		Dim sServer As String = ""
		Dim sPort As Integer = 80

		' Uri supplies the scheme's default port when none is written, so the initial 80 is always
		' overwritten.
		Dim url As New Uri(sPath)
		sServer = url.Host
		sPort = url.Port

		Dim sHeader As String = "GET " & url.PathAndQuery & url.Fragment & vbCrLf & vbCrLf

		Dim clientSocket As New System.Net.Sockets.Socket(System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
		clientSocket.Connect(sServer, sPort)
		clientSocket.Send(System.Text.Encoding.UTF8.GetBytes(sHeader))

		Dim sRecieved As New System.Text.StringBuilder("")

		' No timeout applies here, so this waits until data arrives or the peer closes.
		While clientSocket.Available <= 0
			System.Threading.Thread.Sleep(10)
			If clientSocket.Poll(0, System.Net.Sockets.SelectMode.SelectRead) AndAlso clientSocket.Available <= 0 Then Exit While
		End While

		While True
			Dim iAvail As Integer = clientSocket.Available
			Select Case iAvail
				Case Is > 0
					Dim bytes(iAvail - 1) As Byte
					clientSocket.Receive(bytes, iAvail, System.Net.Sockets.SocketFlags.None)
					' Each chunk is decoded as UTF-8 and appended, and the end of the text is
					' checked for CR LF CR LF.
					sRecieved.Append(System.Text.Encoding.UTF8.GetString(bytes))

					If sRecieved(sRecieved.Length - 1) = ControlChars.Lf Then
						If sRecieved(sRecieved.Length - 2) = ControlChars.Cr Then
							If sRecieved(sRecieved.Length - 3) = ControlChars.Lf Then
								If sRecieved(sRecieved.Length - 4) = ControlChars.Cr Then
									Exit While
								End If
							End If
						End If
					End If
				Case Else
					If clientSocket.Poll(10000, System.Net.Sockets.SelectMode.SelectRead) AndAlso clientSocket.Available <= 0 Then Exit While
			End Select
		End While

		clientSocket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
		clientSocket.Close()
		clientSocket.Dispose()

		ds.ReadXml(New StringReader(sRecieved.ToString()))

	End Sub

	''' <summary>
	''' Does not use raw sockets, instead implements the full request protocol and consequently gets the entire Response.
	''' </summary>
	''' <param name="ds"></param>
	''' <param name="sHost">Hostname</param>
	''' <param name="iPort"></param>
	''' <param name="sCommand">The command line</param>
	''' <param name="RecieveTimeout">Timeout, in milliseconds to recieve entire response</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub ReadBeltadorEngineXMLFromHttp(ds As System.Data.DataSet, sHost As String, iPort As Integer, sCommand As String, Optional ByVal RecieveTimeout As Integer = 0)
		If Not sCommand.StartsWith("/") Then sCommand = "/" & sCommand
		Dim sHeader As String = "GET " & sCommand & vbCrLf & _
			"User-Agent: RequestXml" & vbCrLf & _
			vbCrLf
		Dim requestBytes As Byte() = Encoding.UTF8.GetBytes(sHeader)

		Using requestProxy As New TcpClient(sHost, iPort)
			' In TcpClient a ReceiveTimeout of 0 means reads wait indefinitely.
			requestProxy.ReceiveTimeout = RecieveTimeout

			Using networkStream As NetworkStream = requestProxy.GetStream()
				networkStream.Write(requestBytes, 0, requestBytes.Length)

				' Buffering lets the header parser read one byte at a time without a socket call
				' per byte.
				Using reader As BufferedStream = New BufferedStream(networkStream)
					' We must parse the response here
					' See: http://tools.ietf.org/html/rfc2616#section-7

					' Parse Response
					Dim bRead As Integer
					'List(Of Byte) For message size data 
					Dim innerBuffer As List(Of Byte) = New List(Of Byte)(1024)

					Dim httpTrailers As WebHeaderCollection = New WebHeaderCollection()
					Dim firstLine As Boolean = True

					' Read the status line and headers; an empty line ends them.
					While True
						'Read Header Data 
						bRead = reader.ReadByte()

						' A line ends only at CR followed by LF; a CR followed by anything else is
						' kept as ordinary data.
						If bRead = 13 Then
							bRead = reader.ReadByte()

							' Check Line Feed 
							If bRead = 10 Then
								' Message CRLF 
								If firstLine Then
									' The status line is discarded, so error statuses are not
									' detected here.
									firstLine = False
								ElseIf (innerBuffer.Count > 0) Then
									' Header key = value line, add to response headers 
									Dim key As String = Encoding.UTF8.GetString(innerBuffer.ToArray())
									' Add(String) splits "Name: value" text into a header entry.
									httpTrailers.Add(key)
								Else
									' Body follows after headers, so break 
									Exit While
								End If

								' Restart separator 
								innerBuffer.Clear()
							Else
								innerBuffer.Add(CByte(13))
								innerBuffer.Add(CByte(bRead))
							End If
						Else
							' Check for end of stream 
							If bRead = -1 Then
								' A stream that ends before the blank line leaves the headers
								' incomplete, and the body read that follows finds nothing.
								Exit While
							End If

							innerBuffer.Add(CByte(bRead))
						End If
					End While
					' Without Content-Length, the body is everything until the server closes the
					' connection.
					If httpTrailers(HttpRequestHeader.ContentLength) Is Nothing Then
						Using body As New MemoryStream()
							reader.CopyTo(body)
							body.Position = 0
							ds.ReadXml(body)
						End Using
						Return
					End If
					' A non-numeric header value makes this conversion throw InvalidCastException.
					Dim sContentLength As Int32 = CType(httpTrailers(HttpRequestHeader.ContentLength), Int32)

					If sContentLength < 0 Then
						Throw New InvalidDataException("Invalid Content-Length " & sContentLength)
					End If

					Dim remaining = sContentLength
					' Content-Length 20000 gives an 8192-byte buffer and reads of up to 8192, 8192
					' and 3616 bytes; Content-Length 0 gives an empty buffer, and the loop is
					' skipped.
					Dim buf As Byte() = New Byte(Math.Min(sContentLength, 8192) - 1) {}

					Using body As New MemoryStream()
						Do While remaining > 0
							Dim count As Integer = Math.Min(remaining, buf.Length)
							Dim bytesRead As Integer = reader.Read(buf, 0, count)
							' Read returns 0 only at end of stream, so fewer bytes arrived than
							' the header promised.
							If bytesRead = 0 Then
								Throw New EndOfStreamException("End of stream, expected " & sContentLength & " bytes, got " & (sContentLength - remaining) & " bytes")

							End If

							body.Write(buf, 0, bytesRead)
							remaining -= bytesRead

						Loop

						' Rewinding is needed because ReadXml reads from the current position.
						body.Position = 0
						ds.ReadXml(body)
					End Using
				End Using
			End Using
		End Using
	End Sub



	<System.Runtime.CompilerServices.Extension()>
	Public Sub ReadBeltadorEngineXMLSchema(ds As System.Data.DataSet, sPath As String)
		Dim sServer As String = ""
		Dim sPort As Integer = 80

		Dim urlParam As New Uri(sPath)
		sServer = urlParam.Host
		sPort = urlParam.Port

		' Same request format as ReadBeltadorEngineXML(ds, sPath), with no headers.
		Dim sHeader As String = "GET " & urlParam.PathAndQuery & urlParam.Fragment & vbCrLf & vbCrLf

		Dim clientSocket As New System.Net.Sockets.Socket(System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
		clientSocket.Connect(sServer, sPort)
		clientSocket.Send(System.Text.Encoding.UTF8.GetBytes(sHeader))
		' The stream does not own the socket, so closing it leaves the socket open; the Finally
		' block closes both.
		Dim ns = New System.Net.Sockets.NetworkStream(clientSocket, False)
		Try
		' The schema is read straight off the connection, so the server's reply must be schema XML
		' with no header lines before it.
		ds.ReadXmlSchema(ns)
		Finally
		ns.Close()
		clientSocket.Close()
		clientSocket.Dispose()
		End Try
	End Sub

#Region "Transform Extensions"

	<System.Runtime.CompilerServices.Extension()>
	Public Function WithBrightness(color As Color, brightness As Single) As Color
		' Alpha, hue and saturation are kept and only brightness changes; how out-of-range
		' brightness is treated depends on ColorEx.FromAHSB.
		Dim alpha As Integer = color.A
		Dim hue As Single = color.GetHue()
		Dim saturation As Single = color.GetSaturation()
		Return ColorEx.FromAHSB(alpha, hue, saturation, brightness)
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function Lighten(color As Color, percent As Single) As Color
		' hue here holds GetBrightness(); the change is relative, e.g. brightness 0.4 with percent
		' 0.5 gives 0.6, and nothing clamps the result to 1.
		Dim hue As Single = color.GetBrightness()
		Return color.WithBrightness(hue + (hue * percent))
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function Darken(color As Color, percent As Single) As Color
		Dim hue As Single = color.GetBrightness()
		' Brightness 0.4 with percent 0.25 gives 0.3, and percent 1 gives 0.
		Return color.WithBrightness(hue - (hue * percent))
	End Function

#End Region

	''' <summary>
	''' Returns a deep copy of an object. The object must be serializable
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function DeepCopy(Of T)(source As T) As T
		' Only the declared type T is checked, not the runtime type of source.
		If Not GetType(T).IsSerializable Then
			Throw New ArgumentException("The type must be serilizable.", "source")
		End If

		' A null source returns Nothing before any serializer is created.
		If System.[Object].ReferenceEquals(source, Nothing) Then
			Return Nothing
		End If

		' The binary round trip gives a new object graph; Serialize throws if any object reachable
		' from source is not serializable.
		Dim formatter As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
		Using stream As New System.IO.MemoryStream()
			formatter.[Serialize](stream, source)
			' The stream must be rewound so Deserialize reads what was just written.
			stream.Seek(0, System.IO.SeekOrigin.Begin)
			Return CType(formatter.Deserialize(stream), T)
		End Using
	End Function

End Module
