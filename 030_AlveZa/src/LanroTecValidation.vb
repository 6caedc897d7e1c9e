' Reads barcode scans from a serial port and pulls values out of ISO/IEC 15434 formatted scan
' text. SerialScanner keeps its port settings in fields, builds a SerialPort from them in
' InitPort, and while open polls the port on a 50 ms timer. It buffers received text across ticks
' and raises ScanRecieved once for each complete, non-empty field. The module's functions take a
' decoded scan string and return the data that follows a given data identifier.
Option Explicit On
Option Strict On

''' <summary>Describes a collection of serial scanners</summary>
<Serializable()> _
Public Class SerialScannerCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Casts each stored element back to SerialScanner; setting an index replaces the scanner at
    ''' that position.
    ''' </summary>
    Default Public Overridable Property Item(ByVal index As Integer) As SerialScanner
        Get
            Return CType(List.Item(index), SerialScanner)
        End Get
        Set(ByVal value As SerialScanner)
            List.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the index the new scanner was stored at, as reported by the underlying list.
    ''' </summary>
    Public Overridable Function Add(ByVal value As SerialScanner) As Integer
        Return (List.Add(value))
    End Function

End Class


''' <summary>Serial Scanner</summary>
<Serializable()> _
Public Class SerialScanner

    ''' <summary>Event happens when data is received from serial port</summary>
    Public Event ScanRecieved(ByVal sender As SerialScanner, ByVal sScan As String)

    ''' <summary>Describes the Baud Rates supported by the .NET framework</summary>
    Public Enum SerialBaudRates
        Serial_2400 = 2400
        Serial_4800 = 4800
        Serial_9600 = 9600
        Serial_19200 = 19200
        Serial_38400 = 38400
        Serial_57600 = 57600
        Serial_115200 = 115200
    End Enum

    ''' <summary>
    ''' Gates the timer restart at the end of CheckIncomming, so polling stops once Close clears it.
    ''' </summary>
    Private bOpen As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so the Handles clause on CheckIncomming attaches to each new timer that
    ''' Open assigns here.
    ''' </summary>
    Private WithEvents tmrRead As System.Timers.Timer
    Private spSerialPort As New System.IO.Ports.SerialPort

    'Instance variable
    Private spParity As System.IO.Ports.Parity = System.IO.Ports.Parity.None
    Private spStopBits As System.IO.Ports.StopBits = System.IO.Ports.StopBits.One
    Private spDataBits As Integer = 8
    Private spHandshake As System.IO.Ports.Handshake = System.IO.Ports.Handshake.None
    Private spBaudRate As SerialBaudRates = SerialBaudRates.Serial_9600
    Private spPortNumber As Integer = 1
    Private spBehavior As String = "Keyboard"
    ''' <summary>
    ''' Carriage return by default; splits incoming scans into fields and is appended to every
    ''' string that Send writes.
    ''' </summary>
    Private sFieldTerminator As String = Constants.vbCr

#Region " Serial Port Checking "

    ''' <summary>
    ''' The timer is stopped first so a slow read cannot overlap the next tick. Because
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, ScanRecieved handlers run on
    ''' that thread.
    ''' </summary>
    Private Sub CheckIncomming(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrRead.Elapsed
        tmrRead.Stop()
        ' Static, so text after the last terminator is kept for the next tick and joined with the
        ' next bytes that arrive.
        Static sReceived As String = ""
        If (Me.spSerialPort.BytesToRead > 0) Then
            Dim bReceived() As Byte
            ' The upper bound is BytesToRead - 1, so the array holds exactly the bytes counted as
            ' waiting.
            ReDim bReceived(Me.spSerialPort.BytesToRead - 1)
            Me.spSerialPort.Read(bReceived, 0, bReceived.Length)
            sReceived &= System.Text.Encoding.ASCII.GetString(bReceived)
            If (InStr(sReceived, Me.sFieldTerminator) > -1) Then
                Dim bTrail As Boolean = sReceived.EndsWith(Me.sFieldTerminator)
                ' For example, "AB" CR "CD" gives {"AB","CD"} with no trailing terminator, so
                ' NumElements is 0, only "AB" is raised and "CD" stays buffered. "AB" CR "CD" CR
                ' gives {"AB","CD",""}, so all three are visited, the empty one is skipped and the
                ' buffer is cleared.
                Dim asReceived() As String = Split(sReceived, Me.sFieldTerminator)
                Dim NumElements As Integer = asReceived.Length - 1
                If Not bTrail Then
                    NumElements -= 1
                End If
                For i As Integer = 0 To NumElements
                    ' Trim removes only spaces, so the CR and LF replaces are needed for CRLF
                    ' scanners. With a CR terminator, "AB" CR LF "CD" CR LF splits to {"AB", LF &
                    ' "CD", LF}, and the LF is dropped here.
                    asReceived(i) = Trim(asReceived(i))
                    asReceived(i) = Replace(asReceived(i), vbLf, "")
                    asReceived(i) = Replace(asReceived(i), vbCr, "")
                    If asReceived(i) <> "" Then Me.ParseField(asReceived(i))
                Next
                If Not bTrail Then
                    sReceived = asReceived(asReceived.Length - 1)
                Else
                    sReceived = ""
                End If
            End If
        End If
        ' Continue checking for serial data
        If bOpen Then Me.tmrRead.Start()
    End Sub

#End Region

#Region " Properties "

    Public Property Behavior() As String
        Get
            Return Me.spBehavior
        End Get
        Set(ByVal value As String)
            Me.spBehavior = value
        End Set
    End Property

    Public Property FieldTerminator() As String
        Get
            Return Me.sFieldTerminator
        End Get
        Set(ByVal value As String)
            Me.sFieldTerminator = value
        End Set
    End Property

    Public Property Parity() As System.IO.Ports.Parity
        Get
            Return Me.spParity
        End Get
        Set(ByVal value As System.IO.Ports.Parity)
            Me.spParity = value
        End Set
    End Property

    Public Property StopBits() As System.IO.Ports.StopBits
        Get
            Return Me.spStopBits
        End Get
        Set(ByVal value As System.IO.Ports.StopBits)
            Me.spStopBits = value
        End Set
    End Property

    Public Property DataBits() As Integer
        Get
            Return Me.spDataBits
        End Get
        Set(ByVal value As Integer)
            Me.spDataBits = value
        End Set
    End Property

    Public Property HandShake() As System.IO.Ports.Handshake
        Get
            Return Me.spHandshake
        End Get
        Set(ByVal value As System.IO.Ports.Handshake)
            Me.spHandshake = value
        End Set
    End Property

    Public Property BaudRate() As SerialBaudRates
        Get
            Return Me.spBaudRate
        End Get
        Set(ByVal value As SerialBaudRates)
            Me.spBaudRate = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any value that CInt can convert, such as 3 or "3"; anything else throws on
    ''' conversion.
    ''' </summary>
    Public Property PortNumber() As Object
        Get
            Return Me.spPortNumber
        End Get
        Set(ByVal value As Object)
            Me.spPortNumber = CInt(value)
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        Me.spSerialPort = New System.IO.Ports.SerialPort
    End Sub

    ''' <summary>Creates a new serial scanner instance with data retrieved from a datarow</summary>
    ''' <param name="drRow">A datarow with bsefields to populate the instance with</param>
    Public Sub New(ByVal drRow As DataRow)
        Me.New()
        ' Fields are read only from a table named SerialScanner; other rows leave the defaults.
        ' Each column is cast directly, so a missing column or DBNull throws.
        If drRow.Table.TableName = "SerialScanner" Then
            With drRow
                Me.spParity = CType(.Item("Parity"), System.IO.Ports.Parity)
                Me.spStopBits = CType(.Item("StopBits"), System.IO.Ports.StopBits)
                Me.spDataBits = CInt(.Item("DataBits"))
                Me.spHandshake = CType(.Item("HandShake"), System.IO.Ports.Handshake)
                Me.spBaudRate = CType(.Item("BaudRate"), SerialBaudRates)
                Me.spPortNumber = CInt(.Item("PortNumber"))
                Me.spBehavior = CStr(.Item("Behavior"))
            End With
        End If
        ' The port is built here from the field values at this point. Open rebuilds it from the
        ' current values while it is closed, so properties set later still apply.
        Me.InitPort()
    End Sub

#End Region

#Region " Port Initialization Code "

    Private Sub InitPort()
        ' The port name is "COM" plus the number, so 3 gives "COM3". The enum value is the bit
        ' rate itself, so Serial_9600 passes 9600.
        Me.spSerialPort = New System.IO.Ports.SerialPort("COM" & CStr(Me.spPortNumber), Me.spBaudRate, Me.spParity, Me.spDataBits, Me.spStopBits)
        Me.spSerialPort.Handshake = Me.spHandshake
    End Sub

#End Region

#Region " Open - Close - Send"

    ''' <summary>Sends data to the Serial Port</summary>
    ''' <param name="sValue">The string value to send</param>
    Public Sub [Send](ByVal sValue As String)
        ' The terminator is added before the IsOpen check, and nothing is written while the port
        ' is closed.
        sValue &= Me.sFieldTerminator
        If Me.spSerialPort.IsOpen Then Me.spSerialPort.Write(sValue)
    End Sub

    Public Sub Open()
        If Me.spSerialPort IsNot Nothing Then
            If Not Me.spSerialPort.IsOpen Then Me.InitPort()
            Me.spSerialPort.Open()
            ' Set and start up the timer
            Me.bOpen = True
            ' A new timer is created on every Open; the 50 ms interval sets how long a scan can
            ' wait before it is read.
            Me.tmrRead = New System.Timers.Timer
            Me.tmrRead.Interval = 50
            Me.tmrRead.Start()
        Else
            Err.Raise(8001, Me, "Serial Port Not Configured")
        End If
    End Sub

    Public Sub Close()
        ' This does nothing unless the port is open. The timer is stopped before the port closes.
        If Me.spSerialPort.IsOpen Then
            Me.tmrRead.Stop()
            Me.spSerialPort.Close()
            Me.bOpen = False
        End If
    End Sub

#End Region

    Private Sub ParseField(ByVal sField As String)
        RaiseEvent ScanRecieved(Me, sField)
    End Sub

End Class

Public Module Beltador_ISO15434

    Public Function ISO15434_06Parse(ByVal Content As String, ByVal sIdentifier As String) As String
        ' Splits on the GS control character, the field separator in ISO/IEC 15434. The first
        ' field whose identifier matches wins; if none matches, the result is "Unknown".
        For Each sPart In Content.Split(Chr(29))
            If GetDI(sPart.ToCharArray) = sIdentifier Then
                Return GetData(sPart, sIdentifier)
            End If
        Next
        Return "Unknown"
    End Function

    ''' <summary>
    ''' Returns the prefix up to and including the first letter, so "1P12345" gives "1P" and "Q5"
    ''' gives "Q". With no letter it returns Chr(0).
    ''' </summary>
    Public Function GetDI(ByVal Data As Char()) As String
        For i As Integer = 0 To Data.Length - 1
            If Char.IsLetter(Data(i)) Then
                Return Left(New String(Data), i + 1)
            End If
        Next
        Return Chr(0)
    End Function

    ''' <summary>
    ''' Keeps the text after the first occurrence of DI and turns each control character into
    ''' Chr(0), so "1P123" with DI "1P" gives "123".
    ''' </summary>
    Public Function GetData(ByVal Data As String, ByVal DI As String) As String
        Data = Data.Substring(Data.IndexOf(DI) + Len(DI))
        For Each digit As Char In Data
            If Char.IsControl(digit) Then Data = Data.Replace(digit, Chr(0))
        Next
        Return Data
    End Function

    Public Function ParseIso15434_06_v2(ByVal Content As String, ByVal sIdentifier As String) As String
        'for some stupid reason, the data set is broken into two pieces but separated by 1Eh which is NOT in print so the spaces are just simply not there so what i will do is i will chose the string that isnt just the header's
        Dim ret As String = "UNKNOWN"

        ' When RS separates the content into more than one record, only the second record is
        ' searched, for example "06" GS "1P123" GS "Q5".
        Dim asRecords As String() = Content.Split(New String() {Chr(30)}, StringSplitOptions.RemoveEmptyEntries) : If asRecords.Length > 1 Then Content = asRecords(1)

        Dim asFields As String() = Content.Split(New String() {Chr(29)}, StringSplitOptions.RemoveEmptyEntries)
        ' Starts at 1 to skip the first field. A field matches only when it begins with
        ' sIdentifier, so "P" will not match "1P123". Later matches overwrite earlier ones, and
        ' the result stays "UNKNOWN" when none match.
        For index As Integer = 1 To asFields.Length - 1
            Dim current As String = asFields(index)

            If current.IndexOf(sIdentifier) = 0 Then
                ret = current.Substring(sIdentifier.Length)
            End If
        Next

        Return ret
    End Function
End Module
