' Ordered list of filters that QueryBase joins with AND into a WHERE clause.
Imports System.Collections.ObjectModel

Namespace SQLFilters

    Public Class SQLFilterCollection
        Inherits Collection(Of SQLFilter)
    End Class

End Namespace
