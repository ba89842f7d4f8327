Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' One attendance record. -1 and DateTime.MinValue mark fields not yet filled.
''' </summary>
<Description("Classe che rappresenta un record dei dispositivi ZKTA"), ClassInterface(ClassInterfaceType.AutoDual)> _
<ProgId("ZKTA.Record")> _
Public Class Record

    Public Property DeviceID As Integer = -1
    ''' <summary>The in/out mode of the punch (see Enums.InOuMode).</summary>
    Public Property Operation As Integer = -1
    Public Property RecordDate As DateTime = DateTime.MinValue
    Public Property EnrollNumber As Integer = -1

End Class
