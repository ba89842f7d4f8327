' Stand-in for the terminals that the drivers talk to (ST STA50/STK50/STC50, MDA) and for the
' GSM modem in front of them. It is not a terminal: it keeps each terminal's state in memory
' and answers the drivers' frames from it, so that the program and the tests can run here.
'
' Usage: Terminal.exe KIND ENDPOINT [KIND ENDPOINT ...]
'   KIND      a class named KIND & "Terminal" in this program (st, mda, modem)
'   ENDPOINT  tcp:PORT      listens on 127.0.0.1:PORT, one connection at a time per client
'             pty:PATH      serves the far side of a pseudo-terminal made by socat
'             pty:PATH=HOST:PORT  (modem) the line dialled by ATD reaches HOST:PORT
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program

    Private ReadOnly _terminals As New Dictionary(Of String, TerminalBase)(StringComparer.OrdinalIgnoreCase)

    Public Sub Main(ByVal args As String())
        For i = 0 To args.Length - 2 Step 2
            Dim kind = args(i), endpoint = args(i + 1)
            If endpoint.StartsWith("tcp:") Then
                Listen(Create(kind), New IPEndPoint(IPAddress.Loopback, CInt(endpoint.Substring(4))))
            ElseIf endpoint.StartsWith("pty:") Then
                Attach(Create(kind), endpoint.Substring(4))
            Else
                Throw New ArgumentException("endpoint: " & endpoint)
            End If
        Next
        Console.WriteLine("ready")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>One terminal of each kind, shared by all its lines.</summary>
    Public Function Create(ByVal kind As String) As TerminalBase
        SyncLock _terminals
            If Not _terminals.ContainsKey(kind) Then
                Dim t = Type.GetType("Terminal." & kind & "Terminal", True, True)
                _terminals(kind) = DirectCast(Activator.CreateInstance(t), TerminalBase)
            End If
            Return _terminals(kind)
        End SyncLock
    End Function

    ''' <summary>Serves each client of a TCP port on a thread of its own; returns the listener.</summary>
    Public Function Listen(ByVal terminal As TerminalBase, ByVal endpoint As IPEndPoint) As TcpListener
        Dim listener As New TcpListener(endpoint)
        listener.Start()
        Start(Sub()
                  Try
                      While True
                          Dim client = listener.AcceptTcpClient()
                          Start(Sub()
                                    Using client
                                        terminal.Serve(client.GetStream(), Nothing)
                                    End Using
                                End Sub)
                      End While
                  Catch ex As SocketException
                      ' The listener was stopped.
                  Catch ex As ObjectDisposedException
                  End Try
              End Sub)
        Return listener
    End Function

    ''' <summary>Serves the far side of a pseudo-terminal; PATH=HOST:PORT passes a target on.</summary>
    Public Sub Attach(ByVal terminal As TerminalBase, ByVal spec As String)
        Dim parts = spec.Split("="c)
        Dim io As New FileStream(parts(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Start(Sub() terminal.Serve(io, If(parts.Length > 1, parts(1), Nothing)))
    End Sub

    Private Sub Start(ByVal work As ThreadStart)
        Dim t As New Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

End Module

''' <summary>A terminal kind: reads the line's requests and writes its answers.</summary>
Public MustInherit Class TerminalBase

    ''' <summary>Serves one line until it closes. target is the PATH=TARGET part, if any.</summary>
    Public MustOverride Sub Serve(ByVal io As Stream, ByVal target As String)

End Class
