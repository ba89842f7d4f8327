' Plain data holder for one device record, exposed to COM. The integer fields start at -1, the
' date at DateTime.MinValue, the key empty and DoorId at 1.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<Description("Classe che rappresenta un record dei dispositivi C3"), ClassInterface(ClassInterfaceType.AutoDual)>  _
<ProgId("C3.Record")> _
Public Class Record

    Public Property Key As String = ""
    Public Property RecordDate As DateTime = DateTime.MinValue
    Public Property Operation As Integer = -1
    Public Property EventType As Integer = -1
    Public Property DeviceId As Integer = -1
    Public Property DoorId As Integer = 1

End Class
