Imports System.Text

Namespace STK50
	''' <summary>
	''' Risposta della richiesta di lettura di tutte le registrazioni
	''' </summary>
	''' <remarks></remarks>
	Public Class GetAllRecordsResponse : Inherits STResponse

		''' <summary>
		''' Restituisce le registrazioni
		''' </summary>
		Private _records As List(Of Record)

		''' <summary>
		''' Restituisce le registrazioni estratte dal set di bytes ricevuti
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Records() As Record()
			Get
				' Valid only after SetProperties, the only place _records is assigned. ToArray
				' returns a copy.
				Return _records.ToArray()
			End Get
		End Property

		''' <summary>
		''' Calcola il checksum (XOR) dei bytes
		''' </summary>
		''' <param name="buf"></param>
		''' <param name="startIndex"></param>
		''' <param name="count"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function ComputeCheckSum( _
		  ByVal buf As Byte(), _
		  ByVal startIndex As Integer, _
		  ByVal count As Integer) As Byte

			Dim _crc As Byte
			Dim _tmp As Byte
			Dim _index As Integer
			' Two characters are read per step through ASCIIToByte, so count is in characters: 32
			' characters give 16 XORed bytes.
			For _index = startIndex To startIndex + count - 1 Step 2
				_tmp = ASCIIToByte(buf, _index)
				_crc = _crc Xor _tmp
			Next


			Return _crc
		End Function

		''' <summary>
		''' Imposta le proprietà che dipendono dal set di bytes ricevuti
		''' </summary>
		''' <param name="args">Set di bytes ricevuti</param>
		''' <remarks></remarks>
		Public Overrides Sub SetProperties(ByVal args As Byte())
			Dim _crcPacket As Byte
			Dim _crcATC As Byte
			Dim _indexStart As Integer
			Dim _indexEnd As Integer
			Dim _tmpSB As StringBuilder
			Dim _timeBuilder As DateTime
			Dim _bytes As List(Of Byte)
			Dim _record As Record
			Dim _tmpPacketSTR As ResponsePacket
			Dim _indexStart1 As Integer

			_records = New List(Of Record)

			' Nothing, an empty array, or a first byte other than STX all leave Records empty.
			If args IsNot Nothing AndAlso args.Length > 0 Then
				If args(0) <> &H2 Then Return

				'Eventuali pacchetti di registrazione
				'2-32-36-32-34-30-33-32-33-34-34-33-32-32-34-33-46-31-36-34-36-34-31-41-44-30-30-32-32-30-42-33-46-32-31-33-42-3

				_bytes = New List(Of Byte)


				_indexStart = 0
				_indexEnd = 0
				_tmpSB = New StringBuilder

				Do
					' Each STX is tried in turn until none is left. A missing ETX gives -1 and
					' fails the length test.
					_indexStart = Array.IndexOf(Of Byte)(args, &H2S, _indexStart)

					If _indexStart >= 0 Then
						_indexEnd = Array.IndexOf(Of Byte)(args, &H3S, _indexStart)

						' Only a 46-byte frame, with the first ETX exactly 45 bytes after STX, is
						' read as a record.
						If _indexEnd - _indexStart = 45 Then
							'Pacchetto di registrazione
							'Separo le informazioni dei singoli pacchetti
							_bytes.Clear()
							_tmpSB.Length = 0

							' A non-numeric decimal field throws InvalidCastException, which drops
							' just this packet. Other exceptions, such as a bad hex field, are
							' rethrown.
							Try
								For _indexStart1 = _indexStart To args.Length - 1
									_bytes.Add(args(_indexStart1))
									If args(_indexStart1) = &H3 Then Exit For
								Next

								_tmpPacketSTR = New ResponsePacket(ST.Enums.DeviceType.STK50, 0, 0)
								_tmpPacketSTR.IgnoreChecksum = IgnoreChecksum
								_tmpPacketSTR.RawData = _bytes.ToArray()

								' Ten F characters in the time field mark an empty slot, which is
								' skipped.
								If Not System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 29, 10) = "FFFFFFFFFF" Then

									_record = New Record

									_timeBuilder = New DateTime(2000, 1, 1, 0, 0, 0)
									_timeBuilder = _timeBuilder.AddHours( _
									   CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 29, 2)))
									_timeBuilder = _timeBuilder.AddMinutes( _
									   CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 31, 2)))
									' Days go in while the date is still in January, which has 31
									' days. Adding months first would move day 31 of a 30-day
									' month into the next month.
									_timeBuilder = _timeBuilder.AddDays( _
									   CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 33, 2)) - 1)
									_timeBuilder = _timeBuilder.AddMonths( _
									   CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 35, 2)) - 1)
									_timeBuilder = _timeBuilder.AddYears( _
									   CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 37, 2)))

									_tmpSB.Length = 0
									_tmpSB.Append(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 13, 16))

									' Offsets: 7-8 device ID in hex plus 1, 9-10 causal in
									' decimal, 11-12 operation in hex, 13-28 key, 29-38 time,
									' 39-40 checksum in hex.
									_record.RecordDate = _timeBuilder
									_record.Key = _tmpSB.ToString()
									_record.Operation = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 11, 2), 16)
									_record.Causal = CInt(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 9, 2))
									_record.DeviceID = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 7, 2), 16) + 1

									If Not IgnoreChecksum Then
										_crcPacket = CByte(Byte.Parse(System.Text.Encoding.ASCII.GetString(_tmpPacketSTR.RawData, 39, 2), System.Globalization.NumberStyles.AllowHexSpecifier))
										' The sum covers offsets 7 to 38. A mismatch only drops
										' this record with a Debug line, and later packets are
										' still parsed.
										_crcATC = ComputeCheckSum(_tmpPacketSTR.RawData, 7, 32)

										If Not _crcATC = _crcPacket Then
											System.Diagnostics.Debug.WriteLine( _
											   String.Format( _
												  "CRC errato: atteso {0}, trovato {1}", _
													 _crcPacket, _
													 _crcATC))
										Else
											_records.Add(_record)
										End If
									Else
										_records.Add(_record)
									End If


								End If
							Catch ex As System.InvalidCastException
							Catch ex1 As Exception
								Throw
							End Try
						End If

						_indexStart = _indexStart + 1
					End If
				Loop While _indexStart >= 0
			End If
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="GetAllRecordsResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer)
			MyBase.New(address)
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="GetAllRecordsResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <param name="ignoreChecksum">Crc</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer, ByVal ignoreChecksum As Boolean)
			MyBase.New(address, ignoreChecksum)
		End Sub
	End Class
End Namespace
