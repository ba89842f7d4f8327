' Contract for objects that expose a readable and writable Name.
Namespace Collections.Generic
    Public Interface INamedObject
        Property Name() As String
    End Interface
End Namespace
