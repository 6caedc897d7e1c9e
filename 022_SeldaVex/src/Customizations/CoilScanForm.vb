' Collects up to four coil results, each a serial, a PASS or FAIL status and, for failures, free
' detail lines, entered with Enter as the terminator. Keypress handlers treat the words BACK, DONE
' and REMOVE as commands, move focus with SendKeys and enable each next panel as the previous one
' finishes. GenerateResponse copies the enabled panels into TagValues, writes every tag over HTTP
' through WriteTag, then sets a preset tag. Only when all writes succeed does it raise
' CoilsScanned and close the form; a failed write shows its message and leaves the form open.
Imports System.ComponentModel
Imports System.IO
Imports AlveZa.Components

Namespace Customizations
Public Class CoilScanForm

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.CenterToScreen()
	End Sub

	''' <summary>
	''' TagNames and TagValues run in parallel: index (panel-1)*3 plus 0, 1 or 2 holds that panel's
	''' serial, status and details, so panel 2's status is index 4. Disabled panels keep their
	''' earlier value, "N/a" at first.
	''' </summary>
	Public TagNames As String() = {
		"TAGGROUP::DATASERVTAGS::TAG::Serial1", "TAGGROUP::DATASERVTAGS::TAG::Status1", "TAGGROUP::DATASERVTAGS::TAG::Details1",
		"TAGGROUP::DATASERVTAGS::TAG::Serial2", "TAGGROUP::DATASERVTAGS::TAG::Status2", "TAGGROUP::DATASERVTAGS::TAG::Details2",
		"TAGGROUP::DATASERVTAGS::TAG::Serial3", "TAGGROUP::DATASERVTAGS::TAG::Status3", "TAGGROUP::DATASERVTAGS::TAG::Details3",
		"TAGGROUP::DATASERVTAGS::TAG::Serial4", "TAGGROUP::DATASERVTAGS::TAG::Status4", "TAGGROUP::DATASERVTAGS::TAG::Details4"
	}
	Public TagValues As String() = {
		"N/a", "N/a", "N/a", "N/a", "N/a", "N/a",
		"N/a", "N/a", "N/a", "N/a", "N/a", "N/a"
	}

	Public Host As String = "N/A"
	Public Port As String = "19336"

	Public Event CoilsScanned(sender As Object, sQueryString As String)

	''' <summary>
	''' Clearing on focus makes a new scan replace the old text instead of appending to it.
	''' </summary>
	Private Sub RegularFocus(sender As Object, e As EventArgs) Handles txtStatus4.GotFocus, txtSerial4.GotFocus, txtStatus3.GotFocus, txtSerial3.GotFocus, txtStatus2.GotFocus, txtSerial2.GotFocus, txtStatus1.GotFocus, txtSerial1.GotFocus
		'used to clear the value fo all serial numbers when they are focused
		DirectCast(sender, TextBox).Text = ""
	End Sub
	''' <summary>
	''' The caret goes to the end, after a CRLF is added to non-empty text, so the next scanned line
	''' starts on its own line.
	''' </summary>
	Private Sub DetailFocus(sender As Object, e As EventArgs) Handles txtDetails1.GotFocus, txtDetails2.GotFocus, txtDetails3.GotFocus, txtDetails4.GotFocus
		'this feels silly but whatever
		If DirectCast(sender, TextBox).Text.EndsWith(vbCrLf) = False AndAlso DirectCast(sender, TextBox).Text <> "" Then
			DirectCast(sender, TextBox).Text += vbCrLf
		End If
		DirectCast(sender, TextBox).Select(DirectCast(sender, TextBox).Text.Length, 0)
	End Sub

	Private Sub SerialKeypress(sender As Object, e As KeyPressEventArgs) Handles txtStatus1.KeyPress, txtStatus2.KeyPress, txtStatus3.KeyPress, txtStatus4.KeyPress, txtSerial1.KeyPress, txtSerial2.KeyPress, txtSerial3.KeyPress, txtSerial4.KeyPress
		If e.KeyChar = ControlChars.Cr Then
			' Swallowing Enter keeps it out of the box; the current Text is taken as the finished
			' entry.
			e.Handled = True
			If DirectCast(sender, TextBox).Text.ToUpper = "BACK" Then
				DirectCast(sender, TextBox).Text = ""
				' The first serial box has no earlier box to step back to, so BACK there only
				' clears it.
				If sender IsNot txtSerial1 Then
					SendKeys.Send("+{TAB}")
				End If
			Else
				' The panel number is the last character of the box name, so "txtStatus3" gives
				' "3" and finds Panel3; names must end in one digit.
				Dim sPanel As String = Mid(DirectCast(sender, TextBox).Name, DirectCast(sender, TextBox).Name.Length, 1)

				If DirectCast(sender, TextBox).Name.StartsWith("txtStatus") Then
					' Any other word clears the box and exits before the Tab, so focus stays put
					' for a rescan.
					If DirectCast(sender, TextBox).Text.ToUpper <> "PASS" AndAlso DirectCast(sender, TextBox).Text.ToUpper <> "FAIL" Then
						DirectCast(sender, TextBox).Text = ""
						Exit Sub
					ElseIf DirectCast(sender, TextBox).Text.ToUpper = "PASS" Then
						' PASS needs no details, so they are emptied and disabled; FAIL below
						' enables them so the Tab lands there.
						Controls("Panel" & sPanel).Controls("txtDetails" & sPanel).Enabled = False
						Controls("Panel" & sPanel).Controls("txtDetails" & sPanel).Text = ""
						If sPanel <> "4" Then
							Controls("Panel" & (Integer.Parse(sPanel) + 1).ToString).Enabled = True
						Else
							GenerateResponse()
						End If
					Else
						Controls("Panel" & sPanel).Controls("txtDetails" & sPanel).Enabled = True

					End If

					SendKeys.Send("{TAB}")
				Else
					' DONE in a serial box ends entry early; that panel stays enabled, so its
					' blank serial and cleared details are written too.
					If DirectCast(sender, TextBox).Text.ToUpper = "DONE" Then
						Controls("Panel" & sPanel).Controls("txtDetails" & sPanel).Text = ""
						DirectCast(sender, TextBox).Text = ""

						GenerateResponse()
					Else
						SendKeys.Send("{TAB}")
					End If

				End If

			End If
		End If
	End Sub

	Private Sub txtDetails1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDetails1.KeyPress, txtDetails2.KeyPress, txtDetails3.KeyPress, txtDetails4.KeyPress
		If e.KeyChar = ControlChars.Cr Then
			Dim oTextBox As TextBox = DirectCast(sender, TextBox)
			Dim iThisPanel As Integer = CInt(Mid(oTextBox.Name, oTextBox.Name.Length, 1))
			' The text is split on CR only, so every line after the first still starts with LF.
			' That is why each check strips ControlChars.Lf.
			Dim sLines As String() = oTextBox.Text.Split({ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
			' With no lines, Enter is left unhandled.
			If sLines.Length = 0 Then
				Exit Sub
			End If

			' Only the last line is checked, so a command word counts only when it is the newest
			' entry.
			If Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "DONE" OrElse Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "BACK" OrElse Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "REMOVE" Then
				e.Handled = True
				oTextBox.Text = ""
				' The box is rebuilt without the command line; REMOVE also drops the line above
				' it. With lines A, B, REMOVE, iLastLine is 0 and only A remains; a lone command
				' gives a negative bound, the loop is skipped and the box ends empty.
				Dim iLastLine As Integer = CInt(IIf(Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "REMOVE", sLines.Length - 3, sLines.Length - 2))
				For iLine As Integer = 0 To iLastLine
					oTextBox.Text += Trim(sLines(iLine)).ToUpper
					If iLine <> iLastLine Then
						oTextBox.Text += vbCrLf
					End If
				Next
				' BACK leaves a trailing CRLF so a later return starts a fresh line, then
				' Shift+Tab goes to the previous control.
				If Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "BACK" Then
					oTextBox.Text += vbCrLf
					SendKeys.Send("+{TAB}")
				ElseIf Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "REMOVE" Then
					oTextBox.Select(oTextBox.Text.Length, 0)
				ElseIf Replace(Trim(sLines(sLines.Length - 1)), ControlChars.Lf, "").ToUpper = "DONE" Then
					Select Case iThisPanel
						Case 1
							Panel2.Enabled = True
							txtSerial2.Focus()
						Case 2
							Panel3.Enabled = True
							txtSerial3.Focus()
						Case 3
							Panel4.Enabled = True
							txtSerial4.Focus()

						Case 4
							GenerateResponse()
					End Select
				End If

			End If
		End If
	End Sub

	Private Sub GenerateResponse()

		Dim sQueryString As String = ""
		For iPanel As Integer = 1 To 4
			Dim oPanel As Control = Controls("Panel" & iPanel.ToString)
			' Only enabled panels are copied, so panels never reached keep their old TagValues.
			If oPanel.Enabled Then
				TagValues((iPanel - 1) * 3) = oPanel.Controls("txtSerial" & iPanel.ToString).Text
				' PASS is coded "1"; any other status, including a blank one, becomes "2".
				TagValues((iPanel - 1) * 3 + 1) = If(oPanel.Controls("txtStatus" & iPanel.ToString).Text.ToUpper = "PASS", "1", "2") 'txtStatus
				' Detail lines are joined with commas, so "A" and "B" on two lines become "A,B".
				TagValues((iPanel - 1) * 3 + 2) = Replace(oPanel.Controls("txtDetails" & iPanel.ToString).Text, vbCrLf, ",") 'txtDetails
			End If
		Next
		' Writes run one at a time; an exception stops the rest, earlier writes stay written and
		' the form remains open.
		Try
			WriteTags()
			' The preset tag is written only after all twelve coil tags succeed.
			Dim presetTag As Tags.Tag = TagHandler.GetInstance.Taglist.Tag("TAGGROUP::LeakPreset::TAG::DSLeakTest1.PRESET[51]")
			presetTag.Value = "1"
			WriteTag(presetTag)
		Catch ex As Exception
			MessageBox.Show(ex.Message)
			Exit Sub
		End Try
		RaiseEvent CoilsScanned(Me, sQueryString)
		frmMainScreen.getInstance.GalvezaCustomForm = Nothing
		Me.Close()
		MyBase.Dispose()
	End Sub


	Private Sub WriteTags()
		' One HTTP request per tag, in TagNames order.
		For i As Integer = 0 To TagNames.Length - 1
			Dim coilTag As Tags.Tag = TagHandler.GetInstance.Taglist.Tag(TagNames(i))
			coilTag.Value = TagValues(i)
			WriteTag(coilTag)
		Next
	End Sub

	Private Sub WriteTag(t As Tags.Tag)
		Dim dsreply As New DataSet
		Dim schema As New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>")
		' Loading the schema first gives the reply a Response table with ResponseStatus typed as
		' int.
		dsreply.ReadXmlSchema(schema)

		' ReadXml fetches the URL itself; only the value is escaped, the tag name goes in as it
		' stands.
		dsreply.ReadXml(String.Format("http://{0}:{1}/WRITE?WRITESTYLE=KEYPAIR&{2}={3}", Host, Port, t.FullName, Uri.EscapeDataString(t.Value)))
		' A status other than 1 in the first reply row throws, which GenerateResponse catches and
		' shows.
		If dsreply.Tables(0).Rows(0).Item("ResponseStatus") <> 1 Then
			Throw New Exception("Tag write failed: " & t.FullName)
		End If
	End Sub

	Private Sub CoilScanForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		txtSerial1.Focus()
	End Sub

	Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
		' Each tick brings the form back to the front of the window order.
		BringToFront()
	End Sub
End Class
End Namespace
