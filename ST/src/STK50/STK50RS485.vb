' Connects an STK50 over an RS485 serial stream. Each time a connection opens, the port name, baud
' rate, read timeout and line ending are copied from STx485Config to the stream.
#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Obraria.Streams
Imports Obraria.HAL

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe rappresenta una bollatrice STK50 che comunica sulla porta seriale RS485.
	''' </devdoc>
	<Description("Bollatrice STK50 Seriale")> _
	<ProgId("ST.STK50.STK50RS485")> _
	<ClassInterface(ClassInterfaceType.AutoDual)> _
    <ShortDescription("STK50 v9.0+ Seriale")> _
    Public Class STK50RS485
		Inherits STK50Base

#Region " Campi "

		Private _stream As New RS485Stream

#End Region

#Region " Proprietà ed Eventi "

		Public Overrides ReadOnly Property Stream() As CommunicationStream
			Get
				Return Me._stream
			End Get
		End Property

        Public Overrides ReadOnly Property ConfigType() As Type
            Get
                ' OnConnectionOpening casts Config to this type after the base has checked that it
                ' is not null.
                Return GetType(STx485Config)
            End Get
        End Property

#End Region

#Region " Metodi "

		''' <summary>
		''' Apertura della connessione.
		''' </summary>
        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnConnectionOpening(e)
            If Me._stream Is Nothing Then
                e.Cancel = True
            Else
                ' The read buffer size is fixed at 524288 bytes, set after the configuration
                ' values and not taken from them. Any failure cancels the open and is rethrown.
                Try
                    With DirectCast(Me.Config, STx485Config)
                        Me._stream.PortName = .PortName
                        Me._stream.Baudrate = .BaudRate
                        Me._stream.ReadTimeout = .ReadTimeOut

                        Me._stream.NewLine = .NewLine
                    End With
                    'FIX TICKET 0002854
                    Me._stream.ReadBufferSize = 524288
                Catch ex As Exception
                    e.Cancel = True
                    Throw
                End Try
            End If
        End Sub

#End Region

	End Class

End Namespace
