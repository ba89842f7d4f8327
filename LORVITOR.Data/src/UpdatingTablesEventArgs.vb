''' <summary>
''' Event data holding the array of DataTables to update, stored by reference, with the inherited
''' Cancel flag so a handler can stop the update.
''' </summary>
Public Class UpdatingTablesEventArgs
    Inherits ComponentModel.CancelEventArgs

    Private _tables() As DataTable
    ''' <summary>
    ''' Tabelle da aggiornare
    ''' </summary>
    Public Property Tables() As DataTable()
        Get
            Return _tables
        End Get
        Set(ByVal value As DataTable())
            _tables = value
        End Set
    End Property

    Public Sub New(ByVal tableList() As DataTable)
        _tables = tableList
    End Sub
End Class
