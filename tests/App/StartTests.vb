Imports System.IO
Imports System.Net
Imports System.Reflection
Imports LORVITOR.Serialization
Imports Obraria.HAL

' The program's start: ExampleForm as the program shows it, from the folder that holds the drivers.
<Collection("App")>
Public Class StartTests

    Shared Sub New()
        ' The test threads pump no messages: a device's completion must not be posted to the
        ' thread that happened to create the first form.
        WindowsFormsSynchronizationContext.AutoInstall = False
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs the form's handlers in turn, as their buttons would.</summary>
    Private Shared Sub Press(ByVal f As Form, ByVal ParamArray handlers As String())
        For Each handler In handlers
            f.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
        Next
    End Sub

    ''' <summary>Shows the form started from the given settings, closes it and returns the settings it
    ''' saved; app.config is put back.</summary>
    Private Shared Function Run(ByVal settings As Test.AppSettings, ByVal work As Action(Of Form)) As Test.AppSettings
        Dim saved = File.ReadAllText("app.config")
        Try
            Xml(Of Test.AppSettings).WriteXml(settings, "app.config")
            Using f As New Test.ExampleForm, watchdog As New Timer With {.Interval = 20000}
                ' An error dialog of the form is closed after a while: the test fails instead of waiting.
                AddHandler watchdog.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot f).ToList().ForEach(Sub(o) o.Close())
                watchdog.Start()
                f.Show()
                work(f)
                f.Close()
            End Using
            Return Xml(Of Test.AppSettings).ReadXml("app.config")
        Finally
            File.WriteAllText("app.config", saved)
        End Try
    End Function

    <Fact>
    Public Sub FormListsTheDriversAndRoundTripsItsSettings()
        Dim stk = GetType(ST.STK50.STK50Ethernet).AssemblyQualifiedName
        Dim back = Run(New Test.AppSettings With {.Address = 7, .DeviceType = stk, .IPAddress = "127.0.0.2", .ReadTimeOut = 1500},
            Sub(f)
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
            End Sub)
        ' Closing saved them.
        Assert.Equal({"9", stk, "127.0.0.2", "4001", "1500"}, {CStr(back.Address), back.DeviceType, back.IPAddress, back.TCPPort, CStr(back.ReadTimeOut)})
    End Sub

    <Fact>
    Public Sub AnotherEthernetTypeTakesThePortShown()
        Run(New Test.AppSettings With {.DeviceType = GetType(MDA.MDAEthernet).AssemblyQualifiedName},
            Sub(f)
                Find(Of ComboBox)(f, "cmbDeviceType").SelectedValue = GetType(ST.STK50.STK50Ethernet).AssemblyQualifiedName
                Dim dev = CType(f.GetType().GetField("_dev", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Device)
                Assert.Equal(Find(Of MaskedTextBox)(f, "txtEthPort").Text, CStr(DirectCast(dev.Config, ST.STxEthernetConfig).Port))
            End Sub)
    End Sub

    <Fact>
    Public Sub DownloadedStk50RecordsSaveToTheDatabase()
        ' A terminal stand-in of this test's own, so that no other test has read its records.
        Dim listener = Terminal.Program.Listen(New Terminal.STTerminal, New IPEndPoint(IPAddress.Loopback, 0))
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Run(New Test.AppSettings With {.DeviceType = GetType(ST.STK50.STK50Ethernet).AssemblyQualifiedName, .ReadTimeOut = 5000},
            Sub(f)
                ' The port typed in, then the download and save buttons.
                Find(Of MaskedTextBox)(f, "txtEthPort").Text = CStr(port)
                Press(f, "configChanged", "btnSTK50Download_Click", "btnSTK50SaveDownloadedDataToDatabase_Click")
                Assert.EndsWith("3 records salvati", Find(Of TextBox)(f, "txtBuffers").Text)
            End Sub)
        listener.Stop()
    End Sub

    <Fact>
    Public Sub Sta50LevelAndStk50KeyButtonsSendNoOtherCommand()
        Dim term As New Terminal.STTerminal
        Dim listener = Terminal.Program.Listen(term, New IPEndPoint(IPAddress.Loopback, 0))
        Dim port = CStr(CType(listener.LocalEndpoint, IPEndPoint).Port)
        Run(New Test.AppSettings With {.DeviceType = GetType(ST.STA50.STA50Ethernet).AssemblyQualifiedName, .ReadTimeOut = 5000},
            Sub(f)
                Find(Of MaskedTextBox)(f, "txtEthPort").Text = port
                Press(f, "configChanged", "btnSTA50SetLevelTimeSlots_Click")
                ' Level 1 on Monday is 13:00 - 18:59; the protection slots are untouched.
                Assert.Equal(&H3FFC000000L, term.GetUnit(4, 1).Levels(0))
                Assert.All(term.GetUnit(4, 1).Protection, Sub(p) Assert.Equal(0L, p))
                ' The STK50 cannot clear its keys: its unread records stay.
                Find(Of ComboBox)(f, "cmbDeviceType").SelectedValue = GetType(ST.STK50.STK50Ethernet).AssemblyQualifiedName
                Find(Of MaskedTextBox)(f, "txtEthPort").Text = port
                Press(f, "configChanged", "btnSTK50ClearKeys_Click")
                Assert.Equal(0, term.GetUnit(3, 1).ReadPointer)
            End Sub)
        listener.Stop()
    End Sub

End Class
