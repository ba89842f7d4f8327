' Builds the tagged text commands sent to a numbered device and parses the tagged replies it sends
' back. Each MDARequest subclass writes its fields, computes Crc16Ccitt over that inner text, and
' wraps both in a command tag; GetBytes turns the result into ASCII bytes. A reply goes through
' MDAResponse.SetProperties, which picks the ans or exception pattern, checks the CRC, and stores
' the raw contents in PayLoad. Each response subclass calls the base first and then turns PayLoad
' into typed fields. ResponseType on each request names the response class that pairs with it, and
' dates use dd-MM-yy HH:mm:ss in both directions.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Obraria
Imports Obraria.HAL

Public Class GetVersionRequest
    Inherits MDARequest

    ''' <summary>
    ''' Every single-field request builds the same kind of frame. The checksum covers only the inner
    ''' fields, not the command tags.
    ''' </summary>
    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        ' X4 pads the 16-bit checksum to four uppercase hex digits. Address 7 gives
        ' "<GetVersion><addr>7</addr><crc>hhhh</crc></GetVersion>", where hhhh is the CRC of
        ' "<addr>7</addr>".
        Return String.Format("<GetVersion>{0}<crc>{1:X4}</crc></GetVersion>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            ' The reply's value text is kept whole as the version string; GetVersionResponse does
            ' not split it further.
            Return GetType(GetVersionResponse)
        End Get
    End Property

End Class

''' <summary>
''' Base for all replies. SetProperties validates the frame and leaves the unescaped value contents
''' in PayLoad for subclasses to interpret.
''' </summary>
Public MustInherit Class MDAResponse
    Inherits HAL.Response

    '<ans><addr>        123     </addr><value>12.02.133 09:00:16 0123(0034*)</value><crc>D1AD</crc></ans> 
    '<ans><addr>        123     </addr><value>12.02.133 09:00:16 [26]0123(0034*)</value><crc>D1AD</crc></ans>

    '<ans><addr>        123     </addr><value>780,6;469,1;788,7;479,2</value><crc>AE68</crc></ans>
    '<ans><addr>        123     </addr><value>2.09.11 09:11:29 (89*)</value><crc>222E</crc></ans>

    Private Shared _ansRegex As New System.Text.RegularExpressions.Regex("<ans>[\s]*<addr>[\s]*(?<addr>[\d]{1,5})[\s]*</addr>[\s]*<value>(?<contents>(?:.|[\r\n])*)</value>[\s]*<crc>[\s]*(?<crc>[\dA-Fa-f]{1,4})[\s]*</crc>[\s]*</ans>")

    ''' <summary>
    ''' The payload group takes everything between &lt;ans&gt; and &lt;crc&gt;, whitespace and line
    ''' breaks included. The device checksums that exact text. The companion field regex pulls out
    ''' addr, the contents and the crc digits. (?:.|[\r\n])* is used because . alone stops at a line
    ''' break, so multi-line values would fail to match.
    ''' </summary>
    Private Shared _ansCRCRegex As New System.Text.RegularExpressions.Regex("<ans>(?<payload>[\s]*<addr>[\s]*[\d]{1,5}[\s]*</addr>[\s]*<value>(?:.|[\r\n])*</value>[\s]*)<crc>[\s]*[\dA-Fa-f]{1,4}[\s]*</crc>[\s]*</ans>")

    '<exception><addr>123</addr><type>-32</type><msg>WRITE:   100 NOT AUTHORIZED!</msg><crc>220A</crc></exception>

    Private Shared _exceptionRegex As New System.Text.RegularExpressions.Regex("<exception>[\s]*<addr>[\s]*(?<addr>[\d]{1,5})[\s]*</addr>[\s]*(?<contents><type>[\s]*-?[\d]{1,3}[\s]*</type>[\s]*<msg>(?:[\s]|.)*</msg>)[\s]*<crc>[\s]*(?<crc>[\dA-Fa-f]{1,4})[\s]*</crc>[\s]*</exception>")
    ''' <summary>
    ''' In the exception pattern the contents group keeps the raw
    ''' &lt;type&gt;…&lt;/type&gt;&lt;msg&gt;…&lt;/msg&gt; markup, so DeviceExceptionResponse can
    ''' read it again. The payload that is checksummed runs from addr through msg.
    ''' </summary>
    Private Shared _exceptionCRCRegex As New System.Text.RegularExpressions.Regex("<exception>(?<payload>[\s]*<addr>[\s]*[\d]{1,5}[\s]*</addr>[\s]*<type>[\s]*-?[\d]{1,3}[\s]*</type>[\s]*<msg>(?:[\s]|.)*</msg>[\s]*)<crc>[\s]*([\dA-Fa-f]{1,4})[\s]*</crc>[\s]*</exception>")

    ''' <summary>
    ''' Set only by SetProperties, to the contents group of a frame that passed the CRC check.
    ''' </summary>
    Private _payLoad As String
    Public Property PayLoad() As String
        Get
            Return _payLoad
        End Get
        Set(ByVal value As String)
            _payLoad = value
        End Set
    End Property


    ''' <summary>
    ''' The function has three kinds of result. It returns an Internal carrying the contents when
    ''' the frame matches and the CRC agrees. It returns Nothing on a CRC mismatch. It returns an
    ''' ExceptionResponse when the pattern does not match or any conversion throws.
    ''' </summary>
    Private Shared Function Parse(ByVal fieldsRegex As System.Text.RegularExpressions.Regex, ByVal payloadRegex As System.Text.RegularExpressions.Regex, ByVal xmlString As String) As Response
        Dim result As Response = Nothing
        Try
            If fieldsRegex.IsMatch(xmlString) Then

                Dim payload As String = payloadRegex.Match(xmlString).Groups("payload").Value
                ' For "<ans><addr>123</addr><value>true</value><crc>hhhh</crc></ans>", the payload
                ' is "<addr>123</addr><value>true</value>". The computed checksum must equal hhhh
                ' read as hex.
                Dim _crc As UInt16 = Crc16Ccitt.ComputeChecksum(payload)
                Dim crc As UInt16 = Convert.ToUInt16(fieldsRegex.Match(xmlString).Groups("crc").Value, 16)
                ' The address is converted implicitly from text to Short. The pattern allows five
                ' digits, so a value such as 40000 throws here and is caught as an exception
                ' response.
                Dim address As Short = fieldsRegex.Match(xmlString).Groups("addr").Value

                ' A mismatch returns Nothing rather than an exception. The caller then reports it
                ' as text that is not a valid response.
                If crc <> _crc Then
                    Return Nothing
                End If

                result = New Internal(address)
                ' The contents are stored exactly as received, with no unescaping and no trimming.
                CType(result, Internal).xmlString = fieldsRegex.Match(xmlString).Groups("contents").Value

            Else
                result = New HAL.ExceptionResponse(String.Format("'{0}' Formato stringa non riconosciuto", xmlString))
            End If
        Catch ex As Exception
            result = New HAL.ExceptionResponse(ex)
        End Try


        Return result
    End Function


    ''' <summary>
    ''' Picks the pattern pair by closing tag. Text with neither tag yields Nothing.
    ''' </summary>
    Protected Shared Function Parse(ByVal xmlString As String) As HAL.Response
        Dim result As Response = Nothing

        ' </ans> is tested first, so text containing both closing tags is parsed as an answer.
        If xmlString.IndexOf("</ans>") >= 0 Then
            result = Parse(_ansRegex, _ansCRCRegex, xmlString)
        ElseIf xmlString.IndexOf("</exception>") >= 0 Then
            result = Parse(_exceptionRegex, _exceptionCRCRegex, xmlString)
        Else
            result = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' The byte path converts the bytes with Util.GetString and then takes the same route as the
    ''' string overload.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal args() As Byte)
        SetProperties(Util.GetString(args))
    End Sub

    ''' <summary>
    ''' An &lt;exception&gt; frame that passes the CRC comes back as Internal, not as
    ''' ExceptionResponse. It therefore does not throw here; PayLoad just receives its type/msg
    ''' markup. Only a pattern mismatch or a failed conversion throws, using the wrapped exception.
    ''' </summary>
    Public Overridable Overloads Sub SetProperties(ByVal xmlString As String)
        Dim _response As Response = Parse(xmlString)

        If _response IsNot Nothing Then
            If TypeOf (_response) Is Internal Then
                With CType(_response, Internal)
                    Me.PayLoad = .xmlString
                End With
            ElseIf TypeOf (_response) Is HAL.ExceptionResponse Then
                Throw CType(_response, HAL.ExceptionResponse).Exception
            End If
        Else
            ' A Nothing result means no known closing tag or a bad CRC. An empty string gets its
            ' own message.
            If xmlString = "" Then
                Throw New Exception("Ricevuto un testo vuoto")
            Else
                Throw New Exception("Il testo non sembra essere una risposta valida")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Private carrier used only to hand the contents from Parse to SetProperties.
    ''' </summary>
    Private Class Internal
        Inherits HAL.Response

        Public xmlString As String

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class

    Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

End Class

''' <summary>
''' Sends only the address. The device's reply is read as a BoolResponse.
''' </summary>
Public Class ClearAlarmsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<ClearAlarms>{0}<crc>{1:X4}</crc></ClearAlarms>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

End Class

''' <summary>
''' Same single-address frame as the other clear commands, under its own tag.
''' </summary>
Public Class ClearDataRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<ClearData>{0}<crc>{1:X4}</crc></ClearData>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

End Class

Public Class ClearErrorsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<ClearErrors>{0}<crc>{1:X4}</crc></ClearErrors>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' Single-address command whose success flag comes back through BoolResponse.
''' </summary>
Public Class ClearKeysRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<ClearKeys>{0}<crc>{1:X4}</crc></ClearKeys>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' The reply lists alarms as &lt;e time daymask/&gt; elements, which GetAlarmsResponse reads.
''' </summary>
Public Class GetAlarmsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<GetAlarms>{0}<crc>{1:X4}</crc></GetAlarms>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetAlarmsResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' Sends a full alarm list. Each entry carries a time of day and a day mask.
''' </summary>
Public Class SetAlarmsRequest
    Inherits MDARequest

    Private _alarms As List(Of Alarm)

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As New System.Text.StringBuilder()

        xml_fields.Append(vbCrLf)
        xml_fields.Append(String.Format(" <addr>{0}</addr>", Address))
        xml_fields.Append(vbCrLf)

        xml_fields.Append(" <alarms>")
        xml_fields.Append(vbCrLf)

        ' Elements in the shape GetAlarmsResponse reads back; only the time of day is sent.
        For Each al As Alarm In _alarms
            ' HH:mm with the invariant culture gives a 24-hour time, so 7:05 PM is sent as
            ' "19:05". CByte sends the mask as a decimal number and throws if the mask value is
            ' above 255.
            xml_fields.Append(String.Format("  <e time=""{0}"" daymask=""{1}""/>", al.AlarmTime.ToString("HH:mm", CultureInfo.InvariantCulture), CByte(al.DayMask)))
            xml_fields.Append(vbCrLf)
        Next

        xml_fields.Append(" </alarms>")

        ' The CRC covers the CRLFs and leading spaces as well. Both ToString calls return the same
        ' text, so what is checksummed matches what is sent.
        Return String.Format("<SetAlarms>{0}<crc>{1:X4}</crc></SetAlarms>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal alarms As Alarm())
        MyBase.New(address)
        ' The array is copied into a new list, so later changes to the caller's array are not
        ' sent. A Nothing array makes the List constructor throw.
        _alarms = New List(Of Alarm)(alarms)
    End Sub
End Class

''' <summary>
''' Its reply is kept as raw text in GetAllRecordsResponse.EEPROMContent.
''' </summary>
Public Class GetAllRecordsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<GetAllRecords>{0}<crc>{1:X4}</crc></GetAllRecords>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetAllRecordsResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' The count comes back as a number in the value element.
''' </summary>
Public Class GetCountRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<GetCount>{0}<crc>{1:X4}</crc></GetCount>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetCountResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class GetErrorsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<GetErrors>{0}<crc>{1:X4}</crc></GetErrors>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetErrorsResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' The reply holds &lt;e key date op [C]/&gt; elements, which GetRecordsResponse reads.
''' </summary>
Public Class GetRecordsRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As String = String.Format("<addr>{0}</addr>", Address)
        Return String.Format("<GetRecords>{0}<crc>{1:X4}</crc></GetRecords>", xml_fields, Crc16Ccitt.ComputeChecksum(xml_fields))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetRecordsResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

''' <summary>
''' Sends a text for a given index slot. The text is escaped before framing.
''' </summary>
Public Class LoadTextRequest
    Inherits MDARequest

    Public Overrides Function ToXMLString() As String
        Dim strTxt As String
        Dim xml_fields As New System.Text.StringBuilder()


        xml_fields.Append(vbCrLf)
        xml_fields.Append(String.Format(" <addr>{0}</addr>", Address))

        xml_fields.Append(vbCrLf)
        xml_fields.Append(String.Format(" <index>{0}</index>", TextIndex))

        xml_fields.Append(vbCrLf)
        strTxt = Text
        '' in firmware 04/02/2010
        strTxt = strTxt.Replace("\", "\\")
        strTxt = strTxt.Replace("<", "\<")

        xml_fields.Append(String.Format(" <text>{0}</text>", strTxt))
        xml_fields.Append(vbCrLf)

        ' The checksum is computed over the escaped text, which is what the device receives.
        Return String.Format("<LoadText>{0}<crc>{1:X4}</crc></LoadText>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Private _text As String = ""
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Private _textIndex As Integer = 0
    Public Property TextIndex() As Integer
        Get
            Return _textIndex
        End Get
        Set(ByVal value As Integer)
            _textIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves Text empty and TextIndex at 0 until the properties are set.
    ''' </summary>
    Public Sub New(ByVal address As Integer)
        MyBase.new(address)
    End Sub

    Public Sub New(ByVal address As Integer, ByVal textIndex As Integer, ByVal text As String)
        MyBase.new(address)
        _text = text
        _textIndex = textIndex
    End Sub
End Class

Public Class RestoreDefaultRequest
    Inherits MDARequest

    ''' <summary>
    ''' A single address field, built the same way as the string-format requests.
    ''' </summary>
    Public Overrides Function ToXMLString() As String
        Dim xml_fields As New System.Text.StringBuilder()

        xml_fields.Append(String.Format("<addr>{0}</addr>", Address))
        Return String.Format("<RestoreDefault>{0}<crc>{1:X4}</crc></RestoreDefault>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class SetKeysRequest
    Inherits MDARequest

    ''' <summary>
    ''' Created empty by the address-only constructor. Callers fill it through Keys before calling
    ''' ToXMLString.
    ''' </summary>
    Private _keys As List(Of Key)

    ''' <summary>
    ''' Returns the live list, so adding or removing keys changes what the next ToXMLString call
    ''' sends.
    ''' </summary>
    Public ReadOnly Property Keys() As List(Of Key)
        Get
            Return _keys
        End Get
    End Property

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As New System.Text.StringBuilder()

        xml_fields.Append(vbCrLf)
        xml_fields.Append(String.Format(" <addr>{0}</addr>", Address))
        xml_fields.Append(vbCrLf)

        xml_fields.Append(" <keys>")
        xml_fields.Append(vbCrLf)

        For Each kc As Key In _keys

            ' DateTime.MinValue is treated as "no expiry", and the <exp> element is left out.
            If kc.ExpirationDate = DateTime.MinValue Then
                xml_fields.Append(String.Format("  <e><key>{0}</key></e>", kc.KeyCode))
            Else
                ' The expiry uses the same dd-MM-yy HH:mm:ss invariant format that
                ' GetRecordsResponse expects in record dates.
                xml_fields.Append(String.Format("  <e><key>{0}</key><exp>{1}</exp></e>", kc.KeyCode, kc.ExpirationDate.ToString("dd-MM-yy HH:mm:ss", CultureInfo.InvariantCulture)))

            End If
            xml_fields.Append(vbCrLf)

        Next

        xml_fields.Append(" </keys>")

        Return String.Format("<SetKeys>{0}<crc>{1:X4}</crc></SetKeys>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
        _keys = New List(Of Key)
    End Sub

    ''' <summary>
    ''' The given array is copied, as in SetAlarmsRequest.
    ''' </summary>
    Public Sub New(ByVal address As Integer, ByVal keys As Key())
        MyBase.New(address)
        _keys = New List(Of Key)(keys)
    End Sub
End Class

Public Class SetTimeRequest
    Inherits MDARequest

    ''' <summary>
    ''' The time that will be written to the device, fixed when the request is built.
    ''' </summary>
    Private _time As DateTime

    Public Property Time() As DateTime
        Get
            Return _time
        End Get
        Set(ByVal value As DateTime)
            _time = value
        End Set
    End Property

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As New System.Text.StringBuilder()

        xml_fields.Append(String.Format("<addr>{0}</addr>", Address))
        ' Invariant culture keeps the separators as '-' and ':' whatever the machine's locale is.
        xml_fields.Append(String.Format("<time>{0}</time>", _time.ToString("dd-MM-yy HH:mm:ss", CultureInfo.InvariantCulture)))

        Return String.Format("<SetTime>{0}<crc>{1:X4}</crc></SetTime>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    ''' <summary>
    ''' Captures Now when the request is constructed, not when it is sent, so any delay before
    ''' sending makes the device clock lag by that much.
    ''' </summary>
    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
        _time = Now
    End Sub

    Public Sub New(ByVal address As Integer, ByVal time As DateTime)
        MyBase.New(address)
        _time = time
    End Sub
End Class

Public Class SetWorkingDaysRequest
    Inherits MDARequest


    ''' <summary>
    ''' The default is a string made only of '0' characters. The value, whether default or set, is
    ''' sent verbatim with no length check or escaping.
    ''' </summary>
    Private _workingDays As String = "000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000"

    Public Property WorkingDays() As String
        Get
            Return _workingDays
        End Get
        Set(ByVal value As String)
            _workingDays = value
        End Set
    End Property

    Public Overrides Function ToXMLString() As String
        Dim xml_fields As New System.Text.StringBuilder()

        xml_fields.Append(vbCrLf)
        xml_fields.Append(String.Format(" <addr>{0}</addr>", Address))
        xml_fields.Append(vbCrLf)
        ' Unlike LoadText, no escaping is applied, so the value must not contain markup
        ' characters.
        xml_fields.Append(String.Format(" <workingDays>{0}</workingDays>", WorkingDays))
        xml_fields.Append(vbCrLf)

        Return String.Format("<SetWorkingDays>{0}<crc>{1:X4}</crc></SetWorkingDays>", xml_fields.ToString(), Crc16Ccitt.ComputeChecksum(xml_fields.ToString()))
    End Function

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

    Public Sub New(ByVal address As Integer, ByVal workingDays As String)
        MyBase.New(address)
        _workingDays = workingDays
    End Sub

End Class

''' <summary>
''' Common base for all commands. Subclasses supply the full framed text through ToXMLString.
''' </summary>
Public MustInherit Class MDARequest
    Inherits HAL.Request

    Public Sub New(ByVal address As Integer)
        MyBase.New(Address)
    End Sub

    Public MustOverride Function ToXMLString() As String

    Public Overrides Function GetBytes() As Byte()
        ' Encoding.ASCII replaces any character outside 0–127 with '?', so only ASCII text reaches
        ' the device unchanged.
        Return Encoding.ASCII.GetBytes(Me.ToXMLString())
    End Function

End Class


''' <summary>
''' Reads a reply whose value is a boolean word.
''' </summary>
Public Class BoolResponse
    Inherits MDAResponse

    Private _success As Boolean

    Public ReadOnly Property Success() As Boolean
        Get
            Return _success
        End Get
    End Property


    ''' <summary>
    ''' The base call runs first. It throws on bad frames and fills PayLoad, which this method then
    ''' reads.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        If xmlString Is Nothing Then
            Throw New System.NullReferenceException("BoolResponse.SetProperties: xmlString non può essere NULL")
        ElseIf xmlString.ToLower() = "true" Then
            _success = True
        Else
            _success = False
        End If
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class DeviceExceptionResponse
    Inherits MDAResponse

    Private _type As Integer

    Private _message As String

    ''' <summary>
    ''' Reads the type/msg markup that an exception frame leaves in PayLoad. The type may be
    ''' negative and has at most three digits.
    ''' </summary>
    Private Shared _paramsRegex As New Regex("[\s]*<type>[\s]*(?<type>-?[\d]{1,3})[\s]*</type>[\s]*<msg>(?<msg>(?:[\s]|.)*)</msg>[\s]*")

    Public ReadOnly Property Type() As Integer
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property


    ''' <summary>
    ''' If the payload does not contain the type/msg markup, the fields keep their defaults: type -1
    ''' and message Nothing.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        If _paramsRegex.IsMatch(xmlString) Then
            Try

                ' The captured text is converted implicitly to Integer, so "-32" becomes -32.
                _type = _paramsRegex.Match(xmlString).Groups("type").Value
                _message = _paramsRegex.Match(xmlString).Groups("msg").Value
            Catch ex As Exception
                ' If a conversion fails, type falls back to -1 and the message is replaced by the
                ' error text.
                _type = -1
                _message = ex.Message
            End Try
        End If


    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
        ' -1 marks "no type read yet".
        _type = -1
    End Sub

End Class

Public Class GetVersionResponse
    Inherits MDAResponse


    Private _version As String

    Public ReadOnly Property Version() As String
        Get
            Return _version
        End Get
    End Property

    ''' <summary>
    ''' Stores the whole value contents, unparsed.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        _version = PayLoad
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class GetAllRecordsResponse
    Inherits MDAResponse


    Private _EEPROMContent As String

    Public Property EEPROMContent() As String
        Get
            Return _EEPROMContent
        End Get
        Set(ByVal value As String)
            _EEPROMContent = value
        End Set
    End Property

    ''' <summary>
    ''' The value is copied as is; no decoding of the content is done here.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad
        _EEPROMContent = xmlString
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class GetCountResponse
    Inherits MDAResponse

    Private _count As Integer

    Public ReadOnly Property Count() As Integer
        Get
            Return _count
        End Get
    End Property

    ''' <summary>
    ''' The payload must be a number. Text that is not numeric makes the implicit conversion to
    ''' Integer throw.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        If xmlString Is Nothing Then
            Throw New System.NullReferenceException("MDA.GetCountResponse.SetProperties: value non può essere NULL")
        Else
            _count = xmlString
        End If
    End Sub


    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

End Class

Public Class GetErrorsResponse
    Inherits MDAResponse

    Private _errors As Enums.DeviceErrors

    Public ReadOnly Property Errors() As Enums.DeviceErrors
        Get
            Return _errors
        End Get
    End Property

    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        If xmlString Is Nothing Then
            Throw New System.NullReferenceException("MDA.GetErrorsResponse.SetProperties: value non può essere NULL")
        Else
            ' CByte limits the value to 0–255. For example, "5" becomes 5, which is then cast to
            ' the DeviceErrors flags type; "300" throws an overflow.
            _errors = CType(CByte(xmlString), Enums.DeviceErrors)
        End If
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
End Class

Public Class GetAlarmsResponse
    Inherits MDAResponse


    Private _alarms As List(Of Alarm)

    Public ReadOnly Property Alarms() As Alarm()
        Get
            Return _alarms.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Matches each &lt;e time="…" daymask="…"/&gt; element. The time may contain digits, '-', ':'
    ''' and spaces, and the mask is one to three digits.
    ''' </summary>
    Private Shared _elementRegex As New Regex("[\s]*<e[\s]*time=""(?<time>[-: \d]*)""[\s]*daymask=""(?<daymask>[\d]{1,3})""[\s]*/>")

    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        ' An empty payload throws. A valid reply with no alarms must still carry some text, or it
        ' fails here.
        If (xmlString = "") Then
            Throw New System.NullReferenceException("GetRecordsResponse.SetProperties: xmlString non può essere NULL")
        End If

        Dim match As Match = _elementRegex.Match(xmlString)
        ' Cleared first, so calling SetProperties again replaces the list instead of adding to it.
        _alarms.Clear()
        While match.Success
            Dim alarm As Alarm = New Alarm()

            ' TryParse uses the current culture. A time-only value such as "19:05" gets today's
            ' date, and any unparsable text becomes Date.MinValue.
            If Not Date.TryParse(match.Groups("time").Value, alarm.AlarmTime) Then
                alarm.AlarmTime = Date.MinValue
            End If
            ' A mask above 255 makes CByte throw, which ends the whole parse.
            alarm.DayMask = CType(CByte(match.Groups("daymask").Value), Enums.AlarmMask)

            _alarms.Add(alarm)
            match = match.NextMatch()
        End While
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
        _alarms = New List(Of Alarm)
    End Sub

End Class

Public Class GetRecordsResponse
    Inherits MDAResponse


    Private _records As List(Of Record)

    Public ReadOnly Property Records() As Record()
        Get
            Return _records.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Key characters are limited to hex digits and ?;:&lt;&gt;=. The C attribute is optional, and
    ''' if it repeats, its last value is the one kept.
    ''' </summary>
    Private Shared _elementRegex As New Regex("[\s]*<e[\s]*key=""(?<key>[\dA-F?;:<>=]*)""[\s]*date=""(?<date>[-: \d]*)""[\s]*op=""(?<operation>[\d]{1,3})""[\s]*(?:C=""(?<causal>[\d]{1,3})"")*[\s]*/>")

    Public Overrides Sub SetProperties(ByVal xmlString As String)
        MyBase.SetProperties(xmlString)
        xmlString = Me.PayLoad

        If (xmlString = "") Then
            Throw New System.NullReferenceException("GetRecordsResponse.SetProperties: xmlString non può essere NULL")
        End If

        Dim match As Match = _elementRegex.Match(xmlString)
        _records.Clear()
        While match.Success
            Dim rec As Record = New Record()
            ' The key text is stored exactly as captured.
            rec.Key = match.Groups("key").Value
            Try
                ' Only the exact dd-MM-yy HH:mm:ss shape parses. Anything else, including an empty
                ' date attribute, becomes Date.MinValue instead of failing the reply.
                rec.RecordDate = Date.ParseExact(match.Groups("date").Value, "dd-MM-yy HH:mm:ss", CultureInfo.InvariantCulture)
            Catch ex As Exception
                rec.RecordDate = Date.MinValue
            End Try
            ' The op digits are assigned to Operation through an implicit conversion.
            rec.Operation = match.Groups("operation").Value

            ' When there is no C attribute, Causal keeps whatever default Record gives it.
            If match.Groups("causal").Value <> "" Then
                rec.Causal = match.Groups("causal").Value
            End If

            ' Each record is tagged with the address of this response.
            rec.DeviceID = Me.Address
            _records.Add(rec)
            match = match.NextMatch()
        End While
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
        _records = New List(Of Record)
    End Sub
End Class
