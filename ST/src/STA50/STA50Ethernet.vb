Imports Obraria

Namespace STA50

    ''' <summary>Rappresenta il controllo accessi STA50 con Ethernet</summary>
    <ComponentModel.Description("Controllo accessi STA50 Ethernet")> _
    <HAL.ShortDescription("STA50 v9.0+ Ethernet")> _
    <Runtime.InteropServices.ProgId("ST.STA50.STA50Ethernet")> _
    <Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class STA50Ethernet
        Inherits STA50Base

#Region " Overrides "

        '
        ' Overridden property Stream
        '
        Overrides ReadOnly Property Stream() As Obraria.Streams.CommunicationStream
            Get
                Return Me._stream
            End Get
        End Property
        '
        ' Overridden property ConfigType
        '
        Overrides ReadOnly Property ConfigType() As System.Type
            Get
                Return GetType(STxEthernetConfig)
            End Get
        End Property
        '
        ' Comportamento specifico per lo STA50
        '
        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            ' The base class handler runs before any socket settings are applied to the stream.
            MyBase.OnConnectionOpening(e)

            ' Without a stream there is nothing to configure, so the connection attempt is
            ' cancelled instead.
            If _stream Is Nothing Then
                e.Cancel = True
                Return
            End If

            Try

                ' Config is cast to the type that ConfigType reports; a config of another type
                ' makes the cast throw, which the Catch below handles.
                With CType(Config, STxEthernetConfig)

                    ' The configured address is resolved through DNS and only the first result is
                    ' used, so a name resolving to two addresses connects to the first; an empty
                    ' result leaves HostName as an empty string.
                    Dim ips() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(.IPAddress)
                    Dim ip As String = ""

                    If ips.Length >= 1 Then
                        ip = ips(0).ToString
                    End If

                    _stream.HostName = ip
                    _stream.Port = .Port
                    _stream.ReadTimeout = .ReadTimeOut
                End With

            Catch ex As Exception
                ' The opening is flagged as cancelled and the exception is still rethrown, so the
                ' caller sees both.
                e.Cancel = True
                Throw
            End Try

            Return

        End Sub


#End Region

#Region " Metodi "

        ''' <summary>
        ''' Created with the instance and exposed through Stream; OnConnectionOpening sets its host,
        ''' port and timeout on each opening.
        ''' </summary>
        Private _stream As New Obraria.Streams.SocketStream

#End Region

    End Class

End Namespace
