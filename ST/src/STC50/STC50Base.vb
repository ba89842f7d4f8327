' Drives an STC50 terminal by turning each public command into request objects passed to
' SendRequest and mapping the reply. The expected response type yields the result, an
' ExceptionResponse is rethrown as its Exception, and a missing or other reply gives a default
' value. Every request carries the device Type, set in the constructor, and Address minus one, so
' Address 1 is sent as 0. The multi-step commands (causes, keys, alarms) open the connection
' themselves and close it afterwards only if it was closed when they started. Receiving relies on
' OnPacketComplete and OnParseData applying the same end-of-reply test: an end marker for record
' downloads, an EOT byte for everything else.
Imports System.ComponentModel
Imports Obraria.HAL
Imports System.Threading

Namespace STC50

    ''' <summary> Dispositivo ST STC50</summary>
    <Description("Terminale Carburanti STC50")> _
    <DeviceFamily("STC50", 5)> _
    Public MustInherit Class STC50Base : Inherits STDevice

        ''' <summary>
        ''' Type has to be set here because every command builds its requests from it.
        ''' </summary>
        Public Sub New()
            ' Imposto il tipo del dispositivo
            Type = ST.Enums.DeviceType.STC50
        End Sub

#Region " Commandi generali "

        <DeviceCommand()> _
        Public Function GetFirmwareVersion() As String
            Dim resp As Response = SendRequest(New GetVersionRequest(Type, Address - 1))
            If Not resp Is Nothing Then
                If TypeOf resp Is GetVersionResponse Then
                    Return DirectCast(resp, GetVersionResponse).Version
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            ' The empty string comes back when the reply is missing or is of another type.
            Return ""
        End Function

        <DeviceCommand()> _
        Public Function GetCount() As Integer
            Dim resp As Response = SendRequest(New GetCountRequest(Type, Address - 1))
            If Not resp Is Nothing Then
                If TypeOf resp Is GetCountResponse Then
                    Return DirectCast(resp, GetCountResponse).Count
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            ' Nothing converts to 0 for Integer, so a missing or unexpected reply reads as zero
            ' records. GetRecords then returns an empty array without downloading.
            Return Nothing
        End Function

        <DeviceCommand()> _
        Public Function GetRecords() As Record()
            ' Invio la richiesta
            Dim req As Request = New GetRecordsRequest(Type, Address - 1)
            ' The count is read first. It is used to skip the download when it is zero and to
            ' validate the download afterwards, and the request built above is not sent until
            ' then.
            Dim c As Integer = GetCount()
            If c = 0 Then Return New Record() {}
            ' aspetto un pò
            Thread.Sleep(10)
            Dim resp As Response = SendRequest(req)
            If Not resp Is Nothing Then
                If TypeOf resp Is GetRecordsResponse Then
                    Dim recs As Record() = DirectCast(resp, GetRecordsResponse).Records
                    ' For example, a count of 5 with 4 records decoded raises "Attesi 5 record,
                    ' scaricati 4". Data is returned only on an exact match.
                    If recs.Length = c Then Return recs
                    Throw New Exception(String.Format("Attesi {0} record, scaricati {1}", c, recs.Length))
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            Return New Record() {}
        End Function

        <DeviceCommand()> _
        Public Function GetAllRecords() As Record()
            ' The download takes two steps. The start request is answered by an ACK, and only an
            ' ACK with Success False aborts with an empty array. A successful ACK, a missing reply
            ' or any other response type goes on to the second request.
            Dim req As Request = New StartGetAllRecordsRequest(Type, Address - 1)
            Dim resp As Response = SendRequest(req)
            If Not resp Is Nothing Then
                If TypeOf resp Is ACKResponse AndAlso Not DirectCast(resp, ACKResponse).Success Then
                    Return New Record() {}
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            req = New GetAllRecordsRequest(Type, Address - 1)
            resp = SendRequest(req)
            If Not resp Is Nothing Then
                If TypeOf resp Is GetAllRecordsResponse Then
                    Return DirectCast(resp, GetAllRecordsResponse).Records
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            Return New Record() {}
        End Function

        <DeviceCommand()> _
        Public Function GetRecordsTable() As RecordTableSchema.STC50RecordDataTable
            ' The table is built from GetRecords, so it inherits that count check and its
            ' exceptions. Rows are added one per record in record order, and an empty table comes
            ' back when there are no records.
            Dim list As Record() = GetRecords()
            Dim table As New RecordTableSchema.STC50RecordDataTable()
            If list.Length > 0 Then
                For i As Integer = 0 To list.Length - 1
                    Dim rec As Record = list(i)
                    table.AddSTC50RecordRow(rec.DeviceID, rec.Operation, rec.RecordDate, rec.Key, rec.Causal)
                Next
            End If
            Return table
        End Function

        <DeviceCommand()> _
        Public Function SendCauses(ByVal ParamArray texts As STK50.Text()) As Boolean
            ' Nothing to send counts as success, and no connection is made.
            If texts Is Nothing OrElse texts.Length = 0 Then Return True
            ' Remembering the prior state lets the Finally block disconnect only a connection that
            ' this call opened.
            Dim wasConnected As Boolean = Me.Connected
            Try
                Connect()
                Dim req As Request = New SendCausesStartRequest(Type, Address - 1)
                Dim resp As Response = SendRequest(req)
                If Not resp Is Nothing Then
                    ' A rejected start ACK returns False before any slot is sent, and the Finally
                    ' block still runs.
                    If TypeOf resp Is ACKResponse AndAlso Not DirectCast(resp, ACKResponse).Success Then
                        Return False
                    ElseIf TypeOf resp Is ExceptionResponse Then
                        Throw DirectCast(resp, ExceptionResponse).Exception
                    End If
                End If

                ' Seven slots, 0 to 6, are attempted. Texts beyond the seventh are ignored, and
                ' missing ones are sent as the parameterless request. For example, two texts fill
                ' slots 0 and 1, and slots 2 to 6 go out empty.
                For i As Integer = 0 To 6
                    If i > texts.Length - 1 Then
                        req = New SendCauseRequest(Type, Address - 1)
                    Else
                        req = New SendCauseRequest(Type, Address - 1, texts(i).Code, texts(i).at)
                    End If
                    resp = SendRequest(req)
                    If Not resp Is Nothing Then
                        If TypeOf resp Is ACKResponse Then
                            ' A rejected ACK stops the remaining slots from being sent.
                            If Not DirectCast(resp, ACKResponse).Success Then Exit For
                        ElseIf TypeOf resp Is ExceptionResponse Then
                            Throw DirectCast(resp, ExceptionResponse).Exception
                        End If
                    End If
                Next
                Return True
            Catch ex As Exception
                ' Throw on its own keeps the original stack trace, and the disconnect is left to
                ' Finally.
                Throw
            Finally
                If Not wasConnected Then Disconnect()
            End Try
        End Function

        <DeviceCommand()> _
        Public Function SetDateTime(ByVal time As Date) As Boolean
            Dim resp As Response = SendRequest(New SetTimeRequest(Type, Address - 1, time))
            If Not resp Is Nothing Then
                If TypeOf resp Is ACKResponse Then
                    Return DirectCast(resp, ACKResponse).Success
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            ' Nothing converts to False for Boolean, so a missing or unexpected reply reports
            ' failure. ClearPointers and ClearErrors behave the same way.
            Return Nothing
        End Function

        <DeviceCommand()> _
        Public Function ClearPointers() As Boolean
            Dim resp As Response = SendRequest(New ClearPointersRequest(Type, Address - 1))
            If Not resp Is Nothing Then
                If TypeOf resp Is ACKResponse Then
                    Return DirectCast(resp, ACKResponse).Success
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            Return Nothing
        End Function

        <DeviceCommand()> _
        Public Function ClearErrors() As Boolean
            Dim resp As Response = SendRequest(New ClearErrorsRequest(Type, Address - 1))
            If Not resp Is Nothing Then
                If TypeOf resp Is ACKResponse Then
                    Return DirectCast(resp, ACKResponse).Success
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            Return Nothing
        End Function

        <DeviceCommand()> _
        Public Function GetErrors() As Enums.DeviceErrors
            Dim resp As Response = SendRequest(New GetErrorsRequest(Type, Address - 1))
            If Not resp Is Nothing Then
                If TypeOf resp Is GetErrorsResponse Then
                    Return DirectCast(resp, GetErrorsResponse).Errors
                ElseIf TypeOf resp Is ExceptionResponse Then
                    Throw DirectCast(resp, ExceptionResponse).Exception
                End If
            End If
            ' UNKNOWN is returned here, not NONE, which keeps a missing reply distinct from a
            ' device that reports no errors.
            Return Enums.DeviceErrors.UNKNOWN
        End Function

        <DeviceCommand()> _
        Public Function SetKeys(ByVal ParamArray keys As Key()) As Boolean
            If keys Is Nothing OrElse keys.Length = 0 Then Return True
            Dim wasConnected As Boolean = Me.Connected
            Dim errText As String = ""
            Try
                Connect()
                ' One SetKeyRequest is sent per key, in array order. The first rejected ACK
                ' records a message naming that key and stops the loop, so later keys are not
                ' sent.
                For i As Integer = 0 To keys.Length - 1
                    Dim req As Request = New SetKeyRequest(Type, Address - 1, keys(i))
                    Dim resp As Response = SendRequest(req)
                    If Not resp Is Nothing Then
                        If TypeOf resp Is ACKResponse Then
                            If Not DirectCast(resp, ACKResponse).Success Then
                                errText = String.Format("Non è stato possibile inviare la chiave '{0}'", keys(i))
                                Exit For
                            End If

                        ElseIf TypeOf resp Is ExceptionResponse Then
                            Throw DirectCast(resp, ExceptionResponse).Exception
                        End If
                    End If
                Next
            Catch ex As Exception
                ' An error while sending keys skips the end-of-transmission step. The connection
                ' is closed here, if this call opened it, and the error is rethrown.
                If Not wasConnected Then Disconnect()
                Throw
            End Try
            Try
                ' End of transmission is sent even when a key was rejected. Only after that is the
                ' stored message thrown, so a rejection still ends the sequence.
                Dim req As Request = New SendEndOfTransmissionRequest(Type, Address - 1)
                Dim resp As Response = SendRequest(req)
                If errText <> "" Then Throw New Exception(errText)
                If Not resp Is Nothing Then
                    If TypeOf resp Is ACKResponse Then
                        Return DirectCast(resp, ACKResponse).Success
                    ElseIf TypeOf resp Is ExceptionResponse Then
                        Throw DirectCast(resp, ExceptionResponse).Exception
                    End If
                End If

            Catch ex As Exception
                Throw
            Finally
                If Not wasConnected Then Disconnect()
            End Try
            ' This is reached when the final reply is missing or of another type.
            Return False
        End Function

        Public Function SetKeys(ByVal keys As KeyList) As Boolean
            ' A Nothing list fails on ToArray before anything is sent.
            Return SetKeys(keys.ToArray)
        End Function

        <DeviceCommand()> _
        Public Function SetAlarms(ByVal times() As Date, Optional ByVal duration As Byte = 1) As Boolean
            If times Is Nothing OrElse times.Length = 0 Then Return True
            Dim wasConnected As Boolean = Me.Connected
            Try
                Connect()
                ' The duration travels only with the start request and defaults to 1.
                Dim req As Request = New SetAlarmStartRequest(Type, Address - 1, duration)
                Dim resp As Response = SendRequest(req)
                If Not resp Is Nothing Then
                    If TypeOf resp Is ACKResponse AndAlso Not DirectCast(resp, ACKResponse).Success Then
                        Return False
                    ElseIf TypeOf resp Is ExceptionResponse Then
                        Throw DirectCast(resp, ExceptionResponse).Exception
                    End If
                End If
                ' Twelve slots, 0 to 11, are attempted. Entries past the end of the array or equal
                ' to Date.MaxValue become empty slots. For example, {t0, Date.MaxValue, t2} fills
                ' slots 0 and 2, while slot 1 and slots 3 to 11 are sent empty.
                For i As Integer = 0 To 11
                    If i <= times.Length - 1 AndAlso times(i) <> Date.MaxValue Then
                        req = New SetAlarmRequest(Type, Address - 1, times(i))
                    Else
                        req = New SetAlarmRequest(Type, Address - 1)
                    End If
                    resp = SendRequest(req)
                    If Not resp Is Nothing Then
                        If TypeOf resp Is ACKResponse Then
                            If Not DirectCast(resp, ACKResponse).Success Then Exit For
                        ElseIf TypeOf resp Is ExceptionResponse Then
                            Throw DirectCast(resp, ExceptionResponse).Exception
                        End If
                    End If
                Next
                Return True
            Catch ex As Exception
                Throw
            Finally
                If Not wasConnected Then Disconnect()
            End Try
        End Function

#End Region

#Region " Connessione "

        ''' <summary>
        ''' Detects the end of a record download, whose data may contain STX bytes anywhere. It
        ''' looks for either of two fixed 14-byte sequences that begin with STX and end with EOT.
        ''' </summary>
        Private Function ContainsEndOfGetRecordsPacket(ByVal buffer() As Byte) As Boolean
            ' Static locals are built once per instance and reused on every call. Both markers
            ' have the same length, so one size serves both comparisons.
            Static startTabInfoDef As Byte() = New Byte() {ST.Enums.ControlChars.STX, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H41, &H32, &H35, &H44, ST.Enums.ControlChars.EOT}
            Static startTabDateDef As Byte() = New Byte() {ST.Enums.ControlChars.STX, &H46, &H46, &H46, &H46, &H31, &H42, &H34, &H36, &H35, &H44, &H41, &H32, ST.Enums.ControlChars.EOT}
            Static startTabInfoSize As Integer = startTabInfoDef.Length

            Dim index As Integer = -1
            Do While True
                ' Each pass moves to the next STX after the previous match position, starting the
                ' search at index 0.
                index = Array.IndexOf(buffer, CByte(ST.Enums.ControlChars.STX), index + 1)
                ' The search stops as soon as a candidate STX has fewer than 14 bytes from its
                ' position onward, since any later STX has even fewer. For example, a 20-byte
                ' buffer with STX at 7 needs 21 bytes and returns False.
                If index < 0 OrElse buffer.Length < index + startTabInfoSize Then Return False
                If Utils.CompareByteArray(startTabInfoDef, buffer, index, startTabInfoSize) OrElse Utils.CompareByteArray(startTabDateDef, buffer, index, startTabInfoSize) Then Return True
            Loop
        End Function

        Protected Overrides Sub OnParseData(ByVal sender As Object, ByVal e As ParseDataEventArgs)
            MyBase.OnParseData(sender, e)
            ' Record downloads get a response only once the end marker is present. The whole
            ' buffer is then passed to SetProperties.
            If TypeOf e.Request Is GetRecordsRequest OrElse TypeOf e.Request Is GetAllRecordsRequest Then
                If ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray) Then
                    e.Response = e.Request.CreateResponse
                    e.Response.SetProperties(e.ReceiveBuffer.ToArray)
                End If
            Else
                ' Other replies are parsed once an EOT appears anywhere past the first byte; an
                ' EOT only at index 0 does not count.
                Dim i As Integer = e.ReceiveBuffer.LastIndexOf(ST.Enums.ControlChars.EOT)
                If i > 0 Then
                    e.Response = e.Request.CreateResponse
                    e.Response.SetProperties(e.ReceiveBuffer.ToArray)
                End If
            End If
        End Sub

        Protected Overrides Sub OnPacketComplete(ByVal e As PacketCompleteEventArgs)
            MyBase.OnPacketComplete(e)
            ' This uses the same tests as OnParseData, so a packet is marked complete exactly when
            ' OnParseData builds a response from it.
            If TypeOf e.Request Is GetRecordsRequest OrElse TypeOf e.Request Is GetAllRecordsRequest Then
                'qui è particolare, nella risposta ci possono essere dei caratteri STX
                ' in un qualsiasi punto...
                If ContainsEndOfGetRecordsPacket(e.ReceiveBuffer.ToArray) Then
                    e.IsComplete = True
                End If
            Else
                Dim i As Integer = e.ReceiveBuffer.LastIndexOf(ST.Enums.ControlChars.EOT)
                If i > 0 Then
                    e.IsComplete = True
                End If
            End If
        End Sub

        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnConnectionOpening(e)
            ' Opening without a configuration is refused with an exception after the base handler
            ' has run. The serial subclass calls this before it casts Config.
            If Config Is Nothing Then Throw New NullReferenceException("La proprietà Config del dispositivo non può essere NULL")
        End Sub

#End Region

    End Class

End Namespace
