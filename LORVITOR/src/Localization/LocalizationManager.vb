Namespace Localization
    ''' <summary>
    ''' Traduce i testi dell'interfaccia. Il progetto non ha tabelle di traduzione: il testo resta
    ''' quello dato, con gli argomenti applicati da String.Format.
    ''' </summary>
    Public Class LocalizationManager

        Public Function Translate(ByVal text As String) As String
            Return text
        End Function

        Public Function Translate(ByVal text As String, ByVal ParamArray args() As Object) As String
            Return String.Format(text, args)
        End Function

    End Class
End Namespace
