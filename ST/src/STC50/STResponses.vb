' Decodes STC50 replies into typed results. Most classes first call the STResponse base
' SetProperties and then read its Data bytes. ACKResponse compares the raw reply with two fixed
' sequences. The record responses scan the raw bytes themselves for frames of ASCII characters and
' check an XOR checksum on each frame, and GetRecordsResponse reuses the GetAllRecordsResponse
' parser rather than its own. Short or unexpected data gives a neutral value (False, 0, UNKNOWN,
' empty text or an empty record list), but a record field that fails numeric conversion raises an
' exception.
Imports Obraria.Streams
Imports System.Text
Imports Obraria.HAL
Imports System.Globalization

Namespace STC50
    Public Class ACKResponse
        Inherits STResponse

        Private _success As Boolean

        Public ReadOnly Property Success As Boolean
            Get
                Return _success
            End Get
        End Property

        ''' <summary>
        ''' Success comes from Utils.CompareByteArray against two fixed sequences, and the second is
        ''' tried only when the first does not match. Nothing gives False without any comparison.
        ''' </summary>
        Public Overrides Sub SetProperties(ByVal args() As Byte)
            Static okAck As Byte() = {&H2, &H46, &H46, &H46, &H46, &H30, &H36, &H46, &H39, &H30, &H36, &H3}
            Static okAckAlt As Byte() = {&H2, &H46, &H46, &H46, &H46, &H30, &H36, &H30, &H36, &H46, &H39, &H3}

            If args Is Nothing Then
                _success = False
            Else
                _success = Utils.CompareByteArray(args, okAck)

                If Not _success Then _success = Utils.CompareByteArray(args, okAckAlt)
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class

    Public Class GetAllRecordsResponse
        Inherits STResponse

        Private _records As List(Of Record)

        ''' <summary>
        ''' SetProperties must run first, because _records is only created there; each read returns
        ''' a new array.
        ''' </summary>
        Public ReadOnly Property Records As Record()
            Get
                Return _records.ToArray
            End Get
        End Property

        ''' <summary>
        ''' XORs the bytes encoded as character pairs from startIndex on, stepping two characters at
        ''' a time, so a count of 32 covers 16 bytes.
        ''' </summary>
        Private Function ComputeCheckSum(buf() As Byte, ByVal startIndex As Integer, ByVal count As Integer) As Byte
            Dim it As Integer
            Dim crc As Byte

            For it = startIndex To startIndex + count - 1 Step 2
                Dim nb As Byte = Utils.ASCIIToByte(buf, it)
                crc = crc Xor nb
            Next

            Return crc
        End Function

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            ' The list is recreated on every call, so earlier results are dropped even when args
            ' is empty or invalid.
            _records = New List(Of Record)

            If args IsNot Nothing AndAlso args.Length > 0 Then
                ' A reply that does not begin with byte 2 yields no records at all, even if valid
                ' frames appear later in it.
                If args(0) <> &H2 Then
                    'The waiting response has not a valid format
                    Return
                End If

                Dim validRecords As New List(Of Byte)
                Dim pos As Integer = 0
                Dim endByteIndex As Integer = 0
                Dim datastr As New StringBuilder

                Do While pos >= 0
                    ' Each pass finds the next byte 2 at or after pos, and pos += 1 below moves
                    ' past it. Once pos reaches args.Length, IndexOf returns -1 and the loop ends.
                    pos = Array.IndexOf(Of Byte)(args, &H2, pos)

                    If pos >= 0 Then
                        endByteIndex = Array.IndexOf(Of Byte)(args, &H3, pos)

                        ' Only a byte 3 exactly 45 positions after the byte 2 counts as a frame,
                        ' e.g. byte 2 at 46 and byte 3 at 91. A missing byte 3 gives -1, so that
                        ' start is skipped.
                        If (endByteIndex - pos) = 45 Then
                            validRecords.Clear()
                            datastr.Length = 0

                            Try
                                ' Copies from the byte 2 up to and including the first byte 3,
                                ' which is 46 bytes given the check above.
                                For i = pos To args.Length - 1
                                    validRecords.Add(args(i))
                                    If args(i) = &H3 Then
                                        Exit For
                                    End If
                                Next

                                Dim packetRes As New ResponsePacket(ST.Enums.DeviceType.STK50, 0I, 0I)

                                packetRes.RawData = validRecords.ToArray

                                ' A timestamp area of ten 'F' characters is skipped without a
                                ' checksum test.
                                If Not Encoding.ASCII.GetString(packetRes.RawData, 29I, 10I) = "FFFFFFFFFF" Then
                                    Dim remoteCrc As Integer
                                    Dim localCrc As Byte
                                    Dim newRecord As New Record
                                    ' The timestamp is added to a fixed base as two-character
                                    ' decimal fields. Day and month are reduced by one because the
                                    ' base is already on the first: hour 08, minute 15, day 03,
                                    ' month 02, year 21 adds 8 hours, 15 minutes, 2 days, 1 month
                                    ' and 21 years.
                                    Dim currentDate As Date = New Date(2000, 1, 1, 0, 0, 0)

                                    currentDate = currentDate.AddHours(CInt(Encoding.ASCII.GetString(packetRes.RawData, 29I, 2I)))
                                    currentDate = currentDate.AddMinutes(CInt(Encoding.ASCII.GetString(packetRes.RawData, 31I, 2I)))
                                    currentDate = currentDate.AddDays(CInt(Encoding.ASCII.GetString(packetRes.RawData, 33I, 2I)) - 1)
                                    currentDate = currentDate.AddMonths(CInt(Encoding.ASCII.GetString(packetRes.RawData, 35I, 2I)) - 1)
                                    currentDate = currentDate.AddYears(CInt(Encoding.ASCII.GetString(packetRes.RawData, 37I, 2I)))

                                    datastr.Length = 0I
                                    datastr.Append(Encoding.ASCII.GetString(packetRes.RawData, 13I, 16I))

                                    newRecord.RecordDate = currentDate
                                    newRecord.Key = datastr.ToString
                                    ' Operation and DeviceID are read as hex and Causal as
                                    ' decimal; DeviceID is shifted up by one, so a field of 00
                                    ' gives 1.
                                    newRecord.Operation = System.Convert.ToInt32(Encoding.ASCII.GetString(packetRes.RawData, 11I, 2I), 16I)
                                    newRecord.Causal = CInt(Encoding.ASCII.GetString(packetRes.RawData, 9I, 2I))
                                    newRecord.DeviceID = System.Convert.ToInt32(Encoding.ASCII.GetString(packetRes.RawData, 7I, 2I), 16I) + 1I

                                    remoteCrc = Byte.Parse(Encoding.ASCII.GetString(packetRes.RawData, 39I, 2I), NumberStyles.AllowHexSpecifier)
                                    ' Covers the 32 characters at offsets 7 to 38, every field
                                    ' from DeviceID through the timestamp, and compares them with
                                    ' the hex checksum read from offsets 39 and 40.
                                    localCrc = ComputeCheckSum(packetRes.RawData, 7I, 32I)

                                    ' A mismatching frame is only written to the debug output and
                                    ' left out; parsing continues with the next frame.
                                    If localCrc <> remoteCrc Then
                                        Debug.WriteLine(String.Format("CRC errato: atteso {0}, trovato {1}", remoteCrc, localCrc))
                                    Else
                                        _records.Add(newRecord)
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any conversion failure propagates to the caller, and records
                                ' already added stay in _records.
                                Throw
                            End Try
                        End If

                        pos += 1
                    End If
                Loop
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class

    Public Class GetCountResponse
        Inherits STResponse

        Private _count As Integer

        Public Property Count() As Integer
            Get
                Return _count
            End Get
            Set(ByVal value As Integer)
                _count = value
            End Set
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)

            'il numero restituito sono due byte che rappresentano in bcd il numero di record memorizzati (0 - 1999)
            If MyBase.Data IsNot Nothing AndAlso MyBase.Data.Length = 2 Then
                ' Each byte holds two BCD digits; for example, &H01 &H23 gives 0*1000 + 1*100 +
                ' 2*10 + 3 = 123. A Data length other than 2 gives 0.
                _count = CByte(MyBase.Data(0) >> 4) * 1000 + (MyBase.Data(0) And &HF) * 100 + CByte(MyBase.Data(1) >> 4) * 10 + (MyBase.Data(1) And &HF)
            Else
                _count = 0
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class

    Public Class GetErrorsResponse
        Inherits STResponse

        Private _errors As Enums.DeviceErrors

        Public ReadOnly Property Errors As Enums.DeviceErrors
            Get
                Return _errors
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)

            If MyBase.Data IsNot Nothing AndAlso MyBase.Data.Length = 1 Then
                ' The cast does not check the value, so a byte with no named member is stored as
                ' it is.
                _errors = CType(MyBase.Data(0), Enums.DeviceErrors)
            Else
                _errors = Enums.DeviceErrors.UNKNOWN
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class

    Public Class GetRecordsResponse
        Inherits STResponse

        Private _records As List(Of Record)

        Public ReadOnly Property Records As Record()
            Get
                Return _records.ToArray
            End Get
        End Property

        Private Function ComputeCheckSum(buf() As Byte, ByVal startIndex As Integer, ByVal count As Integer) As Byte
            Dim it As Integer
            Dim crc As Byte

            For it = startIndex To startIndex + count - 1 Step 2
                Dim nb As Byte = Utils.ASCIIToByte(buf, it)
                crc = crc Xor nb
            Next

            Return crc
        End Function

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            ' Same frames as GetAllRecordsResponse: its parser fills the records.
            Dim all As New GetAllRecordsResponse(Address)
            all.SetProperties(args)
            ' _records is only filled here, so Records fails until SetProperties has run.
            _records = New List(Of Record)(all.Records)
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class

    Public Class GetVersionResponse
        Inherits STResponse

        Private _version As String

        Public ReadOnly Property Version As String
            Get
                Return _version
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)

            If MyBase.Data IsNot Nothing AndAlso MyBase.Data.Length > 0 Then
                ' All data bytes are taken as ASCII text; missing or empty data gives an empty
                ' string rather than Nothing.
                _version = Encoding.ASCII.GetString(MyBase.Data)
            Else
                _version = ""
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class
End Namespace
