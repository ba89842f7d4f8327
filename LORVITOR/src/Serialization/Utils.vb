Namespace Serialization
    Friend Module Utils

        ''' <summary>
        ''' XML scritto da SaveToXml, senza dichiarazione né radice di appoggio (come
        ''' Xml(Of T).ToXmlString).
        ''' </summary>
        Public Function ToXmlString(ByVal obj As IXmlSerializable) As String
            Return Xml(Of IXmlSerializable).ToXmlString(obj)
        End Function

    End Module
End Namespace
