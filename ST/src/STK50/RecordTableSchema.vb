Namespace STK50
Partial Class RecordTableSchema
End Class
End Namespace
