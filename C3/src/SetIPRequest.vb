Imports System.Net
Imports Obraria.HAL

''' <summary>
''' Writes the panel's IP address, netmask and gateway.
''' </summary>
Public Class SetIPRequest
	Inherits C3Request

       ''' <summary>
       ''' The gateway field stays Nothing when no gateway was given, and Send reads that as "leave
       ''' the gateway out".
       ''' </summary>
       Private _ip, _netmask, _gateway As System.Net.IPAddress

#Region " P: IPAddress "
       Public Property IPAddress() As System.Net.IPAddress
           Get
               Return _ip
           End Get
           Set(ByVal value As System.Net.IPAddress)
               _ip = value
           End Set
       End Property

       Public Property Netmask() As System.Net.IPAddress
           Get
               Return _netmask
           End Get
           Set(ByVal value As System.Net.IPAddress)
               _netmask = value
           End Set
       End Property

       Public Property Gateway() As System.Net.IPAddress
           Get
               Return _gateway
           End Get
           Set(ByVal value As System.Net.IPAddress)
               _gateway = value
           End Set
       End Property

#End Region

       ''' <summary>
       ''' Only a successful write gives this type; a failed one returns a DeviceExceptionResponse
       ''' from Send.
       ''' </summary>
       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(BoolResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal ip As String, Optional ByVal netmask As String = "255.255.255.0", Optional ByVal gateway As String = "")
           MyBase.New(address)
           _ip = System.Net.IPAddress.Parse(ip)
           ' In Visual Basic a Nothing string equals "", so passing Nothing for gateway also
           ' leaves it unset.
           If gateway = "" Then
               _gateway = Nothing
           Else
               _gateway = System.Net.IPAddress.Parse(gateway)
           End If
           _netmask = System.Net.IPAddress.Parse(netmask)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           Dim params As New ParamCollection
           ' All three addresses go to the device in one SetParams call.
           params.Add(Enums.Parameters.IPAddress, _ip)
           params.Add(Enums.Parameters.NetMask, _netmask)
           ' Without a gateway, only the IP address and netmask are sent.
           If _gateway IsNot Nothing Then
               params.Add(Enums.Parameters.GATEIPAddress, _gateway)
           End If

           ' A True result becomes a BoolResponse carrying True; there is no response with False.
           If Plcommpro.SetParams(deviceHandle, params) Then
               Return New BoolResponse(Me.Address, True)
           Else
               ' The last error is read right after the failed write so the code belongs to it.
               Dim errCode As Integer = Plcommpro.PullLastError()
               ' The error code and its description from C3Utils go back to the caller in place of
               ' a thrown exception.
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
