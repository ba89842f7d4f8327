' Ways a scheduled event can repeat: once, at regular intervals or daily, each with a Description
' label.
Namespace EventScheduler
    ''' <summary>Identifica tipologia scheduler.</summary>
    Public Enum ScheduleType
        <ComponentModel.Description("Una sola volta")> ONETIME = 0
        <ComponentModel.Description("Ad intervalli regolari")> INTERVAL = 1
        <ComponentModel.Description("Giornaliero")> DAILY = 2
    End Enum
End Namespace
