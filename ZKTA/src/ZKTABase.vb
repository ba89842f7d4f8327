Imports Obraria.HAL
Imports Obraria.Streams
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports zkemkeeper

''' <summary>
''' Rappresenta una bollatrice generica
''' </summary>
<Description("Bollatrice ZKTA")> _
<DeviceFamily("ZKTA", FamilyCode)> _
<ProgId("ZKTA.ZKTABase")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public MustInherit Class ZKTABase
    Inherits Device

    ''' <summary>
    ''' One SDK object per device instance, created with the instance. The subclass connects it in
    ''' OnConnectionOpening, and OnConnectionClosing disconnects it.
    ''' </summary>
    Protected Friend WithEvents TheDevice As CZKEM = New zkemkeeper.CZKEMClass
    Private _connected As Boolean = False
    Private ReadOnly _readerType As ReaderTypes
    Private ReadOnly _displayType As DisplayTypes

    ''' <summary>
    '''  Consente l'accesso allo stream di comunicazione
    ''' </summary>
    ''' <value>Lo stream di comunicazione con la bollatrice</value>
    ''' <returns>Lo stream di comunicazione con la bollatrice, se lo stream è attivo. Nothing altrimenti.</returns>
    ''' <remarks>Questo valore potrà essere Nothing</remarks>
    Public Overrides ReadOnly Property Stream As CommunicationStream
        Get
            ' Always Nothing: communication goes through TheDevice, not a stream.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Invia una richiesta
    ''' </summary>
    ''' <param name="req">La richiesta da inviare</param>
    ''' <returns>La risposta</returns>
    Public Function SendRequest(ByVal req As ZKTARequest) As Obraria.HAL.Response
        ' Failures come back as an ExceptionResponse rather than being thrown. Nothing is returned
        ' when Connect reports False, and every command below then falls back to its default
        ' value.
        Dim res As Obraria.HAL.Response = Nothing

        If req Is Nothing Then
            Return New Obraria.HAL.ExceptionResponse(New NullReferenceException("l'argomento req non può essere NULL"))
        End If

        ' Se non siamo connessi, occorre connettersi prima
        ' di inviare il comando
        Dim wasConnected As Boolean = Connected

        Try

            ' Connect runs even when already connected, so the opening sequence repeats for every
            ' request.
            If Connect() Then
                res = req.Send()
            End If

        Catch ite As Reflection.TargetInvocationException
            ' Reflection wraps the real error, so the inner exception is reported instead.
            Return New Obraria.HAL.ExceptionResponse(ite.InnerException)
        Catch ex As Exception
            Return New Obraria.HAL.ExceptionResponse(ex)
        Finally
            ' Only a connection opened by this call is closed here, also after a failure; a
            ' connection the caller opened stays open. An exception from Disconnect is not caught
            ' and reaches the caller.
            If Not wasConnected Then
                Disconnect()
            End If
        End Try

        Return res

    End Function

    ''' <summary>
    ''' Verifica se è possibile comunicare con la bollatrice
    ''' </summary>
    ''' <value>True se è possibile comunicare con la bollatrice, False altrimenti</value>
    ''' <returns>True se è possibile comunicare con la bollatrice, False altrimenti</returns>
    Public Overrides ReadOnly Property Connected As Boolean
        Get
            Return _connected
        End Get
    End Property

    Public ReadOnly Property ReaderType As ReaderTypes
        Get
            Return _readerType
        End Get
    End Property

    Public ReadOnly Property DisplayType As DisplayTypes
        Get
            Return _displayType
        End Get
    End Property

    ''' <summary>
    ''' Apre la comunicazione
    ''' </summary>
    ''' <returns>True se la connessione è avvenuta correttamente. False altrimenti</returns>
    Public Function Connect() As Boolean
        Dim ev As New CancelEventArgs()
        OnConnectionOpening(ev)
        ' A cancelled opening leaves the device marked disconnected and skips ConnectionOpened. If
        ' the opening handler throws, _connected keeps its previous value.
        _connected = Not ev.Cancel
        If _connected Then
            OnConnectionOpened(EventArgs.Empty)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chiude la comunicazione
    ''' </summary>
    ''' <returns>True se la disconnessione è riuscita. False altrimenti</returns>
    Public Function Disconnect() As Boolean
        Dim ev As New CancelEventArgs()
        OnConnectionClosing(ev)
        ' The flag follows the cancel result, so a cancelled close keeps the device marked
        ' connected. If the closing handler rethrows, this line is never reached.
        _connected = ev.Cancel
        If Not _connected Then
            OnConnectionClosed(EventArgs.Empty)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ottiene la versione del firmware
    ''' </summary>
    ''' <returns>La versione del firmware della bollatrice</returns>
    <DeviceCommand()> _
    Public Function GetFirmwareVersion() As String
        Dim req As New GetVersionRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is GetVersionResponse Then
                Return CType(res, GetVersionResponse).Version
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw CType(res, DeviceExceptionResponse).Exception
            End If
        End If
        ' Empty when the connection could not be opened or the response is of another type.
        Return ""
    End Function

    ''' <summary>
    '''  Consente di ottenere un registro di stato della bollatrice
    ''' </summary>
    ''' <param name="register">Il registro da ottenere</param>
    ''' <returns>Il valore del registro desiderato</returns>
    Public Function GetStatus(ByVal register As StatusRegisters) As Integer
        Dim req As New GetStatusRequest(Address, register, Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            ' Empty is checked by identity first and means the command failed, which becomes an
            ' exception rather than a 0.
            If res Is ZKTAResponse.Empty Then
                Throw New Exception("Errore eseguendo il comando GetStatus")
            ElseIf TypeOf res Is IntResponse Then
                Return CType(res, IntResponse).Value
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw CType(res, DeviceExceptionResponse).Exception
            End If
        End If
        ' 0 is also returned when nothing was received, so it cannot be told apart from a real
        ' zero.
        Return 0
    End Function

    ''' <summary>
    ''' Ottiene il numero di eventi registrati
    ''' </summary>
    ''' <value>Il numero di eventi registrati</value>
    ''' <returns>Il numero di eventi registrati</returns>
    <DeviceCommand()> _
    Public Function GetCount() As Integer
        ' RECORD_COUNT is register 6.
        Return GetStatus(StatusRegisters.RECORD_COUNT)
    End Function

    ''' <summary>
    ''' Azzeramento dei puntatori dati
    ''' </summary>
    <DeviceCommand()> _
    Public Function ClearPointers() As Boolean
        Dim req As New ClearDataRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is BoolResponse Then
                Return CType(res, BoolResponse).Success
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                ' The device error becomes a plain Exception carrying only its message text.
                Throw New Exception("Impossibile azzerare i puntatori dei dati a causa del seguente errore: " & CType(res, DeviceExceptionResponse).Message)
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Lettura codice di errore
    ''' </summary>
    ''' <returns>Il codice di errore</returns>
    ''' <remarks>Il comando non restituisce nulla se l'errore è 0</remarks>
    <DeviceCommand()> _
    Public Function GetErrors() As DeviceErrors
        Dim req As New GetErrorsRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is GetErrorsResponse Then
                Return CType(res, GetErrorsResponse).Errors
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw CType(res, DeviceExceptionResponse).Exception
            End If
        End If
        ' Also returned when the connection could not be opened.
        Return DeviceErrors.ERR_NO_DATA
    End Function

    ''' <summary>
    ''' Imposta data e ora
    ''' <param name="time">La data e l'ora da impostare</param>
    ''' </summary>
    <DeviceCommand()> _
    Public Function SetDateTime(ByVal [time] As Date) As Boolean
        Dim req As New SetTimeRequest(Me, [time])
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is BoolResponse Then
                Return CType(res, BoolResponse).Success
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare la data a causa del seguente errore: " & CType(res, DeviceExceptionResponse).Message)
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Scarica gli eventi
    ''' </summary>
    ''' <returns>L'array contenente tutti gli eventi</returns>
    <DeviceCommand()> _
    Public Function GetRecords() As Record()
        Dim req As New GetRecordsRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is GetRecordsResponse Then
                Return CType(res, GetRecordsResponse).Records
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw CType(res, DeviceExceptionResponse).Exception
            End If
        End If
        ' Never Nothing on this path: an empty array when no records came back.
        Return New Record() {}
    End Function

    ''' <summary>
    ''' Scarica gli eventi in un DataTable
    ''' </summary>
    ''' <returns>Il DataTable contente tutti gli eventi</returns>
    <DeviceCommand()> _
    Public Function GetRecordsTable() As RecordTableSchema.ZKTARecordDataTable
        Dim records() As Record = GetRecords()
        Dim ds As New RecordTableSchema.ZKTARecordDataTable
        If records.Length > 0 Then
            For i As Integer = 0 To records.Length - 1
                ' Arguments follow the column order of AddZKTARecordRow. An empty record set
                ' yields an empty table that still has its schema.
                ds.AddZKTARecordRow(records(i).DeviceID, records(i).Operation, records(i).RecordDate, records(i).EnrollNumber)
            Next
        End If
        Return ds
    End Function

    ''' <summary>
    ''' Cancellazione chiavi di abilitazione
    ''' </summary>
    <DeviceCommand()> _
    Public Function ClearKeys() As Boolean
        Dim req As New ClearKeysRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is BoolResponse Then
                Return CType(res, BoolResponse).Success
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw CType(res, DeviceExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Ricezione impostazioni di sicurezza
    ''' </summary>
    ''' <returns>Le impostazioni di sicurezza</returns>
    <DeviceCommand()> _
    Public Function GetSecuritySettings() As SecuritySettingsSchema
        Dim req As New GetSecuritySettingsRequest(Me)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is GetSecuritySettingsResponse Then
                Return CType(res, GetSecuritySettingsResponse).Dataset
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile terminare lo scarico delle impostazioni di sicurezza a causa del seguente errore: " & CType(res, DeviceExceptionResponse).Message)
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            End If
        End If
        ' When nothing was received, a new empty dataset is returned instead of Nothing.
        Return New SecuritySettingsSchema
    End Function

    ''' <summary>
    ''' Invio impostazioni di sicurezza
    ''' </summary>
    ''' <param name="dst">Il DataSet contenente le impostazioni di sicurezza da inviare</param>
    <DeviceCommand()> _
    Public Function SetSecuritySettings(ByVal dst As SecuritySettingsSchema) As Boolean
        ' dst is passed on as given, with no null check here.
        Dim req As New SetSecuritySettingsRequest(Me, dst)
        Dim res As Obraria.HAL.Response = SendRequest(req)
        If res IsNot Nothing Then
            If TypeOf res Is BoolResponse Then
                Return CType(res, BoolResponse).Success
            ElseIf TypeOf res Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile terminare l'invio delle impostazioni di sicurezza a causa del seguente errore: " & CType(res, DeviceExceptionResponse).Message)
            ElseIf TypeOf res Is ExceptionResponse Then
                Throw CType(res, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Base handlers run first. A missing Config then throws, which SendRequest turns into an
        ' ExceptionResponse.
        MyBase.OnConnectionOpening(e)
        If Config Is Nothing Then
            Throw New NullReferenceException("La proprietà Config del dispositivo non può essere NULL")
        End If

    End Sub

    Public Overrides Sub OnConnectionClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        MyBase.OnConnectionClosing(e)
        Try
            TheDevice.Disconnect()
        Catch ex As Exception
            ' Cancel is set, but the rethrow leaves Disconnect before it reads the flag, so
            ' _connected is not updated.
            e.Cancel = True
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Reader and display type are fixed at construction, and each concrete class passes its own
    ''' pair.
    ''' </summary>
    Public Sub New(ByVal readerType As ReaderTypes, ByVal displayType As DisplayTypes)
        MyBase.New()
        _readerType = readerType
        _displayType = displayType
    End Sub

End Class
