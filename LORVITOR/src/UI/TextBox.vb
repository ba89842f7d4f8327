' Turns the base text box into an optional numeric field whose accepted range comes from
' RangeLimits, and leaves it as plain text under None. OnKeyPress filters each key through
' VerifyKeyPress, which asks IsOverRange about the text the key would produce. On focus the number
' is shown in a bare editing form. Validation rolls back non-numeric text and then applies the
' display format. Every reformat goes through Utils.FormatText with the three formatting fields.
Option Strict On
Option Explicit On 
Imports System.ComponentModel

Namespace UI
<ToolboxBitmap(GetType(System.Windows.Forms.TextBox))> _
Public Class TextBox
    Inherits TextBoxBase

    ''' <summary>
    ''' Picks the numeric type whose bounds limit the value; None turns off all filtering and
    ''' formatting.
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

    Public Const MessageInvalidTextDefault As String = "Valore non valido."
    Public Const IncludeDecimalZeroDefault As Boolean = False
    Public Const ThousandsSeparatorDefault As Boolean = False
    Public Const DecimalPlacesDefault As Integer = 0


    Private _DecimalPlaces As Integer = DecimalPlacesDefault
    Private _ThousandsSeparator As Boolean = ThousandsSeparatorDefault
    Private _IncludeDecimalZero As Boolean = IncludeDecimalZeroDefault
    Private _RangeLimits As RangeLimits = RangeLimits.None

    <Category("Obraria"), _
Description("Numero cifre decimali."), _
DefaultValue(DecimalPlacesDefault)> Public Property DecimalPlaces() As Integer
        Get
            Return _DecimalPlaces
        End Get
        Set(ByVal newValue As Integer)
            ' Negative values are ignored and the previous setting stays.
            If newValue >= 0 Then
                _DecimalPlaces = newValue
            End If
        End Set
    End Property

    <Description("Visualizzazione separatore migliaia."), _
    Category("Obraria"), _
    DefaultValue(ThousandsSeparatorDefault)> _
    Public Property ThousandsSeparator() As Boolean
        Get
            Return _ThousandsSeparator
        End Get
        Set(ByVal newValue As Boolean)
            _ThousandsSeparator = newValue
        End Set
    End Property

    <Category("Obraria"), _
    [DefaultValue](IncludeDecimalZeroDefault), _
    Description("Visualizzazione zeri decimali.")> _
    Public Property IncludeDecimalZero() As Boolean
        Get
            Return _IncludeDecimalZero
        End Get
        Set(ByVal newValue As Boolean)
            _IncludeDecimalZero = newValue
        End Set
    End Property

    <Description("Limite range valori ammessi. (None si comporta come un textbox normale)"), _
    Category("Obraria")> _
    Public Property RangeLimit() As RangeLimits
        Get
            Return _RangeLimits
        End Get
        Set(ByVal newValue As RangeLimits)

            _RangeLimits = newValue
            If _RangeLimits = RangeLimits.None Then
                TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Else
                TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            End If
        End Set
    End Property

    Public Sub New()
        ' Goes through the property rather than the field so TextAlign is set to Left at
        ' construction.
        RangeLimit = RangeLimits.None
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VerifyKeyPress(Me, _DecimalPlaces, _RangeLimits, e)
    End Sub


    Private Sub VerifyKeyPress(ByVal box As TextBox, ByVal places As Integer, ByVal limit As TextBox.RangeLimits, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Each branch that sets e.Handled to True swallows the key; under None every key passes.
        If box.RangeLimit <> LORVITOR.UI.TextBox.RangeLimits.None Then

            ' Once a minus sign sits anywhere but at the start, every key except Backspace is
            ' refused until it is removed.
            If e.KeyChar <> ChrW(System.Windows.Forms.Keys.Back) AndAlso box.Text.IndexOf("-"c) <> -1 AndAlso Not box.Text.StartsWith("-") Then
                e.Handled = True

            ElseIf e.KeyChar = "." Then

                ' A '.' is refused when no decimals are allowed or the culture separator is
                ' already present; where that separator differs, the '.' is swallowed and replaced
                ' by sent keys, e.g. with ',' and empty text it sends '0' then ',', giving '0,'.
                If places = 0 Then
                    e.Handled = True

                ElseIf box.Text.IndexOf(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, 0) <> -1 Then
                    e.Handled = True

                ElseIf Not (System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "."c) Then
                    e.Handled = True
                    If Not IsNumeric(box.Text) Then
                        System.Windows.Forms.SendKeys.Send("0")
                    End If
                    System.Windows.Forms.SendKeys.Send(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

            ElseIf e.KeyChar = "-" OrElse e.KeyChar = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator Then

                ' A minus or the culture separator is refused if already present, the separator
                ' also when DecimalPlaces is 0; the minus is not tied to any position.
                If box.Text.IndexOf(e.KeyChar) <> -1 OrElse (places = 0 AndAlso e.KeyChar <> "-"c) Then
                    e.Handled = True
                End If

            ElseIf Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ChrW(System.Windows.Forms.Keys.Back) Then
                e.Handled = True

            ElseIf Char.IsDigit(e.KeyChar) AndAlso IsOverRange(box.Text.Remove(box.SelectionStart, box.SelectionLength).Insert(box.SelectionStart, e.KeyChar.ToString()), limit) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when input, parsed as Decimal in the current culture, falls outside the bounds
    ''' of the type named by limit.
    ''' </summary>
    Protected Overloads Shared Function IsOverRange(ByVal input As String, ByVal limit As RangeLimits) As Boolean

        Dim number As Decimal
        Dim ex As System.OverflowException

        If limit = RangeLimits.None Then
            Return False
        End If

        ' An OverflowException, meaning a value beyond Decimal, counts as over range. Text that
        ' is not a number is not over range.
        Try
            number = Decimal.Parse(input)
        Catch ex
            Return True
        Catch formatError As FormatException
            Return False
        End Try

        Select Case limit

            ' None and Decimal fall through to the final Return False.
            Case LORVITOR.UI.TextBox.RangeLimits.None
            Case LORVITOR.UI.TextBox.RangeLimits.SByte
                Return number > SByte.MaxValue OrElse number < SByte.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Short
                Return number > Short.MaxValue OrElse number < Short.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Integer
                Return number > Integer.MaxValue OrElse number < Integer.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Long
                Return number > Long.MaxValue OrElse number < Long.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Byte
                Return number > Byte.MaxValue OrElse number < Byte.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.UShort
                Return number > UInt16.MaxValue OrElse number < UInt16.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.UInteger
                Return number > UInteger.MaxValue OrElse number < UInteger.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.ULong
                Return number > UInt64.MaxValue OrElse number < UInt64.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Single
                Return number > Single.MaxValue OrElse number < Single.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Double
                Return number > Double.MaxValue OrElse number < Double.MinValue

            Case LORVITOR.UI.TextBox.RangeLimits.Decimal
        End Select

        Return False
    End Function


    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)

        ' Read-only or empty boxes keep their text; otherwise the number is reshown without
        ' thousands separators or decimal zeros for editing.
        If RangeLimit <> LORVITOR.UI.TextBox.RangeLimits.None AndAlso Me.Text <> String.Empty AndAlso Not Me.ReadOnly Then
            ' Assigning Text can change Modified, so the flag is saved and restored and focus-only
            ' reformatting does not alter it.
            Dim wasModified As Boolean = Me.Modified
            ' MyBase.Text skips this class's Text setter, which would apply the display options
            ' and can throw.
            MyBase.Text = Utils.FormatText(Me.Text, _DecimalPlaces, False, False)
            Me.Modified = wasModified
        End If

        Me.SelectAll()
    End Sub


    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Non-numeric text is rolled back to the last undo state and the undo buffer cleared,
        ' before the base raises Validating.
        If RangeLimit <> LORVITOR.UI.TextBox.RangeLimits.None AndAlso _
            Me.Text <> String.Empty AndAlso Not _
            IsNumeric(Me.Text) Then

            Me.Undo()
            Me.ClearUndo()
        End If

        MyBase.OnValidating(e)
    End Sub


    Protected Overrides Sub OnValidated(ByVal e As System.EventArgs)
        MyBase.OnValidated(e)
        ' Applies the display format with thousands separators and decimal zeros as configured,
        ' keeping Modified as in OnGotFocus.
        If RangeLimit <> RangeLimits.None AndAlso Me.Text <> String.Empty Then
            Dim wasModified As Boolean = Me.Modified
            MyBase.Text = Utils.FormatText(Me.Text, _DecimalPlaces, _ThousandsSeparator, _IncludeDecimalZero)
            Me.Modified = wasModified
        End If
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal newValue As String)

            ' In numeric mode an empty string is stored as is, a numeric one is formatted, and
            ' anything else throws InvalidCastException and leaves the text unchanged.
            If RangeLimit <> RangeLimits.None Then
                If newValue <> String.Empty Then
                    If Not IsNumeric(newValue) Then
                        Throw New System.InvalidCastException()
                    Else
                        MyBase.Text = Utils.FormatText(newValue, _DecimalPlaces, _ThousandsSeparator, _IncludeDecimalZero)
                    End If
                Else
                    MyBase.Text = ""
                End If
            Else
                MyBase.Text = newValue
            End If
        End Set
    End Property

    <Description("Valore numerico."), _
    Category("Obraria")> _
    Public Property Value() As Decimal
        Get
            ' Yields 0 in plain-text mode and, through StringToDecimal, for empty or non-numeric
            ' text.
            If Me.RangeLimit <> RangeLimits.None Then
                Return Me.StringToDecimal(Me.Text)
            Else
                Return 0D
            End If
        End Get
        Set(ByVal newValue As Decimal)
            ' ToString uses the current culture; the Text setter then formats the result.
            Me.Text = newValue.ToString()
        End Set
    End Property

    Private Function StringToDecimal(ByVal input As String) As Decimal
        If input = String.Empty OrElse Not IsNumeric(input) Then
            Return 0
        Else
            Return Convert.ToDecimal(input)
        End If
    End Function


End Class
End Namespace
