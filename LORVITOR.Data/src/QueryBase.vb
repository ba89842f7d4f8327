Imports System.ComponentModel
Imports LORVITOR.Data.SQLFilters

''' <summary>
''' Holds the SQL filters and turns them into a WHERE clause placed in the command's
''' CommandText. Their parameters are added to the same command.
''' </summary>
Public MustInherit Class QueryBase

    ''' <summary>
    ''' Derived classes write the complete statement into command.CommandText.
    ''' </summary>
    Friend MustOverride Sub SetCommandText(ByVal database As Database, ByVal command As Common.DbCommand)

    Protected Sub New()

    End Sub


    Private SqlFiltersValue As New SqlFilterCollection
    ''' <summary>
    ''' Filtri logici applicati agli oggetti dati durante una operazione di selezione.
    ''' </summary>
    <Category("LORVITOR"), Description("Filtri Sql."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property SqlFilters() As SqlFilterCollection
        Get
            Return SqlFiltersValue
        End Get
    End Property

    ''' <summary>
    ''' Aggiunge al comando impostato sull'oggetto Select attuale le istruzioni relative all'applicazione dei filtri Sql.
    ''' </summary>
    ''' <param name="database">Classe database.</param>
    ''' <param name="command">Comando a cui aggiungere la clausola Where.</param>
    Protected Sub AddSqlFilters(ByVal database As Database, ByVal command As Common.DbCommand)
        ' Filters are joined with AND in collection order.
        For Each filter As SQLFilter In SqlFiltersValue
            Dim prevCommandText As String = command.CommandText
            ' CommandText is cleared so the check below can see whether this filter wrote
            ' anything.
            command.CommandText = String.Empty
            Dim result As Boolean = False
            ' Only the types listed here are applied. A new SQLFilter subclass must be added
            ' to this chain, otherwise result stays False and the filter is ignored.
            If TypeOf filter Is SQLFilters.Equal Then
                result = CType(filter, SQLFilters.Equal).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Bewteen Then
                result = CType(filter, SQLFilters.Bewteen).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Contains Then
                result = CType(filter, SQLFilters.Contains).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Begins Then
                result = CType(filter, SQLFilters.Begins).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Ends Then
                result = CType(filter, SQLFilters.Ends).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Greater Then
                result = CType(filter, SQLFilters.Greater).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.GreaterOrEqual Then
                result = CType(filter, SQLFilters.GreaterOrEqual).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.Less Then
                result = CType(filter, SQLFilters.Less).AddToCommand(database, command)
            ElseIf TypeOf filter Is SQLFilters.LessOrEqual Then
                result = CType(filter, SQLFilters.LessOrEqual).AddToCommand(database, command)
            End If

            If result Then
                ' AND goes only between two non-empty fragments. A Bewteen with both bounds
                ' Nothing writes nothing, so it adds no stray AND.
                If Not String.IsNullOrEmpty(prevCommandText) AndAlso Not String.IsNullOrEmpty(command.CommandText) Then
                    command.CommandText = " AND " & command.CommandText
                End If
            End If

            ' The earlier text is always restored in front of this filter's output.
            command.CommandText = prevCommandText & command.CommandText
        Next
    End Sub

    ''' <summary>
    ''' Costruisce la clausola WHERE per il comando indicato mediante l'applicazione dei filtri Sql.
    ''' </summary>
    ''' <param name="database">Classe database.</param>
    ''' <param name="command">Comando a cui aggiungere la clausola Where.</param>
    Protected Sub BuildWhereClause(ByVal database As Database, ByVal command As Common.DbCommand)
        ' Applico i filtri Sql
        If SqlFilters.Count > 0 Then
            ' With no filters CommandText is left as it came in.
            AddSqlFilters(database, command)
        End If

        ' Aggiungo la clausola WHERE
        If Not String.IsNullOrEmpty(command.CommandText) Then
            ' WHERE is added only when some text exists. Any text present on entry is prefixed
            ' too.
            command.CommandText = "WHERE " & command.CommandText
        End If
    End Sub

End Class
