Namespace STA50
    Partial Public Class TimeSlotInterval

        ''' <summary>
        ''' An empty interval, 00:00 to 00:00: it covers no half hour (this is Default).
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' An interval written as "start - end", for example "13:00 - 18:59" (see Parse).
        ''' </summary>
        Public Sub New(ByVal str As String)
            Parse(str)
        End Sub

    End Class
End Namespace
