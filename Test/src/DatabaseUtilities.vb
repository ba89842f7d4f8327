' Bridges several device families and a MySQL database through one shared typed dataset. Device
' records are copied into the Operations table and committed as a batch. Raw MDA EEPROM dumps are
' decoded from hex text into records, optionally filtered by date. Alarms, a yearly working-day
' bitmap and per-device key codes are read from or written to their tables. Each method starts by
' clearing or loading the shared table it uses, so one call's rows are replaced by the next
' call's.
Imports LORVITOR
Imports System.Data
Imports LORVITOR.Data
Imports LORVITOR.Serialization
Imports System.Text.RegularExpressions
Imports Obraria.HAL

Public Class DatabaseUtilities
    Private _db As LORVITOR.Data.Database
    ''' <summary>
    ''' One dataset instance serves every method, so its tables hold only what the last call put in
    ''' them.
    ''' </summary>
    Private _dst As DatabaseSchema
    ''' <summary>
    ''' Built once in the constructor and used only by HexStringToByteArray.
    ''' </summary>
    Private _hexString As Regex

    ''' <summary>
    ''' Turns a string of hex pairs into bytes. The lazy quantifier makes each match a single pair.
    ''' Characters that are not hex are skipped by the regex but still count in the length check.
    ''' For example, "0G1F" yields one token against 4 \ 2 = 2, so it throws.
    ''' </summary>
    Private Function HexStringToByteArray(ByVal str As String) As Byte()
        Dim tokens As New Specialized.StringCollection
        Dim hexCode As Match
        hexCode = _hexString.Match(str)
        Do While hexCode.Success
            tokens.Add(hexCode.Value)
            hexCode = hexCode.NextMatch
        Loop
        If str.Length \ 2 <> tokens.Count Then
            Throw New Exception(String.Format("'{0}': Stringa esadecimale malformata", str))
        End If
        Dim content(0 To tokens.Count - 1) As Byte
        For i As Integer = 0 To tokens.Count - 1
            ' Each token is exactly two hex digits, so the parse always fits in a Byte.
            content(i) = Byte.Parse(tokens(i), Globalization.NumberStyles.HexNumber)
        Next
        Return content
    End Function

    Public Sub New()
        ' The connection string comes from the XML settings file read here. A missing or
        ' unreadable file makes construction fail.
        Dim cfg As AppSettings = LORVITOR.Serialization.Xml(Of AppSettings).ReadXml("app.config")
        _dst = New DatabaseSchema
        _db = New LORVITOR.Data.Database(cfg.ConnectionString, LORVITOR.Data.Database.ManagedCollectionTypes.MySQL_5)
        _hexString = New Regex("([\dA-Fa-f]{2})+?")
    End Sub

    Public Sub MDASaveRecords(ByVal records() As MDA.Record)
        Dim opN As Integer
        Dim opDtThis As DateTime
        Try
            ' Rows from an earlier call are dropped, so only this batch is committed.
            _dst.Operations.Clear()
            opN = 1
            ' One timestamp is taken before the loop, so every row of the batch shares it. Row
            ' numbers restart at 1 on each call.
            opDtThis = Now
            For Each rec As MDA.Record In records
                _dst.Operations.AddOperationsRow(opN, opDtThis, rec.RecordDate,
                                                       rec.Operation, rec.DeviceID, rec.Key, rec.Causal)
                opN += 1
            Next
            _db.Commit(_dst.Operations)
        Catch ex As Exception
            ' Any failure, while adding rows or committing, is rethrown with the original as the
            ' inner exception.
            Throw New Exception("Impossibile salvare i record sul database", ex)
        End Try
    End Sub

    Public Sub STK50SaveRecords(ByVal records() As ST.STK50.Record)
        Dim opN As Integer
        Dim opDtThis As DateTime
        Try
            _dst.Operations.Clear()
            opN = 1
            opDtThis = Now
            For Each rec As ST.STK50.Record In records
                _dst.Operations.AddOperationsRow(opN, opDtThis, rec.RecordDate,
                                                       rec.Operation, rec.DeviceID, rec.Key, rec.Causal)
                opN += 1
            Next
            _db.Commit(_dst.Operations)
        Catch ex As Exception
            Throw New Exception("Impossibile salvare i record sul database", ex)
        End Try
    End Sub

    Public Sub STA50SaveRecords(ByVal records() As ST.STA50.Record)
        Dim opN As Integer
        Dim opDtThis As DateTime
        Try
            _dst.Operations.Clear()
            opN = 1
            opDtThis = Now
            For Each rec As ST.STA50.Record In records
                _dst.Operations.AddOperationsRow(opN, opDtThis, rec.RecordDate,
                                                       rec.Operation, rec.DeviceID, rec.Key, rec.Causal)
                opN += 1
            Next
            _db.Commit(_dst.Operations)
        Catch ex As Exception
            Throw New Exception("Impossibile salvare i record sul database", ex)
        End Try
    End Sub

    Public Sub C3SaveRecords(ByVal records() As C3.Record)
        Dim opN As Integer
        Dim opDtThis As DateTime
        Try
            _dst.Operations.Clear()
            opN = 1
            opDtThis = Now
            For Each rec As C3.Record In records
                ' C3 records store EventType in the slot that other families use for Causal.
                _dst.Operations.AddOperationsRow(opN, opDtThis, rec.RecordDate,
                                                       rec.Operation, rec.DeviceID, rec.Key, rec.EventType)
                opN += 1
            Next
            _db.Commit(_dst.Operations)
        Catch ex As Exception
            Throw New Exception("Impossibile salvare i record sul database", ex)
        End Try
    End Sub

    Public Sub ZKTASaveRecords(ByVal records() As ZKTA.Record)
        Dim opN As Integer
        Dim opDtThis As DateTime
        Try
            _dst.Operations.Clear()
            opN = 1
            opDtThis = Now
            For Each rec As ZKTA.Record In records
                ' ZKTA records supply EnrollNumber as the key and a fixed 0 for the causal value.
                _dst.Operations.AddOperationsRow(opN, opDtThis, rec.RecordDate,
                                                       rec.Operation, rec.DeviceID, rec.EnrollNumber, 0)
                opN += 1
            Next
            _db.Commit(_dst.Operations)
        Catch ex As Exception
            Throw New Exception("Impossibile salvare i record sul database", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Line breaks and spaces are stripped first. The text is then cut into 64-character blocks,
    ''' one 32-byte record per block, and a trailing partial block is ignored. Per block: hex chars
    ''' 0–43 hold the ASCII key; 44, 46, 48 the hour, minute and second; 50, 52, 54 the day, month
    ''' and year after 2000; 56 the operation; 58 the causal; 60–63 the device ID.
    ''' </summary>
    Public Function MDAParseEEPROMContent(ByVal content As String) As MDA.Record()
        content = content.Replace(Chr(13), "")
        content = content.Replace(Chr(10), "")
        content = content.Replace(" ", "")
        Dim n As Integer = Math.Floor(content.Length / 64)
        Dim bytes() As Byte
        Dim records As New List(Of MDA.Record)
        For i As Integer = 0 To n - 1
            Try
                Dim cs As String = content.Substring(i * 64, 64)
                Dim record As New MDA.Record
                ' Day, month and year are added to this base as offsets. A year byte of 5 gives
                ' 2005, and an hour byte of 0x0E adds 14 hours.
                Dim rdt As New DateTime(2000, 1, 1, 0, 0, 0)
                bytes = HexStringToByteArray(cs.Substring(0, 44))
                record.Key = System.Text.Encoding.ASCII.GetString(bytes)
                bytes = HexStringToByteArray(cs.Substring(44 + 6, 2))
                ' A field outside its range skips the whole record rather than stopping the parse.
                If bytes(0) < 1 OrElse bytes(0) > 31 Then Continue For
                rdt = rdt.AddDays(bytes(0) - 1)
                bytes = HexStringToByteArray(cs.Substring(52, 2))
                If bytes(0) < 1 OrElse bytes(0) > 12 Then Continue For
                rdt = rdt.AddMonths(bytes(0) - 1)
                bytes = HexStringToByteArray(cs.Substring(54, 2))
                If bytes(0) < 0 OrElse bytes(0) > 99 Then Continue For
                rdt = rdt.AddYears(bytes(0))
                bytes = HexStringToByteArray(cs.Substring(44, 2))
                If bytes(0) < 0 OrElse bytes(0) > 23 Then Continue For
                rdt = rdt.AddHours(bytes(0))
                bytes = HexStringToByteArray(cs.Substring(46, 2))
                If bytes(0) < 0 OrElse bytes(0) > 59 Then Continue For
                rdt = rdt.AddMinutes(bytes(0))
                bytes = HexStringToByteArray(cs.Substring(48, 2))
                If bytes(0) < 0 OrElse bytes(0) > 59 Then Continue For
                rdt = rdt.AddSeconds(bytes(0))
                record.RecordDate = rdt
                bytes = HexStringToByteArray(cs.Substring(56, 2))
                record.Operation = bytes(0)
                bytes = HexStringToByteArray(cs.Substring(58, 2))
                record.Causal = bytes(0)
                bytes = HexStringToByteArray(cs.Substring(60, 4))
                ' The two device-ID bytes are big-endian. For example, 0x01 0x2C gives 256 + 44 =
                ' 300.
                record.DeviceID = CInt(bytes(0)) << 8 Or bytes(1)
                records.Add(record)
            Catch ex As Exception

            End Try
        Next
        Return records.ToArray()
    End Function

    ''' <summary>
    ''' Both bounds are inclusive.
    ''' </summary>
    Public Function MDAParseEEPROMContent(ByVal content As String, ByVal from As DateTime, ByVal [to] As DateTime) As MDA.Record()
        Dim filtered As New List(Of MDA.Record)
        Dim data() As MDA.Record = MDAParseEEPROMContent(content)
        For i As Integer = 0 To data.Length - 1
            If data(i).RecordDate >= from AndAlso data(i).RecordDate <= [to] Then
                filtered.Add(data(i))
            End If
        Next
        Return filtered.ToArray()
    End Function

    Public Function MDAGetAlarms(ByVal deviceID As Integer) As MDA.Alarm()
        Dim alarms As New List(Of MDA.Alarm)
        Try
            ' The filter string is built by inserting the integer ID after the DeviceID column
            ' name.
            _db.LoadTable(_dst.Alarms, String.Format("{0} = {1}", _dst.Alarms.DeviceIDColumn.ColumnName, deviceID), True)
            For Each row As DatabaseSchema.AlarmsRow In _dst.Alarms
                Dim alarm As New MDA.Alarm
                alarm.AlarmTime = row.DayTime
                alarm.DayMask = row.DayMask
                alarms.Add(alarm)
            Next
            Return alarms.ToArray
        Catch ex As Exception
            ' The list is cleared and the exception is rethrown to the caller unchanged.
            alarms.Clear()
            Throw
        End Try
    End Function

    Public Function STK50GetAlarms(ByVal deviceID As Integer) As Date()
        Dim alarms As New List(Of Date)
        Try
            _db.LoadTable(_dst.Alarms, String.Format("{0} = {1}", _dst.Alarms.DeviceIDColumn.ColumnName, deviceID), True)
            For Each row As DatabaseSchema.AlarmsRow In _dst.Alarms
                alarms.Add(row.DayTime)
            Next
            Return alarms.ToArray
        Catch ex As Exception
            alarms.Clear()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds a default calendar for the current year. Each month gets 32 slots at index
    ''' (month-1)*32 + day-1, with true for Monday to Friday. Each month is packed into a 32-bit
    ''' word where bit j stands for day j+1, then written as 8 hex digits. Twelve months give a
    ''' 96-character string. Slots for days a month does not have stay 0.
    ''' </summary>
    Private Function GetDefaultWorkingDays() As String
        Dim a(0 To 383) As Boolean
        Dim d As New DateTime(Today.Year, 1, 1)
        Do While d.Year = Today.Year
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then
                a((d.Month - 1) * 32 + d.Day - 1) = False
            Else
                a((d.Month - 1) * 32 + d.Day - 1) = True
            End If
            d = d.AddDays(1)
        Loop
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To 11
            Dim b As UInteger = 0
            For j As Integer = 0 To 31
                ' For example, if the 1st is a weekday, bit 0 is set and adds 1 to the word.
                b += CUInt(IIf(a(i * 32 + j), 1L << j, 0))
            Next
            sb.Append(String.Format("{0:X8}", b))
        Next
        Return sb.ToString()
    End Function

    Public Function GetWorkingDays() As String
        _db.LoadTable(_dst.WorkingDays)
        ' On an empty table, a default row is created and committed, so later calls find it. The
        ' method always returns the first row.
        If _dst.WorkingDays.Count = 0 Then
            _dst.WorkingDays.AddWorkingDaysRow(GetDefaultWorkingDays())
            _db.Commit(_dst.WorkingDays)
        End If
        Return _dst.WorkingDays(0).DayVector
    End Function

    Public Function Generate100Keys(ByVal dev As Obraria.HAL.Device) As Boolean
        Dim fc, id As Integer
        Try
            fc = dev.FamilyCode
            id = dev.Address
            ' Existing keys for this family and address are loaded so that new codes can be
            ' checked against them.
            _db.LoadTable(_dst.DeviceKeys, String.Format("{0}={1} AND {2}={3}",
                                                     _dst.DeviceKeys.DeviceFamilyColumn.ColumnName, fc,
                                                     _dst.DeviceKeys.DeviceIDColumn.ColumnName, id), True)
            Dim i As Integer = 0
            ' Key IDs for new rows count up by one from this starting value.
            Dim kid As Integer = LORVITOR.Data.Utils.GetFirstAvailableValue(_db, _dst.DeviceKeys.TableName, _dst.DeviceKeys.KeyIDColumn.ColumnName)
            Dim rdn As New System.Security.Cryptography.RNGCryptoServiceProvider
            ' Each pass makes 8 random bytes as a 16-character uppercase hex code. A code that
            ' already exists for the same family and device is discarded without counting, so the
            ' loop ends only after 100 new rows.
            Do While i < 100
                Dim rb(0 To 7) As Byte
                rdn.GetBytes(rb)
                Dim sa(0 To 7) As String
                sa(0) = rb(0).ToString("X2")
                sa(1) = rb(1).ToString("X2")
                sa(2) = rb(2).ToString("X2")
                sa(3) = rb(3).ToString("X2")
                sa(4) = rb(4).ToString("X2")
                sa(5) = rb(5).ToString("X2")
                sa(6) = rb(6).ToString("X2")
                sa(7) = rb(7).ToString("X2")
                Dim ks As String = String.Concat(sa)
                If _dst.DeviceKeys.FindByDeviceFamilyKeyCodeDeviceID(fc, ks, id) Is Nothing Then
                    _dst.DeviceKeys.AddDeviceKeysRow(fc, id, ks, kid)
                    i += 1
                    kid += 1
                End If
            Loop
            _db.Commit(_dst.DeviceKeys)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            Return False
        End Try
        Return True
    End Function

    Public Function GetKeys(ByVal dev As Obraria.HAL.Device) As Object()
        Dim tmp As New ArrayList
        Try
            ' The device's keys are loaded. When the call returns 0, an empty array comes back at
            ' once.
            If _db.LoadTable(_dst.DeviceKeys, String.Format("{0}={1} AND {2}={3}",
                                                            _dst.DeviceKeys.DeviceFamilyColumn.ColumnName,
                                                            dev.FamilyCode,
                                                            _dst.DeviceKeys.DeviceIDColumn.ColumnName,
                                                            dev.Address), _dst.DeviceKeys.KeyCodeColumn.ColumnName, True) =
              0 Then
                Return tmp.ToArray()
            End If
            ' The key type depends on the device's runtime class. A device that matches none of
            ' these branches leaves the list empty.
            If TypeOf dev Is ST.STA50.STA50Base Then
                For Each keyRow As DatabaseSchema.DeviceKeysRow In _dst.DeviceKeys
                    tmp.Add(New ST.STA50.Key(keyRow.KeyCode, 0))
                Next
            ElseIf TypeOf dev Is MDA.MDABase Then
                For Each keyRow As DatabaseSchema.DeviceKeysRow In _dst.DeviceKeys
                    tmp.Add(New MDA.Key(keyRow.KeyCode))
                Next
            ElseIf TypeOf dev Is ZKTA.ZKTABase Then
                Throw New NotImplementedException()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            tmp.Clear()
        End Try
        ' The list is reversed, so keys come back in the opposite order to the loaded rows.
        tmp.Reverse()
        Return tmp.ToArray()
    End Function

End Class
