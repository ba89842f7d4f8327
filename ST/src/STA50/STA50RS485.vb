' Serial (RS485) flavour of the STA50 access controller: it supplies one RS485Stream as the
' device's communication stream and names STx485Config as its configuration type. When a
' connection is opening, the base handler runs first, then the port settings from the
' configuration are copied onto the stream; any failure cancels the open and rethrows.
Imports Obraria.HAL
Imports Obraria.Streams
Imports System.ComponentModel
Imports System.Runtime.InteropServices


Namespace STA50
#Region "Rssat50RS485"
    <Description("Controllo accessi STA50 Seriale"), ClassInterface(ClassInterfaceType.AutoDual), ShortDescription("STA50 v9.0+ Seriale"), ProgId("ST.STA50.STA50RS485")> _
    Public Class STA50RS485
        Inherits STA50Base

        ''' <summary>
        ''' Created with the instance and not reassigned in this class, so Stream always returns
        ''' this same object.
        ''' </summary>
        Private _stream As New RS485Stream
        Public Overrides ReadOnly Property Stream() As CommunicationStream
            Get
                Return _stream
            End Get
        End Property

        Public Overrides ReadOnly Property ConfigType() As System.Type
            Get
                Return GetType(STx485Config)
            End Get
        End Property

        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnConnectionOpening(e)

            If _stream Is Nothing Then
                e.Cancel = True
            Else
                Try
                    With DirectCast(Me.Config, STx485Config)
                        _stream.PortName = .PortName
                        _stream.Baudrate = .BaudRate
                        _stream.ReadTimeout = .ReadTimeOut
                        DirectCast(_stream, CommunicationStream).NewLine = .NewLine
                    End With
                    _stream.ReadBufferSize = 2 ^ 19
                Catch ex As Exception
                    e.Cancel = True
                    ' Cancel is set before rethrowing so the opening is marked cancelled even
                    ' though the exception still reaches the caller.
                    Throw
                End Try
            End If
        End Sub

    End Class
#End Region

End Namespace
