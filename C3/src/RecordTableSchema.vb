''' <summary>
''' Holds the table of the C3 records, one row per Record.
''' </summary>
Public Class RecordTableSchema
    Inherits DataSet

    ''' <summary>
    ''' Typed table named "C3Record"; its five columns are created in the constructor, so a new
    ''' instance is ready for AddC3RecordRow.
    ''' </summary>
    Public Class C3RecordDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("C3Record")
            Me.Columns.Add("DeviceId", GetType(Integer))
            Me.Columns.Add("Operation", GetType(Integer))
            Me.Columns.Add("RecordDate", GetType(DateTime))
            Me.Columns.Add("Key", GetType(String))
            Me.Columns.Add("EventType", GetType(Integer))
        End Sub

        ''' <summary>
        ''' Rows.Add fills columns by position, so the argument order must match the column order
        ''' set in the constructor; reordering either side puts values in the wrong columns.
        ''' </summary>
        Public Function AddC3RecordRow(ByVal DeviceId As Integer, ByVal Operation As Integer, ByVal RecordDate As DateTime, ByVal Key As String, ByVal EventType As Integer) As DataRow
            Return Me.Rows.Add(DeviceId, Operation, RecordDate, Key, EventType)
        End Function

    End Class

End Class
