' Wraps the native plcommpro library. The DllImport declarations expose its calls, and the shared
' helpers turn enum-based requests into the comma-separated text the library reads and writes.
' Each helper takes the handle from Connect, treats IntPtr.Zero as no connection, and then returns
' an empty or False result without calling out. Parameter reads and writes throw IOException on a
' negative native result, while table reads and writes only log it.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data

Class Plcommpro

    ''' <summary>
    ''' Requests the given parameters in one native call and returns them keyed by enum member, with
    ''' string values. At least one parameter is required, since the Do loop reads params(0) before
    ''' testing the count.
    ''' </summary>
    Public Shared Function GetParams(handle As IntPtr, ParamArray params() As Parameters) As ParamCollection

        Dim col As New ParamCollection
        Dim retval, i, n As Integer
        Dim buf() As Byte
        Dim parstr, valstr As String
        Dim vals() As String
        Dim vv() As String
        Dim par As Parameters
        Dim npar As Parameters

        If Not handle = IntPtr.Zero Then

            retval = 0
            i = 0
            ReDim buf(10485759)

            n = params.Length
            parstr = Nothing
            valstr = Nothing
            vals = Nothing
            ' Builds the request list; for example, LockCount and ReaderCount give
            ' LockCount,ReaderCount.
            Do
                parstr += ParameterName(params(i))
                If i < n - 1 Then
                    parstr += ","
                End If
                i += 1
            Loop While i < n

            ' buf(0) is passed by reference so the library writes into the array from its start;
            ' the size passed must equal the array length set above.
            retval = GetDeviceParam(handle, buf(0), 10485760, parstr)
            If retval >= 0 Then
                ' The reply is read up to the first zero byte, so it must be zero-terminated
                ' within the buffer; otherwise IndexOf returns -1 and GetString throws.
                valstr = Encoding.Default.GetString(buf, 0, Array.IndexOf(buf, CType(0, Byte)))
                vals = valstr.Split(CType(",", Char))
                ' A reply with fewer entries than requested leaves the collection empty; entries
                ' past the first n are ignored.
                If vals.Length >= n Then
                    For i = 0 To n - 1
                        ' Each entry is Name=Value; for example, LockCount=2 stores the string 2
                        ' under LockCount. A repeated name keeps its first value.
                        vv = vals(i).Split(CChar("="))
                        If vv.Length >= 2 Then
                            par = ParameterValue(vv(0))
                            If Not col.ContainsKey(par) Then
                                col.Add(par, vv(1))
                            End If
                        Else
                            ' An entry without an equals sign still records the parameter, with
                            ' Nothing as its value.
                            If vv.Length = 1 Then
                                npar = ParameterValue(vv(0))
                                If Not col.ContainsKey(npar) Then
                                    col.Add(npar, Nothing)
                                End If
                            Else
                                Debug.WriteLine("Parametro non valido")
                            End If
                        End If
                    Next
                End If

            Else
                Throw New IOException("GetDeviceParam function failed.The error is " & PullLastError() & ".")
            End If

        End If

        Return col

    End Function

    ''' <summary>
    ''' Writes all writable entries in one native call and returns True on success. Read-only
    ''' entries are skipped with a debug message, so they are not sent.
    ''' </summary>
    Public Shared Function SetParams(handle As IntPtr, params As ParamCollection) As Boolean

        Dim parstr As String
        Dim retval As Integer

        If Not handle = IntPtr.Zero Then

            parstr = ""

            ' Replaces a DateTime value in the caller's own collection with the integer from
            ' C3Utils.Date2Int, so that number is what gets sent.
            If params.ContainsKey(Parameters.DateTime) AndAlso TypeOf params(Parameters.DateTime) Is DateTime Then
                params(Parameters.DateTime) = C3Utils.Date2Int(CDate(params(Parameters.DateTime)))
            End If

            For Each par As KeyValuePair(Of Parameters, Object) In params
                If Not IsReadOnlyParameter(par.Key) Then
                    If parstr <> "" Then
                        parstr += ","
                    End If
                    ' Each value is sent through ToString and must not be Nothing; for example,
                    ' Door1Drivertime with 5 appends Door1Drivertime=5.
                    parstr += ParameterName(par.Key) & "=" & par.Value.ToString
                Else
                    Debug.WriteLine("Il parametro " & par.Key.ToString & " non è scrivibile")
                End If
            Next

            retval = SetDeviceParam(handle, parstr)

            If retval >= 0 Then
                Return True
            Else
                Throw New IOException("SetDeviceParam function failed.The error is " & C3Utils.GetErrorDescription(PullLastError()) & ".")
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Reads all fields of the table rows matching filter into a DataTable. The first reply line
    ''' supplies the column names, and every cell is a string.
    ''' </summary>
    Public Shared Function GetData(deviceHandle As IntPtr, ByVal table As TableNames, filter As String) As DataTable

        Dim retval As Integer = 0
        Dim buf(10485759) As Byte
        Dim res As New DataTable
        Dim fields As String()

        If Not deviceHandle = IntPtr.Zero Then
            ' A nonnegative result is taken as the number of records returned, and the rows below
            ' are read against it.
            retval = GetDeviceData(deviceHandle, buf(0), 10485760, TableName(table), "*", filter, "")
        Else
            Debug.WriteLine("Non posso prelevare i dati da una periferica non connessa")
            Return res
        End If

        If retval >= 0 Then

            Dim str As String = System.Text.Encoding.Default.GetString(buf).Replace(vbLf, "")
            Dim lines As String() = str.Split(New Char() {ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)

            If lines.Length > 1 Then

                Dim colNames As String() = lines(0).Split(","c)
                Dim values() As String

                For i As Integer = 0 To colNames.Length - 1
                    res.Columns.Add(colNames(i))
                Next

                For i As Integer = 1 To retval

                    values = lines(i).Split(","c)
                    ' Lines whose field count differs from the header's are skipped.
                    If values.Length = colNames.Length Then
                        res.Rows.Add(values)
                    End If

                Next

                ' If any line was skipped the count no longer matches and all rows are cleared, so
                ' the caller gets the columns with no rows rather than a partial set.
                If res.Rows.Count = retval Then
                    Return res
                Else
                    res.Clear()
                End If

            End If
        Else
            Debug.WriteLine("Get data failed.The error is " & C3Utils.GetErrorDescription(retval))
        End If

        Return res

    End Function

    ''' <summary>
    ''' Sends contents unchanged to the named table and returns True on success; on a negative
    ''' native result it logs the error and returns False.
    ''' </summary>
    Public Shared Function SetData(deviceHandle As IntPtr, ByVal table As TableNames, contents As String) As Boolean

        Dim retval As Integer = 0

        If deviceHandle = IntPtr.Zero Then
            Debug.WriteLine("Non posso scrivere i dati su una periferica non connessa")
            Return False
        End If

        retval = SetDeviceData(deviceHandle, TableName(table), contents, "")

        If retval >= 0 Then
            Return True
        Else
            Debug.WriteLine("Get data failed.The error is " & C3Utils.GetErrorDescription(retval))
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the handle the helpers here take; they read IntPtr.Zero as not connected.
    ''' </summary>
    <DllImport("plcommpro.dll", EntryPoint:="Connect")> _
    Public Shared Function Connect(parameters As String) As IntPtr
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="PullLastError")> _
    Public Shared Function PullLastError() As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="Disconnect")> _
    Public Shared Sub Disconnect(h As IntPtr)
    End Sub

    <DllImport("plcommpro.dll", EntryPoint:="GetDeviceParam")> _
    Public Shared Function GetDeviceParam(h As IntPtr, ByRef buffer As Byte, buffersize As Integer, itemvalues As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="SetDeviceParam")> _
    Public Shared Function SetDeviceParam(h As IntPtr, itemvalues As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="ControlDevice")> _
    Public Shared Function ControlDevice(h As IntPtr, operationid As Integer, param1 As Integer, param2 As Integer, param3 As Integer, param4 As Integer, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="GetDeviceDataCount")> _
    Public Shared Function GetDeviceDataCount(h As IntPtr, tablename As String, filter As String, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="GetDeviceData")> _
    Public Shared Function GetDeviceData(h As IntPtr, ByRef buffer As Byte, buffersize As Integer, tablename As String, filename As String, filter As String, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="SetDeviceData")> _
    Public Shared Function SetDeviceData(h As IntPtr, tablename As String, data As String, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="GetRTLog")> _
    Public Shared Function GetRTLog(h As IntPtr, ByRef buffer As Byte, buffersize As Integer) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="SearchDevice")> _
    Public Shared Function SearchDevice(commtype As String, address As String, ByRef buffer As Byte) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="ModifyIPAddress")> _
    Public Shared Function ModifyIPAddress(commtype As String, address As String, buffer As String) As Integer
    End Function

    ''' <summary>
    ''' buffersize is passed by reference, so the library can report a length back through it.
    ''' </summary>
    <DllImport("plcommpro.dll", EntryPoint:="GetDeviceFileData")> _
    Public Shared Function GetDeviceFileData(h As IntPtr, ByRef buffer As Byte, ByRef buffersize As Integer, filename As String, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="SetDeviceFileData")> _
    Public Shared Function SetDeviceFileData(h As IntPtr, filename As String, ByRef buffer As Byte, buffersize As Integer, options As String) As Integer
    End Function

    <DllImport("plcommpro.dll", EntryPoint:="DeleteDeviceData")> _
    Public Shared Function DeleteDeviceData(h As IntPtr, tablename As String, data As String, options As String) As Integer
    End Function

    ' The function does the following.
    '     add the backup data infomation
    '      1.add data infomation at file end, the infomation length is 4,fill information is 0xEF
    '      2.add device serial number at the end 
    '      3.add the information that date lenth at begin.
    '      4.add the data md5 information at file end, the length is 32.
    '
    ' data: [in]    poiner to file data
    ' fileLen: [in]    file data length
    '
    ' buffer: [out]   pointer to treatment data "The pointer cant be null."
    ' bufferSize: [in]   "The length of data" 
    '
    ' if success and the return value is successful treatment data length.otherwise, the functions fails. 
    <DllImport("plcommpro.dll", EntryPoint:="ProcessBackupData")> _
    Public Shared Function ProcessBackupData(data As Byte(), fileLen As Integer, ByRef buffer As Byte, ByVal bufferSize As Integer) As Integer
    End Function

End Class
