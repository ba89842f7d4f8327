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

    Public Function Ethernet(Of T As {Device, New})(ByVal address As Integer) As T
        Dim dev As New T
        dev.Address = address
        dev.Config = New STxEthernetConfig("127.0.0.1", _port.Value)
        Return dev
    End Function

    ''' <summary>A device on the near side of a pseudo-terminal whose far side the stand-in serves.</summary>
    Public Function Serial(Of T As {Device, New})(ByVal address As Integer, ByVal pair As PtyPair) As T
        Terminal.Program.Attach(Terminals, pair.Far)
        Dim dev As New T
        dev.Address = address
        dev.Config = New STx485Config(pair.Near, 9600)
        Return dev
    End Function

End Module
