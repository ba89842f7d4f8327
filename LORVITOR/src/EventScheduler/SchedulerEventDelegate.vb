' Callback signature for scheduler events, carrying a SchedulerEventArgs payload.
Namespace EventScheduler
    Public Delegate Sub SchedulerEventDelegate(ByVal sender As Object, ByVal e As SchedulerEventArgs)
End Namespace
