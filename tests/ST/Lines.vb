Imports Obraria.HAL
Imports ST

''' <summary>ST devices set up as the program does (address, then config), on the lines of the
''' ST terminal stand-in.</summary>
Friend Module Lines

    Private ReadOnly _port As New Lazy(Of Integer)(Function() Stubs.ListenTerminal("st"))

    ''' <summary>The stand-in that answers every line of these tests.</summary>
    Public ReadOnly Property Terminals As Terminal.STTerminal
        Get
            Return DirectCast(Terminal.Program.Create("st"), Terminal.STTerminal)
        End Get
    End Property

    Public ReadOnly Property EthernetPort As Integer
        Get
            Return _port.Value
        End Get
    End Property

    ''' <summary>Read timeout 3 s (the connect waits as long): parallel tests slow the first connects.</summary>
    Public Function Ethernet(Of T As {Device, New})(ByVal address As Integer, Optional ByVal port As Integer = 0) As T
        Dim dev As New T
        dev.Address = address
        dev.Config = New STxEthernetConfig("127.0.0.1", If(port = 0, _port.Value, port), 3000)
        Return dev
    End Function

    ''' <summary>A device on the near side of a pseudo-terminal whose far side the stand-in serves.</summary>
    Public Function Serial(Of T As {Device, New})(ByVal address As Integer, ByVal pair As PtyPair) As T
        Terminal.Program.Attach(Terminals, pair.Far)
        Dim dev As New T
        dev.Address = address
        dev.Config = New STx485Config(pair.Near, 9600, readTimeOut:=3000)
        Return dev
    End Function

    ''' <summary>A device whose modem (the modem stand-in on the pseudo-terminal) dials the stand-in's TCP port.</summary>
    Public Function Gsm(Of T As {Device, New})(ByVal address As Integer, ByVal pair As PtyPair) As T
        Terminal.Program.Attach(Terminal.Program.Create("modem"), pair.Far & "=127.0.0.1:" & EthernetPort)
        Dim dev As New T
        dev.Address = address
        dev.Config = New STxGSMConfig(pair.Near, 9600, "0123456789", 3000)
        Return dev
    End Function

End Module

''' <summary>A TCP line to the stand-in that damages one hex digit (the first after type and
''' address) of every frame going one way: the driver's requests or the terminal's replies.</summary>
Friend NotInheritable Class NoisyLine

    Public ReadOnly Port As Integer

    Public Sub New(ByVal damageReplies As Boolean)
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Dim pump = Sub(a As IO.Stream, b As IO.Stream, damage As Boolean)
                       Dim pos = 0
                       Try
                           Do
                               Dim c = a.ReadByte()
                               If c < 0 Then Exit Do
                               pos = If(c = 2, 0, pos + 1)
                               If damage AndAlso pos = 5 Then c = If(c = AscW("0"c), AscW("1"c), AscW("0"c))
                               b.WriteByte(CByte(c))
                           Loop
                       Catch ex As IO.IOException
                       End Try
                   End Sub
        Dim t As New Threading.Thread(
            Sub()
                Dim near = listener.AcceptTcpClient().GetStream()
                Dim far = New Net.Sockets.TcpClient("127.0.0.1", Lines.EthernetPort).GetStream()
                listener.Stop()
                Dim back As New Threading.Thread(Sub() pump(far, near, damageReplies))
                back.IsBackground = True
                back.Start()
                pump(near, far, Not damageReplies)
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

End Class
