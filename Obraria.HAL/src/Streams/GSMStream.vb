Imports System.Text
Imports System.Threading

Namespace Global.Obraria.Streams

    ''' <summary>
    ''' Modem GSM su porta seriale: Open chiama PhoneNumber, Close riaggancia. La portante
    ''' (CDC) segue i codici di risposta del modem (CONNECT, NO CARRIER), che valgono anche
    ''' dove i segnali della porta non si possono leggere. Durante la chiamata un thread ascolta
    ''' la linea, così la caduta della portante si nota anche se nessuno sta leggendo.
    ''' </summary>
    Public Class GSMStream
        Inherits RS485Stream

        Private Const NoCarrier As String = "NO CARRIER"
        Private _cdc As Boolean
        Private ReadOnly _tail As New StringBuilder
        ' Byte ricevuti durante la chiamata, raccolti dal thread di ascolto
        Private ReadOnly _rx As New Queue(Of Byte)
        Private _watcher As Thread
        Private _watching As Boolean

        Public Property PhoneNumber As String = ""

        ''' <summary>Silenzio prima e dopo la sequenza di escape +++.</summary>
        Private Const GuardTime As Integer = 1000

        Public Event CDCChanged(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Vero mentre la chiamata è in corso.</summary>
        Public ReadOnly Property CDC As Boolean
            Get
                Return _cdc
            End Get
        End Property

        Private Sub SetCDC(ByVal value As Boolean)
            If _cdc = value Then Return
            _cdc = value
            RaiseEvent CDCChanged(Me, EventArgs.Empty)
        End Sub

        Public Overrides Sub Open()
            MyBase.Open()
            _tail.Length = 0
            Try
                Command("AT", "OK")
                Command("ATD" & PhoneNumber, "CONNECT")
            Catch
                MyBase.Close()
                Throw
            End Try
            Flush()
            SetCDC(True)
            _watching = True
            _watcher = New Thread(AddressOf Watch)
            _watcher.IsBackground = True
            _watcher.Start()
        End Sub

        ''' <summary>Raccoglie i byte della chiamata e cerca NO CARRIER finché la portante c'è.</summary>
        Private Sub Watch()
            Try
                While _watching AndAlso _cdc AndAlso IsOpen
                    Dim b = MyBase.ReadByte()
                    If b < 0 Then
                        Thread.Sleep(10)
                        Continue While
                    End If
                    SyncLock _rx
                        _rx.Enqueue(CByte(b))
                    End SyncLock
                    _tail.Append(ChrW(b))
                    If _tail.Length > NoCarrier.Length Then _tail.Remove(0, _tail.Length - NoCarrier.Length)
                    If _tail.ToString = NoCarrier Then SetCDC(False)
                End While
            Catch ex As Exception
                ' The port was closed while reading.
            End Try
        End Sub

        Public Overrides ReadOnly Property HasData As Boolean
            Get
                SyncLock _rx
                    Return _rx.Count > 0
                End SyncLock
            End Get
        End Property

        Public Overrides Sub Flush()
            SyncLock _rx
                _rx.Clear()
            End SyncLock
        End Sub

        ''' <summary>Invia un comando AT e attende la risposta attesa entro ReadTimeout.</summary>
        Private Sub Command(ByVal text As String, ByVal expected As String)
            MyBase.Flush()
            Write(Encoding.ASCII.GetBytes(text & vbCr))
            Dim answer As New StringBuilder
            Dim limit As Date = Now.AddMilliseconds(Math.Max(ReadTimeout, 1000))
            While Now < limit
                Dim b = MyBase.ReadByte()
                If b < 0 Then
                    Thread.Sleep(10)
                Else
                    answer.Append(ChrW(b))
                    Dim s = answer.ToString
                    ' The answer line must end, so its line feed is not left for the first read.
                    Dim i = s.IndexOf(expected)
                    If i >= 0 AndAlso s.IndexOf(vbLf, i) >= 0 Then Return
                    For Each failure In {NoCarrier, "ERROR", "BUSY", "NO DIALTONE", "NO ANSWER"}
                        If s.Contains(failure) Then Throw New IO.IOException(String.Format("{0}: {1}", text, failure))
                    Next
                End If
            End While
            Throw New TimeoutException(String.Format("{0}: nessuna risposta dal modem", text))
        End Sub

        Public Overrides Sub Close()
            ' The watcher stops first, so the modem's answer to the hang-up raises nothing.
            _watching = False
            If _watcher IsNot Nothing AndAlso _watcher IsNot Thread.CurrentThread Then _watcher.Join()
            _watcher = Nothing
            If IsOpen AndAlso _cdc Then
                Try
                    Thread.Sleep(GuardTime)
                    Write(Encoding.ASCII.GetBytes("+++"))
                    Thread.Sleep(GuardTime)
                    ' Waits for the answer, so it is not left for the next call.
                    Command("ATH", "OK")
                Catch ex As Exception
                    ' The line is closed below anyway; a modem answering ATH with NO CARRIER
                    ' ends here too.
                End Try
            End If
            MyBase.Close()
            SetCDC(False)
        End Sub

        ''' <summary>Il prossimo byte raccolto dal thread di ascolto, o -1.</summary>
        Public Overrides Function ReadByte() As Integer
            SyncLock _rx
                If _rx.Count = 0 Then Return -1
                Return _rx.Dequeue()
            End SyncLock
        End Function

    End Class

End Namespace
