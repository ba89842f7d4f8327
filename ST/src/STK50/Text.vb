' Holds one cause sent by SendCauses: a text of at most 16 characters, checked in the at setter,
' paired with an integer code.
#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel

#End Region

Namespace STK50

	''' <devdoc>
	''' Classe che rappresenta un testo che, insieme ad un codice lungo 2 byte, viene inviato alla bollatrice STK50.
	''' </devdoc>
	<Description("Classe che rappresenta un testo (causale) di un dispositivo STK50")> _
	<ProgId("ST.STK50.Text")> _
	<ClassInterface(ClassInterfaceType.AutoDual)> _
	Public Class Text

#Region " Campi "

		Private _text As String
		Private _code As Integer

#End Region

#Region " Proprietà "

		Public Property at() As String
			Get
				Return Me._text
			End Get
			Set(ByVal Value As String)
				' Only this setter enforces the limit; the constructors assign the field directly.
				If Value.Length > 16 Then
					Throw New Exception("La lunghezza del testo non può superare i 16 caratteri")
				End If
				Me._text = Value
			End Set
		End Property

		Public Property Code() As Integer
			Get
				Return Me._code
			End Get
			Set(ByVal Value As Integer)
				Me._code = Value
			End Set
		End Property

#End Region

#Region " Costruttori "

		Public Sub New()
			' The default text is sixteen '0' characters, the maximum length, and the default code
			' is 0.
			Me._text = "0000000000000000"
			Me._code = 0
		End Sub

        Public Sub New(ByVal text As String)
            Me._text = text
            Me._code = 0
        End Sub

        Public Sub New(ByVal text As String, ByVal code As Integer)
            Me._text = text
            Me._code = code
        End Sub

#End Region

	End Class

End Namespace
