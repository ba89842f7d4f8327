' Connects an STK50 over a socket stream that is created with the instance. Each time a connection
' opens, the stream is configured with the host, port and read timeout from STxEthernetConfig.
#Region " Imports "

Imports System
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Obraria.Streams
Imports Obraria.HAL

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe rappresenta una bollatrice STK50 che comunica sulla porta ethernet.
	''' </devdoc>
	<Description("Bollatrice STK50 Ethernet"), ProgId("ST.STK50.STK50Ethernet"), ClassInterface(ClassInterfaceType.AutoDual), ShortDescription("STK50 v9.0+ Ethernet")> _
	Public Class STK50Ethernet
		Inherits STK50Base

#Region " Campi "

		Private _stream As New SocketStream

#End Region

#Region " Proprietà ed Eventi "

		Public Overrides ReadOnly Property Stream() As CommunicationStream
			Get
				Return Me._stream
			End Get
		End Property

		Public Overrides ReadOnly Property ConfigType() As Type
			Get
				' Tells the base which configuration class Config must hold; OnConnectionOpening
				' casts Config to it.
				Return GetType(STxEthernetConfig)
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
				Try
					With DirectCast(Me.Config, STxEthernetConfig)
						' The host name is resolved on every open, and only the first returned
						' address is given to the stream.
						Dim addresses As IPAddress() = Dns.GetHostAddresses(.IPAddress)
						Dim address As String = ""
						If addresses.Length >= 1 Then
							address = addresses(0).ToString
						End If
						Me._stream.HostName = address
						Me._stream.Port = .Port
						Me._stream.ReadTimeout = .ReadTimeOut
					End With
				Catch ex As Exception
					' A lookup or cast failure cancels the open and still propagates to the
					' caller.
					e.Cancel = True
					Throw
				End Try
			End If

		End Sub

#End Region

	End Class

End Namespace
