' Reads a door's access configuration from the panel into a SecuritySettingsSchema dataset. Send
' validates DoorId against LockCount, then fills three tables from three panel tables. Every
' timezone row becomes an AuthorizationTimes row, every user row becomes a Keys row, and only the
' userauthorize rows for this door become Key_Authorizations rows. An authorization's KeyID and
' TimeZoneID refer to Keys.ID and AuthorizationTimes.ID, all read from the same panel. The dataset
' is returned with its rows marked unchanged.
Imports Obraria.HAL

Public Class GetSecuritySettingsRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(GetSecuritySettingsResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal doorId As Integer)
           MyBase.New(address, doorId)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           ' The typed dataset is created before the device is queried; on an early error return
           ' it is simply dropped.
           Dim dataset As New SecuritySettingsSchema

           'Lettura parametri
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.LockCount)

           'Controllo DoorId
           If params.Count = 1 AndAlso Me.DoorId > CInt(params(Enums.Parameters.LockCount)) Then
               ' Only reached when LockCount was read; unlike GetRecordsRequest, a failed read
               ' does not stop the request.
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params(Enums.Parameters.LockCount)))
           End If

           'Fasce Orarie
           Dim timezoneTable As System.Data.DataTable = Plcommpro.GetData(deviceHandle, Enums.TableNames.timezone, "*")
           ' Reused for each slot: C3Utils.Int2Time turns one integer column into a two-element
           ' array, index 0 the start and index 1 the end of that interval.
           Dim definizione As System.TimeSpan()
           Dim ora As SecuritySettingsSchema.AuthorizationTimesRow
           ' Every timezone is read regardless of DoorId, since the filter is "*".
           For Each row As DataRow In timezoneTable.Rows
               ora = dataset.AuthorizationTimes.NewAuthorizationTimesRow()
               ' TimezoneId becomes the row ID that Key_Authorizations.TimeZoneID refers to.
               ora.ID = CInt(row("TimezoneId"))

               ' Each day has three slots, Time1 to Time3, giving 21 from/to pairs per timezone,
               ' all mapped the same way.
               definizione = C3Utils.Int2Time(CInt(row("SunTime1")))
               ora.SundayFrom1 = definizione(0)
               ora.SundayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("SunTime2")))
               ora.SundayFrom2 = definizione(0)
               ora.SundayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("SunTime3")))
               ora.SundayFrom3 = definizione(0)
               ora.SundayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("MonTime1")))
               ora.MondayFrom1 = definizione(0)
               ora.MondayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("MonTime2")))
               ora.MondayFrom2 = definizione(0)
               ora.MondayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("MonTime3")))
               ora.MondayFrom3 = definizione(0)
               ora.MondayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("TueTime1")))
               ora.TuesdayFrom1 = definizione(0)
               ora.TuesdayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("TueTime2")))
               ora.TuesdayFrom2 = definizione(0)
               ora.TuesdayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("TueTime3")))
               ora.TuesdayFrom3 = definizione(0)
               ora.TuesdayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("WedTime1")))
               ora.WednesdayFrom1 = definizione(0)
               ora.WednesdayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("WedTime2")))
               ora.WednesdayFrom2 = definizione(0)
               ora.WednesdayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("WedTime3")))
               ora.WednesdayFrom3 = definizione(0)
               ora.WednesdayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("ThuTime1")))
               ora.ThursdayFrom1 = definizione(0)
               ora.ThursdayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("ThuTime2")))
               ora.ThursdayFrom2 = definizione(0)
               ora.ThursdayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("ThuTime3")))
               ora.ThursdayFrom3 = definizione(0)
               ora.ThursdayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("FriTime1")))
               ora.FridayFrom1 = definizione(0)
               ora.FridayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("FriTime2")))
               ora.FridayFrom2 = definizione(0)
               ora.FridayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("FriTime3")))
               ora.FridayFrom3 = definizione(0)
               ora.FridayTo3 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("SatTime1")))
               ora.SaturdayFrom1 = definizione(0)
               ora.SaturdayTo1 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("SatTime2")))
               ora.SaturdayFrom2 = definizione(0)
               ora.SaturdayTo2 = definizione(1)

               definizione = C3Utils.Int2Time(CInt(row("SatTime3")))
               ora.SaturdayFrom3 = definizione(0)
               ora.SaturdayTo3 = definizione(1)

               ' NewAuthorizationTimesRow only creates a detached row; it joins the table here,
               ' after all its fields are set.
               dataset.AuthorizationTimes.AddAuthorizationTimesRow(ora)
           Next

           'Chiavi hardware
           Dim chiavi As System.Data.DataTable = Plcommpro.GetData(deviceHandle, Enums.TableNames.user, "*")
           Dim chiave As SecuritySettingsSchema.KeysRow
           ' All users are read, including those with no authorization on this door.
           For Each row As DataRow In chiavi.Rows
               chiave = dataset.Keys.NewKeysRow()
               ' Pin becomes the key ID that Key_Authorizations.KeyID refers to.
               chiave.ID = CInt(row("Pin"))
               ' The card number is kept as the panel sends it, leading zeros included, unlike Key
               ' in GetRecordsRequest.
               chiave.Code = CStr(row("CardNo"))
               dataset.Keys.AddKeysRow(chiave)
           Next

           'Diritto d'accesso
           Dim chiaviautorizzazioni As System.Data.DataTable = Plcommpro.GetData(deviceHandle, Enums.TableNames.userauthorize, "AuthorizeDoorId=" & Me.DoorId)
           ' Authorizations are filtered by AuthorizeDoorId=DoorId even on a single-lock panel.
           Dim chiaveautorizzazione As SecuritySettingsSchema.Key_AuthorizationsRow
           ' The filter is built as "AuthorizeDoorId=" followed by DoorId, e.g.
           ' "AuthorizeDoorId=2".
           For Each row As DataRow In chiaviautorizzazioni.Rows
               chiaveautorizzazione = dataset.Key_Authorizations.NewKey_AuthorizationsRow()
               chiaveautorizzazione.KeyID = CInt(row("Pin"))
               chiaveautorizzazione.TimeZoneID = CInt(row("AuthorizeTimezoneId"))
               ' DoorID is taken from the row rather than from Me.DoorId.
               chiaveautorizzazione.DoorID = CInt(row("AuthorizeDoorId"))
               dataset.Key_Authorizations.AddKey_AuthorizationsRow(chiaveautorizzazione)
           Next

           ' AcceptChanges marks every added row as Unchanged, so a consumer checking GetChanges
           ' or RowState sees no pending inserts.
           dataset.AcceptChanges()

           Return New GetSecuritySettingsResponse(Me.Address, dataset)
       End Function
#End Region

   End Class
