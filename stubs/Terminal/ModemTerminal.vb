' Stand-in for the GSM modem in front of a terminal. It is not a modem: it answers the AT
' commands that GSMStream sends and carries the call over TCP to the terminal stand-in that
' the dialled line reaches (ENDPOINT pty:PATH=HOST:PORT, see Program.vb).
'   AT...   -> OK            ATD... -> connects to HOST:PORT, CONNECT (NO CARRIER if it fails)
'   online: bytes pass both ways; +++ between two silences of Guard ms -> OK, command mode
'   ATH     -> hangs up, NO CARRIER; the far end closing the call -> NO CARRIER
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Collections.Concurrent

Public Class ModemTerminal
    Inherits TerminalBase

    ''' <summary>Silence before and after +++ (GSMStream keeps 1000 ms).</summary>
    Private Const Guard As Integer = 500

    Public Overrides Sub Serve(ByVal io As Stream, ByVal target As String)
        Dim line As New Line(io, target)
        line.Run()
    End Sub

    ''' <summary>One modem line: its command buffer and the call in progress.</summary>
    Private Class Line
        Private ReadOnly _io As Stream
        Private ReadOnly _out As Stream
        Private ReadOnly _target As String
        Private ReadOnly _rx As New BlockingCollection(Of Integer)
        Private _call As TcpClient
        Private _online As Boolean

        Public Sub New(ByVal io As Stream, ByVal target As String)
            _io = io
            _target = target
            ' A FileStream read on one thread and written on others can clash in its buffer:
            ' writes to a pseudo-terminal go through a stream of their own.
            If TypeOf io Is FileStream Then
                _out = New FileStream(DirectCast(io, FileStream).Name, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Else
                _out = io
            End If
        End Sub

        Public Sub Run()
            Start(AddressOf ReadLine)
            Dim command As New StringBuilder
            Dim pluses = 0
            Dim last = Now
            While True
                Dim b As Integer
                If Not _rx.TryTake(b, Guard) Then
                    If _online AndAlso pluses = 3 Then
                        pluses = 0
                        _online = False
                        Reply("OK")
                    End If
                    Continue While
                End If
                If b < 0 Then Exit While
                If _online Then
                    If b = AscW("+"c) AndAlso pluses < 3 AndAlso (pluses > 0 OrElse (Now - last).TotalMilliseconds >= Guard) Then
                        pluses += 1
                    Else
                        Dim data As New List(Of Byte)
                        For i = 1 To pluses
                            data.Add(CByte(AscW("+"c)))
                        Next
                        data.Add(CByte(b))
                        pluses = 0
                        Try
                            _call.GetStream().Write(data.ToArray, 0, data.Count)
                        Catch ex As Exception
                            ' The far reader reports the dropped call.
                        End Try
                    End If
                    last = Now
                ElseIf b = 13 Then
                    Execute(command.ToString.Trim.ToUpperInvariant)
                    command.Clear()
                ElseIf b <> 10 Then
                    command.Append(ChrW(b))
                End If
            End While
            HangUp()
            If _out IsNot _io Then _out.Dispose()
        End Sub

        ''' <summary>Reads the line into the queue; -1 when it closes.</summary>
        Private Sub ReadLine()
            Dim buf(255) As Byte
            Try
                While True
                    Dim n = _io.Read(buf, 0, buf.Length)
                    If n <= 0 Then Exit While
                    For i = 0 To n - 1
                        _rx.Add(buf(i))
                    Next
                End While
            Catch ex As Exception
            End Try
            _rx.Add(-1)
        End Sub

        Private Sub Execute(ByVal text As String)
            If text = "" Then Return
            If Not text.StartsWith("AT") Then
                Reply("ERROR")
            ElseIf text.StartsWith("ATD") Then
                HangUp()
                Try
                    Dim hostPort = _target.Split(":"c)
                    Dim client As New TcpClient(hostPort(0), CInt(hostPort(1)))
                    SyncLock Me
                        _call = client
                        _online = True
                    End SyncLock
                    Start(Sub() ReadCall(client))
                    Reply("CONNECT")
                Catch ex As Exception
                    Reply("NO CARRIER")
                End Try
            ElseIf text.StartsWith("ATH") Then
                Reply(If(HangUp(), "NO CARRIER", "OK"))
            Else
                Reply("OK")
            End If
        End Sub

        ''' <summary>Passes the far end's bytes to the line until the call ends.</summary>
        Private Sub ReadCall(ByVal client As TcpClient)
            Dim buf(255) As Byte
            Try
                While True
                    Dim n = client.GetStream().Read(buf, 0, buf.Length)
                    If n <= 0 Then Exit While
                    SyncLock _out
                        _out.Write(buf, 0, n)
                        _out.Flush()
                    End SyncLock
                End While
            Catch ex As Exception
            End Try
            ' Only a call still up was dropped by its far end; a hang-up was answered already.
            SyncLock Me
                If _call IsNot client Then Return
                _call = Nothing
                _online = False
            End SyncLock
            client.Close()
            Reply("NO CARRIER")
        End Sub

        ''' <summary>Ends the call in progress, if any; True if there was one.</summary>
        Private Function HangUp() As Boolean
            Dim client As TcpClient
            SyncLock Me
                client = _call
                _call = Nothing
                _online = False
            End SyncLock
            If client Is Nothing Then Return False
            client.Close()
            Return True
        End Function

        Private Sub Reply(ByVal text As String)
            Dim data = Encoding.ASCII.GetBytes(vbCrLf & text & vbCrLf)
            Try
                SyncLock _out
                    _out.Write(data, 0, data.Length)
                    _out.Flush()
                End SyncLock
            Catch ex As Exception
                ' The line is gone.
            End Try
        End Sub

        Private Shared Sub Start(ByVal work As ThreadStart)
            Dim t As New Thread(work)
            t.IsBackground = True
            t.Start()
        End Sub
    End Class

End Class
