''' <summary>
''' A dialog that shows any object in a property grid through the Object property and closes on OK.
''' </summary>
Public Class ObjectPropertiesForm

    Public Property [Object]() As Object
        Get
            Return Me.pgMain.SelectedObject
        End Get
        Set(ByVal value As Object)
            Me.pgMain.SelectedObject = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
