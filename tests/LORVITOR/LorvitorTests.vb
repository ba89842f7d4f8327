Imports System.IO
Imports System.Xml
Imports LORVITOR.Collections.Generic
Imports LORVITOR.UI

Public Class LorvitorTests

    ''' <summary>
    ''' Plain public properties, which Xml(Of T) writes and reads back without help from the type.
    ''' </summary>
    Public Class PlainSettings
        Public Property Name As String
        Public Property Port As Integer
    End Class

    ''' <summary>
    ''' Writes itself as a "Node" element with a port attribute, and LoadFromXml reads the same
    ''' attribute back, so Port survives the file round trip.
    ''' </summary>
    Public Class NodeSettings
        Implements LORVITOR.Serialization.IXmlSerializable
        Public Port As Integer

        Public Function SaveToXml(ByVal parent As XmlNode) As XmlNode Implements LORVITOR.Serialization.IXmlSerializable.SaveToXml
            Dim node As XmlElement = parent.OwnerDocument.CreateElement("Node")
            node.SetAttribute("port", Port.ToString())
            ' Returns the appended node, the one LoadFromXml receives again.
            Return parent.AppendChild(node)
        End Function

        Public Function LoadFromXml(ByVal node As XmlNode) As Boolean Implements LORVITOR.Serialization.IXmlSerializable.LoadFromXml
            Port = CInt(node.Attributes("port").Value)
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The named collections below find instances by Name regardless of case.
    ''' </summary>
    Public Class Named
        Implements INamedObject
        Public Property Name As String Implements INamedObject.Name
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>Gives the tests the key presses a user types.</summary>
    Private Class KeyNumeric
        Inherits TextBoxNumeric
        ''' <summary>
        ''' Calls the protected OnKeyPress as a typed key would. The result is True when the control
        ''' leaves the key unhandled, that is, accepts it. The text itself does not change.
        ''' </summary>
        Public Function Press(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    Private Class KeyText
        Inherits LORVITOR.UI.TextBox
        Public Function Press(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    Private Shared Function TempFile() As String
        ' Each call gives a file in a new folder named by a GUID, so tests never share files; the
        ' folder is not created here.
        Return Path.Combine(Path.GetTempPath(), "lv-" & Guid.NewGuid().ToString("N"), "settings.xml")
    End Function

    <Fact>
    Public Sub SettingsRoundTripThroughXml()
        Dim file = TempFile()
        LORVITOR.Serialization.Xml(Of PlainSettings).WriteXml(New PlainSettings With {.Name = "db", .Port = 3306}, file)
        Dim plain = LORVITOR.Serialization.Xml(Of PlainSettings).ReadXml(file)
        Assert.Equal("db", plain.Name)
        Assert.Equal(3306, plain.Port)

        file = TempFile()
        LORVITOR.Serialization.Xml(Of NodeSettings).WriteXml(New NodeSettings With {.Port = 4370}, file)
        Assert.Equal(4370, LORVITOR.Serialization.Xml(Of NodeSettings).ReadXml(file).Port)

        ' A missing file gives a new instance.
        Assert.Equal(0, LORVITOR.Serialization.Xml(Of PlainSettings).ReadXml(TempFile()).Port)
    End Sub

    <Fact>
    Public Sub ComboboxBindEnumerationListsDescriptions()
        ' A ComboBox with no parent form has no BindingContext, and without one its data binding
        ' fills no items.
        Dim combo As New ComboBox With {.BindingContext = New BindingContext()}
        ' With True, item texts come from the members' descriptions; item 2 shows its description,
        ' while its value is 1, not its index.
        LORVITOR.Utils.ComboboxBindEnumeration(combo, GetType(LORVITOR.EventScheduler.ScheduleType), True)
        Assert.Equal(4, combo.Items.Count)
        Assert.Equal("Ad intervalli regolari", combo.GetItemText(combo.Items(2)))
        combo.SelectedIndex = 2
        Assert.Equal(1, CInt(combo.SelectedValue))

        ' Without a description the member name is shown.
        LORVITOR.Utils.ComboboxBindEnumeration(combo, GetType(DayOfWeek), False)
        Assert.Equal("Sunday", combo.GetItemText(combo.Items(0)))
    End Sub

    <Fact>
    Public Sub PluginManagerFindsAndCreatesPlugins()
        Dim dir = Path.GetDirectoryName(TempFile())
        Directory.CreateDirectory(dir)
        ' The folder holds a copy of this test assembly and a file with a .dll name that is not an
        ' assembly; GetPlugins must skip the broken file and find only TestPlugin.
        File.Copy(GetType(TestPlugin).Assembly.Location, Path.Combine(dir, "Tests.dll"))
        File.WriteAllText(Path.Combine(dir, "broken.dll"), "not an assembly")
        Dim manager As New LORVITOR.Plugin.PluginManager()
        manager.AddPath(dir)

        Dim found = manager.GetPlugins()
        Assert.Single(found)
        Assert.Equal("TestPlugin", found(0).Type.Name)
        Assert.Equal("test", found(0).CreateInstance().Name)
    End Sub

    <Fact>
    Public Sub NamedCollectionsFindReplaceRemoveByName()
        Dim collection As New NamedCollection(Of Named)()
        Dim added As Named = Nothing
        ' ItemAdded gives the added item, which also fires when an item is replaced by name.
        AddHandler collection.ItemAdded, Sub(s, e) added = e.Item
        collection.Add(New Named("Alfa"))
        collection.Add(New Named("Beta"))
        Assert.Equal(1, collection.IndexOf("BETA"))
        Dim replacement As New Named("beta")
        ' Assigning by name replaces the item in place, at index 1.
        collection("Beta") = replacement
        Assert.Same(replacement, collection(1))
        Assert.Same(replacement, added)
        collection.Remove(collection("alfa"))
        Assert.False(collection.Contains("Alfa"))

        Dim list As New NamedList(Of Named)({New Named("Alfa"), New Named("Beta")})
        ' NamedList finds "beta" as "Beta" and replaces it the same way; FindByName gives Nothing
        ' once "Alfa" is removed.
        list("beta") = replacement
        Assert.Same(replacement, list(1))
        list.RemoveAt(list.IndexOf("ALFA"))
        Assert.Same(replacement, list.FindByName("Beta"))
        Assert.Null(list.FindByName("Alfa"))
    End Sub

    <Fact>
    Public Sub SerializableHashtableWritesAndReadsXml()
        Dim table As New SerializableHashtable(Of String, Integer)()
        table.Add("a", 1)
        table.Add("b", 2)
        ' The standard XmlSerializer handles this table through its own XML reading and writing;
        ' both keys must come back with their values.
        Dim serializer As New Xml.Serialization.XmlSerializer(table.GetType())
        Dim writer As New StringWriter()
        serializer.Serialize(writer, table)
        Dim back = DirectCast(serializer.Deserialize(New StringReader(writer.ToString())), SerializableHashtable(Of String, Integer))
        Assert.Equal(2, back.Count)
        Assert.Equal(2, back("b"))
    End Sub

    <Fact>
    Public Sub TextBoxesAcceptAndRejectKeysByModeAndRange()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Invariant culture makes "." the decimal separator for the key checks below; the previous
        ' culture is restored in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Dim numeric As New KeyNumeric With {.RangeLimit = TextBoxNumeric.RangeLimits.Byte}
            numeric.Text = "25"
            numeric.SelectionStart = 2
            ' Press does not insert the key, so the text stays "25": a "5" would make 255, within
            ' the Byte range, while a "6" would make 256, which is refused.
            Assert.True(numeric.Press("5"c))
            Assert.False(numeric.Press("6"c))
            numeric.SelectAll()
            ' With all text selected, "6" replaces it rather than extending it, so it is accepted.
            Assert.True(numeric.Press("6"c))
            ' With no decimal places set, "." is refused here; once DecimalPlaces is 2, it is
            ' accepted.
            Assert.False(numeric.Press("."c))
            Assert.False(numeric.Press("a"c))
            Assert.True(numeric.Press(ControlChars.Back))
            numeric.DecimalPlaces = 2
            numeric.IncludeDecimalZero = True
            Assert.True(numeric.Press("."c))
            numeric.Value = 12.5D
            ' IncludeDecimalZero pads 12.5 to both decimal places.
            Assert.Equal("12.50", numeric.Text)
            Assert.Throws(Of InvalidCastException)(Sub() numeric.Text = "abc")

            Dim text As New KeyText()
            ' With no range set, letters are accepted.
            Assert.True(text.Press("a"c))
            text.RangeLimit = LORVITOR.UI.TextBox.RangeLimits.Short
            text.Text = "-3276"
            text.SelectionStart = 5
            ' Short reaches down to -32768, so "8" after "-3276" fits; the text stays "-3276", so
            ' "9" means -32769 and is refused.
            Assert.True(text.Press("8"c))
            Assert.False(text.Press("9"c))
            Assert.False(text.Press("a"c))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class

''' <summary>What PluginManagerFindsAndCreatesPlugins finds: a public top-level IPlugin type.</summary>
Public Class TestPlugin
    Implements LORVITOR.Plugin.IPlugin
    ''' <summary>
    ''' The test reads only Name from the created instance; every other member is left empty.
    ''' </summary>
    Public ReadOnly Property Name As String = "test" Implements LORVITOR.Plugin.IPlugin.Name
    Public ReadOnly Property Author As String Implements LORVITOR.Plugin.IPlugin.Author
    Public ReadOnly Property Version As String Implements LORVITOR.Plugin.IPlugin.Version
    Public ReadOnly Property Description As String Implements LORVITOR.Plugin.IPlugin.Description
    Public Property Host As LORVITOR.Plugin.IPluginHost Implements LORVITOR.Plugin.IPlugin.Host
    Public Sub Initialize() Implements LORVITOR.Plugin.IPlugin.Initialize
    End Sub
    Public Sub Dispose() Implements LORVITOR.Plugin.IPlugin.Dispose
    End Sub
    Public Sub Configure(ParamArray params() As Object) Implements LORVITOR.Plugin.IPlugin.Configure
    End Sub
End Class
