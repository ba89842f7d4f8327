Imports System.Text

''' <summary>
''' Classe di supporto per la visualizzazione del flusso dei dati su un Device
''' </summary>
Public Class DeviceMonitor

  ''' <summary>
  ''' Classe privata per l'accumulo dei byte
  ''' </summary>
  Private Class ByteBuffer
    ''' <summary>
    ''' All traffic goes into this one list in the order it arrives, and it grows until Clear. It
    ''' is Friend so the outer class can append to it directly.
    ''' </summary>
    Friend _buf As New List(Of Byte)

    ''' <summary>
    ''' Ridefinito per permettere la visualizzazione dei dati
    ''' in formato ASCII
    ''' </summary>
    Public Overrides Function ToString() As String
      ' ASCII decoding shows every byte above 127 as "?", so binary payloads are not shown
      ' exactly.
      Dim s As String = System.Text.Encoding.ASCII.GetString(_buf.ToArray())
      ' The order of these three replacements matters. CRLF and lone CR first become LF, then
      ' every LF becomes CRLF. For example, "A" CR "B" LF "C" CRLF ends as "A" CRLF "B" CRLF "C"
      ' CRLF.
      s = s.Replace(vbCrLf, vbLf)
      s = s.Replace(vbCr, vbLf)
      s = s.Replace(vbLf, vbCrLf)
      Return s
    End Function

    ''' <summary>
    ''' Pulisce il buffer
    ''' </summary>
    Public Sub Clear()
      _buf.Clear()
    End Sub

  End Class

#Region "Fields"
  ''' <summary>
  ''' These flags mark the current direction, so a header is written only when the direction
  ''' changes.
  ''' </summary>
  Private _txAdding As Boolean
  Private _rxAdding As Boolean
  Private _buffer As New ByteBuffer
  Private _txString As String = vbCrLf & "TX:" & vbCrLf
  Private _rxString As String = vbCrLf & "RX:" & vbCrLf
#End Region

#Region "Public properties"
  ''' <summary>
  ''' Carattere o identificativo inserito per marcare l'inizio di
  ''' un messaggio trasmesso
  ''' </summary>
  Public Property TXString() As String
    Get
      Return _txString
    End Get
    Set(ByVal value As String)
      _txString = value
    End Set
  End Property
  ''' <summary>
  ''' Carattere o identificativo inserito per marcare l'inizio di
  ''' un messaggio ricevuto
  ''' </summary>
  Public Property RXString() As String
    Get
      Return _rxString
    End Get
    Set(ByVal value As String)
      _rxString = value
    End Set
  End Property
#End Region

#Region "Public methods"
  ''' <summary>
  ''' Aggiunge un Byte inviato
  ''' </summary>
  ''' <param name="b">Byte da aggiungere</param>
  Public Sub AddTx(ByVal b As Byte)
    ' Consecutive AddTx calls share one header. For example, AddTx(1), AddTx(2), AddRx(3) gives
    ' the TX header, 1, 2, then the RX header, 3.
    If Not _txAdding Then
      ' TXString is read when the header is written, so changing it affects only later headers.
      _buffer._buf.AddRange(System.Text.Encoding.ASCII.GetBytes(TXString))
      _txAdding = True
      _rxAdding = False
    End If
    _buffer._buf.Add(b)
  End Sub

  ''' <summary>
  ''' Aggiunge un array di Byte inviati
  ''' </summary>
  ''' <param name="bytes">Array di Byte da aggiungere</param>
  Public Sub AddTx(ByVal bytes As Byte())
    ' An empty array still writes the header if the direction changes.
    If Not _txAdding Then
      _buffer._buf.AddRange(System.Text.Encoding.ASCII.GetBytes(TXString))
      _txAdding = True
      _rxAdding = False
    End If
    _buffer._buf.AddRange(bytes)
  End Sub

  ''' <summary>
  ''' Aggiunge un byte ricevuto
  ''' </summary>
  ''' <param name="b">Byte da aggiungere</param>
  Public Sub AddRx(ByVal b As Byte)
    If Not _rxAdding Then
      _buffer._buf.AddRange(System.Text.Encoding.ASCII.GetBytes(RXString))
      _rxAdding = True
      _txAdding = False
    End If
    _buffer._buf.Add(b)
  End Sub

  ''' <summary>
  ''' Aggiunge un array di Byte ricevuti
  ''' </summary>
  ''' <param name="bytes">Array di byte da aggiungere</param>
  Public Sub AddRx(ByVal bytes As Byte())
    ' An empty array still writes the header if the direction changes.
    If Not _rxAdding Then
      _buffer._buf.AddRange(System.Text.Encoding.ASCII.GetBytes(RXString))
      _rxAdding = True
      _txAdding = False
    End If
    _buffer._buf.AddRange(bytes)
  End Sub

  ''' <summary>
  ''' Cancella tutta la cronologia
  ''' </summary>
  Public Sub Clear()
    _buffer.Clear()
    _txAdding = False
    _rxAdding = False
  End Sub

  ''' <summary>
  ''' Ritorna la stringa contenente l'intero flusso dei dati
  ''' supervisionati
  ''' </summary>
  ''' <returns>Stringa di testo contenente il registro</returns>
  Public Overrides Function ToString() As String
    Return _buffer.ToString()
  End Function

#End Region
End Class
