Imports System.Xml

Namespace Serialization
    ''' <summary> Introduce capacit√† salvataggio stato in formato XML. </summary>
    Public Interface IXmlSerializable
        ''' <summary> Salva stato. </summary>
        Function SaveToXml(ByVal parent As XmlNode) As XmlNode
        ''' <summary> Carica stato. </summary>
        Function LoadFromXml(ByVal node As XmlNode) As Boolean
    End Interface
End Namespace
