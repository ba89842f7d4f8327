''' <summary>
''' A dialog that binds any list to a grid through the write-only DataSource property and closes on
''' Cancel.
''' </summary>
Public Class RecordViewerForm

    Public WriteOnly Property DataSource() As Object
        Set(ByVal value As Object)
            Me.dgvRecords.DataSource = value
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
