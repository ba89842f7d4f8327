Namespace Global.Obraria.Streams

    ''' <summary>
    ''' Canale a byte verso un dispositivo. Device scrive la richiesta con Write e legge la
    ''' risposta un byte alla volta con ReadByte, che non attende mai.
    ''' </summary>
    Public MustInherit Class CommunicationStream

        ''' <summary>Millisecondi di silenzio dopo i quali Device dichiara il timeout.</summary>
        Public Property ReadTimeout As Integer = 1000

        ''' <summary>Terminatore di riga del dispositivo.</summary>
        Public Property NewLine As String = vbCrLf

        Public MustOverride ReadOnly Property IsOpen As Boolean

        ''' <summary>Vero se almeno un byte attende di essere letto.</summary>
        Public MustOverride ReadOnly Property HasData As Boolean

        Public MustOverride Sub Open()

        ''' <summary>Chiude il canale; non fa nulla se è già chiuso.</summary>
        Public MustOverride Sub Close()

        ''' <summary>Scarta i byte ricevuti e non ancora letti.</summary>
        Public Overridable Sub Flush()
            While HasData
                ReadByte()
            End While
        End Sub

        Public MustOverride Sub Write(ByVal data As Byte())

        ''' <summary>Il prossimo byte ricevuto, o -1 se non ce ne sono.</summary>
        Public MustOverride Function ReadByte() As Integer

    End Class

End Namespace
