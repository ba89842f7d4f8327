' Downloads the transaction log for one door and turns each row into a Record. Send reads
' LockCount first and stops when that read fails. It rejects a DoorId above the lock count, and on
' a single-lock panel it fetches every row instead of filtering by door.
Imports Obraria.HAL

Public Class GetRecordsRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(GetRecordsResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal doorId As Integer)
           MyBase.New(address, doorId)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           'Lettura parametri
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.LockCount)

           ' Unlike the other door requests, a failed LockCount read is an error here, because the
           ' branch below needs the value.
           If params.Count = 0 Then
               Return New DeviceExceptionResponse(Me.Address, 0, "Impossibile leggere il numero di porte della centralina")
           End If

           'Controllo DoorId
           If params.Count = 1 AndAlso Me.DoorId > CInt(params(Enums.Parameters.LockCount)) Then
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params(Enums.Parameters.LockCount)))
           End If

           'Richiesta eventi
           Dim table As DataTable
           ' E.g. LockCount 1 reads with "*", while LockCount 4 and DoorId 2 reads with
           ' "DoorID=2".
           If CInt(params(Enums.Parameters.LockCount)) = 1 Then 'E' una centralina ACCESS
               table = Plcommpro.GetData(deviceHandle, Enums.TableNames.transaction, "*")
           Else 'E' una centralina Oracle
               table = Plcommpro.GetData(deviceHandle, Enums.TableNames.transaction, "DoorID=" & Me.DoorId)
           End If

           'Parsing risposta
           Dim recordList As New List(Of Record)
           Dim record As Record
           For Each row As DataRow In table.Rows
               record = New Record
               record.EventType = CInt(row("EventType"))
               ' DeviceId is the request's address, not a column of the row.
               record.DeviceId = Me.Address
               ' Leading zeros are stripped from the card number, so "00123" becomes "123".
               record.Key = CStr(row("Cardno")).TrimStart("0"c)
               record.Operation = CInt(row("InOutState"))
               record.DoorId = CInt(row("DoorID"))
               record.RecordDate = C3Utils.Int2Date(CInt(row("Time_second")))
               recordList.Add(record)
           Next

           Return New GetRecordsResponse(Me.Address, recordList)
       End Function
#End Region

   End Class
