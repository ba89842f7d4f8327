' Callback signature for triggers, taking a plain EventArgs payload.
Namespace EventScheduler
    Public Delegate Sub TriggerDelegate(ByVal sender As Object, ByVal e As EventArgs)
End Namespace
