' Builds a complete SELECT statement in a DbCommand from a column list and the FROM, GROUP BY,
' HAVING and ORDER BY strings, on top of the WHERE clause made by the base class from its SQL
' filters. SetCommandText first lets BuildWhereClause fill command.CommandText with the WHERE text
' (or leave it empty) and add the filter parameters. It then puts SELECT and FROM in front and
' appends the optional clauses. The clause strings are copied into the SQL exactly as given.
Imports System.ComponentModel

Public Class Query
    Inherits QueryBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The collection is handed out by reference, so callers add columns to it directly. If it is
    ''' left empty, SetCommandText selects "*".
    ''' </summary>
    Private ColumnsValue As New Specialized.StringCollection
    ''' <summary>
    ''' Colonne selezionate. Nel caso non vengano specificate saranno selezionate tutte le colonne.
    ''' </summary>
    <Category("LORVITOR"), Description("Colonne selezionate. Nel caso non vengano specificate saranno selezionate tutte le colonne."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As Specialized.StringCollection
        Get
            Return ColumnsValue
        End Get
    End Property

    ''' <summary>
    ''' Inserted after " FROM " without any change, so it must be valid table or join text for the
    ''' target database.
    ''' </summary>
    Private FromValue As String = String.Empty
    ''' <summary>
    ''' Clausola FROM.
    ''' </summary>
    <Category("LORVITOR"), Description("Clausola FROM."), DefaultValue("")> _
    Public Property From() As String
        Get
            Return FromValue
        End Get
        Set(ByVal value As String)
            FromValue = value
        End Set
    End Property

    ''' <summary>
    ''' Empty means no GROUP BY clause is written.
    ''' </summary>
    Private GroupByValue As String = String.Empty
    ''' <summary>
    ''' Clausola GROUP BY.
    ''' </summary>
    <Category("LORVITOR"), Description("Clausola GROUP BY."), DefaultValue("")> _
    Public Property GroupBy() As String
        Get
            Return GroupByValue
        End Get
        Set(ByVal value As String)
            GroupByValue = value
        End Set
    End Property

    ''' <summary>
    ''' Empty means no HAVING clause; a non-empty value is written even when GroupBy is empty.
    ''' </summary>
    Private HavingValue As String = String.Empty
    ''' <summary>
    ''' Clausola HAVING.
    ''' </summary>
    <Category("LORVITOR"), Description("Clausola HAVING."), DefaultValue("")> _
    Public Property Having() As String
        Get
            Return HavingValue
        End Get
        Set(ByVal value As String)
            HavingValue = value
        End Set
    End Property

    ''' <summary>
    ''' Empty means no ORDER BY clause is written.
    ''' </summary>
    Private OrderByValue As String = String.Empty
    ''' <summary>
    ''' Clausola ORDER BY.
    ''' </summary>
    <Category("LORVITOR"), Description("Clausola ORDER BY."), DefaultValue("")> _
    Public Property OrderBy() As String
        Get
            Return OrderByValue
        End Get
        Set(ByVal value As String)
            OrderByValue = value
        End Set
    End Property

    ''' <param name="command">Comando da eseguire.</param>
    Friend Overrides Sub SetCommandText(ByVal database As Database, ByVal command As Common.DbCommand)

        ' This call must come first. BuildWhereClause reads the command's current text as filter
        ' text and puts "WHERE " in front of it, so the command text should be empty on entry. The
        ' SELECT and FROM part is then placed before that result.
        BuildWhereClause(database, command)

        ' Joins the columns with commas in collection order; for example, "Id" and "Name" give
        ' "Id,Name".
        Dim colString As String = String.Empty
        For Each col As String In ColumnsValue
            If Not String.IsNullOrEmpty(colString) Then
                colString &= ","
            End If
            colString &= col
        Next
        If colString = String.Empty Then colString = "*"

        ' For example, with columns Id and Name, From "Orders" and one Equal filter, the text
        ' becomes "SELECT Id,Name", then " FROM Orders ", then the WHERE text, each on its own
        ' line.
        command.CommandText = "SELECT " & colString & vbCrLf + " FROM " & FromValue & " " & vbCrLf & _
            command.CommandText

        ' The clauses are appended in the order SQL requires: GROUP BY, then HAVING, then ORDER
        ' BY.
        If GroupByValue <> String.Empty Then
            command.CommandText &= vbCrLf + " GROUP BY " & GroupByValue
        End If

        If HavingValue <> String.Empty Then
            command.CommandText &= vbCrLf + " HAVING " & HavingValue
        End If

        If OrderByValue <> String.Empty Then
            command.CommandText &= vbCrLf + " ORDER BY " & OrderByValue
        End If

    End Sub

End Class
