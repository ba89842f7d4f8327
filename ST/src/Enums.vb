''' <summary>
''' STX and EOT are the only control bytes the reply parser keeps, along with the hex digits.
''' </summary>
Public Module Enums

    ''' <summary>
    ''' Codici Ascii per i caratteri di controllo
    ''' </summary>
    ''' <remarks></remarks>
    Enum ControlChars As Byte
        ''' <summary>
        ''' Start Of Text 02H
        ''' </summary>
        ''' <remarks></remarks>
        STX = &H2
        ''' <summary>
        ''' End Of Trasmission 03H
        ''' </summary>
        ''' <remarks></remarks>
        EOT = &H3
        ''' <summary>
        ''' Acknowledge 06H, OK
        ''' </summary>
        ''' <remarks></remarks>
        ACK = &H6
        ''' <summary>
        ''' Not Acknowledge 15H, ERRORE
        ''' </summary>
        ''' <remarks></remarks>
        NACK = &H15
    End Enum

    ''' <summary>
    ''' The value is sent as the first field of every request frame, as two hex characters, and it
    ''' enters the checksum.
    ''' </summary>
    Public Enum DeviceType

        <System.ComponentModel.Description("Bollatrice STK50")> _
        STK50 = &H3

        <System.ComponentModel.Description("Controlllo accessi STA50")> _
        STA50 = &H4

        <System.ComponentModel.Description("Terminale carburanti STC50")> _
        STC50 = &H5

    End Enum

End Module
