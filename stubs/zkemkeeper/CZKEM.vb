' Stand-in for the terminal SDK zkemkeeper (COM class CZKEMClass behind interface CZKEM), which
' cannot be had here. It holds only the members the ZKTA driver calls, with the SDK's signatures,
' and works on the terminals kept by DeviceState: Connect_Net reaches the terminal on that port
' when the address is one of this machine's, and refuses any other address.
' Last error codes (GetLastError): 1 success, 0 no data, 4 invalid parameter, -1 not connected,
' -2 connection refused.
Imports System.Net
Imports System.Net.NetworkInformation

Public Interface CZKEM
    ''' <summary>
    ''' GetDeviceStatus code 3 always reports 0 in this stub, whereas the SDK reports the number of
    ''' fingerprint templates stored on the terminal.
    ''' </summary>
    Function Connect_Net(ByVal IPAdd As String, ByVal Portl As Integer) As Boolean
    Sub Disconnect()
    Sub GetLastError(ByRef dwErrorCode As Integer)
    Function GetFirmwareVersion(ByVal dwMachineNumber As Integer, ByRef strVersion As String) As Boolean
    Function GetDeviceStatus(ByVal dwMachineNumber As Integer, ByVal dwStatus As Integer, ByRef dwValue As Integer) As Boolean
    Function ClearData(ByVal dwMachineNumber As Integer, ByVal DataFlag As Integer) As Boolean
    Function SetDeviceTime2(ByVal dwMachineNumber As Integer, ByVal dwYear As Integer, ByVal dwMonth As Integer, ByVal dwDay As Integer, ByVal dwHour As Integer, ByVal dwMinute As Integer, ByVal dwSecond As Integer) As Boolean
    Function ReadGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean
    Function SSR_GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef dwVerifyMode As Integer, ByRef dwInOutMode As Integer, ByRef dwYear As Integer, ByRef dwMonth As Integer, ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer, ByRef dwSecond As Integer, ByRef dwWorkCode As Integer) As Boolean
    Function ReadAllUserID(ByVal dwMachineNumber As Integer) As Boolean
    Function SSR_GetAllUserInfo(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef Name As String, ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean
    Function GetStrCardNumber(ByRef ACardNumber As String) As Boolean
    Function SetStrCardNumber(ByVal ACardNumber As String) As Boolean
    Function SSR_SetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal Name As String, ByVal Password As String, ByVal Privilege As Integer, ByVal Enabled As Boolean) As Boolean
    Function SSR_DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwBackupNumber As Integer) As Boolean
    Function GetTZInfo(ByVal dwMachineNumber As Integer, ByVal TZIndex As Integer, ByRef TZ As String) As Boolean
    Function SetTZInfo(ByVal dwMachineNumber As Integer, ByVal TZIndex As Integer, ByVal TZ As String) As Boolean
    Function SSR_GetUserTZStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByRef TZs As String) As Boolean
    Function SSR_SetUserTZStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal TZs As String) As Boolean
End Interface

Public Class CZKEMClass
    Implements CZKEM

    Private _terminal As DeviceState
    Private _lastError As Integer
    ' What ReadGeneralLogData and ReadAllUserID read, handed out one by one; the card number
    ' of the last user read, or the one set for the next user written.
    Private ReadOnly _logBuffer As New Queue(Of LogEntry)
    Private ReadOnly _userBuffer As New Queue(Of UserEntry)
    Private _cardNumber As String = ""

    Public Function Connect_Net(ByVal IPAdd As String, ByVal Portl As Integer) As Boolean Implements CZKEM.Connect_Net
        _terminal = Nothing
        If Not IsThisMachine(IPAdd) Then Return Result(False, -2)
        _terminal = DeviceState.At(Portl)
        Return True
    End Function

    Public Sub Disconnect() Implements CZKEM.Disconnect
        _terminal = Nothing
    End Sub

    Public Sub GetLastError(ByRef dwErrorCode As Integer) Implements CZKEM.GetLastError
        dwErrorCode = _lastError
    End Sub

    Public Function GetFirmwareVersion(ByVal dwMachineNumber As Integer, ByRef strVersion As String) As Boolean Implements CZKEM.GetFirmwareVersion
        If Not Ready() Then Return False
        strVersion = _terminal.Version
        Return Result(True)
    End Function

    Public Function GetDeviceStatus(ByVal dwMachineNumber As Integer, ByVal dwStatus As Integer, ByRef dwValue As Integer) As Boolean Implements CZKEM.GetDeviceStatus
        If Not Ready() Then Return False
        Dim t = _terminal
        Select Case dwStatus
            Case 1 : dwValue = t.Users.FindAll(Function(u) u.Privilege <> 0).Count
            Case 2 : dwValue = t.Users.Count
            Case 3 : dwValue = 0 ' no fingerprint templates are kept
            Case 4 : dwValue = t.Users.FindAll(Function(u) u.Password <> "").Count
            Case 5 : dwValue = t.OperationCount
            Case 6 : dwValue = t.Log.Count
            Case 7 : dwValue = DeviceState.FingerprintCapacity
            Case 8 : dwValue = DeviceState.UserCapacity
            Case 9 : dwValue = DeviceState.RecordCapacity
            Case Else : Return Result(False, 4)
        End Select
        Return Result(True)
    End Function

    ''' <summary>DataFlag 1 clears the attendance log, 5 the users (cards and time zones with them).</summary>
    Public Function ClearData(ByVal dwMachineNumber As Integer, ByVal DataFlag As Integer) As Boolean Implements CZKEM.ClearData
        If Not Ready() Then Return False
        Select Case DataFlag
            Case 1 : _terminal.Log.Clear()
            Case 5 : _terminal.Users.Clear()
            Case Else : Return Result(False, 4)
        End Select
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    Public Function SetDeviceTime2(ByVal dwMachineNumber As Integer, ByVal dwYear As Integer, ByVal dwMonth As Integer, ByVal dwDay As Integer, ByVal dwHour As Integer, ByVal dwMinute As Integer, ByVal dwSecond As Integer) As Boolean Implements CZKEM.SetDeviceTime2
        If Not Ready() Then Return False
        ' The terminal counts years from 2000.
        If dwYear < 2000 OrElse dwYear > 2099 Then Return Result(False, 4)
        Dim clock As Date
        Try
            clock = New Date(dwYear, dwMonth, dwDay, dwHour, dwMinute, dwSecond)
        Catch ex As ArgumentOutOfRangeException
            Return Result(False, 4)
        End Try
        _terminal.ClockOffset = clock - Date.Now
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    Public Function ReadGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean Implements CZKEM.ReadGeneralLogData
        If Not Ready() Then Return False
        _logBuffer.Clear()
        For Each entry In _terminal.Log
            _logBuffer.Enqueue(entry)
        Next
        Return Result(_logBuffer.Count > 0, 0)
    End Function

    Public Function SSR_GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef dwVerifyMode As Integer, ByRef dwInOutMode As Integer, ByRef dwYear As Integer, ByRef dwMonth As Integer, ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer, ByRef dwSecond As Integer, ByRef dwWorkCode As Integer) As Boolean Implements CZKEM.SSR_GetGeneralLogData
        If _logBuffer.Count = 0 Then Return Result(False, 0)
        Dim e = _logBuffer.Dequeue()
        dwEnrollNumber = e.EnrollNumber
        dwVerifyMode = e.VerifyMode
        dwInOutMode = e.InOutMode
        dwYear = e.Time.Year : dwMonth = e.Time.Month : dwDay = e.Time.Day
        dwHour = e.Time.Hour : dwMinute = e.Time.Minute : dwSecond = e.Time.Second
        ' The work code is always 0 in this stub, whereas the SDK returns the work code recorded
        ' with the entry.
        dwWorkCode = 0
        Return Result(True)
    End Function

    Public Function ReadAllUserID(ByVal dwMachineNumber As Integer) As Boolean Implements CZKEM.ReadAllUserID
        If Not Ready() Then Return False
        _userBuffer.Clear()
        For Each user In _terminal.Users
            _userBuffer.Enqueue(user)
        Next
        Return Result(_userBuffer.Count > 0, 0)
    End Function

    Public Function SSR_GetAllUserInfo(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef Name As String, ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean Implements CZKEM.SSR_GetAllUserInfo
        If _userBuffer.Count = 0 Then Return Result(False, 0)
        Dim u = _userBuffer.Dequeue()
        dwEnrollNumber = u.EnrollNumber
        Name = u.Name
        Password = u.Password
        Privilege = u.Privilege
        Enabled = u.Enabled
        _cardNumber = u.CardNumber
        Return Result(True)
    End Function

    Public Function GetStrCardNumber(ByRef ACardNumber As String) As Boolean Implements CZKEM.GetStrCardNumber
        ACardNumber = _cardNumber
        Return Result(True)
    End Function

    Public Function SetStrCardNumber(ByVal ACardNumber As String) As Boolean Implements CZKEM.SetStrCardNumber
        _cardNumber = If(ACardNumber, "")
        Return Result(True)
    End Function

    ''' <summary>Adds or replaces a user; the card is the one set by SetStrCardNumber.</summary>
    Public Function SSR_SetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal Name As String, ByVal Password As String, ByVal Privilege As Integer, ByVal Enabled As Boolean) As Boolean Implements CZKEM.SSR_SetUserInfo
        If Not Ready() Then Return False
        If String.IsNullOrEmpty(dwEnrollNumber) Then Return Result(False, 4)
        Dim u = _terminal.FindUser(dwEnrollNumber)
        If u Is Nothing Then
            u = New UserEntry With {.EnrollNumber = dwEnrollNumber}
            _terminal.Users.Add(u)
        End If
        u.Name = If(Name, "")
        u.Password = If(Password, "")
        u.Privilege = Privilege
        u.Enabled = Enabled
        u.CardNumber = _cardNumber
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    ''' <summary>Backup number 12 deletes the whole user; no other data is kept to delete.</summary>
    Public Function SSR_DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwBackupNumber As Integer) As Boolean Implements CZKEM.SSR_DeleteEnrollData
        If Not Ready() Then Return False
        Dim u = _terminal.FindUser(dwEnrollNumber)
        If u Is Nothing Then Return Result(False, 0)
        ' Any other backup number fails with code 4 here, whereas the SDK also accepts numbers
        ' that delete a single part of the enrolment, such as one fingerprint.
        If dwBackupNumber <> 12 Then Return Result(False, 4)
        _terminal.Users.Remove(u)
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    Public Function GetTZInfo(ByVal dwMachineNumber As Integer, ByVal TZIndex As Integer, ByRef TZ As String) As Boolean Implements CZKEM.GetTZInfo
        If Not Ready() Then Return False
        If TZIndex < 1 OrElse TZIndex > DeviceState.TimeZoneCount Then Return Result(False, 4)
        TZ = _terminal.TimeZones(TZIndex)
        Return Result(True)
    End Function

    Public Function SetTZInfo(ByVal dwMachineNumber As Integer, ByVal TZIndex As Integer, ByVal TZ As String) As Boolean Implements CZKEM.SetTZInfo
        If Not Ready() Then Return False
        If TZIndex < 1 OrElse TZIndex > DeviceState.TimeZoneCount OrElse Not IsDigits(TZ, 56) Then Return Result(False, 4)
        _terminal.TimeZones(TZIndex) = TZ
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    Public Function SSR_GetUserTZStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByRef TZs As String) As Boolean Implements CZKEM.SSR_GetUserTZStr
        If Not Ready() Then Return False
        Dim u = _terminal.FindUser(dwEnrollNumber)
        If u Is Nothing Then Return Result(False, 0)
        TZs = u.TimeZones
        Return Result(True)
    End Function

    ''' <summary>TZs holds three 4-digit zone numbers (0000 for none).</summary>
    Public Function SSR_SetUserTZStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal TZs As String) As Boolean Implements CZKEM.SSR_SetUserTZStr
        If Not Ready() Then Return False
        Dim u = _terminal.FindUser(dwEnrollNumber)
        If u Is Nothing Then Return Result(False, 0)
        If Not IsDigits(TZs, 12) Then Return Result(False, 4)
        For i = 0 To 8 Step 4
            If CInt(TZs.Substring(i, 4)) > DeviceState.TimeZoneCount Then Return Result(False, 4)
        Next
        u.TimeZones = TZs
        _terminal.OperationCount += 1
        Return Result(True)
    End Function

    ''' <summary>A call needs a connected terminal.</summary>
    Private Function Ready() As Boolean
        If _terminal IsNot Nothing Then Return True
        Return Result(False, -1)
    End Function

    ''' <summary>Records the outcome as the last error: 1 on success, else the code given.</summary>
    Private Function Result(ByVal success As Boolean, Optional ByVal errorCode As Integer = 1) As Boolean
        _lastError = If(success, 1, errorCode)
        Return success
    End Function

    Private Shared Function IsDigits(ByVal s As String, ByVal length As Integer) As Boolean
        Return s IsNot Nothing AndAlso s.Length = length AndAlso s.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>True for a loopback address or one of this machine's own addresses.</summary>
    Private Shared Function IsThisMachine(ByVal host As String) As Boolean
        If String.IsNullOrEmpty(host) Then Return False
        Dim addresses As IPAddress()
        Try
            addresses = Dns.GetHostAddresses(host)
        Catch ex As Exception
            Return False
        End Try
        Dim own As New List(Of IPAddress)
        For Each nic In NetworkInterface.GetAllNetworkInterfaces()
            For Each a In nic.GetIPProperties().UnicastAddresses
                own.Add(a.Address)
            Next
        Next
        Return addresses.Any(Function(a) IPAddress.IsLoopback(a) OrElse own.Contains(a))
    End Function

End Class
