' Connects an STK50 through a GSM stream. Dial settings from STxGSMConfig are copied to the stream
' both when a connection opens and whenever the configuration changes. The device counts as
' connected only while the stream is open and CDC is set. When CDC drops on an open stream, the
' device disconnects and reports a Reconnecting state.
#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Obraria.Streams
Imports Obraria.HAL
Imports Obraria.HAL.Enums

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe rappresenta una bollatrice STK50 che comunica attraverso un modem GSM.
	''' </devdoc>
	<ProgId("ST.STK50.STK50GSM")> _
    <ShortDescription("STK50 v9.0+ con modem")> _
    <Description("Bollatrice STK50 con Modem")> _
    <ClassInterface(ClassInterfaceType.AutoDual)> _
    Public Class STK50GSM
		Inherits STK50Base

#Region " Campi "

		''' <summary>
		''' WithEvents lets _stream_CDCChanged receive the stream's CDCChanged event.
		''' </summary>
		Private WithEvents _stream As New GSMStream

#End Region

#Region " Proprietà ed Eventi "

		Public Overrides ReadOnly Property Stream() As CommunicationStream
			Get
				Return Me._stream
			End Get
		End Property

		Public Overrides ReadOnly Property ConfigType() As Type
			Get
				Return GetType(STxGSMConfig)
			End Get
		End Property

#End Region

#Region " Metodi "

		Public Overrides ReadOnly Property Connected() As Boolean
			Get
				' Overrides the base check so that the wasConnected logic in STK50Base treats a
				' lost CDC as disconnected.
				Return Me._stream.IsOpen AndAlso Me._stream.CDC
			End Get
		End Property

		Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
			MyBase.OnConnectionOpening(e)
			If Me._stream Is Nothing Then
				e.Cancel = True
			Else
				Try
					With DirectCast(Me.Config, STxGSMConfig)
						Me._stream.PortName = .PortName
						Me._stream.Baudrate = .BaudRate
						Me._stream.PhoneNumber = .PhoneNumber
						Me._stream.ReadTimeout = .ReadTimeOut
						Me._stream.NewLine = .NewLine
					End With
				Catch ex As Exception
					e.Cancel = True
					Throw
				End Try
			End If
		End Sub

		''' <summary>
		''' Keeps the stream in step with Config without waiting for the next open, copying the same
		''' five settings as OnConnectionOpening.
		''' </summary>
		Public Overrides Sub OnConfigChanged(ByVal e As System.EventArgs)
			MyBase.OnConfigChanged(e)
			If Me._stream Is Nothing Then
				Return
			End If
			Try
				With DirectCast(Me.Config, STxGSMConfig)
					Me._stream.PortName = .PortName
					Me._stream.Baudrate = .BaudRate
					Me._stream.PhoneNumber = .PhoneNumber
					Me._stream.ReadTimeout = .ReadTimeOut
					Me._stream.NewLine = .NewLine
				End With
			Catch ex As Exception
				Throw
			End Try
		End Sub

#End Region

#Region " Event Delegates "

		Private Sub _stream_CDCChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _stream.CDCChanged
			' Acts only when CDC drops while the stream is still open; Disconnect runs before the
			' Reconnecting state is raised.
			If Not Me._stream.CDC AndAlso Me._stream.IsOpen Then
				Me.Disconnect()
				Me.RaiseConnectionStateChanged(DeviceConnectionState.Reconnecting)
			End If
		End Sub

#End Region

	End Class

End Namespace
