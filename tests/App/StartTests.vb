Imports System.IO
Imports System.Windows.Forms
Imports LORVITOR.Serialization
Imports Obraria.HAL

' The program's start: ExampleForm as the program shows it, from the folder that holds the drivers.
<Collection("App")>
Public Class StartTests

    Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub FormListsTheDriversAndRoundTripsItsSettings()
        Dim saved = File.ReadAllText("app.config")
        Try
            Dim stk = GetType(ST.STK50.STK50Ethernet).AssemblyQualifiedName
            Xml(Of Test.AppSettings).WriteXml(New Test.AppSettings With {.Address = 7, .DeviceType = stk, .IPAddress = "127.0.0.2", .ReadTimeOut = 1500}, "app.config")
            Using f As New Test.ExampleForm
                f.Show()
                Assert.StartsWith("Applicazione demo per dispositivi", f.Text)
                ' Every concrete driver of the parts beside the program is listed (with any other found there).
                Dim listed = CType(Find(Of ComboBox)(f, "cmbDeviceType").DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Value")))
                Dim drivers = {GetType(ST.STDevice), GetType(MDA.MDABase), GetType(ZKTA.ZKTABase), GetType(C3.C3Base)}.
                    SelectMany(Function(t) t.Assembly.GetTypes()).Where(Function(t) t.IsSubclassOf(GetType(Device)) AndAlso Not t.IsAbstract)
                Assert.Superset(New HashSet(Of String)(drivers.Select(Function(t) t.AssemblyQualifiedName)), New HashSet(Of String)(listed))
                ' The last settings come back, and the chosen device type shows its tab.
                Assert.Equal(stk, Find(Of ComboBox)(f, "cmbDeviceType").SelectedValue)
                Assert.Equal(7D, Find(Of NumericUpDown)(f, "nudNetworkAddress").Value)
                Assert.Equal("127.0.0.2", Find(Of TextBox)(f, "txtEthIP").Text)
                Assert.Equal("1500", Find(Of TextBox)(f, "txtReadTimeOut").Text)
                Assert.Equal({"tpgSettings", "tpgSTK50"}, Find(Of TabControl)(f, "tbcMain").TabPages.Cast(Of TabPage).Select(Function(p) p.Name).OrderBy(Function(n) n))
                Assert.True(Find(Of GroupBox)(f, "grpEthernet").Enabled)
                Assert.False(Find(Of GroupBox)(f, "grpSerial").Enabled)
                Find(Of NumericUpDown)(f, "nudNetworkAddress").Value = 9
                f.Close()
            End Using
            ' Closing saves them.
            Dim back = Xml(Of Test.AppSettings).ReadXml("app.config")
            Assert.Equal(9, back.Address)
            Assert.Equal(stk, back.DeviceType)
            Assert.Equal("127.0.0.2", back.IPAddress)
            Assert.Equal("4001", back.TCPPort)
            Assert.Equal(1500, back.ReadTimeOut)
        Finally
            File.WriteAllText("app.config", saved)
        End Try
    End Sub

End Class
