Imports System.Runtime.InteropServices

Namespace STK50
    ''' <summary>
    ''' Classe che rappresenta un record dei dispositivi STK
    ''' </summary>
    <ProgId("ST.STK50.Record")> _
    <ClassInterface(ClassInterfaceType.AutoDual)> _
    <System.ComponentModel.Description("Classe che rappresenta un record dei dispositivi STK")> _
    Public Class Record


        'chiave del record
        Private _key As String
        'Data di registrazione del record nel dispositivo
        Private _recordDate As DateTime
        'Operazione da eseguire
        Private _operation As Int32
        'Causale dell'operazione e.g. Prelievo, Reso Interno etc (pointer)
        Private _causal As Int32
        'Indica il tipo di informazione contenuta nel campo dati basato sul codice operazione e causale
        Private _deviceID As Int32

        'Chiave Alfanumerica del record
        ''' <summary>
        ''' Chiave del record
        ''' </summary>
        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                ' Stored as given, without trimming or checks, so Nothing can replace the empty
                ' default.
                _key = value
            End Set
        End Property


        'data di creazione (utilizzata durante la costruzione dello stream dati
        ''' <summary>
        ''' Data di registrazione del record nel dispositivo
        ''' </summary>
        Public Property RecordDate() As DateTime
            Get
                Return _recordDate
            End Get
            Set(ByVal value As DateTime)
                _recordDate = value
            End Set
        End Property


        ''' <summary>
        ''' Operazione da eseguire
        ''' </summary>
        Public Property Operation() As Int32
            Get
                Return _operation
            End Get
            Set(ByVal value As Int32)
                _operation = value
            End Set
        End Property

        'Causale-Operazione
        ''' <summary>
        ''' Causale dell'operazione (es. Prelievo/Reso Interno etc etc etc)
        ''' </summary>
        Public Property Causal() As Int32
            Get
                Return _causal
            End Get
            Set(ByVal value As Int32)
                _causal = value
            End Set
        End Property


        'Type
        ''' <summary>
        ''' Indica il tipo di informazione cotenuta nel campo dati in base 
        ''' al codice operazione e causale
        ''' </summary>
        Public Property DeviceID() As Int32
            Get
                Return _deviceID
            End Get
            Set(ByVal value As Int32)
                _deviceID = value
            End Set
        End Property

        ''' <summary>
        ''' Inizializza un nuovo recprd
        ''' </summary>
        Public Sub New()
            ' -1 marks the integer codes as not yet set; the setters do no range check, so any
            ' value, including -1, can be written back.
            _causal = -1
            ' The key starts as an empty string rather than Nothing, so reading it before
            ' assignment returns "".
            _key = ""
            _operation = -1
            ' Nothing on a DateTime assigns its default, DateTime.MinValue (01/01/0001 00:00:00),
            ' not a null, so an unset date is detected by comparing with MinValue.
            _recordDate = Nothing
            _deviceID = -1
        End Sub

    End Class
End Namespace
