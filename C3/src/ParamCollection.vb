''' <summary>
''' Maps each parameter to one value; duplicate keys are rejected.
''' </summary>
Public Class ParamCollection
    Inherits Dictionary(Of Parameters, Object)
End Class
