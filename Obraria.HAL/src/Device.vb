Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Obraria.HAL.Enums
Imports Obraria.Streams
Imports System.Threading

''' <summary>Classe astratta dispositivo</summary>
<ProgId("Obraria.HAL.Device")> _
<Description("Classe astratta dispositivo")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public MustInherit Class Device
    Implements IComparable(Of Device)

#Region "Events"

    ''' <summary>Evento connessione dispositivo aperta o chiusa</summary>
    ''' <remarks></remarks>
    Public Event ConnectionStateChanged(ByVal sender As Object, ByVal e As DeviceConnectionStateEventArgs)

    ''' <summary>Evento invio dati</summary>
    ''' <remarks></remarks>
    Public Event DataSent(ByVal sender As Object, ByVal e As DeviceDataEventArgs)

    ''' <summary>Evento ricezione dati</summary>
    ''' <remarks></remarks>
    Public Event DataReceived(ByVal sender As Object, ByVal e As DeviceDataEventArgs)
#End Region

    ''' <summary>Flusso dati del dispositivo</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property Stream() As CommunicationStream

    ''' <summary>Tipo di configurazione applicabile al dispositivo</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property ConfigType() As Type

#Region "Invio di comandi"

    ' Background worker per la gestione delle richieste
    Private WithEvents _bw As BackgroundWorker

    ' Eventuale risultato della background worker
    Private _bwResult As Response

    ''' <summary>Invia una richiesta</summary>
    ''' <param name="req"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''   <para>
    '''    La funzione genera una eccezione se la connessione verso il dispositivo non è stabilita o se il dispositivo non risponde.
    '''   </para>
    '''   <para>La conversione di un risposta ad una richiesta è a carico della classe dispositivo.</para>
    '''   <para>
    '''     La classe dispositivo deve implementare l'evento <see cref="OnParseData">OnParseData</see> e
    '''     deve ritornare un <see cref="Response">Response</see> appropriato per la risposta ottenuta.
    '''   </para>
    ''' <note type="warning">Se non viene Implementato l'evento <see cref="OnParseData">OnParseData</see> l'oggetto ritornato sarà un anonyous object</note>
    ''' </remarks>
    ''' <example>Esempio:
    ''' <code>objGeneric device = new objGeneric();
    '''Response res;
    '''//Apri la connessione con il dispositivo
    '''Connect();
    '''//Definisci e popola la richiesta
    '''Request req = new Request(Address, (byte)objDI16_32.Commands.Start);
    '''//Invia la richiesta:
    '''res = SendRequest(req);
    '''//Chiudi la connessione
    '''disconnect();
    '''if (res.IsValid) 
    '''{
    '''     //Cast della risposta all'oggetto atteso:
    '''     if (res is ObjectResponse) 
    '''     {
    '''          int Start = 0;
    '''          //Qui abbiamo un oggetto di tipo ObjectResponse
    '''          //Ci aspettiamo che all'interno vi sia un integer rappresentante la lunghezza della alimentazione
    '''          //se non è nessuno degli oggetti attesi lancia un eccezzione
    '''          try 
    '''          {
    '''               Start = (int)((ObjectResponse)res).Result;
    '''          }
    '''          catch (NullReferenceException ex) 
    '''          {
    '''               throw new NullReferenceException("Tentativo di calcolo su valore nullo: oggetto non valido");
    '''          }
    '''          catch (InvalidCastException ex) 
    '''          {
    '''               throw new InvalidCastException("La risposta ottenuta non è del tipo atteso");
    '''          }
    '''          Debug.Write(Start);
    '''     }
    '''     else
    '''     {
    '''          //qui necessariamente abbiamo una risposta di tipo eccezione, la trattiamo come tale
    '''          throw ((ExceptionResponse)res).Exception;
    '''     }
    '''}
    '''</code>
    ''' </example>
    Public Function SendRequest(ByVal req As Request) As Response
        Dim res As Response = Nothing
        If req Is Nothing Then Return New ExceptionResponse(New NullReferenceException("l'argomento req non può essere NULL"))
        ' A handler run by DoEvents below must not replace the worker of the request in progress.
        If _bw IsNot Nothing Then Return New ExceptionResponse(New InvalidOperationException("Una richiesta è già in corso sul dispositivo"))

        ' The connection is closed in Finally only if this call opened it. A caller that connected
        ' first keeps the connection across requests.
        Dim wasConnected As Boolean = Me.Connected
        Try
            Connect()

            _bw = New BackgroundWorker
            _bw.WorkerSupportsCancellation = True
            _bw.RunWorkerAsync(req)
            ' RunWorkerCompleted, which sets _bwResult, is posted to the thread that called
            ' RunWorkerAsync, and IsBusy stays true until it has run. On a Windows Forms thread,
            ' DoEvents lets it run; other UI handlers can also run during this wait.
            While _bw.IsBusy
                Application.DoEvents()
                Thread.Sleep(100)
            End While
            _bw.Dispose()
            _bw = Nothing
            If _bwResult Is Nothing Then
                Return New ExceptionResponse("Non dovrebbe capitare: Il background worker di ricezione ha ritornato una risposta nulla")
            Else
                'Ottiene la risposta dal dispositivo
                'se è un messaggio di eccezione allora non fa nulla e ritorna l'eccezione
                If TypeOf _bwResult Is ObjectResponse Then
                    'In caso la risposta ottenuta faccia riferimento ad un lista di byte
                    'chiama l'evento ParseData
                    'In tal caso il chiamante gestirà l'oggetto e ritornerà una risposta
                    'valorizzata, oppure no.
                    'Se il chiamante non gestisce l'evento allora verrà ritornato un Anonymous object
                    'contenente la lista di byte originale
                    If Not TypeOf DirectCast(_bwResult, ObjectResponse).Result Is List(Of Byte) Then
                        ' On success the worker always leaves the byte list in e.Result, so this
                        ' only catches any other result type.
                        Return New ExceptionResponse(String.Format("Attesa una lista di byte come risposta, trovato il tipo {0}", DirectCast(_bwResult, ObjectResponse).Result.GetType.ToString))
                    End If
                    Dim rx As List(Of Byte) = DirectCast(DirectCast(_bwResult, ObjectResponse).Result, List(Of Byte))
                    Dim ea As New ParseDataEventArgs(rx, req)
                    'L'evento ritorna in ExceptionResponse, oppure restituisce un oggetto valorizzato
                    'una volta popolato il parametro Response.
                    'Se è valorizzato allora cast di risposta a livello corretto
                    OnParseData(Me, ea)
                    ' A derived class must set ea.Response in OnParseData. A response left as
                    ' Nothing comes back as an ExceptionResponse, never as Nothing.
                    If Not ea.Response Is Nothing Then
                        'Ritorna la risposta
                        Return ea.Response
                    Else
                        Return New ExceptionResponse("Non dovrebbe capitare: OnParseData ha restituito una risposta nulla")
                    End If
                Else
                    If TypeOf _bwResult Is ExceptionResponse Then
                        Return _bwResult
                    Else
                        Return New ExceptionResponse("Non dovrebbe capitare: Il background worker di ricezione ha ritornato un tipo di risposta non previsto")
                    End If
                End If
            End If
        Catch ex As Reflection.TargetInvocationException
            Return New ExceptionResponse(ex.InnerException)
        Catch ex As Exception
            ' Errors are returned as ExceptionResponse rather than thrown.
            Return New ExceptionResponse(ex)
        Finally
            'chiusura della connessione se aperta da funzione
            If Not wasConnected Then
                Disconnect()
            End If
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Like SendRequest, but it runs entirely on the calling thread. It uses no worker, monitor,
    ''' DataSent or DataReceived events.
    ''' </summary>
    Public Function SendRequestV2(ByVal req As Request) As Response
        Dim res As Response = Nothing
        If req Is Nothing Then Return New ExceptionResponse(New NullReferenceException("l'argomento req non può essere NULL"))
        If _bw IsNot Nothing Then Return New ExceptionResponse(New InvalidOperationException("Una richiesta è già in corso sul dispositivo"))

        Dim wasConnected As Boolean = Me.Connected
        Try
            Connect()

            Dim rxPacket As New List(Of Byte)
            Dim e As New PacketCompleteEventArgs(rxPacket, req)
            Try
                Me.Stream.Write(req.GetBytes)
            Catch ex As Exception
                _bwResult = New ExceptionResponse(ex)
                Throw
            End Try
            _lastError = Nothing
            ' A negative ReadTimeout is replaced by 1000 ms so the loop can end. The stream keeps
            ' the new value.
            If Me.Stream.ReadTimeout < 0 Then Me.Stream.ReadTimeout = 1000
            _timedOut = False
            Dim lastCharTime = Now
            Dim rxBuffer As New List(Of Byte)

            ' The event args now hold the same list the loop appends to, so IsComplete is
            ' evaluated on the bytes read so far.
            e._receiveBuffer = rxPacket
            While Not e.IsComplete AndAlso Not (_timedOut)
                Try

                    ' When the stream is idle it is polled every 50 ms, so the timeout is accurate
                    ' to about 50 ms.
                    If Not Me.Stream.HasData Then
                        Threading.Thread.Sleep(50)
                    Else
                        rxPacket.Add(CByte(Me.Stream.ReadByte))
                        lastCharTime = Now
                        OnPacketComplete(e)
                    End If
                    If (Now - lastCharTime).TotalMilliseconds > Me.Stream.ReadTimeout Then
                        _timedOut = True
                    End If
                Catch ex As Exception
                    ' Read errors do not end the loop. It keeps polling until the packet completes
                    ' or the timeout expires.
                    _lastError = ex
                    Threading.Thread.Sleep(50)
                End Try
            End While
            ' The loop ends only on completion or timeout, so one of these branches always sets
            ' _bwResult.
            If _timedOut Then
                Dim tex As New TimeoutException(String.Format("Timeout di ricezione: nessun carattere ricevuto entro {0} ms", Stream.ReadTimeout))
                ' The address is passed with the error so it names the device that did not answer.
                _bwResult = New ExceptionResponse(tex, Address)
                _lastError = tex
            ElseIf e.IsComplete Then
                _bwResult = New ObjectResponse(e.ReceiveBuffer)
            End If

            If Not _bwResult Is Nothing Then
                'Ottiene la risposta dal dispositivo
                'se è un messaggio di eccezione allora non fa nulla e ritorna l'eccezione
                If TypeOf _bwResult Is ObjectResponse Then
                    'In caso la risposta ottenuta faccia riferimento ad un lista di byte
                    'chiama l'evento ParseData
                    'In tal caso il chiamante gestirà l'oggetto e ritornerà una risposta
                    'valorizzata, oppure no.
                    'Se il chiamante non gestisce l'evento allora verrà ritornato un Anonymous object
                    'contenente la lista di byte originale
                    If Not TypeOf DirectCast(_bwResult, ObjectResponse).Result Is List(Of Byte) Then
                        Return New ExceptionResponse(String.Format("Attesa una lista di byte come risposta, trovato il tipo {0}", DirectCast(_bwResult, ObjectResponse).Result.GetType.ToString))
                    End If
                    Dim rx As List(Of Byte) = DirectCast(DirectCast(_bwResult, ObjectResponse).Result, List(Of Byte))
                    Dim ea As New ParseDataEventArgs(rx, req)
                    'L'evento ritorna in ExceptionResponse, oppure restituisce un oggetto valorizzato
                    'una volta popolato il parametro Response.
                    'Se è valorizzato allora cast di risposta a livello corretto
                    OnParseData(Me, ea)
                    If Not ea.Response Is Nothing Then
                        'Ritorna la risposta
                        Return ea.Response
                    Else
                        Return New ExceptionResponse("Non dovrebbe capitare: OnParseData ha restituito una risposta nulla")
                    End If
                Else
                    If TypeOf _bwResult Is ExceptionResponse Then
                        Return _bwResult
                    Else
                        Return New ExceptionResponse("Non dovrebbe capitare: Il background worker di ricezione ha ritornato un tipo di risposta non previsto")
                    End If
                End If
            Else
                Return New ExceptionResponse("Non dovrebbe capitare: Il background worker di ricezione ha ritornato una risposta nulla")
            End If
        Catch ex As Reflection.TargetInvocationException
            Return New ExceptionResponse(ex.InnerException)
        Catch ex As Exception
            Return New ExceptionResponse(ex)
        Finally
            'chiusura della connessione se aperta da funzione
            If Not wasConnected Then
                Disconnect()
            End If
        End Try
        Return res
    End Function

    ''' <summary>Invoca un metodo</summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Invoke(ByVal name As String) As Object
        Dim method As MethodInfo = Me.GetMethod(name)
        If Not method Is Nothing Then
            Try
                ' Commands are called with no arguments.
                Return method.Invoke(Me, Nothing)
            Catch ex As Exception
                ' MethodInfo.Invoke wraps the command's exception in TargetInvocationException.
                ' Rethrowing InnerException surfaces the command's own error with a new stack
                ' trace.
                Throw ex.InnerException
            End Try
        Else
            Throw New Exception("Metodo non supportato")
        End If
    End Function

    ''' <summary>Invoca un metodo</summary>
    ''' <param name="name"></param>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Invoke(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim method As MethodInfo = Me.GetMethod(name)
        If Not method Is Nothing Then
            ' Here the command's exception stays wrapped in TargetInvocationException.
            Return method.Invoke(Me, args)
        Else
            Throw New Exception("Metodo non supportato")
        End If
    End Function

    ''' <summary>Ritorna vero se il metodo richiesti esiste</summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasMethod(ByVal name As String) As Boolean
        Dim method As MethodInfo = Me.GetType.GetMethod(name, BindingFlags.Public Or BindingFlags.Instance)
        If Not method Is Nothing Then
            'Verifica se ha l'attributo corretto
            Dim attr = method.GetCustomAttributes(GetType(DeviceCommandAttribute), False)
            If attr.Length = 1 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>Restituisce i metodi supportati dalla classe</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMethods() As MethodInfo()
        Dim l As New List(Of MethodInfo)(Me.GetType.GetMethods(BindingFlags.Public Or BindingFlags.Instance))
        If l.Count = 0 Then
            Return New MethodInfo() {}
        Else
            ' Iterating backwards keeps RemoveAt from shifting entries not yet checked.
            For i As Integer = l.Count - 1 To 0 Step -1
                Dim attr = l(i).GetCustomAttributes(GetType(DeviceCommandAttribute), False)
                If attr.Length = 0 Then l.RemoveAt(i)
            Next
            Return l.ToArray
        End If
    End Function

    ''' <summary>Restituisce un metodo dato il nome</summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMethod(ByVal name As String) As MethodInfo
        ' Lookup is by exact, case-sensitive name among public instance methods. An overloaded
        ' name makes GetMethod throw AmbiguousMatchException.
        Dim method As MethodInfo = Me.GetType.GetMethod(name, BindingFlags.Public Or BindingFlags.Instance)
        If method Is Nothing Then Return Nothing
        ' Inherit is False, so an override counts as a command only if it carries
        ' DeviceCommandAttribute itself.
        Dim attr = method.GetCustomAttributes(GetType(DeviceCommandAttribute), False)
        If attr.Length = 1 Then
            Return method
        End If
        Return Nothing
    End Function

    ''' <summary>Effettua il parsing dei dati ricevuti</summary>
    ''' <param name="sender">Origine dell'evento</param>
    ''' <param name="e">Parametri dell'evento</param>
    ''' <remarks>
    '''   <para>Questa funzione deve essere implementata in modo tale da verificare di che natura siano i dati ricevuti dal dispositivo:</para>
    '''   <para>Se la risposta è nota allora può cercare di ottenere un <see cref="Response">response</see> più specifico </para>
    '''   <para>ad esempio una risposta nel formato:</para>
    '''   <para>Request: {160 60}</para>
    '''   <para>Response: {160 60 32}</para>
    '''   <para>alla ricezione della lista di byte {160 60 32} da parte del dispositivo sara' necessario verificare la</para>
    '''   <para>risposta e cercare di estrarre l'informazione contenuta:</para>
    '''   <para><c>Select case e.Rx(0)</c></para>
    '''   <para><c>Case 60 '3C - Restituisce la lunghezza del buffer</c></para>
    '''   <para><c>   e.response = new ObjectResponse(CInt(e.Rx(3)))</c></para>
    '''   <para><c>End Select</c></para>
    '''   <para>
    '''     se viene ricevuto un dato valido questo sara' il byte in posizione 3 della lista,
    '''     l'evento per gestire questo dato può quindi ritornare un ObjectResponse che conterrà
    '''     il byte che contiene la informazione richiesta nell'oggetto result
    '''   </para>
    ''' </remarks>
    Protected Overridable Sub OnParseData(ByVal sender As Object, ByVal e As ParseDataEventArgs)
        'Nothing to do
    End Sub

#End Region

    ''' <summary>Gestisce l'evento di ricezione di un messaggio</summary>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPacketComplete(ByVal e As PacketCompleteEventArgs)
        'Nothing to do
    End Sub

#Region "Apertura e chiusura connessione"

    ''' <summary>Gestisce l'evento di apertura connessione</summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnConnectionOpening(ByVal e As CancelEventArgs)
        RaiseConnectionStateChanged(DeviceConnectionState.Opening)
    End Sub

    ''' <summary>Gestisce l'evento di apertura connessione completato</summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnConnectionOpened(ByVal e As EventArgs)
        RaiseConnectionStateChanged(DeviceConnectionState.Opened)
    End Sub

    ''' <summary>Gestisce l'evento di chiusura connesione</summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnConnectionClosing(ByVal e As CancelEventArgs)
        RaiseConnectionStateChanged(DeviceConnectionState.Closing)
    End Sub

    ''' <summary>Gestisce l'evento di connessione chiusa</summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnConnectionClosed(ByVal e As EventArgs)
        RaiseConnectionStateChanged(DeviceConnectionState.Closed)
    End Sub

    ''' <summary>Gestisce l'evento cambio di tipologia di configurazione</summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnConfigChanged(ByVal e As EventArgs)
        'Nothing to do
    End Sub

    ''' <summary>Apre la connessione con il dispositivo</summary>
    ''' <returns>Ritorna vero se la connessione ha successo</returns>
    ''' <remarks></remarks>
    Public Function Connect() As Boolean
        If Me.Stream Is Nothing Then Return False
        ' An already open stream returns True without raising any connection events.
        If Not Me.Stream.IsOpen Then
            Dim arg As New CancelEventArgs
            ' Only an override can cancel here. ConnectionStateChanged handlers do not receive
            ' arg.
            OnConnectionOpening(arg)
            If Not arg.Cancel Then
                ' If Open throws, OnConnectionOpened is not called and the exception propagates.
                Me.Stream.Open()
                OnConnectionOpened(EventArgs.Empty)
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>Chiude la connessione con il dispositivo</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Disconnect() As Boolean
        ' IsOpen is not checked, so the closing events are raised on every call.
        If Not Me.Stream Is Nothing Then
            Dim arg As New CancelEventArgs
            OnConnectionClosing(arg)
            If Not arg.Cancel Then
                Me.Stream.Close()
                OnConnectionClosed(EventArgs.Empty)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


#End Region

    ' Gestisce la procedura di lettura in modo asincrono
    Private Sub _bw_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _bw.DoWork
        ' This runs on a worker thread, so DataSent, DataReceived, OnPacketComplete and the
        ' monitor calls all run off the UI thread.
        Dim req = DirectCast(e.Argument, Request)
        Dim rx As Integer

        Dim rxPacket As New List(Of Byte)
        Dim event1 As New PacketCompleteEventArgs(rxPacket, req)
        Try
            Stream.Flush()
            Me.Stream.Write(req.GetBytes)
            If Not _monitor Is Nothing Then _monitor.AddTx(req.GetBytes)
            If _raiseCommunicationEvents Then
                RaiseEvent DataSent(Me, New DeviceDataEventArgs(req.GetBytes))
            End If
        Catch ex As Exception
            e.Result = ex
            _bwResult = New ExceptionResponse(ex)
            ' The rethrow reaches RunWorkerCompleted as e.Error, which replaces _bwResult with its
            ' own ExceptionResponse.
            Throw
        End Try

        ' On success RunWorkerCompleted wraps this same list, so every byte added below ends up in
        ' the ObjectResponse.
        e.Result = rxPacket
        _lastError = Nothing
        If Stream.ReadTimeout < 0 Then Stream.ReadTimeout = 1000
        _timedOut = False
        Dim LastCharTime As Date = Now
        Dim rxBuffer As New List(Of Byte)
        While Not event1.IsComplete AndAlso Not _timedOut
            Try
                ' The timeout counts idle time since the last byte, not since the request. With
                ' 1000 ms, a reply arriving one byte every 900 ms never times out.
                If (Now - LastCharTime).TotalMilliseconds > Stream.ReadTimeout Then
                    _timedOut = True
                Else
                    ' A negative value means no byte is available yet.
                    rx = Me.Stream.ReadByte
                    If rx >= 0 Then
                        'carattere ricevuto
                        LastCharTime = Now
                        If Not _monitor Is Nothing Then _monitor.AddRx(CByte(rx))
                        rxPacket.Add(CByte(rx))
                        If _raiseCommunicationEvents Then
                            rxBuffer.Add(CByte(rx))
                        End If
                        ' OnPacketComplete sees the whole packet so far after every byte. The loop
                        ' ends once event1.IsComplete is true.
                        event1._receiveBuffer = rxPacket
                        OnPacketComplete(event1)
                        ' LastCharTime was just set, so this is true only when OnPacketComplete
                        ' took longer than ReadTimeout. Otherwise the idle clock restarts after
                        ' the handler.
                        If (Now - LastCharTime).TotalMilliseconds > Stream.ReadTimeout Then _timedOut = True Else LastCharTime = Now
                    Else
                        'Carattere non ricevuto, si concede un po' di tempo per la ricezione dei caratteri
                        Thread.Sleep(50)
                    End If

                End If

                If _raiseCommunicationEvents Then
                    ' DataReceived is batched. An event fires after a 50 ms gap with bytes
                    ' pending, or once more than 64 bytes are pending. A 100 byte burst gives one
                    ' event at 65 bytes and one with the other 35.
                    If ((Now - LastCharTime).TotalMilliseconds > 50 AndAlso rxBuffer.Count > 0) OrElse
                        rxBuffer.Count > 64 Then
                        'genera l'evento aggiornamento ricezione dati
                        RaiseEvent DataReceived(Me, New DeviceDataEventArgs(rxBuffer.ToArray))
                        rxBuffer.Clear()
                    End If
                End If
            Catch ex As Exception
                _lastError = ex
                Thread.Sleep(50)
            End Try
        End While
        'genera l'evento aggiornamento ricezione dati
        If _raiseCommunicationEvents AndAlso rxBuffer.Count > 0 Then
            RaiseEvent DataReceived(Me, New DeviceDataEventArgs(rxBuffer.ToArray))
            rxBuffer.Clear()
        End If
        If _timedOut Then
            Dim tex As New TimeoutException(String.Format("Timeout di ricezione: nessun carattere ricevuto entro {0} ms", Stream.ReadTimeout))
            _lastError = tex
            ' Throwing makes RunWorkerCompleted see e.Error, so SendRequest returns the
            ' TimeoutException inside an ExceptionResponse.
            Throw tex
        Else
            _lastError = Nothing
        End If
    End Sub

    ''' <summary>
    ''' This has three outcomes: error becomes ExceptionResponse, cancellation becomes
    ''' ExceptionResponse, and success becomes ObjectResponse around e.Result.
    ''' </summary>
    Private Sub _bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _bw.RunWorkerCompleted
        If Not e.Error Is Nothing Then
            _bwResult = New ExceptionResponse(e.Error)
            _lastError = e.Error
        ElseIf e.Cancelled Then
            _bwResult = New ExceptionResponse("Operazione annullata")
            _lastError = Nothing
        Else
            _bwResult = New ObjectResponse(e.Result)
            _lastError = Nothing
        End If
    End Sub

    ''' <summary>Genera l'evento aggiorna stato connessione dispositivo</summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Protected Sub RaiseConnectionStateChanged(ByVal state As DeviceConnectionState)
        RaiseEvent ConnectionStateChanged(Me, New DeviceConnectionStateEventArgs(state))
    End Sub

#Region "Property"

    Private _address As Integer
    ''' <summary>Indirizzo univoco del dispositivo sul bus</summary>
    ''' <remarks></remarks>
    Public Property Address() As Integer
        Get
            Return _address
        End Get
        Set(ByVal Value As Integer)
            _address = Value
        End Set
    End Property

    Private _typeDescription As String
    ''' <summary>Ottiene il nome della tipologia della periferica</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TypeDescription() As String
        Get
            Return _typeDescription
        End Get
    End Property

    Private _shortTypeDescription As String
    ''' <summary>Ottiene la descrizione breve della periferica</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShortTypeDescription() As String
        Get
            Return _shortTypeDescription
        End Get
    End Property

    Private _familyName As String
    ''' <summary>Nome della famiglia della periferica</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FamilyName() As String
        Get
            Return _familyName
        End Get
    End Property

    Private _familyCode As Integer
    ''' <summary>Codice della famiglia di device</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FamilyCode() As Integer
        Get
            Return _familyCode
        End Get
    End Property

    Private _description As String
    ''' <summary>Stringa contenente la descrizione della periferica</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    Private _config As DeviceConfig

    ''' <summary>
    ''' Propietà del Device che rappresenta la configurazione attuale
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Tentando di impostare questa propietà con una configurazione di tipo
    ''' differente da quella attesa (specificata in <see cref="ConfigType">ConfigType</see>) causerà il lancio di una eccezione
    ''' </remarks>
    ''' <exception Cref="ArgumentException"> arg</exception>
    Public Property Config() As DeviceConfig
        Get
            Return _config
        End Get
        Set(ByVal Value As DeviceConfig)
            ' A ConfigType must be set before any assignment, including Nothing.
            If Me.ConfigType Is Nothing Then Throw New ApplicationException("La proprietà ConfigType di questo dispositivo non è stata impostata. Questo rivela un'errore di progetto.")
            If Value Is Nothing Then
                ' Nothing installs a new default instance of ConfigType, which needs a
                ' parameterless constructor. This path does not call OnConfigChanged.
                _config = DirectCast(Activator.CreateInstance(Me.ConfigType), DeviceConfig)
            Else
                ' A value equal to DeviceConfig.Empty is accepted whatever its type.
                If Value <> DeviceConfig.Empty AndAlso Value.GetType IsNot Me.ConfigType Then
                    Throw New ArgumentException(String.Format("Era attesa un configurazione di tipo '{0}' ma si sta tentando di impostare una configurazione di tipo '{1}'", Me.ConfigType.Name, Value.GetType.Name))
                End If
                _config = Value
                OnConfigChanged(New ConfigEventArgs(_config))
            End If
        End Set
    End Property


    ''' <summary>
    ''' This blank 16x16 ARGB bitmap is what Icon returns unless a derived class overrides it.
    ''' </summary>
    Private _icon As New Bitmap(16, 16, Imaging.PixelFormat.Format32bppArgb)

    ''' <summary>Ritorna vero se lo stream di comunicazione è aperto</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property Connected() As Boolean
        Get
            Return Stream.IsOpen
        End Get
    End Property

    ''' <summary>Icona del dispositivo</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property Icon() As Image
        Get
            Return _icon
        End Get
    End Property

    Private _tag As Object
    ''' <summary>Propietà per ottenere o immmagazzinare un oggetto associato al dispositivo sul quale non si vuole interferire</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal Value As Object)
            _tag = Value
        End Set
    End Property

    ''' <summary>
    ''' This walks base types until one has exactly one DeviceFamilyAttribute. If none does,
    ''' FamilyCode stays 0 and FamilyName stays Nothing, unlike the -1 returned by GetFamilyCode.
    ''' </summary>
    Private Sub SetFamilyProperties(ByVal t As Type)
        Dim attrs As Object() = t.GetCustomAttributes(GetType(DeviceFamilyAttribute), False)
        If attrs.Length = 1 Then
            _familyCode = DirectCast(attrs(0), DeviceFamilyAttribute).FamilyCode
            _familyName = DirectCast(attrs(0), DeviceFamilyAttribute).FamilyName
        Else
            If Not t.BaseType Is Nothing Then
                SetFamilyProperties(t.BaseType)
            End If
        End If
    End Sub

    Private _monitor As DeviceMonitor

    Public Property Monitor As DeviceMonitor
        Get
            Return _monitor
        End Get
        Set(ByVal value As DeviceMonitor)
            _monitor = value
        End Set
    End Property

    Private _lastError As Exception
    ''' <summary>Ritorna l'ultima eccezzione lanciata durante l'elaborazione</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastError As Exception
        Get
            Return _lastError
        End Get
    End Property

    ''' <summary>
    ''' This is False by default, so DataSent and DataReceived are raised only after it is enabled.
    ''' </summary>
    Private _raiseCommunicationEvents As Boolean
    ''' <summary>Abilita l'invio degli eventi SendData e ReceiveData, Se disabilitato viene
    ''' abilitata la chiamata dell'evento <see cref="OnPacketComplete">OnPacketComplete</see></summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RaiseCommunicationEvents() As Boolean
        Get
            Return _raiseCommunicationEvents
        End Get
        Set(ByVal value As Boolean)
            _raiseCommunicationEvents = value
        End Set
    End Property

#End Region

    Public Sub New()
        ' Inherit is False, so each derived class needs its own Description and ShortDescription
        ' attributes. Family values, by contrast, are taken from the base chain.
        Dim attrs As Object() = Me.GetType.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
        If attrs.Length = 1 Then
            _typeDescription = DirectCast(attrs(0), DescriptionAttribute).Description
        End If
        attrs = Me.GetType.GetCustomAttributes(GetType(ShortDescriptionAttribute), False)
        If attrs.Length = 1 Then
            _shortTypeDescription = DirectCast(attrs(0), ShortDescriptionAttribute).ShortDescription
        End If
        SetFamilyProperties(Me.GetType)
    End Sub

#Region "Shared"

    Private _timedOut As Boolean = False
    Public ReadOnly Property TimedOut As Boolean
        Get
            Return _timedOut
        End Get
    End Property

    ''' <summary>
    '''     Comparazione con un altro device sulla base del loro indirizzo
    ''' </summary>
    ''' <param name="other"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal other As Device) As Integer Implements System.IComparable(Of Device).CompareTo
        ' other must not be Nothing. Devices with the same address compare as equal.
        Return Collections.Comparer.Default.Compare(Address, other.Address)
    End Function

    ''' <summary>Ritorna il nome della famiglia di dispositivi dato il tipo</summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFamilyName(ByVal t As Type) As String
        Dim attrs As Object() = t.GetCustomAttributes(GetType(DeviceFamilyAttribute), False)
        If attrs.Length = 1 Then
            Return DirectCast(attrs(0), DeviceFamilyAttribute).FamilyName
        ElseIf t.IsSubclassOf(GetType(Device)) AndAlso (Not t.BaseType Is Nothing AndAlso Not t.BaseType Is GetType(Device)) Then
            Return GetFamilyName(t.BaseType)
        Else
            Return ""
        End If
    End Function

    ''' <summary>Ritorna il codice della famiglia di dispositivi dato il tipo</summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFamilyCode(ByVal t As Type) As Integer
        Dim attrs As Object() = t.GetCustomAttributes(GetType(DeviceFamilyAttribute), False)
        If attrs.Length = 1 Then
            Return DirectCast(attrs(0), DeviceFamilyAttribute).FamilyCode
        ElseIf t.IsSubclassOf(GetType(Device)) AndAlso (Not t.BaseType Is Nothing AndAlso Not t.BaseType Is GetType(Device)) Then
            Return GetFamilyCode(t.BaseType)
        Else
            Return -1
        End If
    End Function

#End Region

End Class
