''' <summary>
''' The program's tables, as Database.sql creates them in MariaDB: table and column names match
''' the server's exactly, because LORVITOR.Data commits through the command builder.
''' </summary>
Public Class DatabaseSchema
    Inherits DataSet

    ''' <summary>
    ''' The four tables are made with the data set and are not replaced afterwards, so a reference
    ''' taken to one stays valid for the data set's lifetime.
    ''' </summary>
    Public ReadOnly Property Operations As New OperationsDataTable
    Public ReadOnly Property Alarms As New AlarmsDataTable
    Public ReadOnly Property WorkingDays As New WorkingDaysDataTable
    Public ReadOnly Property DeviceKeys As New DeviceKeysDataTable

    Public Sub New()
        DataSetName = "DatabaseSchema"
        ' Each table becomes owned by this data set. A DataTable can belong to only one DataSet,
        ' so these instances cannot also be added to another.
        Tables.AddRange(New DataTable() {Operations, Alarms, WorkingDays, DeviceKeys})
    End Sub

    ''' <summary>A table of typed rows: columns and key are made once, read back by name.</summary>
    Public MustInherit Class TypedTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' columns alternates a name and a type, so {"N", GetType(Integer), "Key", GetType(String)}
        ''' adds two columns. An odd length makes columns(i + 1) go out of range on the last name.
        ''' Each name in key must match a column added by the loop.
        ''' </summary>
        Protected Sub New(ByVal name As String, ByVal columns As Object(), ByVal key As String())
            MyBase.New(name)
            For i As Integer = 0 To columns.Length - 1 Step 2
                Me.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
            Next
            ' A primary key makes those columns unique and non-null, so adding a row with a
            ' repeated key throws a ConstraintException. It is also what Rows.Find searches.
            PrimaryKey = Array.ConvertAll(key, Function(c) Me.Columns(c))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' For Each over a table yields its DataRow objects as Object, so callers cast each one.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Rows.GetEnumerator()
        End Function
    End Class

    Public Class OperationsDataTable
        Inherits TypedTable

        Public Sub New()
            ' The key pairs SaveDate with N, so the same N may repeat under different save dates
            ' but not within one.
            MyBase.New("Operations", {"N", GetType(Integer), "SaveDate", GetType(Date), "RecordDate", GetType(Date),
                                      "Operation", GetType(Integer), "DeviceID", GetType(Integer), "Key", GetType(String),
                                      "Causal", GetType(Integer)}, {"SaveDate", "N"})
        End Sub

        Public Sub AddOperationsRow(ByVal N As Integer, ByVal SaveDate As Date, ByVal RecordDate As Date, ByVal Operation As Integer,
                                    ByVal DeviceID As Integer, ByVal Key As String, ByVal Causal As Integer)
            ' The values are matched to columns by position, so the argument order must follow the
            ' column order in the constructor.
            Rows.Add(N, SaveDate, RecordDate, Operation, DeviceID, Key, Causal)
        End Sub
    End Class

    Public Class AlarmsDataTable
        Inherits TypedTable

        Public Sub New()
            ' DeviceID plus DayTime is the key, so a device holds at most one alarm row for each
            ' time.
            MyBase.New("Alarms", {"DeviceID", GetType(Integer), "DayTime", GetType(Date), "DayMask", GetType(Integer)}, {"DeviceID", "DayTime"})
        End Sub

        Public ReadOnly Property DeviceIDColumn As DataColumn
            Get
                Return Columns("DeviceID")
            End Get
        End Property

        ''' <summary>
        ''' This override makes every row of the table an AlarmsRow, including rows filled from the
        ''' database, so those rows can be cast to AlarmsRow. OperationsDataTable has no such
        ''' override, so its rows stay plain DataRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New AlarmsRow(builder)
        End Function
    End Class

    Public Class AlarmsRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property DayTime As Date
            Get
                Return CDate(Me("DayTime"))
            End Get
        End Property

        Public ReadOnly Property DayMask As Integer
            Get
                ' A null DayMask makes CInt throw. DayTime, as a key column, cannot be null.
                Return CInt(Me("DayMask"))
            End Get
        End Property
    End Class

    Public Class WorkingDaysDataTable
        Inherits TypedTable

        Public Sub New()
            MyBase.New("WorkingDays", {"DayVector", GetType(String)}, {"DayVector"})
        End Sub

        ''' <summary>
        ''' index is the row's position in Rows, not its key. An index outside 0 to Count - 1
        ''' throws.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As WorkingDaysRow
            Get
                Return CType(Rows(index), WorkingDaysRow)
            End Get
        End Property

        Public Sub AddWorkingDaysRow(ByVal DayVector As String)
            Rows.Add(DayVector)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New WorkingDaysRow(builder)
        End Function
    End Class

    Public Class WorkingDaysRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property DayVector As String
            Get
                Return CStr(Me("DayVector"))
            End Get
        End Property
    End Class

    Public Class DeviceKeysDataTable
        Inherits TypedTable

        Public Sub New()
            ' The key order (DeviceFamily, KeyCode, DeviceID) differs from the column order, and
            ' Find depends on the key order.
            MyBase.New("DeviceKeys", {"DeviceFamily", GetType(Integer), "DeviceID", GetType(Integer), "KeyCode", GetType(String),
                                      "KeyID", GetType(Integer)}, {"DeviceFamily", "KeyCode", "DeviceID"})
        End Sub

        Public ReadOnly Property DeviceFamilyColumn As DataColumn
            Get
                Return Columns("DeviceFamily")
            End Get
        End Property

        Public ReadOnly Property DeviceIDColumn As DataColumn
            Get
                Return Columns("DeviceID")
            End Get
        End Property

        Public ReadOnly Property KeyCodeColumn As DataColumn
            Get
                Return Columns("KeyCode")
            End Get
        End Property

        Public ReadOnly Property KeyIDColumn As DataColumn
            Get
                Return Columns("KeyID")
            End Get
        End Property

        Public Function FindByDeviceFamilyKeyCodeDeviceID(ByVal DeviceFamily As Integer, ByVal KeyCode As String, ByVal DeviceID As Integer) As DeviceKeysRow
            ' Find takes the values in primary-key order, not column order. It returns Nothing
            ' when no row matches, so the cast gives Nothing too.
            Return CType(Rows.Find(New Object() {DeviceFamily, KeyCode, DeviceID}), DeviceKeysRow)
        End Function

        Public Sub AddDeviceKeysRow(ByVal DeviceFamily As Integer, ByVal DeviceID As Integer, ByVal KeyCode As String, ByVal KeyID As Integer)
            ' These values follow the column order, with DeviceID second, unlike the key order
            ' used by FindByDeviceFamilyKeyCodeDeviceID.
            Rows.Add(DeviceFamily, DeviceID, KeyCode, KeyID)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Rows are built as DeviceKeysRow, which is what lets the cast in
            ' FindByDeviceFamilyKeyCodeDeviceID succeed.
            Return New DeviceKeysRow(builder)
        End Function
    End Class

    Public Class DeviceKeysRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property KeyCode As String
            Get
                Return CStr(Me("KeyCode"))
            End Get
        End Property
    End Class

End Class
