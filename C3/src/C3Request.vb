' Base for requests sent to a C3 panel: subclasses implement Send over a device handle and return
' a C3Response, and DoorId stays 1 unless the two-argument constructor sets it.
Imports Obraria.HAL

Public MustInherit Class C3Request
	Inherits Obraria.HAL.Request

#Region "P: DoorId"
	Public Property DoorId() As Int32 = 1
#End Region

#Region "M: GetBytes"
	Public Overrides Function GetBytes() As Byte()
           Return Nothing
       End Function
#End Region

#Region "M: Send"
       Public MustOverride Function [Send](ByVal deviceHandle As IntPtr) As C3Response
#End Region

#Region "M: .ctor"
       Public Sub New(ByVal address As Integer, ByVal doorId As Integer)
           MyBase.New(address)
           Me.DoorId = doorId
       End Sub

       Public Sub New(ByVal address As Integer)
           MyBase.New(address)
       End Sub
#End Region

   End Class
