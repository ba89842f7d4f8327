' Numeric text box. Keystrokes are filtered so that only a sign, one decimal separator and digits
' that keep the value inside the chosen RangeLimits get through, and the text is reformatted with
' FormatText from the Utils module. On focus the text is rewritten in a plain editing form and
' selected. On Validating, text that is no longer numeric is undone. On Validated, the text is
' rewritten in display form with thousands separators and trailing zeros as configured. The three
' formatting fields are read by the Text setter and by the focus and validation handlers, so a
' changed setting takes effect at the next of these. Value converts Text to Decimal and gives 0
' for empty or non-numeric text.
Imports System.Globalization

Namespace UI
    <ToolboxBitmap(GetType(System.Windows.Forms.TextBox))> _
    Public Class TextBoxNumeric
        Inherits TextBoxBase

        Public Const MessageInvalidTextDefault As String = "Valore non valido."
        Public Const DecimalPlacesDefault As Integer = 0
        Public Const ThousandsSeparatorDefault As Boolean = False
        Public Const IncludeDecimalZeroDefault As Boolean = False
        ''' <summary>
        ''' Applied by the constructor so numbers line up on the right.
        ''' </summary>
        Friend Const TextAlignDefault As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Right
        ''' <summary>
        ''' Starting text set by the constructor and also the designer default for Text, so a box
        ''' still showing "0" isn't persisted.
        ''' </summary>
        Private Const _TextDefault As String = "0"

#Region " Proprietà "

        ''' <summary>
        ''' Starts at 0, matching DecimalPlacesDefault, so a new box accepts only whole numbers:
        ''' VerifyKeyPress rejects a decimal separator while this is 0.
        ''' </summary>
        Private _decimalPlaces As Integer
        Private _thousandsSeparator As Boolean
        Private _includeDecimalZero As Boolean

        ''' <summary>Gets or sets the number of decimal places to display.</summary>
        <System.ComponentModel.Category("LORVITOR"), _
        System.ComponentModel.DefaultValue(TextBoxNumeric.DecimalPlacesDefault), _
        System.ComponentModel.Description("Numero cifre decimali.")> _
        Public Property DecimalPlaces() As Integer
            Get
                Return Me._decimalPlaces
            End Get
            Set(ByVal value As Integer)
                ' Negative values are ignored and the previous count is kept, so setting -1 after
                ' 2 leaves 2. The current text isn't reformatted here.
                If value >= 0 Then
                    Me._decimalPlaces = value
                End If
            End Set
        End Property

        ''' <summary>Gets or sets a value indicating whether to use a thousands separator in a numeric value.</summary>
        ''' <remarks>The user's regional settings determine the thousands separator.</remarks>
        <System.ComponentModel.Description("Visualizzazione separatore migliaia."), _
        System.ComponentModel.DefaultValue(TextBoxNumeric.ThousandsSeparatorDefault), _
        System.ComponentModel.Category("LORVITOR")> _
        Public Property ThousandsSeparator() As Boolean
            Get
                Return Me._thousandsSeparator
            End Get
            Set(ByVal value As Boolean)
                ' Used only for the display form (the Text setter and OnValidated). While the box
                ' has focus, the text is shown without separators.
                Me._thousandsSeparator = value
            End Set
        End Property

        ''' <summary>Gets or sets a value indicating whether to display trailing decimal zeros.</summary>
        <System.ComponentModel.DefaultValue(TextBoxNumeric.IncludeDecimalZeroDefault), _
         System.ComponentModel.Description("Visualizzazione zeri decimali."), _
         System.ComponentModel.Category("LORVITOR")> _
        Public Property IncludeDecimalZero() As Boolean
            Get
                Return Me._includeDecimalZero
            End Get
            Set(ByVal value As Boolean)
                ' With DecimalPlaces 2, the value 1.5 is shown as "1.50" when this is true and as
                ' "1.5" when it is false.
                Me._includeDecimalZero = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Integer, and ShouldSerializeRangeLimit uses the same default to decide
        ''' whether the designer persists it.
        ''' </summary>
        Private _RangeLimits As RangeLimits = RangeLimits.Integer
        ''' <summary>Limiti di valore.</summary>
        <System.ComponentModel.Description("Range valori ammessi."), _
        System.ComponentModel.Category("LORVITOR")> _
        Public Property RangeLimit() As RangeLimits
            Get
                Return Me._RangeLimits
            End Get
            Set(ByVal value As RangeLimits)
                Me._RangeLimits = value
            End Set
        End Property

        <ComponentModel.DefaultValue(_TextDefault)> _
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' Empty text is kept as it is. Non-numeric text becomes "0" in the designer and
                ' raises InvalidCastException at runtime. Numeric text is stored in display form:
                ' for example, "1234.5" with 2 places, separators and zeros gives "1,234.50" in a
                ' culture that uses comma and period.
                If value <> String.Empty Then
                    If Not IsNumeric(value) Then
                        If Me.DesignMode Then
                            MyBase.Text = "0"
                        Else
                            Throw New InvalidCastException()
                        End If
                    Else
                        ' Assigning MyBase.Text stores the formatted string without running this
                        ' setter again.
                        MyBase.Text = FormatText(value, _decimalPlaces, _thousandsSeparator, _includeDecimalZero)
                    End If
                Else
                    MyBase.Text = String.Empty
                End If
            End Set
        End Property

        Private _performValidating As Boolean = False

#End Region

        ''' <summary>Inizializza nuova istanza.</summary>
        Public Sub New()
            MyBase.New()
            ' Set through MyBase so the initial "0" is stored as it is, without formatting.
            MyBase.Text = _TextDefault
            MyBase.TextAlign = TextAlignDefault
        End Sub

        ''' <summary>Identifica il valore numerico associato al controllo.</summary>
        <System.ComponentModel.Description("Valore numerico."), _
          System.ComponentModel.Category("LORVITOR")> _
          Public Property Value() As Decimal
            Get
                ' Empty or non-numeric text yields 0, so Value can't tell an empty box from zero.
                Return StringToDecimal(Me.Text)
            End Get
            Set(ByVal value As Decimal)
                ' Goes through the Text setter, so the number is formatted. ToString uses the
                ' current culture, which is also the culture IsNumeric uses in the setter.
                Me.Text = value.ToString
            End Set
        End Property

        ''' <summary>Viene superata la pressione di un tasto da textbox.</summary>
        ''' <param name="e"><see cref="KeyPressEventArgs"/>.</param>
        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            ' The base class runs first and raises KeyPress for handlers. VerifyKeyPress then may
            ' set Handled, which drops the key and beeps.
            MyBase.OnKeyPress(e)
            VerifyKeyPress(Me, Me._decimalPlaces, Me._RangeLimits, e)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            ' Read-only boxes keep their display form. Others are rewritten for editing without
            ' separators or zero padding: for example, "1,234.50" becomes "1234.5" with 2 decimal
            ' places.
            If Me.Text <> String.Empty AndAlso Not Me.ReadOnly Then
                ' Modified is saved and restored so this programmatic rewrite doesn't alter the
                ' flag that tracks user edits.
                Dim wasModified As Boolean = Me.Modified
                MyBase.Text = FormatText(Me.Text, Me._decimalPlaces, False, False)
                Me.Modified = wasModified
            End If
            ' Selecting again after the rewrite keeps the whole value selected, so typing replaces
            ' it.
            Me.SelectAll()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            ' Text that stopped being numeric, for instance a lone "-", is reverted with Undo. The
            ' undo buffer is then cleared so a later undo can't bring the invalid text back.
            If Me.Text <> String.Empty AndAlso Not IsNumeric(Me.Text) Then
                Me.Undo()
                Me.ClearUndo()
            End If
            ' The base class decides whether Validating is raised, based on its modified and
            ' forced-validation flags.
            MyBase.OnValidating(e)
        End Sub

        Protected Overrides Sub OnValidated(ByVal e As EventArgs)
            MyBase.OnValidated(e)
            ' Validated follows only a validation that wasn't cancelled, and the text is then put
            ' in display form. For example, "1234.567" with 2 places and no zeros becomes
            ' "1234.57".
            If Me.Text <> String.Empty Then
                ' Modified is preserved here in the same way as in OnGotFocus.
                Dim wasModified As Boolean = Me.Modified
                MyBase.Text = FormatText(Me.Text, Me._decimalPlaces, Me._thousandsSeparator, Me._includeDecimalZero)
                Me.Modified = wasModified
            End If
        End Sub

        ''' <summary>
        ''' Text that does not parse as a Decimal in the current culture is not over range;
        ''' overflow is caught and reported as over range.
        ''' </summary>
        Public Shared Function IsOverRange(ByVal text As String, ByVal rangeLimit As RangeLimits) As Boolean
            Dim number As Decimal
            Dim e As OverflowException
            ' None turns range checks off entirely, so only the character filtering in
            ' VerifyKeyPress applies.
            If rangeLimit = RangeLimits.None Then
                IsOverRange = False
            Else
                Try
                    ' Parsed with the current culture's separators.
                    number = Decimal.Parse(text)
                Catch ex As OverflowException
                    e = ex
                    IsOverRange = True
                    Return IsOverRange
                Catch ex As FormatException
                    IsOverRange = False
                    Return IsOverRange
                End Try
                ' The bounds of the chosen type are compared as Decimal. A Decimal limit, and any
                ' other unlisted value, falls to Case Else, so only a parse overflow above can
                ' report it as over range.
                Select Case rangeLimit
                    Case RangeLimits.Byte
                        ' For example, "256" gives 256 > 255, which is over range, and "-1" is
                        ' below 0, which is also over range.
                        IsOverRange = ((number > Byte.MaxValue) OrElse (number < Byte.MinValue))
                    Case RangeLimits.Double
                        ' Any parsed Decimal lies well inside the bounds of Double and Single, so
                        ' for these two limits only a parse overflow reports over range.
                        IsOverRange = ((System.Convert.ToDouble(number) > Double.MaxValue) OrElse (System.Convert.ToDouble(number) < Double.MinValue))
                    Case RangeLimits.Integer
                        IsOverRange = ((number > Int32.MaxValue) OrElse (number < Int32.MinValue))
                    Case RangeLimits.Long
                        IsOverRange = ((number > Int64.MaxValue) OrElse (number < Int64.MinValue))
                    Case RangeLimits.SByte
                        IsOverRange = ((number > SByte.MaxValue) OrElse (number < SByte.MinValue))
                    Case RangeLimits.Short
                        IsOverRange = ((number > Int16.MaxValue) OrElse (number < Int16.MinValue))
                    Case RangeLimits.Single
                        IsOverRange = ((System.Convert.ToSingle(number) > Single.MaxValue) OrElse (System.Convert.ToSingle(number) < Single.MinValue))
                    Case RangeLimits.UInteger
                        ' For unsigned limits any negative value is over range, so after a leading
                        ' "-" every digit is rejected (for example, "-5").
                        IsOverRange = ((number > UInt32.MaxValue) OrElse (number < UInt32.MinValue))
                    Case RangeLimits.ULong
                        IsOverRange = ((number > UInt64.MaxValue) OrElse (number < UInt64.MinValue))
                    Case RangeLimits.UShort
                        IsOverRange = ((number > UInt16.MaxValue) OrElse (number < UInt16.MinValue))
                    Case Else
                        IsOverRange = False
                End Select
            End If
        End Function

        ''' <summary>
        ''' Selects which numeric type's bounds IsOverRange enforces while typing.
        ''' </summary>
        Public Enum RangeLimits
            None
            [SByte]
            [Short]
            [Integer]
            [Long]
            [Byte]
            [UShort]
            [UInteger]
            [ULong]
            [Single]
            [Double]
            [Decimal]
        End Enum

        ''' <summary>
        ''' Designer serialization hook: Value is written only when nonzero, so empty text and "0"
        ''' are not persisted.
        ''' </summary>
        Private Function ShouldSerializeValue() As Boolean
            Return (Not Me.Value = 0)
        End Function

        Private Function ShouldSerializeRangeLimit() As Boolean
            Return (Me.RangeLimit <> RangeLimits.Integer)
        End Function


        ''' <summary>
        ''' CDec uses the current culture and accepts its thousands separators, so display text such
        ''' as "1,234.50" converts to 1234.5.
        ''' </summary>
        Private Function StringToDecimal(ByVal value As String) As Decimal
            If (value = String.Empty OrElse Not IsNumeric(value)) Then
                StringToDecimal = 0
            Else
                StringToDecimal = CDec(value)
            End If
        End Function

        Private Sub VerifyKeyPress(ByVal textBox As System.Windows.Forms.TextBox, ByVal decimalPlaces As Integer, ByVal rangeLimit As TextBoxNumeric.RangeLimits, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            ' A "-" anywhere but in the first position blocks every key except Backspace until it
            ' is removed.
            If ((e.KeyChar <> ControlChars.Back) AndAlso (textBox.Text.IndexOf("-"c) <> -1) AndAlso (Not textBox.Text.StartsWith("-"))) Then
                e.Handled = True
                Beep()
                Return
            End If
            ' A typed period is treated as a request for the decimal separator, whatever separator
            ' the culture uses.
            If (CStr(e.KeyChar) = ".") Then
                ' With no decimal places, no separator is allowed at all.
                If (decimalPlaces = 0) Then
                    e.Handled = True
                    Beep()
                    Return
                End If
                ' Only one separator is allowed.
                If (textBox.Text.IndexOf(NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, 0) <> -1) Then
                    e.Handled = True
                    Beep()
                    Return
                End If
                ' Where the separator isn't a period (for example, a comma), the period is dropped
                ' and the culture's separator is sent instead, which comes back through
                ' OnKeyPress. A "0" is sent first when the text isn't yet a number, so empty text
                ' becomes "0,".
                If ("." <> NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) Then
                    e.Handled = True
                    If (Not IsNumeric(textBox.Text)) Then
                        SendKeys.Send("0")
                    End If
                    SendKeys.Send(NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                ' When the separator is a period, Handled stays false and the key is accepted.
                Return
            End If
            ' The minus sign and a directly typed culture separator may each appear only once, and
            ' the separator also needs DecimalPlaces above 0. The minus sign is accepted even for
            ' unsigned limits, where IsOverRange then rejects the digits after it.
            If ((CStr(e.KeyChar) = "-") OrElse (CStr(e.KeyChar) = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)) Then
                If (textBox.Text.IndexOf(e.KeyChar, 0) <> -1) OrElse ((decimalPlaces = 0) AndAlso (CStr(e.KeyChar) = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)) Then
                    e.Handled = True
                    Beep()
                    Return
                End If
            Else
                ' Backspace passes unchecked. The number of digits after the separator isn't
                ' limited here; FormatText rounds them on validation.
                If ((Char.IsDigit(e.KeyChar)) OrElse (e.KeyChar = ControlChars.Back)) Then
                    If (Char.IsDigit(e.KeyChar)) Then
                        ' The candidate is the current text with the selection replaced by the
                        ' digit at the caret; e.g. "25" plus "6" at the end exceeds Byte and is
                        ' rejected.
                        If (TextBoxNumeric.IsOverRange(textBox.Text.Remove(textBox.SelectionStart, textBox.SelectionLength).Insert(textBox.SelectionStart, e.KeyChar.ToString()), rangeLimit)) Then
                            e.Handled = True
                            Beep()
                        End If
                    End If
                    Return
                End If
                ' Any other character, such as a letter or a space, is dropped with a beep.
                e.Handled = True
                Beep()
            End If
        End Sub

    End Class
End Namespace
