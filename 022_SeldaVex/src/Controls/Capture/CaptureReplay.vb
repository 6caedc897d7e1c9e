' Replays a recorded capture by pushing each frame's values into the shared tag list, with
' playback timed to match the recording. The constructor parses a header and then every remaining
' frame from the byte array into _frames. Pressing play switches TagHandler into override mode and
' resets all tags, then starts a background loop. The loop applies the current frame, waits for
' the recorded gap and advances currentFrame. The UI handlers and the loop share currentFrame,
' isPlaying and cts. Stopping clears isPlaying and cancels cts, and labels are refreshed through
' UpdateLabels from either thread.
Imports System.IO
Imports MeldeNor
Imports MeldeNor.Capture
Imports MeldeNor.Capture.Model
Imports AlveZa.Components.Tags
Imports FontAwesome.Sharp

Namespace Controls.Capture
Public Class CaptureReplay
    ''' <summary>
    ''' Frames are stored in file order and indexed by currentFrame.
    ''' </summary>
    Private ReadOnly _frames As New List(Of CaptureFrame)
    Private currentFrame As Integer = 0
    Private isPlaying = False
    Dim initialTime As Date
    ''' <summary>
    ''' Replaced on every start, so StopTask cancels only the token of the loop that is currently
    ''' running.
    ''' </summary>
    Dim cts As Threading.CancellationTokenSource = New Threading.CancellationTokenSource()
    Public CloseAction As Action

    Public Sub New(ByVal fileBytes As Byte())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Get a stream and reader
        Dim stream = New MemoryStream(fileBytes)
        Dim reader = New BinaryReader(stream)
        Dim header = CaptureHeader.ReadHeader(reader)
        Dim duration = TimeSpan.FromMilliseconds(header.ElapsedTime)

        ' Frames are read until the stream runs out, so the header's frame count does not limit
        ' reading.
        While (stream.Position < stream.Length)
            Dim frame As CaptureFrame = CaptureFrame.ReadFrame(reader)
            _frames.Add(frame)
        End While

        ' Warns only when the file holds more frames than the header by two or more. With a header
        ' count of 100, reading 101 frames stays silent, reading 102 warns, and reading fewer
        ' never warns.
        If (_frames.Count - header.FrameCount > 1) Then
            MessageBox.Show($"Frame count in file did not match recorded frame count in header. {header.FrameCount} vs {_frames.Count}")
        End If

        ' A capture with no frames keeps the default start time.
        If _frames.Count > 0 Then
            initialTime = _frames(0).Time
        End If

        ' Initialize UI
        TitleLabel.Text = $"Replay: {initialTime.ToShortDateString}"
        ' Hours are shown only when the capture lasts an hour or more.
        MaxTimeLabel.Text = FormatTime(duration)
        ReplayProgress.Minimum = 0
        ' Maximum is the last frame index, which keeps ReplayProgress.Value = currentFrame in
        ' range. A negative Maximum throws, so no frames gives 0.
        ReplayProgress.Maximum = Math.Max(0, _frames.Count - 1)
    End Sub

    ''' <summary>
    ''' UpdateLabels does nothing before the handle exists, so the first refresh happens here once
    ''' the control is loaded.
    ''' </summary>
    Private Sub Loaded() Handles MyBase.Load
        UpdateLabels()
    End Sub

    Private Sub UpdateLabels()
        ' The playback loop calls this from a pool thread, so the refresh is marshalled onto the
        ' UI thread.
        If Me.IsHandleCreated Then
            If Me.InvokeRequired Then
                Me.Invoke(Sub() Update())
            Else
                Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A capture of 1 h 5 m 3 s gives "1:05:03". A capture of 42 s gives "00:42".
    ''' </summary>
    Private Function FormatTime(ByVal ts As TimeSpan) As String
        If ts.TotalHours >= 1 Then
            Return $"{CLng(Math.Floor(ts.TotalHours))}:{ts.ToString("mm\:ss")}"
        End If
        Return ts.ToString("mm\:ss")
    End Function

    Private Sub Update()
        If _frames.Count = 0 Then
            Return
        End If
        ' Elapsed time is measured from the first frame's timestamp, not from the header.
        Dim elapsedTime = _frames(currentFrame).Time - initialTime
        CurrentTimeLabel.Text = FormatTime(elapsedTime)
        FrameLabel.Text = $"Frame {currentFrame + 1}/{_frames.Count}"
        ReplayProgress.Value = currentFrame
        PausePlayButton.IconChar = IIf(isPlaying, IconChar.Pause, IconChar.Play)
    End Sub

    Private Sub StartTask()
        cts = New Threading.CancellationTokenSource()
        Task.Run(AddressOf RunLogicLoop, cts.Token)
    End Sub

    Private Sub StopTask()
        ' Clears isPlaying and cancels the token. The loop then stops at its next check, or its
        ' pending Delay ends early.
        TagHandler.GetInstance.HaltOverrideTagUpdates()
        isPlaying = False
        If cts IsNot Nothing Then
            cts.Cancel()
        End If

    End Sub

    Private Sub PausePlayButton_Click(sender As Object, e As EventArgs) Handles PausePlayButton.Click
        isPlaying = Not isPlaying

        If isPlaying Then
            ' Tags are reset before the first frame is applied. Playback restarts from frame 0
            ' when the position is already on the last frame.
            PauseAndClearTags()
            If currentFrame >= _frames.Count - 1 Then
                currentFrame = 0
            End If
            StartTask()
        Else
            StopTask()
        End If

        UpdateLabels()
    End Sub

    Private Sub PauseAndClearTags()
        TagHandler.GetInstance.BeginOverrideTagUpdates()

        For Each currentGroup As TagGroup In TagHandler.GetInstance.Taglist.TagGroups
            For Each currentTag As Tag In currentGroup.Tags.Values
                Try
                    'set tags to nothing so if they don't change between frames,
                    'they switch back to normal view immediately
                    If currentTag.Type = AlveZa.Components.Tags.Tag.Tag_Type.STR Then
                        currentTag.Value = "N/A"
                    ElseIf currentTag.Type = AlveZa.Components.Tags.Tag.Tag_Type.Bool Then
                        currentTag.Value = False
                    Else
                        currentTag.Value = 0
                    End If
                Catch
                End Try
            Next
        Next
    End Sub

    Private Sub ReverseButton_Click(sender As Object, e As EventArgs) Handles ReverseButton.Click
        ' The step is a tenth of the frame count, computed as a Double and rounded when stored.
        ' With 25 frames and position 10, 10 - 2.5 = 7.5 rounds to 8.
        currentFrame = Math.Max(0, currentFrame - (_frames.Count / 10))
        UpdateLabels()
    End Sub

    Private Sub ForwardButton_Click(sender As Object, e As EventArgs) Handles ForwardButton.Click
        ' With no frames this sets -1, but Update returns before any index is used.
        currentFrame = Math.Min(_frames.Count - 1, currentFrame + (_frames.Count / 10))
        UpdateLabels()
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        StopTask()
        CloseAction?.Invoke()
    End Sub

    Private Async Function RunLogicLoop() As Task
        Dim token = cts.Token
        While isPlaying AndAlso Not token.IsCancellationRequested
            Dim frame As CaptureFrame = _frames(currentFrame)

            '' Handle values
            For Each capturedValue In frame.Values
                Try
                    ' A known tag gets the value directly. An unknown name is split on colons,
                    ' using field 1 as the group and field 3 as the tag name. A missing group is
                    ' created, and the new tag receives values from the next pass onward. A
                    ' failure on one value is logged and skipped.
                    Dim foundTag = TagHandler.GetInstance().Taglist.Tag(capturedValue.Name)
                    If (foundTag IsNot Nothing) Then
                        foundTag.Value = capturedValue.Value
                    Else
                        Dim vals = capturedValue.Name.Split(":"c)
                        Dim tagGroupName = vals(1)
                        Dim tagName = vals(3)

                        Dim group = TagHandler.GetInstance.Taglist.TagGroups(tagGroupName)
                        If group Is Nothing Then
                            group = New TagGroup(tagGroupName, "IDLOOKUPS", -1, "")
                            TagHandler.GetInstance.Taglist.TagGroups.Add(group)
                        End If

                        group.Tags.Add(New Tag(tagName, tagGroupName, "", AlveZa.Components.Tags.Tag.Tag_Type.Real, -1, "", Nothing))
                    End If
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            Next

            ' Checked after the values are applied, so a stop does not advance the position.
            If token.IsCancellationRequested Then
                Exit While
            End If

            '' Sleepytime 
            Dim sleepTime = 0
            ' The wait equals the recorded gap to the next frame, for example 250 ms between
            ' frames at .000 and .250. On the last frame, StopTask clears isPlaying, so the loop
            ' ends after a zero delay.
            If currentFrame < _frames.Count - 1 Then
                Dim delta = _frames(currentFrame + 1).Time - frame.Time
                sleepTime = delta.TotalMilliseconds
                currentFrame += 1
            Else
                StopTask()
            End If

            UpdateLabels()
            Await Task.Delay(sleepTime, token)
        End While
    End Function
End Class
End Namespace
