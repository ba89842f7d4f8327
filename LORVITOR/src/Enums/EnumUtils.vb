Namespace Enums
    ''' <summary>Helper per i valori di enumerazione.</summary>
    Public NotInheritable Class EnumUtils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Testo del DescriptionAttribute del membro che ha il valore dato; senza attributo, il
        ''' nome del membro.
        ''' </summary>
        Public Shared Function GetDescription(ByVal enumType As System.Type, ByVal value As Object) As String
            Dim name As String = System.Enum.GetName(enumType, value)
            Dim attributes() As Object = enumType.GetField(name).GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)
            If attributes.Length > 0 Then
                Return DirectCast(attributes(0), ComponentModel.DescriptionAttribute).Description
            End If
            Return name
        End Function

    End Class
End Namespace
