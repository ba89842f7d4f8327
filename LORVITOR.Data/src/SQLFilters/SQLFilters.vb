' Defines filter types that each append one condition on a column to a command's text and pass
' their values to the command through database.AddCommandParameter, never as literal SQL.
' QueryBase.AddSqlFilters clears the command text before it calls AddToCommand, so each filter
' writes only its own fragment. It then joins that fragment to the earlier ones with AND. Each
' fragment starts with a space followed by the column name exactly as given. The three LIKE
' filters build their pattern by adding % wildcards to the value's ToString.
Imports System.ComponentModel

Namespace SQLFilters

    ''' <summary>
    ''' Base type for all filters. It holds the column name, and the AddToCommand result tells
    ''' AddSqlFilters whether it may put an AND in front of the fragment.
    ''' </summary>
    Public MustInherit Class SQLFilter

        ''' <summary>
        ''' Implementations append their fragment to the end of command.CommandText and add the
        ''' matching parameters in the same order as the text. Every filter in this file returns
        ''' True.
        ''' </summary>
        Public MustOverride Function AddToCommand(ByVal database As Database, ByVal command As System.Data.Common.DbCommand) As Boolean

        ''' <summary>
        ''' Written into the SQL text without quoting, so it has to be a column expression the
        ''' database accepts.
        ''' </summary>
        Private _columnName As String

        <Category("LORVITOR"), Description("Nome colonna su cui implementare la condizione."), DefaultValue("")> _
          Public Property ColumnName() As String
            Get
                Return _columnName
            End Get
            Set(ByVal value As String)
                _columnName = value
            End Set
        End Property

        Public Sub New(ByVal columnName As String)
            _columnName = columnName
        End Sub

    End Class

    ''' <summary>
    ''' Starts-with match: column LIKE value followed by %.
    ''' </summary>
    Public Class Begins
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " LIKE "
            ' For example, Value "Ros" gives the parameter "Ros%". Value must not be Nothing,
            ' because ToString is called on it.
            database.AddCommandParameter(command, _value.ToString & "%", ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Range filter whose SQL depends on which bounds are set.
    ''' </summary>
    Public Class Bewteen
        Inherits SQLFilter

        Private _fromValue As Object
        Private _toValue As Object

        Public Property FromValue() As Object
            Get
                Return _fromValue
            End Get
            Set(ByVal value As Object)
                _fromValue = value
            End Set
        End Property

        Public Property ToValue() As Object
            Get
                Return _toValue
            End Get
            Set(ByVal value As Object)
                _toValue = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            ' With both bounds, BETWEEN includes both ends; for example, 10 and 20 give " Price
            ' BETWEEN p AND p" with two parameters. If only one bound is set, the filter falls
            ' back to >= or <= on that bound.
            If _fromValue IsNot Nothing AndAlso _toValue IsNot Nothing Then
                command.CommandText &= " " & ColumnName & " BETWEEN "
                database.AddCommandParameter(command, _fromValue, ParameterDirection.Input)
                command.CommandText &= " AND "
                database.AddCommandParameter(command, _toValue, ParameterDirection.Input)
            ElseIf _fromValue IsNot Nothing Then
                command.CommandText &= " " & ColumnName & " >= "
                database.AddCommandParameter(command, _fromValue, ParameterDirection.Input)
            ElseIf _toValue IsNot Nothing Then
                command.CommandText &= " " & ColumnName & " <= "
                database.AddCommandParameter(command, _toValue, ParameterDirection.Input)
            End If
            ' Returns True even when neither bound is set and nothing was appended. AddSqlFilters
            ' then finds empty text and adds no AND, so the filter has no effect.
            Return True
        End Function

        ''' <summary>
        ''' The second bound's parameter is written in brackets because To is a Visual Basic
        ''' keyword.
        ''' </summary>
        Sub New(ByVal columnName As String, ByVal from As Object, ByVal [to] As Object)
            MyBase.New(columnName)
            _fromValue = from
            _toValue = [to]
        End Sub

    End Class

    ''' <summary>
    ''' Substring match: the value is wrapped in % on both sides.
    ''' </summary>
    Public Class Contains
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " LIKE "
            ' For example, Value "ab" gives "%ab%". A Nothing value would make ToString throw.
            database.AddCommandParameter(command, "%" & _value.ToString & "%", ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Ends-with match: % is placed before the value.
    ''' </summary>
    Public Class Ends
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " LIKE "
            ' For example, Value "son" gives "%son". Value must not be Nothing.
            database.AddCommandParameter(command, "%" & _value.ToString, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Equality test; unlike the LIKE filters, the value is passed to AddCommandParameter as an
    ''' object, not converted to a string.
    ''' </summary>
    Public Class Equal
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " = "
            database.AddCommandParameter(command, _value, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Strict greater-than on the column; the value is passed as a parameter as it is.
    ''' </summary>
    Public Class Greater
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " > "
            database.AddCommandParameter(command, _value, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Inclusive lower bound, the same as Bewteen when only FromValue is set.
    ''' </summary>
    Public Class GreaterOrEqual
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " >= "
            database.AddCommandParameter(command, _value, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Strict less-than on the column; the value is passed as a parameter as it is.
    ''' </summary>
    Public Class Less
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " < "
            database.AddCommandParameter(command, _value, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

    ''' <summary>
    ''' Inclusive upper bound, the same as Bewteen when only ToValue is set.
    ''' </summary>
    Public Class LessOrEqual
        Inherits SQLFilter

        Private _value As Object

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Function AddToCommand(ByVal database As LORVITOR.Data.Database, ByVal command As System.Data.Common.DbCommand) As Boolean
            command.CommandText &= " " & ColumnName & " <= "
            database.AddCommandParameter(command, _value, ParameterDirection.Input)
            Return True
        End Function

        Sub New(ByVal columnName As String, ByVal value As Object)
            MyBase.New(columnName)
            _value = value
        End Sub

    End Class

End Namespace
