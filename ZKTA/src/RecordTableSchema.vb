Partial Class RecordTableSchema
End Class
