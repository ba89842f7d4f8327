Imports System.Text
Imports System.Threading

Namespace Global.Obraria.Streams

    ''' <summary>
    ''' Modem GSM su porta seriale: Open chiama PhoneNumber, Close riaggancia. La portante
    ''' (CDC) segue i codici di risposta del modem (CONNECT, NO CARRIER), che valgono anche
    ''' dove i segnali della porta non si possono leggere.
    ''' </summary>
    Public Class GSMStream
        Inherits RS485Stream

        Private Const NoCarrier As String = "NO CARRIER"
        Private _cdc As Boolean
        Private ReadOnly _tail As New StringBuilder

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
            SetCDC(True)
        End Sub

        ''' <summary>Invia un comando AT e attende la risposta attesa entro ReadTimeout.</summary>
        Private Sub Command(ByVal text As String, ByVal expected As String)
            MyBase.Flush()
            _port.Write(text & vbCr)
            Dim answer As New StringBuilder
            Dim limit As Date = Now.AddMilliseconds(Math.Max(ReadTimeout, 1000))
            While Now < limit
                Dim b = MyBase.ReadByte()
                If b < 0 Then
                    Thread.Sleep(10)
                Else
                    answer.Append(ChrW(b))
                    Dim s = answer.ToString
                    If s.Contains(expected) Then Return
                    For Each failure In {NoCarrier, "ERROR", "BUSY", "NO DIALTONE", "NO ANSWER"}
                        If s.Contains(failure) Then Throw New IO.IOException(String.Format("{0}: {1}", text, failure))
                    Next
                End If
            End While
            Throw New TimeoutException(String.Format("{0}: nessuna risposta dal modem", text))
        End Sub

        Public Overrides Sub Close()
            If IsOpen AndAlso _cdc Then
                Try
                    Thread.Sleep(GuardTime)
                    _port.Write("+++")
                    Thread.Sleep(GuardTime)
                    _port.Write("ATH" & vbCr)
                Catch ex As Exception
                    ' The line is closed below anyway.
                End Try
            End If
            MyBase.Close()
            SetCDC(False)
        End Sub

        ''' <summary>Come la base, ma segue il testo ricevuto per cogliere NO CARRIER.</summary>
        Public Overrides Function ReadByte() As Integer
            Dim b = MyBase.ReadByte()
            If b >= 0 Then
                _tail.Append(ChrW(b))
                If _tail.Length > NoCarrier.Length Then _tail.Remove(0, _tail.Length - NoCarrier.Length)
                If _tail.ToString = NoCarrier Then SetCDC(False)
            End If
            Return b
        End Function

    End Class

End Namespace
