Imports System.IO
Imports System.Net

''' <summary>A pseudo-terminal pair made by socat: the driver opens Near, a stand-in serves Far.</summary>
Public NotInheritable Class PtyPair
    Implements IDisposable

    Private ReadOnly _socat As Process
    Public ReadOnly Near As String
    Public ReadOnly Far As String

    Public Sub New()
        Dim dir = Path.Combine(Path.GetTempPath(), "obraria-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Near = Path.Combine(dir, "near")
        Far = Path.Combine(dir, "far")
        _socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", Near, Far)) With {.UseShellExecute = False})
        Dim limit = Now.AddSeconds(5)
        While Not (File.Exists(Near) AndAlso File.Exists(Far)) AndAlso Now < limit
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _socat.HasExited Then _socat.Kill()
    End Sub

End Class

Public Module Stubs

    ''' <summary>Starts a terminal stand-in of the given kind on a free loopback port; returns the port.</summary>
    Public Function ListenTerminal(ByVal kind As String) As Integer
        Dim listener = Terminal.Program.Listen(Terminal.Program.Create(kind), New IPEndPoint(IPAddress.Loopback, 0))
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

End Module
