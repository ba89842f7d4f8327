''' <summary>
''' Typed DataSet of the security settings: Users (each with its card), TimeZones (one band a day,
''' Sunday to Saturday) and Authorizations (the time zones each user may enter in).
''' </summary>
Public Class SecuritySettingsSchema
    Inherits DataSet

    ''' <summary>
    ''' Each property returns the one table made in the constructor, the same instance held in
    ''' Tables.
    ''' </summary>
    Public ReadOnly Property Users As UsersDataTable
    Public ReadOnly Property TimeZones As TimeZonesDataTable
    Public ReadOnly Property Authorizations As AuthorizationsDataTable

    Public Sub New()
        MyBase.New("SecuritySettingsSchema")
        _Users = New UsersDataTable()
        _TimeZones = New TimeZonesDataTable()
        _Authorizations = New AuthorizationsDataTable()
        ' With all three tables in Tables, one AcceptChanges on the dataset settles every row. No
        ' relation links the tables, so removing a user leaves its Authorizations rows in place.
        Tables.AddRange(New DataTable() {_Users, _TimeZones, _Authorizations})
    End Sub

    Public Class UsersDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "Users"
            Columns.Add("EnrollNumber", GetType(Integer))
            Columns.Add("Name", GetType(String)).DefaultValue = ""
            Columns.Add("CardNumber", GetType(String)).DefaultValue = ""
            ' EnrollNumber is the key, so adding a second row with the same number throws
            ' ConstraintException.
            PrimaryKey = New DataColumn() {Columns("EnrollNumber")}
        End Sub

        Public Function AddUsersRow(ByVal enrollNumber As Integer, ByVal name As String, ByVal cardNumber As String) As UsersRow
            ' Values go in column order (EnrollNumber, Name, CardNumber); Rows.Add creates the row
            ' through NewRowFromBuilder, so the cast to UsersRow holds.
            Return CType(Rows.Add(enrollNumber, name, cardNumber), UsersRow)
        End Function

        ''' <summary>
        ''' This override and GetRowType make every row of the table a UsersRow, which the typed
        ''' properties and casts need.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New UsersRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(UsersRow)
        End Function
    End Class

    Public Class UsersRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property EnrollNumber As Integer
            Get
                ' On a Deleted row this read throws DeletedRowInaccessibleException, so deleted
                ' users are read through DataRowVersion.Original instead.
                Return CInt(Me("EnrollNumber"))
            End Get
            Set(ByVal value As Integer)
                Me("EnrollNumber") = value
            End Set
        End Property

        Public Property Name As String
            Get
                ' Name and CardNumber default to "", so a new row holds no DBNull for CStr to fail
                ' on unless one is set.
                Return CStr(Me("Name"))
            End Get
            Set(ByVal value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property CardNumber As String
            Get
                Return CStr(Me("CardNumber"))
            End Get
            Set(ByVal value As String)
                Me("CardNumber") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' ID is the terminal's zone number; each day has a From and a To column (SundayFrom ...).
    ''' </summary>
    Public Class TimeZonesDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "TimeZones"
            Columns.Add("ID", GetType(Integer))
            ' Enum.GetValues lists Sunday (0) to Saturday (6), giving ID plus fourteen columns:
            ' SundayFrom, SundayTo, ... SaturdayTo.
            For Each day As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
                ' A day not set stays at TimeSpan.Zero, which TimeZoneString writes as 00000000
                ' for that day.
                Columns.Add(day.ToString() & "From", GetType(TimeSpan)).DefaultValue = TimeSpan.Zero
                Columns.Add(day.ToString() & "To", GetType(TimeSpan)).DefaultValue = TimeSpan.Zero
            Next
            ' Zone numbers are unique, and a row needs its ID before it is added.
            PrimaryKey = New DataColumn() {Columns("ID")}
        End Sub

        Public Function NewTimeZonesRow() As TimeZonesRow
            ' The row is Detached and out of the table until AddTimeZonesRow adds it.
            Return CType(NewRow(), TimeZonesRow)
        End Function

        ''' <summary>
        ''' Rows.Add enforces the ID key, so a duplicate zone number throws ConstraintException
        ''' here.
        ''' </summary>
        Public Sub AddTimeZonesRow(ByVal row As TimeZonesRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New TimeZonesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(TimeZonesRow)
        End Function
    End Class

    Public Class TimeZonesRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
            Set(ByVal value As Integer)
                Me("ID") = value
            End Set
        End Property

        Public Property From(ByVal day As DayOfWeek) As TimeSpan
            Get
                ' The column name is built from the day: for example, DayOfWeek.Monday reads
                ' "MondayFrom", matching the names made in the constructor.
                Return CType(Me(day.ToString() & "From"), TimeSpan)
            End Get
            Set(ByVal value As TimeSpan)
                Me(day.ToString() & "From") = value
            End Set
        End Property

        Public Property [To](ByVal day As DayOfWeek) As TimeSpan
            Get
                Return CType(Me(day.ToString() & "To"), TimeSpan)
            End Get
            Set(ByVal value As TimeSpan)
                Me(day.ToString() & "To") = value
            End Set
        End Property
    End Class

    Public Class AuthorizationsDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "Authorizations"
            Columns.Add("EnrollNumber", GetType(Integer))
            Columns.Add("TimeZoneID", GetType(Integer))
            ' The key is the pair, so a user may hold many zones but each zone only once; the same
            ' pair added twice throws ConstraintException.
            PrimaryKey = New DataColumn() {Columns("EnrollNumber"), Columns("TimeZoneID")}
        End Sub

        Public Function AddAuthorizationsRow(ByVal enrollNumber As Integer, ByVal timeZoneID As Integer) As AuthorizationsRow
            ' Values go in column order: EnrollNumber, then TimeZoneID.
            Return CType(Rows.Add(enrollNumber, timeZoneID), AuthorizationsRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New AuthorizationsRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(AuthorizationsRow)
        End Function
    End Class

    Public Class AuthorizationsRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property EnrollNumber As Integer
            Get
                Return CInt(Me("EnrollNumber"))
            End Get
            Set(ByVal value As Integer)
                Me("EnrollNumber") = value
            End Set
        End Property

        ''' <summary>
        ''' A zone number as in TimeZones.ID; no constraint ties the two tables.
        ''' </summary>
        Public Property TimeZoneID As Integer
            Get
                Return CInt(Me("TimeZoneID"))
            End Get
            Set(ByVal value As Integer)
                Me("TimeZoneID") = value
            End Set
        End Property
    End Class

End Class
