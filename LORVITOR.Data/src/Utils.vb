Public Class Utils

    ''' <summary>
    ''' Restituisce il primo valore disponibile su una colonna numerica considerando il massimo valore in essa già inserito. 
    ''' Utilizzare questo metodo in alternativa alle autoincrement field.
    ''' </summary>
    Public Shared Function GetFirstAvailableValue(ByVal database As Database, ByVal tableName As String, ByVal colName As String) As Integer
        ' The column name is inserted as is. The table name is wrapped in the database's
        ' builder quote prefix and suffix.
        Dim cmdText As String = "SELECT MAX({0}) FROM {1}"

        Dim result As Integer?
        result = database.ExecuteScalar(Of Integer)(String.Format(cmdText, colName, database.BuilderQuotePrefix & tableName & database.BuilderQuoteSuffix))

        ' With no value back, numbering starts at 1; otherwise the result is max plus one,
        ' e.g. 41 gives 42. The number is not reserved, only read.
        If result.HasValue Then
            result += 1
        Else
            result = 1
        End If

        Return result
    End Function

    ''' <summary>
    ''' Restituisce il primo valore disponibile su una colonna numerica considerando il massimo valore in essa già inserito. 
    ''' Utilizzare questo metodo in alternativa alle autoincrement field.
    ''' </summary>
    Public Shared Function GetFirstAvailableValue(ByVal table As DataTable, ByVal colName As String) As Integer
        ' Works on the rows held in memory, not on the database.
        Dim cmdText As String = "MAX({0})"

        Dim res As Object = table.Compute(String.Format(cmdText, colName), "")
        ' Compute returns DBNull when there is no value to take a maximum of, so numbering
        ' starts at 1. A maximum of 7 gives 8.
        If res Is DBNull.Value Then
            res = 1
        Else
            res = CInt(res) + 1
        End If
        Return CInt(res)
    End Function

End Class
