Namespace EventScheduler
    ''' <summary>Dati degli eventi dello scheduler (SchedulerEventDelegate).</summary>
    Public Class SchedulerEventArgs
        Inherits EventArgs
    End Class
End Namespace
