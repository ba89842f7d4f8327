' Wraps one ADO.NET provider (OLE DB, SQL Server, MySQL or ODBC, chosen once in the constructor)
' behind a single set of load, query, execute and commit methods. The constructor builds, in this
' order, the connection, one shared command, a data adapter whose SelectCommand is that command,
' and a command builder over the adapter. Nearly every method rewrites the shared command's text
' and parameters, so calls can be serialized through an optional mutex. Loads fill caller-owned
' DataTables with up to three attempts. Commits gather each table's pending changes, can sort the
' tables so referenced tables go first, and save them in one transaction with builder-generated
' commands. Column metadata is read from provider schema views and cached per table name to answer
' the IDataStructure queries.
Imports System.Data.Common
Imports MySql.Data
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports LORVITOR.Localization
Imports System.Data.OleDb

''' <summary>
''' Owns the connection, command, adapter and command builder it creates, and Dispose releases them
''' together.
''' </summary>
Public Class Database
   Implements IDataStructure, IDisposable

#Region " Enumerations "

   ''' <summary>
   ''' Selects which provider classes CreateConnection, InitializeDataAdapter and
   ''' InitializeCommandBuilder create. It also selects the placeholder and row-limit syntax the
   ''' command methods write into SQL.
   ''' </summary>
   Public Enum ManagedCollectionTypes As Integer
      OleDb
      SqlServer
      MySQL_5
      ODBC
   End Enum

   ''' <summary>
   ''' Sets Update's table order: None keeps the order passed in, FromDataset follows the DataSet's
   ''' relations, and FromDatabase reads foreign keys from the server.
   ''' </summary>
   Public Enum SortingTableMode
      None
      FromDatabase
      FromDataset
   End Enum

#End Region 'Enumerations

#Region " CompareConnection types "

   'Sorting
   Private Class CompareDatasetTables
      Implements System.Collections.IComparer
      ''' <summary>
      ''' Places a parent before its direct child, judged by the DataSet's ChildRelations.
      ''' Tables with no direct relation are ordered by their depth in the ParentRelations
      ''' chain, so every parent comes before its descendants.
      ''' </summary>
      Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
         Dim t1 As DataTable = CType(x, DataTable)
         Dim t2 As DataTable = CType(y, DataTable)
         If t1 Is t2 Then Return 0
         If CheckRelation(t1, t2) Then
            Return -1
         ElseIf CheckRelation(t2, t1) Then
            Return 1
         End If
         Return Depth(t1, New System.Collections.Generic.List(Of DataTable)).CompareTo( _
            Depth(t2, New System.Collections.Generic.List(Of DataTable)))
      End Function

      ''' <summary>
      ''' Length of the longest chain of ParentRelations above table. With A parent of B and B
      ''' parent of C, Depth(C) = Depth(B) + 1 = Depth(A) + 2 = 2. The path list holds the tables on
      ''' the current recursion branch, so in a relation cycle a table met again counts 0 instead of
      ''' recursing forever. Removing the table on the way out lets other branches visit it again.
      ''' </summary>
      Private Function Depth(ByVal table As DataTable, ByVal path As System.Collections.Generic.List(Of DataTable)) As Integer
         If path.Contains(table) Then Return 0
         path.Add(table)
         Dim result As Integer = 0
         For Each relation As DataRelation In table.ParentRelations
            result = Math.Max(result, Depth(relation.ParentTable, path) + 1)
         Next
         path.Remove(table)
         Return result
      End Function

      ''' <summary>
      ''' True only for a direct relation from tableParent to tableChild, matched by TableName;
      ''' deeper descendants are ordered through Depth instead.
      ''' </summary>
      Private Function CheckRelation(ByVal tableParent As DataTable, ByVal tableChild As DataTable) As Boolean
         If tableParent.ChildRelations.Count > 0 Then
            For t As Integer = 0 To tableParent.ChildRelations.Count - 1
               If tableParent.ChildRelations(t).ChildTable.TableName = tableChild.TableName Then
                  Return True
               End If
            Next
         End If
         Return False
      End Function
   End Class

   'Sorting
   Private Class CompareDatabaseTables
      Implements System.Collections.IComparer

      ''' <summary>
      ''' Foreign-key metadata, one row per constraint. _pk_tableName and _fk_tableName name its
      ''' columns holding the referenced (parent) table and the referencing (child) table.
      ''' </summary>
      Private _tableSchema As DataTable
      Private _pk_tableName As String
      Private _fk_tableName As String
      ''' <summary>
      ''' Upper-cased table names already searched during one Reaches call.
      ''' </summary>
      Private _visited As New System.Collections.Hashtable

      ''' <summary>
      ''' Returns -1 when t1 is an ancestor of t2 through any chain of foreign keys and 1 for the
      ''' reverse. Otherwise it compares the length of their parent chains, so referenced tables
      ''' sort before the tables that reference them.
      ''' </summary>
      Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
         Dim t1 As DataTable = CType(x, DataTable)
         Dim t2 As DataTable = CType(y, DataTable)
         If t1 Is t2 Then Return 0
         If Reaches(t1.TableName, t2.TableName) Then
            Return -1
         ElseIf Reaches(t2.TableName, t1.TableName) Then
            Return 1
         End If
         Return Depth(t1.TableName, New System.Collections.Generic.List(Of String)).CompareTo( _
            Depth(t2.TableName, New System.Collections.Generic.List(Of String)))
      End Function

      ''' <summary>
      ''' Finds the longest chain of referenced tables above tableName by selecting rows whose child
      ''' column equals it and recursing on their parent column. With rows Customers→Orders and
      ''' Orders→Lines, Depth("Lines") = Depth("Orders") + 1 = Depth("Customers") + 2 = 2. Names on
      ''' the current path are upper-cased, so a cycle returns 0 whatever case the schema uses.
      ''' </summary>
      Private Function Depth(ByVal tableName As String, ByVal path As System.Collections.Generic.List(Of String)) As Integer
         If path.Contains(tableName.ToUpperInvariant) Then Return 0
         path.Add(tableName.ToUpperInvariant)
         Dim result As Integer = 0
         ' The name is placed between apostrophes inside a DataTable.Select filter, so a name
         ' containing an apostrophe alters the expression.
         For Each row As DataRow In _tableSchema.Select(String.Format(_fk_tableName & " ='{0}'", tableName))
            result = Math.Max(result, Depth(row.Item(_pk_tableName).ToString, path) + 1)
         Next
         path.Remove(tableName.ToUpperInvariant)
         Return result
      End Function

      ''' <summary>
      ''' Clears the visited set before each top-level search so tables marked during an earlier
      ''' comparison are searched again.
      ''' </summary>
      Private Function Reaches(ByVal tableParentName As String, ByVal tableChildName As String) As Boolean
         _visited.Clear()
         Return CheckRelation(tableParentName, tableChildName)
      End Function

      Private Function CheckRelation(ByVal tableParentName As String, ByVal tableChildName As String) As Boolean
         ' A table already searched in this call is not searched again, so a cycle of foreign
         ' keys cannot recurse forever.
         If _visited.Contains(tableParentName.ToUpperInvariant) Then Return False
         _visited.Add(tableParentName.ToUpperInvariant, Nothing)
         Dim dr As DataRow()
         dr = _tableSchema.Select(String.Format(_pk_tableName & " ='{0}'", tableParentName))
         Dim trovato As Boolean = False
         'cerco primo livello
         Dim t As Integer = 0
         ' The first pass checks only the direct children of tableParentName. Only when none of
         ' them matches does the second pass recurse into each child: a depth-first search that
         ' stops at the first hit.
         While t < dr.Length AndAlso Not trovato
            ' Table names are compared ignoring case.
            trovato = String.Compare(dr(t).Item(_fk_tableName).ToString, tableChildName, True) = 0
            t += 1
         End While
         t = 0
         While t < dr.Length AndAlso Not trovato
            trovato = CheckRelation(dr(t).Item(_fk_tableName).ToString, tableChildName)
            t += 1
         End While
         Return trovato
      End Function

      ''' <summary>
      ''' The column names depend on the provider: SortTablesFromDatabase passes
      ''' REFERENCED_TABLE_NAME/TABLE_NAME for SQL Server and MySQL, and PK_TABLE_NAME/FK_TABLE_NAME
      ''' for OLE DB.
      ''' </summary>
      Public Sub New(ByVal InfoTableSchema As DataTable, ByVal pk_tableName As String, ByVal fk_TableName As String)
         _tableSchema = InfoTableSchema
         _pk_tableName = pk_tableName
         _fk_tableName = fk_TableName
      End Sub

   End Class

#End Region 'CompareConnection types

#Region " Events "

   ''' <summary>
   ''' Raised by Update once per call, before sorting, with the GetChanges copies of the tables
   ''' about to be saved. Setting Cancel ends Update before the database is touched.
   ''' </summary>
   Public Event UpdatingTables(ByVal sender As Object, ByVal e As UpdatingTablesEventArgs)

#End Region ' Events 

#Region " Private variables "

#Region " Localization "

   ''' <summary>
   ''' Passes messages through the LocalizationManager when one is set and otherwise returns the
   ''' text unchanged. The ParamArray overload does the String.Format itself in that case.
   ''' </summary>
   Private Function S(ByVal [string] As String) As String
      If _lm Is Nothing Then
         Return [string]
      Else
         Return _lm.Translate([string])
      End If
   End Function

   Private Function S(ByVal [string] As String, ByVal ParamArray args() As Object) As String
      If _lm Is Nothing Then
         Return String.Format([string], args)
      Else
         Return _lm.Translate([string], args)
      End If
   End Function

#End Region ' Localization 

#Region " Properties variables "

   ''' <summary>
   ''' Created unnamed and not initially owned, so it only serializes threads using this instance,
   ''' and only while MutexProtected is True.
   ''' </summary>
   Private _mutex As System.Threading.Mutex
   Private _connection As DbConnection 'OleDbConnection
   ''' <summary>
   ''' The one working command for every query. The adapter holds it as its SelectCommand, so
   ''' setting _command.CommandText also sets what the adapter fills.
   ''' </summary>
   Private _command As DbCommand 'OleDbCommand
   Private _adapter As DbDataAdapter 'OleDbDataAdapter
   ''' <summary>
   ''' Holds the provider-specific command builder typed as Component; each use casts it back
   ''' according to _connectionType.
   ''' </summary>
   Private _intefaceBuilder As System.ComponentModel.Component
   ''' <summary>
   ''' Column-metadata tables keyed by table name, filled by GetTableStructure and disposed in
   ''' Dispose.
   ''' </summary>
   Private _columnsInfo As System.Collections.Hashtable
   Private _lm As LocalizationManager
   Private ReadOnly _connectionType As ManagedCollectionTypes
   Private _sortTableMode As SortingTableMode = SortingTableMode.None

#End Region ' Properties variables 

#End Region ' Private variables 

#Region " Properties methods "

   ''' <summary>
   ''' These protected properties hand derived classes the same shared objects every method here
   ''' rewrites.
   ''' </summary>
   Protected ReadOnly Property Mutex() As Mutex
      Get
         Return _mutex
      End Get
   End Property

   Protected ReadOnly Property Connection() As DbConnection
      Get
         Return _connection
      End Get
   End Property
   Protected ReadOnly Property Command() As DbCommand
      Get
         Return _command
      End Get
   End Property

   Protected ReadOnly Property Adapter() As DbDataAdapter
      Get
         Return _adapter
      End Get
   End Property
   Protected ReadOnly Property IntefaceBuilder() As System.ComponentModel.Component
      Get
         Return _intefaceBuilder
      End Get
   End Property
   ''' <summary>
   ''' Can be set or replaced at any time; S reads it on every call.
   ''' </summary>
   Public WriteOnly Property LocalizationManager() As LocalizationManager
      Set(ByVal value As LocalizationManager)
         _lm = value
      End Set
   End Property

   Public ReadOnly Property ConnectionType() As ManagedCollectionTypes
      Get
         Return _connectionType
      End Get
   End Property

   ''' <summary>
   ''' Read by SortTableList on every Update; the default is None.
   ''' </summary>
   Public Property SortTableMode() As SortingTableMode
      Get
         Return _sortTableMode
      End Get
      Set(ByVal value As SortingTableMode)
         _sortTableMode = value
      End Set
   End Property
#End Region ' Properties methods 

#Region " Adapter methods "

   ''' <summary>
   ''' Each provider declares its own RowUpdated delegate type, so these four handlers exist to
   ''' forward into the shared RowUpdated.
   ''' </summary>
   Private Sub OleDbRowUpdated( _
      ByVal sender As Object, _
      ByVal e As OleDb.OleDbRowUpdatedEventArgs)

      RowUpdated(sender, e)

   End Sub

   Private Sub SqlRowUpdated( _
      ByVal sender As Object, _
      ByVal e As SqlClient.SqlRowUpdatedEventArgs)

      RowUpdated(sender, e)

   End Sub

   Private Sub MySQLClientRowUpdated( _
      ByVal sender As Object, _
      ByVal e As MySql.Data.MySqlClient.MySqlRowUpdatedEventArgs)

      RowUpdated(sender, e)

   End Sub

   Private Sub OdbcRowUpdated( _
      ByVal sender As Object, _
      ByVal e As Odbc.OdbcRowUpdatedEventArgs)

      RowUpdated(sender, e)

   End Sub

   ''' <summary>
   ''' Last RowUpdated arguments raised by the adapter. Update clears it first, and
   ''' CreateUpdateErrorMessage reads it after a failure, when it describes the row the adapter
   ''' processed last.
   ''' </summary>
   Private _RowUpdatedEventArgs As System.Data.Common.RowUpdatedEventArgs
   Private Sub RowUpdated( _
      ByVal sender As Object, _
      ByVal e As System.Data.Common.RowUpdatedEventArgs)

      _RowUpdatedEventArgs = e

   End Sub

#End Region ' Adapter methods 

#Region " Methods definitions "

#Region " Private Method "

   ''' <summary>
   ''' Only assigns the connection string; the connection stays closed until a method opens it. The
   ''' Case Else is reached only by a value cast outside the four enum members.
   ''' </summary>
   Private Sub CreateConnection(ByVal connectionString As String)
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            _connection = New OleDb.OleDbConnection
         Case ManagedCollectionTypes.SqlServer
            _connection = New SqlClient.SqlConnection
         Case ManagedCollectionTypes.MySQL_5
            _connection = New MySql.Data.MySqlClient.MySqlConnection
         Case ManagedCollectionTypes.ODBC
            _connection = New Odbc.OdbcConnection
         Case Else
            Throw New ApplicationException( _
               S("Tipo di connessione non gestito '{0}'", _connectionType))
      End Select
      _connection.ConnectionString = connectionString
   End Sub

   ''' <summary>
   ''' Must follow CreateCommand, because the adapter takes _command as its SelectCommand. It also
   ''' hooks RowUpdated so Update can report which row failed.
   ''' </summary>
   Private Sub InitializeDataAdapter()
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            _adapter = New OleDb.OleDbDataAdapter(CType(_command, OleDb.OleDbCommand))
            AddHandler CType(_adapter, OleDb.OleDbDataAdapter).RowUpdated, New OleDbRowUpdatedEventHandler(AddressOf OleDbRowUpdated)
         Case ManagedCollectionTypes.SqlServer
            _adapter = New SqlClient.SqlDataAdapter(CType(_command, SqlClient.SqlCommand))
            AddHandler CType(_adapter, SqlClient.SqlDataAdapter).RowUpdated, New SqlClient.SqlRowUpdatedEventHandler(AddressOf SqlRowUpdated)
         Case ManagedCollectionTypes.MySQL_5
            _adapter = New MySql.Data.MySqlClient.MySqlDataAdapter(CType(_command, MySql.Data.MySqlClient.MySqlCommand))
            AddHandler CType(_adapter, MySql.Data.MySqlClient.MySqlDataAdapter).RowUpdated, New MySql.Data.MySqlClient.MySqlRowUpdatedEventHandler(AddressOf MySQLClientRowUpdated)
         Case ManagedCollectionTypes.ODBC
            _adapter = New Odbc.OdbcDataAdapter(CType(_command, Odbc.OdbcCommand))
            AddHandler CType(_adapter, Odbc.OdbcDataAdapter).RowUpdated, New Odbc.OdbcRowUpdatedEventHandler(AddressOf OdbcRowUpdated)
         Case Else
            Throw New ApplicationException( _
               S("Tipo di connessione non gestito '{0}'", _connectionType))
      End Select
   End Sub

   ''' <summary>
   ''' Unhooks the handler added in InitializeDataAdapter before disposing the adapter.
   ''' </summary>
   Private Sub DisposeDataAdapter()
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            RemoveHandler CType(_adapter, OleDb.OleDbDataAdapter).RowUpdated, AddressOf OleDbRowUpdated
         Case ManagedCollectionTypes.SqlServer
            RemoveHandler CType(_adapter, SqlClient.SqlDataAdapter).RowUpdated, AddressOf SqlRowUpdated
         Case ManagedCollectionTypes.MySQL_5
            RemoveHandler CType(_adapter, MySql.Data.MySqlClient.MySqlDataAdapter).RowUpdated, AddressOf MySQLClientRowUpdated
         Case ManagedCollectionTypes.ODBC
            RemoveHandler CType(_adapter, Odbc.OdbcDataAdapter).RowUpdated, AddressOf OdbcRowUpdated
      End Select
      If Not _adapter Is Nothing Then _adapter.Dispose()
   End Sub

   ''' <summary>
   ''' Must follow InitializeDataAdapter. The builder is bound to the adapter and later reads its
   ''' select command to generate insert, update and delete statements.
   ''' </summary>
   Private Sub InitializeCommandBuilder()
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            _intefaceBuilder = New OleDb.OleDbCommandBuilder(CType(_adapter, OleDb.OleDbDataAdapter))
         Case ManagedCollectionTypes.SqlServer
            _intefaceBuilder = New SqlClient.SqlCommandBuilder(CType(_adapter, SqlClient.SqlDataAdapter))
         Case ManagedCollectionTypes.MySQL_5
            _intefaceBuilder = New MySql.Data.MySqlClient.MySqlCommandBuilder(CType(_adapter, MySql.Data.MySqlClient.MySqlDataAdapter))
         Case ManagedCollectionTypes.ODBC
            _intefaceBuilder = New System.Data.Odbc.OdbcCommandBuilder(CType(_adapter, System.Data.Odbc.OdbcDataAdapter))
         Case Else
            Throw New ApplicationException( _
               S("Tipo di connessione non gestito '{0}'", _connectionType))
      End Select
   End Sub


   ''' <summary>
   ''' Regenerates the adapter's insert, update and delete commands for whichever table _command now
   ''' selects, disposing the previously generated ones first. RefreshSchema makes the builder work
   ''' from the current select text rather than reuse what it derived for a previous table.
   ''' </summary>
   Private Sub PrepareBuilderCommands(ByVal prepareForUpdateRowSource As Boolean)
      If Not _adapter.UpdateCommand Is Nothing Then _adapter.UpdateCommand.Dispose()
      If Not _adapter.InsertCommand Is Nothing Then _adapter.InsertCommand.Dispose()
      If Not _adapter.DeleteCommand Is Nothing Then _adapter.DeleteCommand.Dispose()
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            With CType(_intefaceBuilder, OleDb.OleDbCommandBuilder)
               .RefreshSchema()
               _adapter.UpdateCommand = .GetUpdateCommand
               _adapter.InsertCommand = .GetInsertCommand
               _adapter.DeleteCommand = .GetDeleteCommand
            End With
         Case ManagedCollectionTypes.SqlServer
            With CType(_intefaceBuilder, SqlClient.SqlCommandBuilder)
               .RefreshSchema()
               _adapter.UpdateCommand = .GetUpdateCommand
               _adapter.InsertCommand = .GetInsertCommand
               _adapter.DeleteCommand = .GetDeleteCommand
            End With
         Case ManagedCollectionTypes.MySQL_5
            With CType(_intefaceBuilder, MySql.Data.MySqlClient.MySqlCommandBuilder)
               .RefreshSchema()
               _adapter.UpdateCommand = .GetUpdateCommand
               _adapter.InsertCommand = .GetInsertCommand
               _adapter.DeleteCommand = .GetDeleteCommand
            End With
         Case ManagedCollectionTypes.ODBC
            With CType(_intefaceBuilder, System.Data.Odbc.OdbcCommandBuilder)
               .RefreshSchema()
               _adapter.UpdateCommand = .GetUpdateCommand
               _adapter.InsertCommand = .GetInsertCommand
               _adapter.DeleteCommand = .GetDeleteCommand
            End With
         Case Else
            Throw New ApplicationException( _
               S("Tipo di connessione non gestito '{0}'", _connectionType))
      End Select

      ' With True, each generated command writes the first record it returns back into the row it
      ' saved, so server-assigned values reach the DataTable copy. Update later merges those
      ' copies into the caller's tables. With False, returned records are ignored.
      If prepareForUpdateRowSource Then
         _adapter.UpdateCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord
         _adapter.InsertCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord
         _adapter.DeleteCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord
      Else
         _adapter.UpdateCommand.UpdatedRowSource = UpdateRowSource.None
         _adapter.InsertCommand.UpdatedRowSource = UpdateRowSource.None
         _adapter.DeleteCommand.UpdatedRowSource = UpdateRowSource.None
      End If

   End Sub

   Friend Function AddInputParameter(ByVal command As DbCommand, ByVal value As Object) As IDataParameter
      Dim intCount As Integer = command.Parameters.Count
      Dim p As IDataParameter = command.CreateParameter
      p.Direction = ParameterDirection.Input
      p.Value = value
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb
            ' + binds tighter than &, so the number is computed as intCount + 1 before being
            ' concatenated.
            p.ParameterName = "@" & intCount + 1
            command.CommandText &= "?"
         Case ManagedCollectionTypes.SqlServer
            p.ParameterName = "@" & intCount + 1
            command.CommandText &= p.ParameterName
         Case ManagedCollectionTypes.MySQL_5
            p.ParameterName = "?" & intCount + 1
            command.CommandText &= p.ParameterName
         Case ManagedCollectionTypes.ODBC
            p.ParameterName = "@" & intCount + 1
            command.CommandText &= "?"

      End Select

      ' Only these CLR types get an explicit DbType, and strings are sent as AnsiString. Any other
      ' value, including Nothing or DBNull, keeps the type the provider infers.
      If TypeOf value Is String Then
         p.DbType = DbType.AnsiString
      ElseIf TypeOf value Is Boolean Then
         p.DbType = DbType.Boolean
      ElseIf TypeOf value Is Integer Then
         p.DbType = DbType.Int32
      ElseIf TypeOf value Is Decimal Then
         p.DbType = DbType.Decimal
      ElseIf TypeOf value Is Double Then
         p.DbType = DbType.Double
      ElseIf TypeOf value Is DateTime Then
         p.DbType = DbType.DateTime
      ElseIf TypeOf value Is TimeSpan Then
         p.DbType = DbType.Time
      ElseIf TypeOf value Is Byte Then
         p.DbType = DbType.Byte
      ElseIf TypeOf value Is Byte() Then
         p.DbType = DbType.Binary
      End If
      command.Parameters.Add(p)
      'Automated add the '?'in command depends provider type
      Return p
   End Function

   Private Sub FormatCommand(ByVal commandTextFormat As String, ByVal ParamArray args() As Object)

      Dim commandTextResult As String = commandTextFormat
      ' Parameters left from the previous call are removed because every method shares _command.
      _command.Parameters.Clear()

      ' Without arguments the text is used verbatim, braces included, and no parameter is created.
      If args Is Nothing OrElse args.Length = 0 Then
         _command.CommandText = commandTextFormat
      Else
         ' Matches "{n}" with an optional leading "@"; only the "@" form becomes a parameter.
         Dim r As New Regex("@?\{(\d+)\}")
         ' Matching runs over the untouched format string, while replacements accumulate in
         ' commandTextResult.
         Dim m As Match = r.Match(commandTextFormat)
         While m.Success
            If m.Value.StartsWith("@") Then
               If _command.Parameters.IndexOf(m.Groups(1).Value) < 0 Then
                  Dim p As DbParameter = _command.CreateParameter
                  p.ParameterName = "@" & Command.Parameters.Count + 1
                  p.Direction = ParameterDirection.Input
                  ' n indexes args directly, so a placeholder number beyond the last argument
                  ' throws.
                  Dim value As Object = args(CInt(m.Groups(1).Value))
                  p.Value = value
                  If TypeOf value Is String Then
                     p.DbType = DbType.AnsiString
                  ElseIf TypeOf value Is Boolean Then
                     p.DbType = DbType.Boolean
                  ElseIf TypeOf value Is Integer Then
                     p.DbType = DbType.Int32
                  ElseIf TypeOf value Is Decimal Then
                     p.DbType = DbType.Decimal
                  ElseIf TypeOf value Is Double Then
                     p.DbType = DbType.Double
                  ElseIf TypeOf value Is DateTime Then
                     p.DbType = DbType.DateTime
                  ElseIf TypeOf value Is TimeSpan Then
                     p.DbType = DbType.Time
                  ElseIf TypeOf value Is Byte Then
                     p.DbType = DbType.Byte
                  ElseIf TypeOf value Is Byte() Then
                     p.DbType = DbType.Binary
                  End If
                  Select Case _connectionType
                     Case ManagedCollectionTypes.OleDb, ManagedCollectionTypes.ODBC
                        commandTextResult = commandTextResult.Replace(m.Value, "?")
                     Case ManagedCollectionTypes.SqlServer
                        commandTextResult = commandTextResult.Replace(m.Value, p.ParameterName)
                     Case Else
                        commandTextResult = commandTextResult.Replace(m.Value, p.ParameterName)
                  End Select
                  _command.Parameters.Add(p)
               End If
            End If
            m = m.NextMatch
         End While
         ' With arguments present, every brace left in the text is read by String.Format as a
         ' format item.
         _command.CommandText = String.Format(commandTextResult, args)
      End If

   End Sub

   ''' <summary>
   ''' Reads or writes the quote characters on the provider's command builder; the MySQL branch goes
   ''' through the DbCommandBuilder base type. QuoteName uses them to wrap table and column names.
   ''' </summary>
   Public Property BuilderQuotePrefix() As String
      Get
         Select Case _connectionType
            Case ManagedCollectionTypes.OleDb
               Return (CType(_intefaceBuilder, OleDb.OleDbCommandBuilder).QuotePrefix)
            Case ManagedCollectionTypes.SqlServer
               Return (CType(_intefaceBuilder, SqlClient.SqlCommandBuilder).QuotePrefix)
            Case ManagedCollectionTypes.ODBC
               Return CType(_intefaceBuilder, System.Data.Odbc.OdbcCommandBuilder).QuotePrefix
            Case ManagedCollectionTypes.MySQL_5
               Dim builder As MySql.Data.MySqlClient.MySqlCommandBuilder = CType(_intefaceBuilder, MySql.Data.MySqlClient.MySqlCommandBuilder)
               Return CType(builder, DbCommandBuilder).QuotePrefix
            Case Else
               Throw New ApplicationException( _
                  S("Tipo di connessione non gestito '{0}'", _connectionType))
         End Select
      End Get
      Set(ByVal value As String)

         Select Case _connectionType
            Case ManagedCollectionTypes.OleDb
               CType(_intefaceBuilder, OleDb.OleDbCommandBuilder).QuotePrefix = value
            Case ManagedCollectionTypes.SqlServer
               CType(_intefaceBuilder, SqlClient.SqlCommandBuilder).QuotePrefix = value
            Case ManagedCollectionTypes.ODBC
               CType(_intefaceBuilder, System.Data.Odbc.OdbcCommandBuilder).QuotePrefix = value
            Case ManagedCollectionTypes.MySQL_5
               Dim builder As MySql.Data.MySqlClient.MySqlCommandBuilder = CType(_intefaceBuilder, MySql.Data.MySqlClient.MySqlCommandBuilder)
               CType(builder, DbCommandBuilder).QuotePrefix = value
            Case Else
               Throw New ApplicationException( _
                  S("Tipo di connessione non gestito '{0}'", _connectionType))
         End Select
      End Set
   End Property

   ''' <summary>
   ''' Counterpart of BuilderQuotePrefix for the closing quote; QuoteName also doubles it when it
   ''' appears inside a name.
   ''' </summary>
   Public Property BuilderQuoteSuffix() As String
      Get
         Select Case _connectionType
            Case ManagedCollectionTypes.OleDb
               Return (CType(_intefaceBuilder, OleDb.OleDbCommandBuilder).QuoteSuffix)
            Case ManagedCollectionTypes.SqlServer
               Return (CType(_intefaceBuilder, SqlClient.SqlCommandBuilder).QuoteSuffix)
            Case ManagedCollectionTypes.ODBC
               Return CType(_intefaceBuilder, System.Data.Odbc.OdbcCommandBuilder).QuoteSuffix
            Case ManagedCollectionTypes.MySQL_5
               Dim builder As MySql.Data.MySqlClient.MySqlCommandBuilder = CType(_intefaceBuilder, MySql.Data.MySqlClient.MySqlCommandBuilder)
               Return CType(builder, DbCommandBuilder).QuoteSuffix
            Case Else
               Throw New ApplicationException( _
                  S("Tipo di connessione non gestito '{0}'", _connectionType))
         End Select
      End Get

      Set(ByVal value As String)

         Select Case _connectionType
            Case ManagedCollectionTypes.OleDb
               CType(_intefaceBuilder, OleDb.OleDbCommandBuilder).QuoteSuffix = value
            Case ManagedCollectionTypes.SqlServer
               CType(_intefaceBuilder, SqlClient.SqlCommandBuilder).QuoteSuffix = value
            Case ManagedCollectionTypes.ODBC
               CType(_intefaceBuilder, System.Data.Odbc.OdbcCommandBuilder).QuoteSuffix = value
            Case ManagedCollectionTypes.MySQL_5
               Dim builder As MySql.Data.MySqlClient.MySqlCommandBuilder = CType(_intefaceBuilder, MySql.Data.MySqlClient.MySqlCommandBuilder)
               CType(builder, DbCommandBuilder).QuoteSuffix = value
            Case Else
               Throw New ApplicationException( _
                  S("Tipo di connessione non gestito '{0}'", _connectionType))
         End Select
      End Set
   End Property
#End Region ' Private Method

#Region " Command Create/Delete and Initial "

   Private Function CreateCommand() As DbCommand
      Return _connection.CreateCommand
   End Function

   ''' <summary>
   ''' Wraps name in the builder's prefix and suffix and doubles any suffix inside it. With "[" and
   ''' "]", the name Order]X becomes [Order]]X]. When both are empty the name comes back unchanged.
   ''' </summary>
   Private Function QuoteName(ByVal name As String) As String
      Dim suffix As String = BuilderQuoteSuffix
      If Not String.IsNullOrEmpty(suffix) AndAlso Not name Is Nothing Then
         name = name.Replace(suffix, suffix & suffix)
      End If
      Return BuilderQuotePrefix & name & suffix
   End Function

   ''' <summary>
   ''' Resets only text and parameters; CommandType and Transaction stay as the previous call left
   ''' them.
   ''' </summary>
   Private Sub ClearCommand()
      _command.CommandText = String.Empty
      _command.Parameters.Clear()
   End Sub

#End Region ' Command Create/Delete and Initial 

#Region " Command Create "

   ''' <summary>
   ''' Builds SELECT * FROM table WHERE key1 = ? AND key2 = ..., following the table's PrimaryKey
   ''' columns in order. A Nothing entry in primaryKey drops that column, so {5, Nothing} on a
   ''' two-column key filters on the first column only. primaryKey needs at least as many entries as
   ''' the table has key columns.
   ''' </summary>
   Private Sub CreateSelectCommandWithPrimaryKey( _
      ByVal table As DataTable, _
      ByVal primaryKey() As Object, _
      ByVal sort As String, _
      Optional ByVal maxSelected As Integer = -1)

      Dim first As Boolean = True
      Try
         ClearCommand()
         If Not table Is Nothing Then
            _command.CommandType = CommandType.Text
            _command.CommandText = String.Format("SELECT * FROM {0} ", _
                QuoteName(table.TableName))
            ' The Length is read as a Boolean: any non-zero length counts as True, and an empty
            ' array selects the whole table.
            If Not primaryKey Is Nothing AndAlso primaryKey.Length Then
               For c As Integer = 0 To table.PrimaryKey.Length - 1
                  If primaryKey(c) Is Nothing Then Continue For
                  If first Then
                     _command.CommandText &= "WHERE "
                     first = False
                  Else
                     _command.CommandText &= " AND "
                  End If
                  _command.CommandText &= QuoteName(table.PrimaryKey(c).ColumnName) & " = "
                  ' Each value is converted to the key column's DataType with the invariant
                  ' culture, so "10" for an Integer column becomes 10 before binding.
                  AddInputParameter(_command, Convert.ChangeType( _
                     primaryKey(c), _
                     table.PrimaryKey(c).DataType, _
                     System.Globalization.CultureInfo.InvariantCulture))
               Next
            End If
            ' sort is appended as raw SQL, so it must use the database's column syntax.
            If sort <> String.Empty Then
               _command.CommandText &= " ORDER BY " & sort
            End If
            ' A negative maxSelected means no limit. TOP is inserted by rewriting the leading
            ' "SELECT * ", while MySQL takes LIMIT at the end, after any ORDER BY.
            If maxSelected >= 0 Then
               Select Case _connectionType
                  Case ManagedCollectionTypes.OleDb, ManagedCollectionTypes.SqlServer, ManagedCollectionTypes.ODBC
                     _command.CommandText = _command.CommandText.Replace("SELECT * ", String.Format("SELECT TOP {0} * ", maxSelected))

                  Case ManagedCollectionTypes.MySQL_5
                     _command.CommandText &= " LIMIT " & maxSelected.ToString
                  Case Else
                     Throw New ApplicationException( _
                        S("Tipo di connessione non gestita"))
               End Select
            End If
         Else
            Throw New ApplicationException( _
               S("Non è stato trovato l'oggetto 'tabella' nella creazione del comando di selezione"))
         End If

      Catch ex As SystemException
         ' Only SystemException is rewrapped here. The ApplicationException thrown for a missing
         ' table passes through unchanged because it does not derive from SystemException.
         Throw New ApplicationException( _
            S("Errore durante la generazione del comando") & _
            vbCrLf & ex.Message)
      End Try

   End Sub

   ''' <summary>
   ''' Builds a DataTable.Select expression, not SQL, matching the same key values against rows
   ''' already in memory; Nothing entries are skipped as in the SQL version. String keys are quoted
   ''' with apostrophes doubled. Date keys use #...# with the invariant culture on OLE DB and SQL
   ''' Server and a quoted string on MySQL. Other types are written with ToString.
   ''' </summary>
   Private Function GetTableFilterByPrimaryKey( _
      ByVal table As DataTable, _
      ByVal primaryKey() As Object) As String
      Dim first As Boolean = True
      Dim filter As New StringBuilder
      If Not table Is Nothing Then

         If Not primaryKey Is Nothing AndAlso primaryKey.Length Then
            For c As Integer = 0 To table.PrimaryKey.Length - 1

               If Not primaryKey(c) Is Nothing Then
                  'Aggiungo il filtro
                  If first Then
                     first = False
                  Else
                     filter.Append(" AND ")
                  End If
                  If table.PrimaryKey(c).DataType Is GetType(String) Then
                     filter.AppendFormat(CultureInfo.CurrentCulture, _
                        " {0} = '{1}'", table.PrimaryKey(c).ColumnName, primaryKey(c).ToString.Replace("'", "''"))
                  ElseIf table.PrimaryKey(c).DataType Is GetType(Date) Then
                     If _connectionType = ManagedCollectionTypes.OleDb OrElse _connectionType = ManagedCollectionTypes.SqlServer Then
                        filter.AppendFormat(CultureInfo.CurrentCulture, _
                           " {0} = #{1}#", table.PrimaryKey(c).ColumnName, _
                           Convert.ToDateTime(primaryKey(c), CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
                     ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
                        filter.AppendFormat(CultureInfo.CurrentCulture, _
                           " {0} = '{1}'", table.PrimaryKey(c).ColumnName, primaryKey(c).ToString)
                     Else
                        ' Date keys have no form for ODBC, so this case throws.
                        Throw New ApplicationException(S("Tipo si connessione non gestito"))
                     End If
                  Else
                     filter.AppendFormat(CultureInfo.CurrentCulture, _
                        " {0} = {1}", table.PrimaryKey(c).ColumnName, primaryKey(c).ToString)
                  End If
               End If
            Next
         End If
      Else
         Throw New ApplicationException( _
            S("Non è stato trovato l'oggetto 'tabella' nella creazione del comando di selezione"))
      End If

      Return filter.ToString
   End Function

   ''' <summary>
   ''' filterExpression and sort are inserted as raw SQL after WHERE and ORDER BY, without
   ''' parameters. quoteTableName False leaves the name exactly as passed.
   ''' </summary>
   Private Sub CreateSelectCommand(ByVal tableName As String, _
      ByVal filterExpression As String, _
      ByVal sort As String, _
      ByVal quoteTableName As Boolean, _
      Optional ByVal maxSelected As Integer = -1)

      Try
         ClearCommand()
         _command.CommandType = CommandType.Text
         If quoteTableName Then
            _command.CommandText = String.Format("SELECT * FROM {0} ", _
               QuoteName(tableName))
         Else
            _command.CommandText = String.Format("SELECT * FROM {0} ", tableName)
         End If

         If filterExpression <> String.Empty Then
            _command.CommandText &= " WHERE " & filterExpression
         End If
         If sort <> String.Empty Then
            _command.CommandText &= " ORDER BY " & sort
         End If
         If maxSelected >= 0 Then
            Select Case _connectionType
               Case ManagedCollectionTypes.OleDb, ManagedCollectionTypes.SqlServer, ManagedCollectionTypes.ODBC
                  _command.CommandText = _command.CommandText.Replace("SELECT * ", String.Format("SELECT TOP {0} * ", maxSelected))
               Case ManagedCollectionTypes.MySQL_5
                  _command.CommandText &= " LIMIT " & maxSelected.ToString
               Case Else
                  Throw New ApplicationException( _
                     S("Tipo di connessione non gestita"))
            End Select
         End If

      Catch ex As SystemException
         Throw New ApplicationException( _
            S("Errore durante la generazione del comando") & _
            vbCrLf & ex.Message)
      End Try

   End Sub

   ''' <summary>
   ''' Quotes the table name with the builder's quote characters.
   ''' </summary>
   Private Sub CreateSelectCommand(ByVal tableName As String, _
      ByVal filterExpression As String, _
      ByVal sort As String, _
      Optional ByVal maxSelected As Integer = -1)
      CreateSelectCommand(tableName, filterExpression, sort, True, maxSelected)
   End Sub

#End Region ' Command Create 

#End Region ' Methods definitions 

#Region " Constructors/Destructors "

   ''' <summary>
   ''' Order matters: the command comes from the connection, the adapter wraps the command, and the
   ''' builder wraps the adapter. MutexProtected starts False, so nothing is locked until a caller
   ''' enables it.
   ''' </summary>
   Public Sub New(ByVal connectionString As String, _
   ByVal connectionType As ManagedCollectionTypes)
      _connectionType = connectionType
      CreateConnection(connectionString)
      _command = CreateCommand()
      InitializeDataAdapter()
      InitializeCommandBuilder()
      _columnsInfo = New System.Collections.Hashtable
      _mutex = New Mutex(False)
   End Sub

   Public Sub Dispose() Implements System.IDisposable.Dispose
      Dispose(True)
      ' Dispose(True) has released everything managed, so finalization is skipped.
      GC.SuppressFinalize(Me)
   End Sub

   Private _IsDisposed As Boolean = False
   ''' <summary>
   ''' Only the disposing path releases anything, and _IsDisposed makes any later call a no-op.
   ''' </summary>
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not _IsDisposed Then
         ' If you need thread safety, use a lock around these   
         ' operations, as well as in your methods that use the resource.   
         If disposing Then
            DisposeDataAdapter()
            _intefaceBuilder.Dispose()
            _command.Dispose()
            _connection.Dispose()
            _mutex = Nothing
            ' Tables cached for GetTableStructure are disposed too, including any a caller still
            ' holds from that method.
            For Each info As DataTable In _columnsInfo.Values
               If info IsNot Nothing Then info.Dispose()
            Next
            _columnsInfo = Nothing
         End If
         _IsDisposed = True
      End If
   End Sub

#End Region ' Constructors/Destructors 

#Region " IDataStructure Implementation "

   ''' <summary>
   ''' Returns an empty DataTable named tableName whose columns and key come from FillSchema on
   ''' SELECT * FROM the quoted name; no rows are read. LoadTable(String) then fills this table.
   ''' </summary>
   Public Function GetSchema(tableName As String) As DataTable
      MutexWait()
      Try
         GetSchema = New DataTable(tableName)
         ClearCommand()
         CreateSelectCommand(tableName, String.Empty, String.Empty)
         _adapter.FillSchema(GetSchema, SchemaType.Source)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
   End Function

   ''' <summary>
   ''' Fills table through the adapter, with a caller's command swapped in as SelectCommand for this
   ''' call only and restored afterwards. OverwriteChanges replaces rows already in the table that
   ''' have the same primary key with the database values, discarding their pending edits. Returns
   ''' Fill's count of rows added or refreshed.
   ''' </summary>
   Private Function InternalFill(ByVal table As DataTable, ByVal command As DbCommand, ByVal clearTable As Boolean) As Integer
      Dim oldSelect As System.Data.Common.DbCommand = _adapter.SelectCommand
      If Not command Is Nothing Then _adapter.SelectCommand = command
      Try
         If clearTable Then table.Clear()
         _adapter.FillLoadOption = LoadOption.OverwriteChanges
      Catch ex As Exception
         Throw New ApplicationException(ex.Message & vbCrLf & _command.CommandText)
      End Try
      Dim counter As Integer = 0
      Dim retried As Boolean = False
      Dim exc As Exception = Nothing
      ' A SystemException from Fill is retried straight away with no delay. The loop ends on
      ' success or on the third failure, which is rethrown below with the message and _command's
      ' text.
      While Not retried
         Try
            InternalFill = _adapter.Fill(table)
            retried = True
         Catch x As SystemException
            counter += 1
            If counter >= 3 Then
               'retry x 3 times then throw
               exc = x
               retried = True
            End If
         End Try
      End While

      If Not _adapter.SelectCommand Is oldSelect Then _adapter.SelectCommand = oldSelect
      If counter >= 0 AndAlso Not exc Is Nothing Then
         Throw New ApplicationException(exc.Message & vbCrLf & _command.CommandText)
      End If
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="tableName">The name of the <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <returns>The <see cref="System.Data.DataTable">Table</see> filled or throw exception.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(tableName As String) As DataTable
      Try
         ' GetSchema takes the mutex again on the same thread. A Mutex is reentrant for its owner,
         ' and each wait has its own release in a Finally block.
         MutexWait()
         LoadTable = GetSchema(tableName)
         ' Goes to the (DataTable, Boolean) overload, which loads every row into the schema-only
         ' table.
         LoadTable(LoadTable, True)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable) As Integer
      Return LoadTable(table, String.Empty, String.Empty, True)
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, _
   ByVal clearTable As Boolean) As Integer
      Return LoadTable(table, String.Empty, String.Empty, clearTable)
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="filterExpression">Expression to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="sort">Expression to apply sorting to <see cref="System.Data.DataTable">table</see > after filter apply.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, _
   ByVal filterExpression As String, _
   ByVal sort As String, _
   ByVal clearTable As Boolean) As Integer
      Dim results As Integer = 0
      Try
         MutexWait()
         ' The SELECT is written into _command, and InternalFill uses it because it receives
         ' Nothing as its command.
         CreateSelectCommand(table.TableName, _
            filterExpression, _
            sort, _
            -1)
         results = InternalFill(table, Nothing, clearTable)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return results
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="filterExpression">Expression to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="sort">Expression to apply sorting to <see cref="System.Data.DataTable">table</see > after filter apply.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <param name="maxSelected">Expression maximum record selected</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, _
   ByVal filterExpression As String, _
   ByVal sort As String, _
   ByVal clearTable As Boolean, _
   ByVal maxSelected As Integer) As Integer
      Dim results As Integer = 0
      Try
         MutexWait()
         CreateSelectCommand(table.TableName, _
            filterExpression, _
            sort, _
            maxSelected)
         results = InternalFill(table, Nothing, clearTable)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return results
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="filterExpression">Expression to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, _
   ByVal filterExpression As String, _
   ByVal clearTable As Boolean) As Integer
      Return LoadTable(table, filterExpression, String.Empty, clearTable)
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="filterExpression">Expression to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, _
   ByVal filterExpression As String, _
   ByVal clearTable As Boolean, _
   ByVal maxSelected As Integer) As Integer
      Return LoadTable(table, filterExpression, String.Empty, clearTable, maxSelected)
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="primaryKey">specifier primary key to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, ByVal primaryKey() As Object, _
   ByVal clearTable As Boolean) As Integer
      Dim results As Integer = 0
      Try
         MutexWait()
         ' A Nothing entry in primaryKey leaves that key column out of the WHERE, so a partial key
         ' loads every matching row.
         CreateSelectCommandWithPrimaryKey(table, primaryKey, String.Empty, -1)
         results = InternalFill(table, Nothing, clearTable)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return results
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="primaryKey">specifier primary key to apply filter records on <see cref="System.Data.DataTable">table</see>  to be selected.</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <param name="maxSelected">Expression maximum record selected</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, ByVal primaryKey() As Object, _
   ByVal clearTable As Boolean, ByVal maxSelected As Integer) As Integer
      Dim results As Integer = 0
      Try
         MutexWait()
         CreateSelectCommandWithPrimaryKey(table, primaryKey, String.Empty, maxSelected)
         results = InternalFill(table, Nothing, clearTable)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return results
   End Function

   ''' <summary>
   ''' Execute SELECT query and fill table
   ''' </summary>
   ''' <param name="table">The <see cref="System.Data.DataTable">table</see> to fill</param>
   ''' <param name="command">The <see cref="System.Data.Common.DbCommand">command</see> to execute</param>
   ''' <param name="clearTable">specifier if necessary clear filled <see cref="System.Data.DataTable">table</see> before execute query</param>
   ''' <returns>Returns number of rows successfully added to or refreshed in the table.</returns>
   ''' <remarks></remarks>
   Public Function LoadTable(ByVal table As DataTable, ByVal command As DbCommand, _
   ByVal clearTable As Boolean) As Integer
      Dim results As Integer = 0
      Try
         MutexWait()
         ' The caller's command stands in for the adapter's SelectCommand only for this fill;
         ' _command's text is not changed.
         results = InternalFill(table, command, clearTable)
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return results
   End Function

   ''' <summary>
   ''' Runs the key SELECT and reads only the first column of the first row. ExecuteScalar gives
   ''' Nothing when no row comes back, so any returned row counts as existing, even one whose first
   ''' column is DBNull (that arrives as DBNull.Value, not Nothing).
   ''' </summary>
   Public Function ExistRows(ByVal table As DataTable, ByVal primaryKey() As Object) As Boolean
      Dim exists As Boolean = False
      Try
         MutexWait()
         CreateSelectCommandWithPrimaryKey(table, primaryKey, String.Empty, -1)
         Dim result As Object
         Dim savedState As ConnectionState = _connection.State
         ' The connection is opened only if it was closed, and the Finally below closes it again
         ' only in that case.
         If _connection.State = ConnectionState.Closed Then _connection.Open()
         Try
            result = _command.ExecuteScalar()
         Catch exCommand As SystemException
            Throw New ApplicationException(exCommand.Message & vbCrLf & _command.CommandText)
         Finally
            If savedState = ConnectionState.Closed Then _connection.Close()
         End Try

         exists = Not result Is Nothing
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return exists
   End Function

   ''' <summary>
   ''' filterExpression is raw SQL for the WHERE clause; an empty string checks whether the table
   ''' has any row.
   ''' </summary>
   Public Function ExistRows(ByVal table As DataTable, ByVal filterExpression As String) As Boolean
      Dim exists As Boolean = False
      Try
         MutexWait()
         CreateSelectCommand(table.TableName, filterExpression, String.Empty, -1)
         Dim result As Object
         Dim savedState As ConnectionState = _connection.State
         If _connection.State = ConnectionState.Closed Then _connection.Open()
         Try
            result = _command.ExecuteScalar
         Catch exCommand As SystemException
            Throw New ApplicationException(exCommand.Message & vbCrLf & _command.CommandText)
         Finally
            If savedState = ConnectionState.Closed Then _connection.Close()
         End Try
         exists = Not result Is Nothing
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
      Return exists
   End Function

   ''' <summary>
   ''' Returns the first of GetRows' results, or Nothing. The ParamArray lets callers pass key
   ''' values directly, e.g. GetRow(table, 10, "A").
   ''' </summary>
   Public Function GetRow(ByVal table As DataTable, ByVal ParamArray primaryKey() As Object) As DataRow
      GetRow = Nothing
      Dim result() As DataRow = GetRows(table, primaryKey)
      If result.Length > 0 Then GetRow = result(0)
   End Function

   ''' <summary>
   ''' Loads matching rows into table without clearing it, then answers from the in-memory table.
   ''' Rows loaded by earlier calls that match the same key are therefore returned too.
   ''' </summary>
   Public Function GetRows(ByVal table As DataTable, ByVal primaryKey() As Object) As DataRow()
      Dim results As Integer = LoadTable(table, primaryKey, False)
      Dim filter As String = GetTableFilterByPrimaryKey(table, primaryKey)
      If results = 0 Then
         Return New DataRow() {}
      ElseIf results = 1 AndAlso Not primaryKey Is Nothing AndAlso Array.IndexOf(primaryKey, Nothing) < 0 Then
         Dim x(0) As DataRow
         x(0) = table.Rows.Find(primaryKey)
         Return x
      End If
      ' Partial keys or several loaded rows fall back to a Select filter built from the same key
      ' values.
      Return table.Select(GetTableFilterByPrimaryKey(table, primaryKey))
   End Function

   ''' <summary>
   ''' filterExpression and sort are used twice: first as SQL for the load, then as a
   ''' DataTable.Select expression and sort on the in-memory rows. They must be valid in both
   ''' syntaxes, e.g. "Qty &gt; 5" and "Name DESC".
   ''' </summary>
   Public Function GetRows(ByVal table As DataTable, ByVal filterExpression As String, _
   ByVal sort As String) As DataRow()
      Dim results As Integer = LoadTable(table, filterExpression, sort, False)
      If results = 0 Then
         Return New DataRow() {}
      End If
      Return table.Select(filterExpression, sort)
   End Function

   ''' <summary>
   ''' The single argument goes to the ParamArray overload with args Nothing, so the text runs
   ''' verbatim with no parameters.
   ''' </summary>
   Public Function ExecuteQuery(ByVal commandText As String) As DataTable
      Return ExecuteQuery(commandText, Nothing)
   End Function

   ''' <summary>
   ''' Hands the cleared shared command to query.SetCommandText, which writes text and parameters
   ''' into it, then fills a new table with the result. Parameters are cleared afterwards so the
   ''' next call starts empty.
   ''' </summary>
   Public Function ExecuteQuery(ByVal query As Query) As DataTable
      Try
         ExecuteQuery = New DataTable()
         MutexWait()
         _command.CommandText = ""
         _command.Parameters.Clear()
         query.SetCommandText(Me, _command)
         InternalFill(ExecuteQuery, _command, True)
         _command.Parameters.Clear()
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
   End Function

   ''' <summary>
   ''' Returns a fresh DataTable whose columns come from the result set. FormatCommand handles the
   ''' "@{n}" and "{n}" placeholders in commandTextFormat.
   ''' </summary>
   Public Function ExecuteQuery(ByVal commandTextFormat As String, ByVal ParamArray args() As Object) As DataTable
      Try
         ExecuteQuery = New DataTable()
         MutexWait()
         FormatCommand(commandTextFormat, args)
         InternalFill(ExecuteQuery, _command, True)
         _command.Parameters.Clear()
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         MutexRelease()
      End Try
   End Function

   Public Function ExecuteNonQuery(ByVal commandText As String) As Integer
      Return ExecuteNonQuery(commandText, Nothing)
   End Function

   ''' <summary>
   ''' Opens the connection only if it was closed and closes it in Finally only in that case, so a
   ''' connection opened earlier with ConnectionOpen stays open. Returns the provider's count of
   ''' affected rows.
   ''' </summary>
   Public Function ExecuteNonQuery(ByVal commandTextFormat As String, ByVal ParamArray args() As Object) As Integer
      Dim savedState As ConnectionState
      ExecuteNonQuery = 0
      Try
         MutexWait()
         savedState = _connection.State
         If _connection.State = ConnectionState.Closed Then _connection.Open()
         FormatCommand(commandTextFormat, args)
         ExecuteNonQuery = _command.ExecuteNonQuery()
         _command.Parameters.Clear()
      Catch x As SystemException
         Throw New ApplicationException(x.Message & vbCrLf _
            & _command.CommandText)
      Finally
         If savedState = ConnectionState.Closed Then _connection.Close()
         MutexRelease()
      End Try
   End Function

   Public Function ExecuteScalar(ByVal commandText As String) As Object
      Return ExecuteScalar(commandText, Nothing)
   End Function

   ''' <summary>
   ''' Returns the first column of the first row, or Nothing when no row comes back; the connection
   ''' is handled as in ExecuteNonQuery.
   ''' </summary>
   Public Function ExecuteScalar(ByVal commandTextFormat As String, ByVal ParamArray args() As Object) As Object
      Dim savedState As ConnectionState
      ExecuteScalar = Nothing
      Try
         MutexWait()
         savedState = _connection.State
         If _connection.State = ConnectionState.Closed Then _connection.Open()
         FormatCommand(commandTextFormat, args)
         ExecuteScalar = _command.ExecuteScalar()
         _command.Parameters.Clear()
      Catch x As SystemException
         Throw New ApplicationException(x.Message & vbCrLf _
            & _command.CommandText)
      Finally
         If savedState = ConnectionState.Closed Then _connection.Close()
         MutexRelease()
      End Try
   End Function

   Public Function ExecuteScalar(Of T As Structure)(commandText As String) As T?
      Return ExecuteScalar(Of T)(commandText, Nothing)
   End Function

   ''' <summary>
   ''' Nothing and DBNull both give an empty T?; any other result is converted to T with CType.
   ''' </summary>
   Public Function ExecuteScalar(Of T As Structure)(commandTextFormat As String, ParamArray args() As Object) As T?
      Dim result As Object = ExecuteScalar(commandTextFormat, args)
      If result Is Nothing OrElse result.GetType Is GetType(DBNull) Then Return New T?
      Return New T?(CType(result, T))
   End Function

   ''' <summary>
   ''' Runs a multi-statement script in one transaction and returns True; any failure rolls the
   ''' whole script back and throws. Whole lines starting with "--" (after leading spaces) are
   ''' dropped, and the rest are joined with spaces and split at every ";", including one inside a
   ''' string literal. Example: "CREATE TABLE A (x INT);" newline "-- note" newline "INSERT INTO A
   ''' VALUES (1);" runs two statements.
   ''' </summary>
   Public Function ExecuteSql(ByVal SQLScript As String) As Boolean
      Dim savedState As System.Data.ConnectionState
      Try
         ' CRLF is replaced first so a Windows line break becomes one marker, not two. Lone CR and
         ' LF follow, and all markers then become CRLF, leaving one separator for Split.
         SQLScript = SQLScript.Replace(vbCrLf, "@#CRLF#@")
         SQLScript = SQLScript.Replace(vbCr, "@#CRLF#@")
         SQLScript = SQLScript.Replace(vbLf, "@#CRLF#@")
         SQLScript = SQLScript.Replace("@#CRLF#@", vbCrLf)
         Dim str As String() = SQLScript.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
         Dim comments As New StringBuilder
         For Each s As String In str
            If Not s.TrimStart(" ".ToCharArray).StartsWith("--") Then
               comments.Append(s)
               comments.Append(" ")
            End If
         Next
         ' Splitting leaves a trailing " " after the last ";", which the Trim test in the loop
         ' skips.
         Dim cmds As String() = comments.ToString.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
         MutexWait()
         savedState = _connection.State
         ' Drops any transaction left on the shared command before a new one is begun on this
         ' connection.
         _command.Transaction = Nothing
         If _connection.State = ConnectionState.Closed Then _connection.Open()
         _command.Transaction = _connection.BeginTransaction
         _command.Connection = _connection
         For Each cmd As String In cmds
            If cmd.Trim <> String.Empty Then
               _command.CommandText = cmd
               _command.CommandType = CommandType.Text
               _command.ExecuteNonQuery()
            End If
         Next
         _command.Transaction.Commit()
         ClearCommand()
      Catch x As SystemException
         ' Rolls back whatever statements ran before the failure; the message carries the text of
         ' the statement that failed.
         If Not _command.Transaction Is Nothing Then _command.Transaction.Rollback()
         Throw New ApplicationException(x.Message & vbCrLf _
            & _command.CommandText)
      Finally
         If savedState = ConnectionState.Closed Then _connection.Close()
         MutexRelease()
      End Try
      Return True
   End Function

#End Region

#Region " Column Info "

   Friend Sub AddCommandParameter( _
      ByVal command As DbCommand, _
      ByVal value As Object, _
      ByVal direction As ParameterDirection)
      Dim p As DbParameter = command.CreateParameter
      p.ParameterName = "@" & command.Parameters.Count + 1
      p.Direction = direction
      p.Value = value
      If TypeOf value Is String Then
         p.DbType = DbType.AnsiString
      ElseIf TypeOf value Is Boolean Then
         p.DbType = DbType.Boolean
      ElseIf TypeOf value Is Integer Then
         p.DbType = DbType.Int32
      ElseIf TypeOf value Is Decimal Then
         p.DbType = DbType.Decimal
      ElseIf TypeOf value Is Double Then
         p.DbType = DbType.Double
      ElseIf TypeOf value Is DateTime Then
         p.DbType = DbType.DateTime
      ElseIf TypeOf value Is TimeSpan Then
         p.DbType = DbType.Time
      ElseIf TypeOf value Is Byte Then
         p.DbType = DbType.Byte
      ElseIf TypeOf value Is Byte() Then
         p.DbType = DbType.Binary
      End If
      Select Case _connectionType
         Case ManagedCollectionTypes.OleDb, ManagedCollectionTypes.ODBC
            command.CommandText &= "?"
         Case ManagedCollectionTypes.SqlServer
            command.CommandText &= p.ParameterName
         Case Else
            command.CommandText &= p.ParameterName
      End Select

      command.Parameters.Add(p)
   End Sub

   ''' <summary>
   ''' Opens only when Closed; any other state is left as it is.
   ''' </summary>
   Public Sub ConnectionOpen()
      If _connection.State = ConnectionState.Closed Then
         _connection.Open()
      End If
   End Sub

   ''' <summary>
   ''' Closes whatever its current state and whoever opened it.
   ''' </summary>
   Public Sub ConnectionClose()
      _connection.Close()
   End Sub

   Public ReadOnly Property ConnectionState() As ConnectionState
      Get
         Return _connection.State
      End Get
   End Property

   ''' <summary>
   ''' Commits all tables of the DataSet together; a Nothing DataSet does nothing. updateSource is
   ''' passed to Update, where it decides whether server-returned values are written back.
   ''' </summary>
   Public Sub Commit(ByVal dataset As DataSet, Optional ByVal updateSource As Boolean = False)
      If dataset Is Nothing Then Exit Sub
      Dim t(dataset.Tables.Count - 1) As DataTable
      dataset.Tables.CopyTo(t, 0)
      Update(t, updateSource)
   End Sub

   Public Sub Commit(ByVal ParamArray tables() As DataTable)
      Update(tables, False)
   End Sub

   ''' <summary>
   ''' Same as Commit but also writes values returned by the server back into the caller's tables.
   ''' </summary>
   Public Sub CommitAndUpdateSource(ByVal ParamArray tables() As DataTable)
      Update(tables, True)
   End Sub

   ''' <summary>
   ''' Saves the pending changes of the given tables in one transaction. Tables without changes are
   ''' skipped, and if none has changes, or a handler cancels UpdatingTables, nothing reaches the
   ''' database. The first failing table stops the loop and rolls everything back. AcceptChanges
   ''' runs on the caller's tables only after a commit, so on failure their pending changes remain
   ''' for another attempt.
   ''' </summary>
   Private Sub Update(ByVal tables() As DataTable, ByVal updateSource As Boolean)
      Dim abortOperation As Boolean = False
      Dim updateBuilder As Exception = Nothing
      Dim transactionActive As Boolean = False
      Try
         MutexWait()
         _RowUpdatedEventArgs = Nothing
         ' Despite the names, changedTables receives the caller's tables and originalTables their
         ' GetChanges copies. Both arrays grow together, so index t pairs a table with its copy.
         Dim changedTables(-1), originalTables(-1) As DataTable
         Dim index As Integer = 0
         For c As Integer = 0 To tables.Length - 1
            Dim originalTable As DataTable = tables(c)
            Dim updatingTable As DataTable = originalTable.GetChanges
            If Not updatingTable Is Nothing Then
               ReDim Preserve changedTables(index), originalTables(index)
               changedTables(index) = originalTable
               originalTables(index) = updatingTable
               index += 1
            End If
         Next
         ' Exit Sub inside Try still runs Finally, which releases the mutex; transactionActive is
         ' still False, so nothing is rolled back.
         If index = 0 Then Exit Sub
         Dim e As New UpdatingTablesEventArgs(originalTables)
         RaiseEvent UpdatingTables(Me, e)
         If e.Cancel Then Exit Sub

         ' Only the caller's tables are sorted. The loop below reorders the copies to match by
         ' TableName, which GetChanges keeps, taking the first copy whose name matches, so each
         ' table in one call needs a distinct name.
         SortTableList(changedTables)
         Dim savedTables(originalTables.Length - 1) As DataTable
         Array.Copy(originalTables, savedTables, originalTables.Length)
         ReDim originalTables(savedTables.Length - 1)
         For t As Integer = 0 To changedTables.Length - 1
            Dim x As Integer = -1
            Do
               x += 1
            Loop While changedTables(t).TableName <> savedTables(x).TableName
            originalTables(t) = savedTables(x)
         Next

         ' Opened here and closed after commit or rollback, whatever its earlier state;
         ' SortTablesFromDatabase has already opened and closed it on its own.
         ConnectionOpen()
         ' Set on the shared command before the builder generates each table's commands from it.
         _command.Transaction = _connection.BeginTransaction
         transactionActive = True
         Dim index2 As Integer = 0
         Do
            Dim updatingTable As DataTable = originalTables(index2)
            Try
               ' Points _command, and so the adapter's SelectCommand, at this table so the builder
               ' generates statements for it.
               CreateSelectCommand(updatingTable.TableName, String.Empty, String.Empty)
               PrepareBuilderCommands(updateSource)

               ' Sends the copy's inserted, modified and deleted rows; the caller's table itself
               ' is not changed here.
               _adapter.Update(updatingTable)
            Catch x As SystemException
               ' A failing row was reported through RowUpdated just before the exception, so
               ' the message is built from that captured event; without it (e.g. the builder
               ' failed) it carries the exception's message.
               abortOperation = True
               Dim errorMessage As String = CreateUpdateErrorMessage(x)
               updateBuilder = New Exception(errorMessage)
            End Try
            index2 += 1
         Loop While Not abortOperation AndAlso index2 < originalTables.Length

         If Not abortOperation Then
            _command.Transaction.Commit()
         Else
            _command.Transaction.Rollback()
         End If
         transactionActive = False

         _connection.Close()

         ' With updateSource, the caller's Added rows are deleted first (deleting an Added row
         ' removes it outright). The saved copies, which carry any values returned by the server,
         ' are then merged or loaded back, so a new row whose key changed on the server does not
         ' remain beside its refreshed version.
         If Not abortOperation Then
            'accept valid changes
            For t As Integer = 0 To originalTables.Length - 1
               Dim originalTable As DataTable = changedTables(t)
               Dim updatedTable As DataTable = originalTables(t)
               If updateSource Then
                  Dim added As DataRow() = originalTable.Select(String.Empty, String.Empty, DataViewRowState.Added)
                  For Each row As DataRow In added
                     row.Delete()
                  Next
                  If Not originalTable.DataSet Is Nothing Then
                     ' Merge matches rows by primary key across the DataSet's table with the same
                     ' name.
                     originalTable.DataSet.Merge(updatedTable)
                  Else
                     For Each row As DataRow In updatedTable.Rows
                        ' LoadDataRow with False updates the row with the same primary key or adds
                        ' a new one; AcceptChanges below leaves every row Unchanged.
                        originalTable.LoadDataRow(row.ItemArray, False)
                     Next
                  End If
               End If
               originalTable.AcceptChanges()
            Next
         Else
            ' updateBuilder is a plain Exception, which the Catch below (SystemException only)
            ' does not rewrap.
            Throw updateBuilder
         End If
      Catch x As SystemException
         Throw New ApplicationException(x.Message)
      Finally
         Try
            ' transactionActive is still True only when something threw between BeginTransaction
            ' and the commit or rollback. The transaction is then rolled back and the connection
            ' closed before the mutex is released.
            If transactionActive Then _command.Transaction.Rollback()
         Finally
            If transactionActive Then _connection.Close()
            MutexRelease()
         End Try
      End Try

   End Sub

   ''' <summary>
   ''' Builds the message from the last RowUpdated event captured during Update, or from x when
   ''' no failing row was captured. The key values of the failing row are listed after it.
   ''' </summary>
   Private Function CreateUpdateErrorMessage(ByVal x As Exception) As String
      ' Captured in Update by the RowUpdated handler; Nothing when the failure came before any row
      ' was sent.
      Dim e As System.Data.Common.RowUpdatedEventArgs = _RowUpdatedEventArgs
      Dim errorMessage As String = S("E' impossibile eseguire l'operazione richiesta. {0}" & _connection.Database & vbCrLf & vbCrLf)
      If e Is Nothing OrElse e.Errors Is Nothing Then Return errorMessage & x.Message
      ' A heading specific to the statement type replaces the generic first line.
      If e.StatementType = StatementType.Batch Then
         errorMessage = S("Si è verificato un errore durante l'esecuzione del comando 'Batch' ")
      ElseIf e.StatementType = StatementType.Delete Then
         errorMessage = S("Si è verificato un errore durante l'esecuzione del comando di cancellazione dei dati")
      ElseIf e.StatementType = StatementType.Insert Then
         errorMessage = S("Si è verificato un errore durante l'esecuzione del comando di inserimento dei dati")
      ElseIf e.StatementType = StatementType.Select Then
         errorMessage = S("Si è verificato un errore durante l'esecuzione del comando di selezione dei dati")
      ElseIf e.StatementType = StatementType.Update Then
         errorMessage = S("Si è verificato un errore durante l'esecuzione del comando di aggiornamento dei dati")
      End If
      errorMessage &= vbCrLf & vbCrLf & e.Errors.Message & vbCrLf & vbCrLf

      'Dettaglio record errore
      errorMessage &= S("Informazioni specifiche sull'errore:") & vbCrLf & vbCrLf
      errorMessage &= "DataBase:" & _connection.DataSource & vbCrLf & vbCrLf
      errorMessage &= S("Tabella:") & e.Row.Table.TableName & vbCrLf

      errorMessage &= "Record:" & vbCrLf
      For Each col As DataColumn In e.Row.Table.PrimaryKey
         errorMessage &= col.ColumnName & "="
         ' A deleted row has no Current version, so its key values are read from Original.
         If e.StatementType <> StatementType.Delete Then
            errorMessage &= e.Row.Item(col.ColumnName, DataRowVersion.Current).ToString
         Else
            errorMessage &= e.Row.Item(col.ColumnName, DataRowVersion.Original).ToString
         End If
         errorMessage &= vbCrLf
      Next

      Return errorMessage
   End Function

   ''' <summary>
   ''' tables.Length is read as a Boolean, so an empty array is left alone; mode None leaves the
   ''' order as given.
   ''' </summary>
   Private Sub SortTableList(ByVal tables() As DataTable)
      If Not tables Is Nothing AndAlso tables.Length Then
         If _sortTableMode = SortingTableMode.FromDataset Then
            Array.Sort(tables, New CompareDatasetTables)
         ElseIf _sortTableMode = SortingTableMode.FromDatabase Then
            SortTablesFromDatabase(tables)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Reads foreign-key metadata for the tables and sorts them with CompareDatabaseTables so
   ''' referenced tables come first. It runs before Update opens its transaction and opens and
   ''' closes the connection itself. ODBC has no branch, so its tables keep their order.
   ''' </summary>
   Private Sub SortTablesFromDatabase(ByVal tables() As DataTable)
      Dim tableSchema As New DataTable
      If _connectionType = ManagedCollectionTypes.SqlServer Then

         ConnectionOpen()
         tableSchema.TableName = "INFORMATION_SCHEMA"
         ClearCommand()
         _command.CommandType = CommandType.Text
         ' Joins each foreign-key constraint to the table that owns it (TABLE_NAME, the child) and
         ' to the table of the key it references (REFERENCED_TABLE_NAME, the parent). Only
         ' constraints owned by the tables being saved are kept.
         _command.CommandText = " SELECT INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS.CONSTRAINT_NAME,INFORMATION_SCHEMA.CONSTRAINT_TABLE_USAGE.TABLE_NAME, "
         _command.CommandText &= "INFORMATION_SCHEMA.KEY_COLUMN_USAGE.TABLE_NAME AS REFERENCED_TABLE_NAME FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS "
         _command.CommandText &= "inner join INFORMATION_SCHEMA.KEY_COLUMN_USAGE "
         _command.CommandText &= "on INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS.UNIQUE_CONSTRAINT_NAME=INFORMATION_SCHEMA.KEY_COLUMN_USAGE.CONSTRAINT_NAME "
         _command.CommandText &= "inner join INFORMATION_SCHEMA.CONSTRAINT_TABLE_USAGE "
         _command.CommandText &= "on INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS.CONSTRAINT_NAME=INFORMATION_SCHEMA.CONSTRAINT_TABLE_USAGE.CONSTRAINT_NAME "
         _command.CommandText &= "WHERE INFORMATION_SCHEMA.CONSTRAINT_TABLE_USAGE.TABLE_NAME IN ("
         For t As Integer = 0 To tables.Length - 1
            If t > 0 Then _command.CommandText &= ","
            ' One parameter per table inside IN (...), comma-separated, named @1, @2, ... in table
            ' order.
            AddInputParameter(_command, tables(t).TableName)
         Next
         _command.CommandText &= ")"

         ' InternalFill is called directly: Update already holds the mutex, and the adapter's
         ' SelectCommand is _command.
         InternalFill(tableSchema, Nothing, True)
         _command.Parameters.Clear()
         ConnectionClose()
         Array.Sort(tables, New CompareDatabaseTables(tableSchema, "REFERENCED_TABLE_NAME", "TABLE_NAME"))
      ElseIf _connectionType = ManagedCollectionTypes.OleDb Then
         Dim conn As OleDbConnection = CType(_connection, OleDbConnection)
         ConnectionOpen()
         ' OLE DB's Foreign_Keys rowset is read without restrictions, so it lists every foreign
         ' key in the database. PK_TABLE_NAME is the referenced table and FK_TABLE_NAME the
         ' referencing one.
         tableSchema = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Foreign_Keys, Nothing)
         ConnectionClose()
         Array.Sort(tables, New CompareDatabaseTables(tableSchema, "PK_TABLE_NAME", "FK_TABLE_NAME"))
      ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim originalDB As String = _connection.Database
         Dim informationSchema As String = "Information_Schema"

         ConnectionOpen()
         ' REFERENTIAL_CONSTRAINTS lives in information_schema, so the connection switches there
         ' and back. originalDB was captured first, both to filter by CONSTRAINT_SCHEMA and to
         ' restore the database.
         _connection.ChangeDatabase(informationSchema)
         tableSchema.TableName = "REFERENTIAL_CONSTRAINTS"
         CreateSelectCommand(tableSchema.TableName, String.Empty, String.Empty, -1)
         ' CreateSelectCommand leaves a trailing space after the table name, so WHERE can be
         ' appended directly.
         _command.CommandText &= "WHERE CONSTRAINT_SCHEMA = "
         AddInputParameter(_command, originalDB)
         _command.CommandText &= " AND TABLE_NAME IN ("
         For t As Integer = 0 To tables.Length - 1
            If t > 0 Then _command.CommandText &= ","
            AddInputParameter(_command, tables(t).TableName)
         Next
         _command.CommandText &= ")"
         InternalFill(tableSchema, Nothing, True)
         _command.Parameters.Clear()
         _connection.ChangeDatabase(originalDB)
         ConnectionClose()
         Array.Sort(tables, New CompareDatabaseTables(tableSchema, "REFERENCED_TABLE_NAME", "TABLE_NAME"))
      End If
      tableSchema.Dispose()
      tableSchema = Nothing
   End Sub

   ''' <summary>
   ''' Caches column metadata per table name, in the case given. If reading fails it returns Nothing
   ''' without caching, so the next call tries again. For ODBC, GetColumnsInfo yields Nothing, which
   ''' is cached, and every getter below answers that with its default.
   ''' </summary>
   Public Function GetTableStructure(ByVal tableName As String) As DataTable
      Dim columnsInfo As DataTable = Nothing
      If Not _columnsInfo.Contains(tableName) Then
         Try
            columnsInfo = GetColumnsInfo(tableName)
         Catch ex As Exception
            Return Nothing
         End Try
         _columnsInfo.Add(tableName, columnsInfo)
      Else
         columnsInfo = CType(_columnsInfo(tableName), DataTable)
      End If
      Return columnsInfo
   End Function

   Public ReadOnly Property ConnectionString() As String
      Get
         Return _connection.ConnectionString
      End Get
   End Property

   Public Property Timeout() As Integer
      Get
         Return _command.CommandTimeout
      End Get
      Set(Value As Integer)
         ' Applies to the shared command that the load, query and execute methods use.
         _command.CommandTimeout = Value
      End Set
   End Property

   ''' <summary>
   ''' Returns one row per column of tableName, in a table named "COLUMNS". SQL Server and MySQL
   ''' read INFORMATION_SCHEMA.COLUMNS, and OLE DB uses its Columns schema rowset. The connection
   ''' goes back to its earlier open or closed state.
   ''' </summary>
   Private Function GetColumnsInfo(ByVal tableName As String) As DataTable
      Dim columnsInfo As DataTable = Nothing
      Dim savedState As ConnectionState = _connection.State
      If _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim sql As String
         ConnectionOpen()
         ' Filtered by table name only, so same-named tables in other schemas of the database add
         ' rows too.
         sql = "SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @{0}"
         ' ExecuteQuery turns "@{0}" into a parameter and takes the mutex, which is reentrant if
         ' the caller already holds it.
         columnsInfo = ExecuteQuery(sql, tableName)
         columnsInfo.TableName = "COLUMNS"
         If savedState = ConnectionState.Closed Then ConnectionClose()
      ElseIf _connectionType = ManagedCollectionTypes.OleDb Then
         Dim conn As OleDbConnection = CType(_connection, OleDbConnection)
         ConnectionOpen()
         ' The restrictions are catalog, schema, table and column; only the table is given.
         columnsInfo = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tableName, Nothing})
         If savedState = ConnectionState.Closed Then ConnectionClose()
         columnsInfo.TableName = "COLUMNS"
      ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim informationSchema As String = "Information_Schema"
         Dim originalDB As String = _connection.Database

         ConnectionOpen()
         _connection.ChangeDatabase(informationSchema)
         ' TABLE_SCHEMA is matched against the database in use before the switch, so tables of
         ' other databases are excluded.
         Dim sql As String = "SELECT * FROM " & QuoteName("COLUMNS") & " WHERE TABLE_SCHEMA = @{0} AND TABLE_NAME = @{1}"
         columnsInfo = ExecuteQuery(sql, originalDB, tableName)
         columnsInfo.TableName = "COLUMNS"
         _connection.ChangeDatabase(originalDB)
         If savedState = ConnectionState.Closed Then ConnectionClose()
      End If
      Return columnsInfo
   End Function

   ''' <summary>
   ''' columnName goes inside apostrophes in a Select filter. OLE DB reports IS_NULLABLE as a
   ''' Boolean, the INFORMATION_SCHEMA views as the text YES or NO. Unknown tables or columns give
   ''' False, as does ODBC.
   ''' </summary>
   Public Function GetColumnAllowNull(ByVal tableName As String, ByVal columnName As String) As Boolean Implements IDataStructure.GetColumnAllowNull
      Dim columnsInfo As DataTable = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return False

      If _connectionType = ManagedCollectionTypes.OleDb Then
         Dim where() As DataRow = columnsInfo.Select("column_name = '" & columnName & "'")
         If where.Length = 0 Then Return False
         Return CBool(where(0).Item("IS_NULLABLE"))
      ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return False
         Return where(0).Item("IS_NULLABLE").ToString = "YES"
      ElseIf _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return False
         Return where(0).Item("IS_NULLABLE").ToString = "YES"
      End If
      Return False
   End Function

   ''' <summary>
   ''' 0 covers non-character columns, NULL lengths and unknown columns. On OLE DB, a text column
   ''' reporting length 0 with one of the listed OleDbType names is given &amp;H7FFFFFFF: a
   ''' LongVarWChar column with length 0 returns 2147483647.
   ''' </summary>
   Public Function GetColumnMaxLength(ByVal tableName As String, ByVal columnName As String) As Long Implements IDataStructure.GetColumnMaxLength
      Dim columnsInfo As DataTable = Nothing
      columnsInfo = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return 0
      If _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("CHARACTER_MAXIMUM_LENGTH") Then Return 0
         Return CLng(where(0).Item("CHARACTER_MAXIMUM_LENGTH"))
      ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("CHARACTER_MAXIMUM_LENGTH") Then Return 0
         Return CLng(where(0).Item("CHARACTER_MAXIMUM_LENGTH"))
      ElseIf _connectionType = ManagedCollectionTypes.OleDb Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("CHARACTER_MAXIMUM_LENGTH") Then Return 0
         Dim tmp As Long = CLng(where(0).Item("CHARACTER_MAXIMUM_LENGTH"))
         If tmp = 0 Then
            ' GetColumnDataTypeName returns OleDbType names on OLE DB, so these Case labels
            ' compare names, not numeric codes.
            Select Case CType(Me.GetColumnDataTypeName(tableName, columnName), String)
               Case OleDbType.VarChar.ToString, _
                  OleDbType.LongVarChar.ToString, _
                  OleDbType.LongVarWChar.ToString, _
                  OleDbType.VarWChar.ToString, _
                  OleDbType.WChar.ToString, _
                  OleDbType.BSTR.ToString
                  tmp = &H7FFFFFFF
            End Select
         End If
         Return tmp
      End If
      Return 0
   End Function

   ''' <summary>
   ''' The value is read as Integer and widened to Long; 0 stands for NULL or an unknown column, and
   ''' ODBC always gives 0.
   ''' </summary>
   Public Function GetColumnNumericPrecision(ByVal tableName As String, ByVal columnName As String) As Long Implements IDataStructure.GetColumnNumericPrecision
      Dim columnsInfo As DataTable = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return 0
      If _connectionType = ManagedCollectionTypes.OleDb OrElse _
         _connectionType = ManagedCollectionTypes.MySQL_5 OrElse _
         _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("NUMERIC_PRECISION") Then Return 0

         Return CType(where(0).Item("NUMERIC_PRECISION"), Integer)
      End If
      Return 0
   End Function

   ''' <summary>
   ''' Same lookup as GetColumnNumericPrecision but on NUMERIC_SCALE, with 0 for NULL, unknown
   ''' columns and ODBC.
   ''' </summary>
   Public Function GetColumnNumericScale(ByVal tableName As String, ByVal columnName As String) As Long Implements IDataStructure.GetColumnNumericScale
      Dim columnsInfo As DataTable = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return 0
      If _connectionType = ManagedCollectionTypes.OleDb OrElse _
         _connectionType = ManagedCollectionTypes.MySQL_5 OrElse _
         _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("NUMERIC_SCALE") Then Return 0

         Return CType(where(0).Item("NUMERIC_SCALE"), Integer)
      End If
      Return 0
   End Function

   ''' <summary>
   ''' Only OLE DB (DESCRIPTION) and MySQL (COLUMN_COMMENT) have a comment column here; the other
   ''' providers always give an empty string.
   ''' </summary>
   Public Function GetColumnComment(ByVal tableName As String, ByVal columnName As String) As String Implements IDataStructure.GetColumnComment
      Dim columnsInfo As DataTable = Nothing
      columnsInfo = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return String.Empty
      If _connectionType = ManagedCollectionTypes.OleDb Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("DESCRIPTION") Then Return String.Empty

         Return CType(where(0).Item("DESCRIPTION").ToString(), String)
      ElseIf _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("COLUMN_COMMENT") Then Return String.Empty

         Return CType(where(0).Item("COLUMN_COMMENT").ToString(), String)
      ElseIf _connectionType = ManagedCollectionTypes.SqlServer Then
         Return String.Empty
      ElseIf _connectionType = ManagedCollectionTypes.ODBC Then
         Return String.Empty
      End If
      Return String.Empty
   End Function

   ''' <summary>
   ''' SQL Server and MySQL give the type name as text. OLE DB gives a numeric code, which is
   ''' converted to its OleDbType name, so 130 becomes "WChar".
   ''' </summary>
   Public Function GetColumnDataTypeName(ByVal tableName As String, ByVal columnName As String) As String Implements IDataStructure.GetColumnDataTypeName
      Dim columnsInfo As DataTable = Nothing
      columnsInfo = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return String.Empty
      If _connectionType = ManagedCollectionTypes.SqlServer OrElse _
         _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("DATA_TYPE") Then Return String.Empty

         Return where(0).Item("DATA_TYPE").ToString
      ElseIf _connectionType = ManagedCollectionTypes.OleDb Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("DATA_TYPE") Then Return String.Empty

         Dim dbType As OleDbType = CType(where(0).Item("DATA_TYPE").ToString, OleDbType)
         Return dbType.ToString
      End If
      Return String.Empty
   End Function

   Public Function GetColumnDefaultValue(ByVal tableName As String, ByVal columnName As String) As String Implements IDataStructure.GetColumnDefaultValue
      Dim columnsInfo As DataTable = Nothing
      columnsInfo = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return String.Empty
      If _connectionType = ManagedCollectionTypes.OleDb OrElse _
         _connectionType = ManagedCollectionTypes.MySQL_5 Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("COLUMN_DEFAULT") Then Return String.Empty

         Return where(0).Item("COLUMN_DEFAULT").ToString
      ElseIf _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return String.Empty
         If where(0).IsNull("COLUMN_DEFAULT") Then Return String.Empty

         ' SQL Server stores defaults wrapped in parentheses. Every leading "(" and trailing ")"
         ' is stripped, so "((0))" becomes "0" and "('abc')" becomes "'abc'".
         Dim coldefault As String = where(0).Item("COLUMN_DEFAULT").ToString
         coldefault = coldefault.TrimStart("(".ToCharArray)
         coldefault = coldefault.TrimEnd(")".ToCharArray)

         Return coldefault

      Else
         Return String.Empty
      End If
   End Function

   ''' <summary>
   ''' Unknown columns and NULL positions give 0; ODBC throws rather than answering with a default.
   ''' </summary>
   Public Function GetColumnOrdinalPosition(ByVal tableName As String, ByVal columnName As String) As Long Implements IDataStructure.GetColumnOrdinalPosition
      Dim columnsInfo As DataTable = GetTableStructure(tableName)
      If columnsInfo Is Nothing Then Return 0

      If _connectionType = ManagedCollectionTypes.OleDb OrElse _
         _connectionType = ManagedCollectionTypes.MySQL_5 OrElse _
         _connectionType = ManagedCollectionTypes.SqlServer Then
         Dim where() As DataRow = columnsInfo.Select("COLUMN_NAME = '" & columnName & "'")
         If where.Length = 0 Then Return 0
         If where(0).IsNull("ORDINAL_POSITION") Then Return 0

         Return CInt(where(0).Item("ORDINAL_POSITION"))
      Else
         Throw New Exception(S("Metodo GetColumnOrdinalPosition - Funzionalità non ancora implementata con provider attuale"))
      End If

   End Function

   ''' <summary>
   ''' Returns the enum member's name, e.g. "MySQL_5".
   ''' </summary>
   Public Function GetDataDriver() As String Implements IDataStructure.GetDataDriver
      Return _connectionType.ToString
   End Function
#End Region ' IDataStructure Implementation 

#Region " Column Info "

   ''' <summary>
   ''' False by default, so the mutex is taken only after a caller turns this on. MutexWait and
   ''' MutexRelease each read it separately, so it needs to keep one value while a call is in
   ''' progress.
   ''' </summary>
   Public Property MutexProtected As Boolean

   ''' <summary>
   ''' WaitOne blocks with no timeout. A Mutex is reentrant for its owning thread, so nested calls
   ''' such as LoadTable(String) into GetSchema each add a count that the matching release removes.
   ''' </summary>
   Private Function MutexWait() As Boolean
      If MutexProtected Then Return _mutex.WaitOne
      Return True
   End Function

   Private Sub MutexRelease()
      If MutexProtected Then _mutex.ReleaseMutex()
   End Sub

#End Region 'Column Info

End Class
