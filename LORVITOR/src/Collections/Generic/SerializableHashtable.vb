' Lets XmlSerializer read and write a Dictionary by converting its pairs to and from an array of
' Entry objects. WriteXml copies each key and value into that array and serializes it inside the
' element the caller opened. ReadXml reverses this, adding each deserialized pair to the
' dictionary.
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.Xml

Namespace Collections.Generic

    <Serializable()> _
    Public Class SerializableHashtable(Of TKey, TValue)
        Inherits Dictionary(Of TKey, TValue)
        Implements IXmlSerializable

#Region "Methods"

        ' Methods
        Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
            ' No schema is supplied; the XML shape comes only from serializing Entry arrays.
            Return Nothing
        End Function

        Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml

            Dim xmlSerial As New XmlSerializer(GetType(Entry()), New System.Type() {GetType(Entry)})

            ' This must be read before Read, because Read moves past the start tag; an empty
            ' element has no end tag and no entries.
            Dim wasEmpty As Boolean = reader.IsEmptyElement

            reader.Read()

            If wasEmpty Then
                Return
            End If

            Dim entries As Entry() = DirectCast(xmlSerial.Deserialize(reader), Entry())

            reader.ReadEndElement()

            If entries Is Nothing Then
                Return
            End If

            For Each entry As Entry In entries
                ' Add throws on a key already present, whether it is repeated in the XML or
                ' already held before reading.
                Add(entry.Key, entry.Value)
            Next
        End Sub

        Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
            Dim xmlSerial As New XmlSerializer(GetType(Entry()), New System.Type() {GetType(Entry)})

            ' With Count 0 this makes a zero-length array, so an empty dictionary writes an empty
            ' entry array.
            Dim entries As Entry() = New Entry(Me.Count - 1) {}

            Dim index As Integer = 0
            For Each key As TKey In Me.Keys
                entries(index) = New Entry(key, Me(key))
                index += 1
            Next

            xmlSerial.Serialize(writer, entries)
        End Sub

#End Region


#Region "Nested Types"

        ''' <summary>
        ''' XmlSerializer uses the public parameterless constructor to create entries when reading
        ''' and fills Key and Value through their setters.
        ''' </summary>
        <Serializable()> _
        Public Class Entry

#Region "Methods"

            ' Constructors
            Public Sub New()
            End Sub

            Public Sub New(ByVal key As TKey, ByVal value As TValue)
                Me.Key = key
                Me.Value = value
            End Sub

#End Region

#Region "Properties"

            ' Properties
            Public Property Key() As TKey
                Get
                    Return _key
                End Get
                Set(ByVal value As TKey)
                    _key = value
                End Set
            End Property
            Private _key As TKey

            Public Property Value() As TValue
                Get
                    Return _value
                End Get
                Set(ByVal value As TValue)
                    _value = value
                End Set
            End Property
            Private _value As TValue

#End Region

        End Class

#End Region


    End Class

End Namespace
