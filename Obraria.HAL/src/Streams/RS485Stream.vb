Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.Obraria.Streams

    ''' <summary>Linea seriale (RS-485 tramite convertitore) su una porta del sistema.</summary>
    Public Class RS485Stream
        Inherits CommunicationStream

        ''' <summary>
        ''' The serial port, used unless the port name leads to a pseudo-terminal; at most one of
        ''' this and _file is set while the line is open.
        ''' </summary>
        Private _port As SerialPort
        ' Mono's SerialPort cannot open a pseudo-terminal (it fails setting modem lines the line
        ' lacks), so such a line is read and written as a file.
        Private _file As FileStream

        Public Property PortName As String = "COM1"
        Public Property Baudrate As Integer = 9600
        Public Property ReadBufferSize As Integer = 4096

        Public Overrides ReadOnly Property IsOpen As Boolean
            Get
                ' A file-backed line counts as open for as long as its stream exists, because
                ' there is no port state to ask.
                Return _file IsNot Nothing OrElse (_port IsNot Nothing AndAlso _port.IsOpen)
            End Get
        End Property

        Public Overrides ReadOnly Property HasData As Boolean
            Get
                Return Available() > 0
            End Get
        End Property

        ''' <summary>Byte ricevuti e non ancora letti.</summary>
        Private Function Available() As Integer
            ' A pseudo-terminal is read as a plain file, so the number of waiting bytes comes from
            ' the FIONREAD ioctl on its descriptor; n stays 0 if the call fails.
            If _file IsNot Nothing Then
                Dim n As Integer
                ioctl(CInt(_file.SafeFileHandle.DangerousGetHandle()), FIONREAD, n)
                Return n
            End If
            ' A closed line reports 0, so HasData is False and ReadByte returns -1 instead of
            ' throwing.
            Return If(IsOpen, _port.BytesToRead, 0)
        End Function

        Public Overrides Sub Open()
            ' Closing first lets Open be called again on an open line without leaking the previous
            ' handle.
            Close()
            ' Only absolute paths are checked, so names such as COM1 go straight to SerialPort.
            If PortName.StartsWith("/") AndAlso IsPseudoTerminal(PortName) Then
                ' A buffer size of 1 keeps bytes from being held in the stream, where FIONREAD
                ' would not see them.
                _file = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
                ' Taking the handle turns the stream's own buffer off, so FIONREAD counts every byte.
                _file.SafeFileHandle.DangerousGetHandle()
                Return
            End If
            ' The frame is fixed at 8 data bits, no parity and one stop bit; only the port name
            ' and speed can be set.
            _port = New SerialPort(PortName, Baudrate, Parity.None, 8, StopBits.One)
            _port.ReadBufferSize = ReadBufferSize
            ' NewLine is copied at open time, so changing it later has no effect until the next
            ' Open.
            _port.NewLine = NewLine
            _port.Open()
        End Sub

        Public Overrides Sub Close()
            ' Both handles are released and cleared, so Close on an already closed line does
            ' nothing.
            If _file IsNot Nothing Then
                _file.Dispose()
                _file = Nothing
            End If
            If _port IsNot Nothing Then
                If _port.IsOpen Then _port.Close()
                _port = Nothing
            End If
        End Sub

        Public Overrides Sub Flush()
            If _file IsNot Nothing Then
                ' A file has no input buffer to discard, so the waiting bytes are read one at a
                ' time until FIONREAD reports none.
                While Available() > 0
                    _file.ReadByte()
                End While
            ElseIf IsOpen Then
                _port.DiscardInBuffer()
            End If
        End Sub

        Public Overrides Sub Write(ByVal data As Byte())
            If _file IsNot Nothing Then
                _file.Write(data, 0, data.Length)
            Else
                _port.Write(data, 0, data.Length)
            End If
        End Sub

        Public Overrides Function ReadByte() As Integer
            ' Checking Available first keeps ReadByte from blocking, as the base class requires.
            If Available() = 0 Then Return -1
            Return If(_file IsNot Nothing, _file.ReadByte(), _port.ReadByte())
        End Function

#Region "Pseudo-terminals"

        ''' <summary>
        ''' Linux ioctl request code that returns the number of unread bytes.
        ''' </summary>
        Private Const FIONREAD As ULong = &H541B

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function ioctl(ByVal fd As Integer, ByVal request As ULong, ByRef value As Integer) As Integer
        End Function

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function readlink(ByVal path As String, ByVal buf As Byte(), ByVal size As IntPtr) As IntPtr
        End Function

        ''' <summary>Vero se name, o il link che è, porta a /dev/pts (come i link fatti da socat).</summary>
        Private Shared Function IsPseudoTerminal(ByVal name As String) As Boolean
            Dim buf(255) As Byte
            ' readlink returns the length of the link target, or a negative value when name is not
            ' a symbolic link.
            Dim n = readlink(name, buf, New IntPtr(buf.Length)).ToInt32()
            ' readlink adds no terminating zero, so exactly n bytes are decoded; a name that is
            ' not a link is tested as it stands.
            Dim target = If(n > 0, Encoding.ASCII.GetString(buf, 0, n), name)
            Return target.StartsWith("/dev/pts/")
        End Function

#End Region

    End Class

End Namespace
