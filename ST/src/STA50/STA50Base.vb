Imports Obraria
Imports Obraria.HAL

Namespace STA50

    ''' <summary>Classe base per lo STA50</summary>
    <DeviceFamily("STA50", 4)> _
    <ComponentModel.Description("Controllo accessi STA50")> _
    Public MustInherit Class STA50Base
        Inherits STDevice

        ''' <summary>
        ''' Every request built below passes this device type together with Address - 1.
        ''' </summary>
        Public Sub New()
            Type = ST.Enums.DeviceType.STA50
        End Sub

#Region " Overrides "
        '
        ' Controlla se il buffer contiene il termine del
        ' pacchetto getRecordsPacket
        '
        Private Function ContainsEndOfGetRecordsPacket(ByVal buffer() As Byte) As Boolean
            ' Starting at -1 makes the first search begin at position 0.
            Dim idx As Integer = -1

            ' Costruisci i buffer
            Static endOfTransmissionBuffer() As Byte = {ST.Enums.ControlChars.STX, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H41, &H32, &H35, &H44, ST.Enums.ControlChars.EOT} ' <STX>"FFFF1B46A25D<ETX>"
            Static invertedEnptyTransactionLog() As Byte = {ST.Enums.ControlChars.STX, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H35, &H44, &H41, &H32, ST.Enums.ControlChars.EOT} ' <STX>"FFFF1B465DA2<ETX>"
            ' Both patterns have the same length, so one length serves the comparison with either.
            Static len As Integer = endOfTransmissionBuffer.Length

            ' Cerca il buffer se c'è il terminatore
            Do
                ' Each pass jumps to the next STX after the previous one, so an end pattern that
                ' follows other packets in the same buffer is still found.
                idx = Array.IndexOf(Of Byte)(buffer, ST.Enums.ControlChars.STX, idx + 1)

                ' If there is no further STX, or too few bytes remain after it to hold a whole
                ' pattern, the end has not arrived yet; any later STX would have even fewer bytes
                ' after it, so stopping here loses nothing.
                If idx < 0 OrElse buffer.Length < idx + len Then
                    Return False ' idx < 0 se non è presente l'inizio pacchetto
                Else
                    ' A match of either pattern at this STX ends the search; otherwise the loop
                    ' goes on to the next STX.
                    If Utils.CompareByteArray(endOfTransmissionBuffer, buffer, idx, len) OrElse Utils.CompareByteArray(invertedEnptyTransactionLog, buffer, idx, len) Then
                        Return True
                    End If
                End If
            Loop
        End Function
        '
        ' Comportamento specifico per lo STA50
        '
        ' Gestione della ricezione parziale del pacchetto
        '
        Protected Overrides Sub OnPacketComplete(ByVal e As PacketCompleteEventArgs)
            ' The base handler runs first; this one can only add completeness on top of its
            ' decision.
            MyBase.OnPacketComplete(e)

            Dim found As Boolean

            ' Controlla se il test finale è stato superato
            If TypeOf e.Request Is GetRecordsRequest Then
                ' A GetRecords answer spans several packets, so it is complete only when one of
                ' the closing patterns appears somewhere in the bytes received so far, not at the
                ' first EOT.
                found = ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray)

            Else
                ' For every other request an EOT anywhere after the first byte ends the packet; an
                ' EOT at position 0 alone does not count.
                found = e.ReceiveBuffer.LastIndexOf(ST.Enums.ControlChars.EOT) > 0

            End If
            ' IsComplete is only ever set to True here, so when nothing is found the value left by
            ' the base handler stands and reception continues.
            If found Then
                e.IsComplete = True
            End If

        End Sub
        '
        ' Comportamento specifico per lo STA50
        '
        ' Avvenuta tramissione
        '
        Protected Overrides Sub OnParseData(ByVal sender As Object, ByVal e As Obraria.HAL.ParseDataEventArgs)
            ' The base parser runs first; a Response it sets is replaced below only when the end
            ' of the answer is found.
            MyBase.OnParseData(sender, e)

            Dim found As Boolean

            ' Controlla se è ricevuta l'ultima parte della risposta di GetRecords
            If TypeOf e.Request Is GetRecordsRequest Then
                ' The same end test as in OnPacketComplete, so a response is built only from a
                ' buffer that would also count as complete.
                found = ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray)

            Else
                found = e.ReceiveBuffer.LastIndexOf(ST.Enums.ControlChars.EOT) > 0
            End If

            If found Then
                ' The request builds its own response type, which then parses the whole buffer
                ' received, including any earlier packets of a multi-packet answer.
                e.Response = e.Request.CreateResponse()
                e.Response.SetProperties(e.ReceiveBuffer.ToArray)
            End If

        End Sub
        '
        ' Comportamento specifico per lo STA50
        '
        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnConnectionOpening(e)

            ' A missing Config stops the connection from opening by throwing, after the base
            ' handler has already run.
            If Config Is Nothing Then
                Throw New NullReferenceException("La proprietà Config del dispositivo non può essere NULL")
            End If
            Return
        End Sub

#End Region

#Region " Metodi "

        <DeviceCommand()> Public Function GetFirmwareVersion() As String
            ' The request carries Address - 1, not Address itself; every command below does the
            ' same.
            Dim Request As New GetVersionRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            ' A missing response or one of an unexpected type falls through to the empty string,
            ' while an ExceptionResponse rethrows the exception it carries.
            If Response IsNot Nothing Then
                If TypeOf Response Is GetVersionResponse Then
                    Return DirectCast(Response, GetVersionResponse).Version
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            Return ""
        End Function

        <DeviceCommand()> Public Function GetCount() As Integer
            ' Sends a separate count request; GetRecords relies on this value to check the
            ' download.
            Dim Request As New GetCountRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is GetCountResponse Then
                    Return DirectCast(Response, GetCountResponse).Count
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            ' 0 is returned both for an empty device and for a missing or unexpected response, so
            ' callers cannot tell them apart.
            Return 0
        End Function

        <DeviceCommand()> Public Function GetRecords() As Record()
            Dim Request As New GetRecordsRequest(Type, Address - 1)
            Dim Response As Response
            ' The count is read with its own request before the records are asked for, so
            ' downloading them costs two exchanges.
            Dim Count As Integer = GetCount

            ' With nothing stored, no GetRecords request is sent at all.
            If Count = 0 Then Return New Record() {}

            '
            ' Prepara il ricevitore
            '
            Threading.Thread.Sleep(10)
            ' This request is the one whose multi-packet answer OnPacketComplete and OnParseData
            ' detect by its closing pattern.
            Response = SendRequest(Request)

            If Not Response Is Nothing Then
                If TypeOf Response Is GetRecordsResponse Then
                    Dim Records() As Record = DirectCast(Response, GetRecordsResponse).Records

                    ' The download must match the count read just before it exactly; for example a
                    ' count of 5 with 4 records parsed throws instead of returning a partial list.
                    If Records.Length = Count Then
                        Return Records
                    Else
                        Throw New Exception(String.Format("Attesi {0} record, scaricati {1}", Count, Records.Length))
                    End If
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            ' A missing or unexpected response yields an empty array, the same as a device with no
            ' records.
            Return New Record() {}
        End Function

        <DeviceCommand()> Public Function GetRecordsTable() As RecordTableSchema.STA50RecordDataTable
            ' Any exception from GetRecords, including a count mismatch, reaches the caller, and
            ' no table is built.
            Dim Records() As Record = GetRecords()
            Dim Table As New RecordTableSchema.STA50RecordDataTable

            If Records.Length > 0 Then
                ' One row per record, in the order the device returned them.
                For i As Integer = 0 To Records.Length - 1
                    Table.AddSTA50RecordRow(Records(i).DeviceID, Records(i).Operation, Records(i).RecordDate, Records(i).Key, Records(i).Causal)
                Next i
            End If
            Return Table
        End Function

        <DeviceCommand()> Public Function SetDateTime(ByVal time As Date) As Boolean
            Dim Request As New SetTimeRequest(Type, Address - 1, time)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is ACKResponse Then
                    ' The result is the device's own acknowledgement; False also covers a missing
                    ' or unexpected response.
                    Return DirectCast(Response, ACKResponse).Success
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            Return False
        End Function

        <DeviceCommand()> Public Function ClearPointers() As Boolean
            ' Like the other ACK commands, only the Success flag of the reply is reported.
            Dim Request As New ClearPointersRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is ACKResponse Then
                    Return DirectCast(Response, ACKResponse).Success
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            Return False
        End Function

        <DeviceCommand()> Public Function ClearErrors() As Boolean
            ' False means either a negative acknowledgement or no usable reply.
            Dim Request As New ClearErrorsRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is ACKResponse Then
                    Return DirectCast(Response, ACKResponse).Success
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            Return False
        End Function

        <DeviceCommand()> Public Function GetErrors() As Enums.DeviceErrors
            Dim Request As New GetErrorsRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is GetErrorsResponse Then
                    Return DirectCast(Response, GetErrorsResponse).Errors
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            ' UNKNOWN stands for a missing or unexpected response, not for a value read from the
            ' device.
            Return Enums.DeviceErrors.UNKNOWN
        End Function

        <DeviceCommand()> Public Function SetConfiguration(ByVal cfg As Configuration) As Boolean
            ' The configuration object is passed to the request unchanged; its encoding is left to
            ' SetConfigurationRequest.
            Dim Request As New SetConfigurationRequest(Type, Address - 1, cfg)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is ACKResponse Then
                    Return DirectCast(Response, ACKResponse).Success
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            Return False
        End Function

        <DeviceCommand()> Public Function GetConfiguration() As Configuration
            Dim Request As New GetConfigurationRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is GetConfigurationResponse Then
                    Return DirectCast(Response, GetConfigurationResponse).Configuration
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            ' Nothing is returned when the reply is missing or of another type.
            Return Nothing
        End Function

        <DeviceCommand()> Public Function GetStatus() As Status
            Dim Request As New GetStatusRequest(Type, Address - 1)
            Dim Response As Response

            Response = SendRequest(Request)

            If Response IsNot Nothing Then
                If TypeOf Response Is GetStatusResponse Then
                    Return DirectCast(Response, GetStatusResponse).Status
                ElseIf TypeOf Response Is ExceptionResponse Then
                    Throw DirectCast(Response, ExceptionResponse).Exception
                End If
            End If
            ' Nothing is returned when the reply is missing or of another type.
            Return Nothing
        End Function

#Region " Festività "

        <DeviceCommand()> _
        Public Function SetFestivities(ByVal ParamArray dates() As Date) As Boolean
            Dim Request As Request
            Dim Response As Response

            ' An empty or missing list sends nothing and reports success, leaving the device's
            ' festivities as they were.
            If dates Is Nothing OrElse dates.Length = 0 Then
                Return True
            End If

            ' All 16 slots are always written: with 3 dates, slots 1 to 3 get them and slots 4 to
            ' 16 get Nothing; dates beyond the sixteenth are ignored.
            For Index As Integer = 0 To 15
                If dates.Length > Index Then
                    Request = New SetFestivityRequest(Type, Address - 1, Index + 1, dates(Index))
                Else
                    ' Imposta le festività successive a 0
                    Request = New SetFestivityRequest(Type, Address - 1, Index + 1, Nothing)
                End If

                ' One request per slot; the device slot number is the loop index plus 1.
                Response = SendRequest(Request)

                If Response IsNot Nothing Then
                    If TypeOf Response Is ACKResponse Then
                        If Not CType(Response, ACKResponse).Success Then
                            ' The first negative acknowledgement stops the loop, so later slots
                            ' are left unwritten.
                            Return False
                        End If

                    ElseIf TypeOf Response Is ExceptionResponse Then
                        Throw CType(Response, ExceptionResponse).Exception

                    End If
                End If
            Next Index

            ' True is also returned when every reply was missing, since a missing reply is not
            ' treated as a failure.
            Return True
        End Function

#End Region
#Region " Chiavi "

        <DeviceCommand()> _
        Public Function SetKeys(ByVal ParamArray keys() As Key) As Boolean
            Dim Response As Response
            Dim Request As Request

            Dim ErrorStr As String = ""

            ' An empty or missing list sends nothing, not even the end-of-transmission request.
            If keys Is Nothing OrElse keys.Length = 0 Then Return True

            ' The connection state on entry decides whether this method disconnects at the end, so
            ' a caller that was already connected stays connected.
            Dim isconnected As Boolean = Me.Connected
            Try

                Me.Connect()

                ' Keys are sent one per request; a missing reply is skipped as if it were
                ' accepted.
                For i As Integer = 0 To keys.Length - 1

                    Request = New SetKeyRequest(Type, Address - 1, keys(i))
                    Response = SendRequest(Request)
                    If Response IsNot Nothing Then
                        If TypeOf Response Is ACKResponse Then
                            If Not CType(Response, ACKResponse).Success Then
                                ' A refused key stops the loop but does not throw yet, so the
                                ' end-of-transmission request below is still sent before the error
                                ' is reported.
                                ErrorStr = String.Format("Non è stato possibile inviare la chiave '{0}'", keys(i))
                                Exit For
                            End If
                        ElseIf TypeOf Response Is ExceptionResponse Then
                            Throw CType(Response, ExceptionResponse).Exception
                        End If
                    End If
                Next

            Catch ex As Exception
                ' On any failure while sending keys, a connection opened here is closed before the
                ' exception propagates.
                If Not isconnected Then
                    Me.Disconnect()
                End If

                Throw
            End Try

            Try

                ' The end-of-transmission request is sent even after a refused key, so the device
                ' always sees the batch closed.
                Request = New SendEndOfTransmissionRequest(Type, Address - 1)
                Response = SendRequest(Request)
                If ErrorStr <> "" Then
                    ' The recorded key error is thrown only after the end-of-transmission request
                    ' has gone out, and the Finally block still disconnects.
                    Throw New Exception(ErrorStr)
                End If
                If Not Response Is Nothing Then
                    If TypeOf Response Is ACKResponse Then
                        ' With every key accepted, the result is the device's acknowledgement of
                        ' the end of transmission.
                        Return CType(Response, ACKResponse).Success
                    ElseIf TypeOf Response Is ExceptionResponse Then
                        Throw CType(Response, ExceptionResponse).Exception
                    End If
                End If

            Catch ex As Exception
                Throw
            Finally
                If Not isconnected Then
                    Me.Disconnect()
                End If
            End Try

            ' Reached only when the end-of-transmission reply is missing or of an unexpected type.
            Return False

        End Function

        ''' <summary>
        ''' Aggiorna le chiavi del dispositivo
        ''' </summary>
        Public Function SetKeys(ByVal keys As KeyList) As Boolean
            ' Sends the list's contents through the ParamArray overload, with the same connection
            ' and end-of-transmission handling.
            Return SetKeys(keys.ToArray)
        End Function

#End Region

#Region " Setta protezioni e livelli "

        <DeviceCommand()> Public Function SetProtection(ByVal ParamArray timeSlots() As TimeSlot) As Boolean
            Dim Request As Request
            Dim Response As Response
            ' Seven entries, one per weekday, indexed by the bit position in DayMask.
            Dim new_timeslots(6) As TimeSlot

            If timeSlots Is Nothing OrElse timeSlots.Length = 0 Then
                Return True
            End If
            ' riunisce i timeslots sovrapposti
            For index As Integer = 0 To timeSlots.Length - 1
                For daycounter As Integer = 0 To 6
                    ' For each day the first input slot whose DayMask has that day's bit wins; for
                    ' example slots A with bits 0 and 1 and B with bits 1 and 2 give day 0 and day
                    ' 1 to A and day 2 to B, and B's intervals for day 1 are dropped.
                    If (new_timeslots(daycounter) Is Nothing) AndAlso (timeSlots(index).DayMask And (1 << daycounter)) Then
                        ' Each stored slot covers exactly one day, the one whose bit was tested.
                        new_timeslots(daycounter) = New TimeSlot(CType(1 << daycounter, Enums.DayOfWeek), timeSlots(index).Intervals)
                    End If
                Next
            Next
            ' Aggiunge eventuali slot vuoti
            For daycounter As Integer = 0 To 6
                If (new_timeslots(daycounter) Is Nothing) Then
                    ' Days named by no input slot are sent with the default interval, so every day
                    ' of the week is always rewritten.
                    new_timeslots(daycounter) = New TimeSlot(CType(1 << daycounter, Enums.DayOfWeek), TimeSlotInterval.Default)
                End If
            Next

            Dim isconnected As Boolean = Me.Connected
            Try

                ' Connecting once here lets the query and all the slot requests share one
                ' connection.
                Me.Connect()

                ' Controlla se il dispositivo necessita la nuova sintassi
                Request = New QueryOldDeviceRequest(Type, Address - 1)
                Response = Me.SendRequest(Request)

                Dim IsOldDevice As Boolean

                ' A missing or unexpected reply leaves IsOldDevice False, so the device is treated
                ' as taking the per-day syntax.
                If Response IsNot Nothing Then
                    If TypeOf Response Is QueryOldDeviceResponse Then
                        IsOldDevice = DirectCast(Response, QueryOldDeviceResponse).IsOldDevice
                    ElseIf TypeOf Response Is ExceptionResponse Then
                        Throw CType(Response, ExceptionResponse).Exception
                    End If
                End If

                If IsOldDevice Then
                    ' An older device gets a single request for slot 1 with the extra True flag,
                    ' built from day 0's entry only; the other six entries are not sent.
                    Request = New SetProtectionTimeSlotRequest(Type, Address - 1, 1, new_timeslots(0), True)
                    Response = SendRequest(Request)
                    If Response IsNot Nothing Then
                        If TypeOf Response Is ACKResponse Then
                            If Not CType(Response, ACKResponse).Success Then
                                Return False
                            End If
                        ElseIf TypeOf Response Is ExceptionResponse Then
                            Throw CType(Response, ExceptionResponse).Exception

                        End If
                    End If
                Else
                    ' Invia il comando
                    For DayOfWeek As Integer = 0 To 6
                        ' Seven requests, one per day, with slot numbers 1 to 7.
                        Request = New SetProtectionTimeSlotRequest(Type, Address - 1, DayOfWeek + 1, new_timeslots(DayOfWeek))
                        Response = SendRequest(Request)
                        If Response IsNot Nothing Then
                            If TypeOf Response Is ACKResponse Then
                                If Not CType(Response, ACKResponse).Success Then
                                    ' The first refused day stops the loop, and the Finally block
                                    ' still disconnects if needed.
                                    Return False
                                End If
                            ElseIf TypeOf Response Is ExceptionResponse Then
                                Throw CType(Response, ExceptionResponse).Exception

                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw
            Finally
                If Not isconnected Then
                    Me.Disconnect()
                End If

            End Try
            ' True is also returned when the replies were missing, since only a negative
            ' acknowledgement or an ExceptionResponse counts as failure.
            Return True
        End Function

        <DeviceCommand()> Public Function SetLevels(ByVal ParamArray timeSlots() As LevelTimeSlot) As Boolean
            Dim Request As Request
            Dim Response As Response
            ' 56 entries, eight levels of seven days, stored at level * 7 + day.
            Dim new_timeslots(55) As TimeSlot

            If timeSlots Is Nothing OrElse timeSlots.Length = 0 Then Return True

            ' riunisce i timeslots sovrapposti
            For index As Integer = 0 To timeSlots.Length - 1
                For level As Integer = 0 To 7
                    For daycounter As Integer = 0 To 6
                        ' Only Level values 1 to 8 are used, so a slot with any other level is
                        ' ignored; as with SetProtection, the first slot for a given level and day
                        ' wins.
                        If (timeSlots(index).Level = level + 1) AndAlso (timeSlots(index).DayMask And (1 << daycounter)) Then
                            If new_timeslots(level * 7 + daycounter) Is Nothing Then
                                ' For example Level 3 with bit 2 set fills entry 2 * 7 + 2 = 16,
                                ' later sent as slot number 17.
                                new_timeslots(level * 7 + daycounter) = New TimeSlot(CType(1 << daycounter, Enums.DayOfWeek), timeSlots(index).Intervals)
                            End If
                        End If
                    Next
                Next
            Next

            ' Aggiunge eventuali slot vuoti
            For level As Integer = 0 To 7
                For daycounter As Integer = 0 To 6
                    If new_timeslots(level * 7 + daycounter) Is Nothing Then
                        ' Every level and day not covered is filled with the default interval, so
                        ' all 56 slots are always sent to a device using the per-day syntax.
                        new_timeslots(level * 7 + daycounter) = New TimeSlot(CType(1 << daycounter, Enums.DayOfWeek), TimeSlotInterval.Default)
                    End If
                Next
            Next

            Dim isconnected As Boolean = Me.Connected
            Try

                Me.Connect()

                ' Controlla se il dispositivo necessita la nuova sintassi
                Request = New QueryOldDeviceRequest(Type, Address - 1)
                Response = Me.SendRequest(Request)

                Dim IsOldDevice As Boolean

                If Response IsNot Nothing Then
                    If TypeOf Response Is QueryOldDeviceResponse Then
                        IsOldDevice = DirectCast(Response, QueryOldDeviceResponse).IsOldDevice
                    ElseIf TypeOf Response Is ExceptionResponse Then
                        Throw CType(Response, ExceptionResponse).Exception
                    End If
                End If

                If IsOldDevice Then
                    ' An older device gets only entry 0, the first day of level 1, with the extra
                    ' True flag.
                    Request = New SetLevelTimeSlotRequest(Type, Address - 1, 1, new_timeslots(0), True)
                    Response = SendRequest(Request)
                    If Response IsNot Nothing Then
                        If TypeOf Response Is ACKResponse Then
                            If Not CType(Response, ACKResponse).Success Then
                                Return False
                            End If
                        ElseIf TypeOf Response Is ExceptionResponse Then
                            Throw CType(Response, ExceptionResponse).Exception

                        End If
                    End If
                Else
                    ' Invia il comando
                    For level As Integer = 0 To 7
                        For DayOfWeek As Integer = 0 To 6
                            ' Slot numbers run from 1 to 56 in the same level * 7 + day order used
                            ' to fill the array.
                            Request = New SetLevelTimeSlotRequest(Type, Address - 1, level * 7 + DayOfWeek + 1, new_timeslots(level * 7 + DayOfWeek))
                            Response = SendRequest(Request)
                            If Response IsNot Nothing Then
                                If TypeOf Response Is ACKResponse Then
                                    If Not CType(Response, ACKResponse).Success Then
                                        ' The first refused slot stops both loops, leaving later
                                        ' levels unwritten.
                                        Return False
                                    End If
                                ElseIf TypeOf Response Is ExceptionResponse Then
                                    Throw CType(Response, ExceptionResponse).Exception

                                End If
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                Throw
            Finally
                If Not isconnected Then
                    Me.Disconnect()
                End If

            End Try
            ' As with SetProtection, missing replies still end in True.
            Return True
        End Function

#End Region

#End Region

    End Class

End Namespace
