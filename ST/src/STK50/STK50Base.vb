' Drives an STK50 device through request and response exchanges. Each public command builds a
' request from the device type and Address minus one, sends it with SendRequest, and maps the
' reply to a value. When no usable reply arrives it returns a default, and it rethrows the
' exception carried by an ExceptionResponse. Multi-step uploads (causes, keys, alarms) open the
' connection if needed and close it again only when it was closed on entry. OnPacketComplete and
' OnParseData share one framing rule: record downloads end only at a fixed terminator sequence,
' and every other reply ends at a byte 3 past position 0. Subclasses supply the stream and the
' configuration type.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports Obraria.Streams
Imports Obraria.HAL
Imports Obraria.HAL.Enums
Imports ST.Enums
Imports ST.STK50.RequestsResponses

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe base per le bollatrice STK50.
	''' </devdoc>
	<DeviceFamily("STK50", 3)> _
    <Description("Bollatrice STK50")> _
    Public MustInherit Class STK50Base
		Inherits STDevice

		' FIX: TICKET [0002771]
		Public Sub New()
			MyBase.New()
			' Type is passed into every request's constructor, so it is set here before any
			' command can run.
			Me.Type = DeviceType.STK50
		End Sub

#Region " Comandi "

		<DeviceCommand()> _
		Public Function GetFirmwareVersion() As String

			' A null reply or an unexpected response type falls through to an empty string; only
			' an ExceptionResponse becomes an exception.
			Dim request As New GetVersionRequest(Me.Type, Me.Address - 1)
			Dim response As Response = SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is GetVersionResponse Then
					Return DirectCast(response, GetVersionResponse).Version

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			Return ""

		End Function

		<DeviceCommand()> _
		Public Function GetCount() As Integer

			Dim request As New GetCountRequest(Me.Type, Me.Address - 1)
			Dim response As Response = SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is GetCountResponse Then
					Return DirectCast(response, GetCountResponse).Count

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			' Returns 0 when nothing usable arrives, which GetRecords treats the same as an empty
			' device.
			Return 0

		End Function

		<DeviceCommand()> _
		Public Function GetRecords() As Record()
			Return Me.GetRecords(False)
		End Function

		Public Function GetRecords(ByVal ignoreChecksum As Boolean) As Record()

			Dim request As New GetRecordsRequest(Me.Type, Me.Address - 1, ignoreChecksum)
			' The count is read first so that an empty device needs no download and the downloaded
			' length can be checked against it.
			Dim count As Integer = Me.GetCount()

			If count = 0 Then
				Return New Record() {}
			End If

			System.Threading.Thread.Sleep(10)

			Dim response As Response = Me.SendRequest(request)

			Dim records As Record()

			If Not response Is Nothing Then
				If TypeOf response Is GetRecordsResponse Then

					records = DirectCast(response, GetRecordsResponse).Records
					' Example: GetCount reported 5 but the parsed response holds 4 records, so the
					' mismatch is raised as an exception instead of returning a partial list.
					If records.Length = count Then
						Return records
					Else
						Throw New Exception(String.Format("Attesi {0} record, scaricati {1}", count, records.Length))
					End If

				ElseIf TypeOf response Is ExceptionResponse Then

					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			' Reached when the reply is null or of another type; the result is empty, not an
			' error.
			Return New Record() {}

		End Function

		<DeviceCommand()> _
		Public Function GetAllRecords() As Record()
			Return Me.GetAllRecords(False)
		End Function

		''' <summary>
		''' Two-step download in which a start request opens the transfer and GetAllRecordsRequest
		''' fetches the data. Unlike GetRecords, no count is read or checked, and ignoreChecksum
		''' goes only to the second request.
		''' </summary>
		Public Function GetAllRecords(ByVal ignoreChecksum As Boolean) As Record()

			Dim request As Request = New StartGetAllRecordsRequest(Me.Type, Me.Address - 1)
			Dim response As Response = Me.SendRequest(request)

			If Not response Is Nothing Then
				' Only an explicit negative ACK aborts; a null reply or a positive ACK both
				' continue to the fetch step.
				If TypeOf response Is ACKResponse AndAlso Not DirectCast(response, ACKResponse).Success Then
					Return New Record() {}

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			request = New GetAllRecordsRequest(Me.Type, Me.Address - 1, ignoreChecksum)
			response = Me.SendRequest(request)

			If Not response Is Nothing Then
				If TypeOf response Is GetAllRecordsResponse Then
					Return DirectCast(response, GetAllRecordsResponse).Records

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			Return New Record() {}

		End Function

		<DeviceCommand()> _
		Public Function GetRecordsTable() As RecordTableSchema.STK50RecordDataTable
			Return Me.GetRecordsTable(False)
		End Function

		Public Function GetRecordsTable(ByVal ignoreChecksum As Boolean) As RecordTableSchema.STK50RecordDataTable

			' Any exception from GetRecords, including a count mismatch, propagates and no table
			' is returned.
			Dim records As Record() = Me.GetRecords(ignoreChecksum)
			Dim table As New RecordTableSchema.STK50RecordDataTable

			' Rows are added in the order the device returned them; an empty download yields an
			' empty table that keeps its schema.
			If records.Length > 0 Then
				For i As Integer = 0 To records.Length - 1
					table.AddSTK50RecordRow(records(i).DeviceID, records(i).Operation, records(i).RecordDate, records(i).Key, records(i).Causal)
				Next
			End If

			Return table

		End Function

		<DeviceCommand()> _
		Public Function SendCauses(ByVal ParamArray texts() As Text) As Boolean

			' Null or empty input returns True without connecting.
			If texts Is Nothing OrElse texts.Length = 0 Then Return True

			' Remembered so the Finally block disconnects only a connection that this call opened.
			Dim wasConnected As Boolean = Me.Connected
			Try
				Me.Connect()

				Dim request As Request = New SendCausesStartRequest(ST.Enums.DeviceType.STK50, Me.Address - 1)
				Dim response As Response = Me.SendRequest(request)

				If Not response Is Nothing Then
					If TypeOf response Is ACKResponse AndAlso Not DirectCast(response, ACKResponse).Success Then
						Return False

					ElseIf TypeOf response Is ExceptionResponse Then
						Throw DirectCast(response, ExceptionResponse).Exception

					End If
				End If

				' The loop covers seven slots, 0 to 6. Example: two texts fill slots 0 and 1, and
				' slots 2 to 6 get the parameterless request; texts beyond the seventh are never
				' sent.
				For i As Integer = 0 To 6

					If i > texts.Length - 1 Then
						request = New SendCauseRequest(Me.Type, Me.Address - 1)
					Else
						request = New SendCauseRequest(Me.Type, Me.Address - 1, texts(i).Code, texts(i).at)
					End If

					response = Me.SendRequest(request)

					If Not response Is Nothing Then
						' A negative ACK stops further slots, but the method still returns True
						' below.
						If TypeOf response Is ACKResponse AndAlso Not DirectCast(response, ACKResponse).Success Then
							Exit For

						ElseIf TypeOf response Is ExceptionResponse Then
							Throw DirectCast(response, ExceptionResponse).Exception

						End If
					End If
				Next

				Return True

			Catch ex As Exception
				' Rethrown unchanged; the Finally block still runs the conditional disconnect.
				Throw

			Finally
				If Not wasConnected Then Me.Disconnect()
			End Try

		End Function

		<DeviceCommand()> _
		Public Function SetDateTime(ByVal time As DateTime) As Boolean

			Dim request As New SetTimeRequest(Me.Type, Me.Address - 1, time)
			Dim response As Response = Me.SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is ACKResponse Then
					Return DirectCast(response, ACKResponse).Success

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			' No reply, or a reply of another type, reports False; otherwise the result is the
			' ACK's Success flag.
			Return False

		End Function

		<DeviceCommand()> _
		Public Function ClearPointers() As Boolean

			' Uses the same ACK mapping as SetDateTime.
			Dim request As New ClearPointersRequest(Me.Type, Me.Address - 1)
			Dim response As Response = SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is ACKResponse Then
					Return DirectCast(response, ACKResponse).Success

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			Return False

		End Function

		<DeviceCommand()> _
		Public Function ClearErrors() As Boolean

			Dim request As New ClearErrorsRequest(Me.Type, Me.Address - 1)
			Dim response As Response = SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is ACKResponse Then
					Return DirectCast(response, ACKResponse).Success

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			Return False

		End Function

		<DeviceCommand()> _
		Public Function GetErrors() As DeviceErrors

			Dim request As New GetErrorsRequest(Me.Type, Me.Address - 1)
			Dim response As Response = SendRequest(request)
			If Not response Is Nothing Then
				If TypeOf response Is GetErrorsResponse Then
					Return DirectCast(response, GetErrorsResponse).Errors

				ElseIf TypeOf response Is ExceptionResponse Then
					Throw DirectCast(response, ExceptionResponse).Exception

				End If
			End If

			' Without a GetErrorsResponse the result is DeviceErrors.UNKNOWN.
			Return DeviceErrors.UNKNOWN

		End Function

		<DeviceCommand()> _
		Public Function SetKeys(ByVal ParamArray keys As Key()) As Boolean

			' Null or empty input returns True without connecting or sending the
			' end-of-transmission request.
			If keys Is Nothing OrElse keys.Length = 0 Then Return True

			Dim wasConnected As Boolean = Me.Connected
			' Holds the first key failure so the end-of-transmission request can still be sent
			' before the error is raised.
			Dim errMsg As String = ""
			Try
				Me.Connect()

				Dim request As Request
				Dim response As Response
				' Keys are sent one per request in array order; a negative ACK records which key
				' failed and stops the loop.
				For i As Integer = 0 To keys.Length - 1
					request = New SetKeyRequest(Me.Type, Me.Address - 1, keys(i))
					response = Me.SendRequest(request)

					If Not response Is Nothing Then
						If TypeOf response Is ACKResponse Then
							If Not DirectCast(response, ACKResponse).Success Then
								errMsg = String.Format("Non è stato possibile inviare la chiave '{0}'", keys(i))
								Exit For
							End If

						ElseIf TypeOf response Is ExceptionResponse Then
							Throw DirectCast(response, ExceptionResponse).Exception

						End If
					End If
				Next
			Catch ex As Exception
				' The second Try below is not reached on this path, so the conditional disconnect
				' has to happen here before rethrowing.
				If Not wasConnected Then Me.Disconnect()
				Throw
			End Try

			Try
				' Sent even after a failed key, closing the transmission before the recorded
				' failure is thrown.
				Dim request As Request = New SendEndOfTransmissionRequest(Me.Type, Me.Address - 1)
				Dim response As Response = Me.SendRequest(request)

				If errMsg <> "" Then
					Throw New Exception(errMsg)
				End If

				If Not response Is Nothing Then
					If TypeOf response Is ACKResponse Then
						' On success the overall result is the ACK of the end-of-transmission
						' request, not of the individual keys.
						Return DirectCast(response, ACKResponse).Success

					ElseIf TypeOf response Is ExceptionResponse Then
						Throw DirectCast(response, ExceptionResponse).Exception

					End If
				End If

			Catch ex As Exception
				Throw

			Finally
				If Not wasConnected Then Me.Disconnect()
			End Try

			' Reached when the end-of-transmission reply is null or of another type.
			Return False

		End Function

		Public Function SetKeys(ByVal keys As KeyList) As Boolean
			' Forwards the list contents as an array to the ParamArray overload.
			Return Me.SetKeys(keys.ToArray)
		End Function

		<DeviceCommand()> _
		Public Function SetAlarms(ByVal times() As DateTime, Optional ByVal duration As Byte = 1) As Boolean

			If times Is Nothing OrElse times.Length = 0 Then Return True

			Dim wasConnected As Boolean = Me.Connected
			Try
				Me.Connect()

				' duration travels only in the start request and applies to the whole batch; it
				' defaults to 1.
				Dim request As Request = New SetAlarmStartRequest(Me.Type, Me.Address - 1, duration)
				Dim response As Response = Me.SendRequest(request)

				If Not response Is Nothing Then
					If TypeOf response Is ACKResponse Then
						If Not DirectCast(response, ACKResponse).Success Then
							Return False
						End If

					ElseIf TypeOf response Is ExceptionResponse Then
						Throw DirectCast(response, ExceptionResponse).Exception

					End If
				End If

				' Twelve slots, 0 to 11, are written; a missing entry or DateTime.MaxValue
				' produces an empty slot. Example: three times with the second equal to MaxValue
				' fill slots 0 and 2, and slots 1 and 3 to 11 are empty; entries past index 11 are
				' ignored.
				For i As Integer = 0 To 11

					If i > times.Length - 1 OrElse times(i) = DateTime.MaxValue Then
						request = New SetAlarmRequest(Me.Type, Me.Address - 1)
					Else
						request = New SetAlarmRequest(Me.Type, Me.Address - 1, times(i))
					End If

					response = Me.SendRequest(request)

					If Not response Is Nothing Then
						If TypeOf response Is ACKResponse Then
							If Not DirectCast(response, ACKResponse).Success Then
								' A negative ACK ends the slot loop early; True is still returned.
								Exit For
							End If

						ElseIf TypeOf response Is ExceptionResponse Then
							Throw DirectCast(response, ExceptionResponse).Exception

						End If
					End If
				Next

				Return True

			Catch ex As Exception
				Throw

			Finally
				If Not wasConnected Then Me.Disconnect()
			End Try

		End Function

#End Region

#Region " Private "

		''' <summary>
		''' Each byte 2 in the buffer is tried as the start of either fixed 14-byte pattern. The
		''' search returns False at the first byte 2 whose pattern would run past the buffer end,
		''' because any later byte 2 would overrun as well. Example: a 20-byte buffer with byte 2 at
		''' index 10 would need 24 bytes, so it returns False.
		''' </summary>
		Private Function ContainsEndOfGetRecordsPacket(ByVal buffer() As Byte) As Boolean

			' Static arrays are built once and kept across calls; both patterns have the same
			' length, so one size serves both comparisons.
			Static pattern1() As Byte = {2, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H41, &H32, &H35, &H44, 3}
			Static pattern2() As Byte = {2, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H35, &H44, &H41, &H32, 3}
			Static patternSize As Integer = pattern1.Length

			Dim index As Integer = -1
			Do
				' Searching from index + 1 skips the previous candidate; the first pass starts at
				' 0.
				index = Array.IndexOf(buffer, CByte(2), index + 1)

				If (index < 0) OrElse (buffer.Length < index + patternSize) Then
					Return False
				End If

				If Utils.CompareByteArray(pattern1, buffer, index, patternSize) _
				OrElse Utils.CompareByteArray(pattern2, buffer, index, patternSize) Then
					Return True
				End If

			Loop While True

		End Function

		Protected Overrides Sub OnParseData(ByVal sender As Object, ByVal e As Obraria.HAL.ParseDataEventArgs)
			MyBase.OnParseData(sender, e)
			' A record download builds its response only once the terminator sequence is present;
			' any other request builds it once a byte 3 appears.
			If TypeOf e.Request Is GetRecordsRequest OrElse TypeOf e.Request Is GetAllRecordsRequest Then
				If Me.ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray) Then
					e.Response = e.Request.CreateResponse()
					' IgnoreChecksum is copied from the request to the response before
					' SetProperties, so parsing sees the caller's choice.
					If TypeOf e.Request Is GetRecordsRequest AndAlso TypeOf e.Response Is GetRecordsResponse Then
						DirectCast(e.Response, GetRecordsResponse).IgnoreChecksum = DirectCast(e.Request, GetRecordsRequest).IgnoreChecksum
					ElseIf TypeOf e.Request Is GetAllRecordsRequest AndAlso TypeOf e.Response Is GetAllRecordsResponse Then
						DirectCast(e.Response, GetAllRecordsResponse).IgnoreChecksum = DirectCast(e.Request, GetAllRecordsRequest).IgnoreChecksum
					End If
					e.Response.SetProperties(e.ReceiveBuffer.ToArray())
				End If

			ElseIf e.ReceiveBuffer.LastIndexOf(CByte(3)) > 0 Then
				' LastIndexOf greater than 0 means that a byte 3 at index 0 alone does not
				' complete a reply.
				e.Response = e.Request.CreateResponse()
				e.Response.SetProperties(e.ReceiveBuffer.ToArray())
			End If
		End Sub

		''' <summary>
		''' Applies the same completion rule as OnParseData, so a packet is marked complete exactly
		''' when a response would be parsed from it.
		''' </summary>
		Protected Overrides Sub OnPacketComplete(ByVal e As Obraria.HAL.PacketCompleteEventArgs)
			MyBase.OnPacketComplete(e)
			If TypeOf e.Request Is GetRecordsRequest OrElse TypeOf e.Request Is GetAllRecordsRequest Then
				If Me.ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray) Then
					e.IsComplete = True
				End If

			ElseIf e.ReceiveBuffer.LastIndexOf(CByte(3)) > 0 Then
				e.IsComplete = True
			End If
		End Sub

#End Region

#Region " Event Handlers "

		Public Overrides Sub OnConnectionOpening(ByVal e As CancelEventArgs)
			MyBase.OnConnectionOpening(e)

			' Checked before subclasses cast Config to their own configuration type, which turns a
			' missing config into an explicit error.
			If Me.Config Is Nothing Then
				Throw New NullReferenceException("La proprietà Config del dispositivo non può essere NULL")
			End If
		End Sub

#End Region

	End Class

End Namespace
