Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace Serialization
	''' <summary>
	''' Provides general XML serialization methods
	''' </summary>
	''' <typeparam name="T">XML serializable or object type</typeparam>
	Public Class Xml(Of T)

		''' <summary>
		''' Reads object from XML file
		''' </summary>
		''' <param name="fileName">Filename of XML file</param>
		''' <returns>Returns loaded object state</returns>
		Public Shared Function ReadXml(ByVal fileName As String) As T

			' create empty object
			Dim obj As T = DirectCast(GetType(T).Assembly.CreateInstance(GetType(T).FullName), T)
			' Types implementing IXmlSerializable load and save themselves through LoadFromXml and
			' SaveToXml. All other types go through XmlSerializer.
			Dim xobj As IXmlSerializable = TryCast(obj, IXmlSerializable)

			' check file
			If fileName = String.Empty OrElse Not File.Exists(fileName) Then
				' An empty or missing file name, or a file that does not exist, returns the newly
				' created instance instead of throwing. In VB, Nothing compares equal to
				' String.Empty here.
				Return obj
			End If

			If xobj IsNot Nothing Then
				' load xml document
				Dim doc As New XmlDocument()
				' With no resolver, external resources the document references are not fetched
				' while loading.
				doc.XmlResolver = Nothing
				doc.Load(fileName)

				' load object
				xobj.LoadFromXml(doc.DocumentElement)
			Else
				' Construct an instance of the XmlSerializer with the type
				' of object that is being deserialized.
				Dim mySerializer As XmlSerializer = Nothing

				' To read the file, create a StreamReader.
				Dim myReader As StreamReader = Nothing

				Try
					myReader = New StreamReader(fileName)
					mySerializer = New XmlSerializer(GetType(T))

					' Call the Deserialize method and cast to the object type.
					obj = DirectCast(mySerializer.Deserialize(myReader), T)
				Catch e As Exception
					Throw
				Finally
					If myReader IsNot Nothing Then
						myReader.Close()
					End If
				End Try
			End If

			Return obj

		End Function

		''' <summary>
		''' Writes object to XML file
		''' </summary>
		''' <param name="obj">Object to write</param>
		''' <param name="fileName">Filename of XML file</param>
		Public Shared Sub WriteXml(ByVal obj As T, ByVal fileName As String)

			Dim xobj As IXmlSerializable = TryCast(obj, IXmlSerializable)
			Dim directoryName As String = Path.GetDirectoryName(fileName)

			' GetDirectoryName returns an empty string for a bare file name, and that case must
			' not reach CreateDirectory.
			If directoryName <> String.Empty AndAlso Not Directory.Exists(directoryName) Then
				Directory.CreateDirectory(directoryName)
			End If

			If xobj IsNot Nothing Then
				' Create an XmlTextWriter to write to the file.
				Dim objDoc As New XmlDocument()
				objDoc.LoadXml(Utils.ToXmlString(xobj))

				' A node belongs to the document that created it. The root is therefore imported
				' with its full subtree into a new document that carries an explicit UTF-8
				' declaration.
				Dim doc As New XmlDocument()
				doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
				doc.AppendChild(doc.ImportNode(objDoc.DocumentElement, True))

				Dim myXmlTextWriter As XmlTextWriter = Nothing

				Try
					myXmlTextWriter = New XmlTextWriter(fileName, System.Text.Encoding.UTF8)
					myXmlTextWriter.Formatting = Formatting.Indented

					' write the document, and close the writer
					doc.WriteTo(myXmlTextWriter)
				Catch e As Exception
					Throw
				Finally
					If myXmlTextWriter IsNot Nothing Then
						myXmlTextWriter.Close()
					End If
				End Try
			Else
				' Construct an instance of the XmlSerializer with the type
				' of object that is being serialized.
				Dim myWriter As StreamWriter = Nothing

				Try
					myWriter = New StreamWriter(fileName)
					' Serializing uses the runtime type, so members of a derived type are written
					' too.
					Dim mySerializer As New XmlSerializer(obj.[GetType]())

					' Serialize the object, and close the TextWriter
					mySerializer.Serialize(myWriter, obj)
				Catch e As Exception
					Throw
				Finally
					If myWriter IsNot Nothing Then
						myWriter.Close()
					End If
				End Try
			End If

		End Sub

		''' <summary>
		''' Returns object from XML string
		''' </summary>
		''' <param name="xmlString">XML string</param>
		Public Shared Function FromXmlString(ByVal xmlString As String) As T

			Dim obj As T = DirectCast(GetType(T).Assembly.CreateInstance(GetType(T).FullName), T)
			Dim xobj As IXmlSerializable = TryCast(obj, IXmlSerializable)

			If xobj IsNot Nothing Then
				Dim doc As New XmlDocument()
				doc.XmlResolver = Nothing
				doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
				doc.LoadXml(xmlString)

				' Without a root element there is nothing to load the object from.
				If doc.DocumentElement Is Nothing Then
					Throw New ArgumentException("invalid XML string", "xmlString")
				End If

				xobj.LoadFromXml(doc.DocumentElement)
			Else
				Dim ms As MemoryStream = Nothing

				Try
					ms = New MemoryStream()
					Dim serializer As New XmlSerializer(obj.GetType())
					Dim utf As New UTF8Encoding()
					Dim data As Byte() = utf.GetBytes(xmlString)

					ms.Write(data, 0, data.Length)
					' Rewind after writing so Deserialize reads from the first byte.
					ms.Seek(0, SeekOrigin.Begin)

					obj = DirectCast(serializer.Deserialize(ms), T)
				Catch e As Exception
					Throw
				Finally
					If ms IsNot Nothing Then
						ms.Close()
					End If
				End Try
			End If

			Return obj

		End Function

		''' <summary>
		''' Returns XML as string
		''' </summary>
		Public Shared Function ToXmlString(ByVal obj As T) As String

			Dim xobj As IXmlSerializable = TryCast(obj, IXmlSerializable)
			Dim xml As String = ""

			If xobj IsNot Nothing Then
				Dim doc As New XmlDocument()
				doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
				' The Dummy root gives SaveToXml an element to write into. InnerXml then returns
				' only what SaveToXml added, without the wrapper or the declaration.
				doc.AppendChild(doc.CreateElement("Dummy"))
				xobj.SaveToXml(doc.DocumentElement)
				xml = doc.DocumentElement.InnerXml
			Else
				Dim ms As MemoryStream = Nothing

				Try
					ms = New MemoryStream()
					Dim serializer As New XmlSerializer(obj.GetType())
					serializer.Serialize(ms, obj)
					Dim utf As New UTF8Encoding()
					Dim data As Byte() = ms.ToArray()
					xml = utf.GetString(data, 0, data.Length)
				Catch e As Exception
					' Failures are not thrown. The caller instead gets the text "<?xml
					' version="1.0"
					' encoding="UTF-8"?><Dummy><Exception>message</Exception></Dummy>", so the
					' result must be checked.
					Dim doc As New XmlDocument()
					doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
					doc.AppendChild(doc.CreateElement("Dummy"))
					Dim elem As XmlNode = doc.CreateElement("Exception")
					elem.InnerText = e.Message
					doc.DocumentElement.AppendChild(elem)
					xml = doc.InnerXml
				Finally
					If ms IsNot Nothing Then
						ms.Close()
					End If
				End Try
			End If

			Return xml

		End Function

	End Class

End Namespace
