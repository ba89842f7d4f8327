''' <summary>
''' The program's last settings, read at start and written on close by LORVITOR's XML
''' serialisation into app.config in the working folder. The initial values serve a first start:
''' an MDA terminal over Ethernet on the loopback address and the local MariaDB database.
''' </summary>
Public Class AppSettings

    Public Property Address As Integer = 1
    Public Property DeviceType As String = GetType(MDA.MDAEthernet).AssemblyQualifiedName
    Public Property Text As String = ""
    Public Property TextIndex As Integer = 0
    Public Property BaudRate As String = "9600"
    Public Property ComPortName As String = "/dev/ttyUSB0"
    Public Property IPAddress As String = "127.0.0.1"
    Public Property PhoneNumber As String = ""
    Public Property ReadTimeOut As Integer = 1000
    Public Property TCPPort As String = "33333"
    Public Property ConnectionString As String = "Server=localhost;Database=obraria;Uid=obraria;Pwd=obraria"

End Class
