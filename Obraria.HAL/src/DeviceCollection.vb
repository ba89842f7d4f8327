''' <summary>Classe rappresentante una collezione di dispositivi</summary>
<Runtime.InteropServices.ProgId("Obraria.HAL.DeviceColection")> _
<ComponentModel.Description("Classe rappresentante una collezione di dispositivi")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class DeviceCollection
    Inherits ObjectModel.Collection(Of Device)

    Public Sub Sort()
        ' Items is a List(Of Device) here because the base collection was built without a list
        ' argument. Sort orders by Address, may reorder equal addresses, and raises no events.
        DirectCast(Me.Items, List(Of Device)).Sort()
    End Sub

	''' <summary>Event raised when an Item is added to the Collection</summary>
	Public Event ItemAdded(ByVal sender As Object, ByVal e As EventArgs)
	''' <summary>Event raised when an Item is removed from the Collection</summary>
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As EventArgs)

	Public Sub New()
		MyBase.New()
	End Sub

    Public Function FindByAddress(ByVal address As Integer) As Device
        For Each d As Device In Me.Items
            ' This returns the first device with the address, or Nothing if there is none.
            If d.Address = address Then Return d
        Next
        Return Nothing
    End Function

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Device)
        MyBase.InsertItem(index, item)
        ' ItemAdded is raised after the insert, for Add as well as Insert.
        RaiseEvent ItemAdded(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        MyBase.RemoveItem(index)
        RaiseEvent ItemRemoved(Me, EventArgs.Empty)
    End Sub


End Class
