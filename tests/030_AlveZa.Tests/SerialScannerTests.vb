Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class SerialScannerTests

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>
    ''' Mono's SerialPort.Open also sets the DTR line, which no pseudo-terminal or pipe takes, so
    ''' the port's stream is opened here as Open opens it, by the port's name, without the line.
    ''' </summary>
    Private Shared Sub OpenPortStream(ByVal port As IO.Ports.SerialPort)
        Dim tStream As Type = GetType(IO.Ports.SerialPort).Assembly.GetType("System.IO.Ports.SerialPortStream")
        Dim oStream As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(tStream)
        tStream.GetField("fd", Hidden).SetValue(oStream, tStream.GetMethod("open_serial", Hidden).Invoke(Nothing, {port.PortName}))
        tStream.GetField("read_timeout", Hidden).SetValue(oStream, -1)
        GetType(IO.Ports.SerialPort).GetField("stream", Hidden).SetValue(port, oStream)
        GetType(IO.Ports.SerialPort).GetField("is_open", Hidden).SetValue(port, True)
    End Sub

    ''' <summary>
    ''' The row's port number 47 names the device COM47: here a pipe of that name in the working
    ''' directory. The scanner's own timer handler reads it, as each 50 ms tick would.
    ''' </summary>
    <Fact>
    Public Sub ReceivedBytes_SplitOnTerminator_RaiseScans()
        Dim dt As New DataTable("SerialScanner")
        For Each c In {"Parity", "StopBits", "DataBits", "HandShake", "BaudRate", "PortNumber", "Behavior"}
            dt.Columns.Add(c)
        Next
        dt.Rows.Add(0, 1, 8, 0, 9600, 47, "Keyboard")
        Dim scanner As New SerialScanner(dt.Rows(0))
        Dim scans As New List(Of String)
        AddHandler scanner.ScanRecieved, Sub(s, sScan) scans.Add(sScan)
        Dim port As IO.Ports.SerialPort = GetType(SerialScanner).GetField("spSerialPort", Hidden).GetValue(scanner)
        GetType(SerialScanner).GetProperty("tmrRead", Hidden).SetValue(scanner, New Timers.Timer)
        Dim tick As MethodInfo = GetType(SerialScanner).GetMethod("CheckIncomming", Hidden)

        Try
            Process.Start("mkfifo", port.PortName).WaitForExit()
            OpenPortStream(port)
            Using device As New FileStream(port.PortName, FileMode.Open, FileAccess.Write)
                For Each sChunk In {"ABC" & vbCr & vbLf & "12", "3" & vbCr}
                    device.Write(Text.Encoding.ASCII.GetBytes(sChunk), 0, sChunk.Length)
                    device.Flush()
                    tick.Invoke(scanner, {Nothing, Nothing})
                Next
            End Using
        Finally
            scanner.Close()
            File.Delete(port.PortName)
        End Try
        Assert.Equal("COM47", port.PortName)
        Assert.Equal({"ABC", "123"}, scans.ToArray())
    End Sub

    ''' <summary>
    ''' Settings given after construction are the ones Open opens with. No device COM48 exists, so
    ''' Open fails here after building the port.
    ''' </summary>
    <Fact>
    Public Sub Open_UsesSettingsGivenAfterConstruction()
        Dim scanner As New SerialScanner With {.PortNumber = 48, .BaudRate = SerialScanner.SerialBaudRates.Serial_19200, .HandShake = IO.Ports.Handshake.RequestToSend}
        Assert.ThrowsAny(Of Exception)(Sub() scanner.Open())
        Dim port As IO.Ports.SerialPort = GetType(SerialScanner).GetField("spSerialPort", Hidden).GetValue(scanner)
        Assert.Equal("COM48", port.PortName)
        Assert.Equal(19200, port.BaudRate)
        Assert.Equal(IO.Ports.Handshake.RequestToSend, port.Handshake)
    End Sub

End Class
