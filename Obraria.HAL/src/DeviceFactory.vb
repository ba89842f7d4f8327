Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Classe rappresentante un ObjectFactory per i tipi derivati da Device
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual), ProgId("Obraria.HAL.DeviceFactory"), Description("Classe rappresentante un ObjectFactory per i tipi derivati da Device")> _
Public Class DeviceFactory
  Inherits ObjectFactory(Of Device)

  ''' <summary>
  ''' Costruttore privato: impedisce ad altre classi
  ''' di creare una istanza
  ''' </summary>
  Private Sub New()
  End Sub
End Class
