''' <summary>
''' Base for these devices. It adds the Type that STC50Base sets and sends with every request.
''' </summary>
Public MustInherit Class STDevice
    Inherits Obraria.HAL.Device

    Private _type As ST.Enums.DeviceType

    Public Property Type() As Enums.DeviceType
        Get
            Return _type
        End Get
        Set(ByVal value As Enums.DeviceType)
            _type = value
        End Set
    End Property

End Class
