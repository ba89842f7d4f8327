Imports LORVITOR.Data
Imports LORVITOR.Data.SQLFilters

''' <summary>Database against the local MariaDB; each test rebuilds the lv_* tables it uses.</summary>
Public Class LorvitorDataTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test, so each test opens its own Database
    ''' and gets a freshly built table.
    ''' </summary>
    Private ReadOnly _db As New Database("Server=localhost;Database=obraria;Uid=obraria;Pwd=obraria;SslMode=None", Database.ManagedCollectionTypes.MySQL_5)

    Public Sub New()
        ' The table is dropped and rebuilt with a CHECK on qty and three rows: (1, b, 5), (2, a,
        ' 7) and (3, c, 9).
        _db.ExecuteNonQuery("DROP TABLE IF EXISTS lv_item")
        _db.ExecuteNonQuery("CREATE TABLE lv_item (id INT PRIMARY KEY, name VARCHAR(20), qty INT CHECK (qty >= 0))")
        ' @{0} to @{8} are filled from the nine arguments in order, so the row values never go
        ' into the SQL text.
        _db.ExecuteNonQuery("INSERT INTO lv_item VALUES (@{0}, @{1}, @{2}), (@{3}, @{4}, @{5}), (@{6}, @{7}, @{8})",
                            1, "b", 5, 2, "a", 7, 3, "c", 9)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test and releases the connection opened for it.
        _db.Dispose()
    End Sub

    <Fact>
    Public Sub LoadTableWithAndWithoutFilterAndSort()
        ' Loading by name brings all three rows and takes the primary key from the table on the
        ' server.
        Dim table = _db.LoadTable("lv_item")
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal("id", table.PrimaryKey(0).ColumnName)

        ' Reloading into the existing table with the filter qty > 5 returns 2 (ids 2 and 3),
        ' sorted by name DESC, so "c" comes first; GetRow finds id 2 by its key.
        Assert.Equal(2, _db.LoadTable(table, "qty > 5", "name DESC", True))
        Assert.Equal("c", CStr(table.Rows(0)("name")))
        Assert.Equal("a", CStr(_db.GetRow(table, 2)("name")))
    End Sub

    <Fact>
    Public Sub CommitInsertsUpdatesAndDeletes()
        Dim table = _db.LoadTable("lv_item")
        table.Rows.Find(1)("name") = "z"
        table.Rows.Find(2).Delete()
        table.Rows.Add(4, "d", 1)
        ' After the update of id 1, the delete of id 2 and the insert of id 4, the server still
        ' has 3 rows.
        _db.Commit(table)

        ' GetChanges returning Nothing shows that Commit accepted the changes on the DataTable.
        Assert.Null(table.GetChanges())
        Assert.Equal(3L, CLng(_db.ExecuteScalar("SELECT COUNT(*) FROM lv_item")))
        Assert.Equal("z", CStr(_db.ExecuteScalar("SELECT name FROM lv_item WHERE id = @{0}", 1)))
        ' The typed ExecuteScalar gives a nullable; the deleted row yields no value.
        Assert.False(_db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 2).HasValue)
        Assert.Equal(1, _db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 4).Value)
    End Sub

    <Fact>
    Public Sub ExecuteNonQueryCountsRowsAndFirstAvailableValueFollowsMax()
        ' Only qty 7 and 9 exceed 5, so 2 rows change and id 2 goes from 7 to 8.
        Assert.Equal(2, _db.ExecuteNonQuery("UPDATE lv_item SET qty = qty + 1 WHERE qty > @{0}", 5))
        Assert.Equal(8, _db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 2).Value)
        ' A date parameter keeps its time.
        Dim d As New Date(2024, 3, 4, 5, 6, 7)
        Assert.Equal(d, CDate(_db.ExecuteScalar("SELECT CAST(@{0} AS DATETIME)", d)))
        ' Max id 3 gives 4; on the emptied table the result is 1.
        Assert.Equal(4, Utils.GetFirstAvailableValue(_db, "lv_item", "id"))
        _db.ExecuteNonQuery("DELETE FROM lv_item")
        Assert.Equal(1, Utils.GetFirstAvailableValue(_db, "lv_item", "id"))
    End Sub

    <Fact>
    Public Sub QueryFiltersBuildTheWhereClause()
        Dim query As New Query With {.From = "lv_item", .OrderBy = "id"}
        ' A Nothing bound leaves that side open, so this keeps qty 7 and 9; Begins then narrows
        ' the result to names starting with "a", and the filters combine so only id 2 remains.
        query.SqlFilters.Add(New Bewteen("qty", 6, Nothing))
        query.SqlFilters.Add(New Begins("name", "a"))
        Dim result = _db.ExecuteQuery(query)
        Assert.Equal(1, result.Rows.Count)
        Assert.Equal(2, CInt(result.Rows(0)("id")))

        query.SqlFilters.Clear()
        ' Bounds 5 and 7 are inclusive here (ids 1 and 2), and a Bewteen with both bounds Nothing
        ' adds no restriction.
        query.SqlFilters.Add(New Bewteen("qty", 5, 7))
        query.SqlFilters.Add(New Bewteen("id", Nothing, Nothing))
        Assert.Equal(2, _db.ExecuteQuery(query).Rows.Count)
    End Sub

    <Fact>
    Public Sub CommitFailureRollsBackKeepsChangesAndFreesTheTransaction()
        ' The second row breaks a server CHECK: nothing is saved and the changes stay pending.
        Dim table = _db.LoadTable("lv_item")
        table.Rows.Find(1)("qty") = 0
        ' -1 breaks the CHECK, so the whole Commit fails: the valid change to id 1 is not saved
        ' either, and both changes stay pending on the table.
        table.Rows.Find(3)("qty") = -1
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() _db.Commit(table))
        Assert.Contains("aggiornamento", ex.Message)
        Assert.NotNull(table.GetChanges())
        Assert.Equal(5, _db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 1).Value)

        ' A table without a primary key fails in the command builder, after lv_item was saved
        ' in the same transaction: the message is the builder's and the next Commit works.
        _db.ExecuteNonQuery("DROP TABLE IF EXISTS lv_nokey")
        _db.ExecuteNonQuery("CREATE TABLE lv_nokey (n INT)")
        Dim noKey = _db.LoadTable("lv_nokey")
        noKey.Rows.Add(1)
        ' Rejecting the bad row lets lv_item alone commit; the failure now comes only from
        ' lv_nokey, and the update of id 1 is still rolled back along with it.
        table.Rows.Find(3).RejectChanges()
        ex = Assert.ThrowsAny(Of Exception)(Sub() _db.Commit(table, noKey))
        Assert.Contains("key", ex.Message)
        Assert.Equal(5, _db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 1).Value)

        ' A plain Commit now succeeds, so the failed attempts left no transaction open.
        _db.Commit(table)
        Assert.Equal(0, _db.ExecuteScalar(Of Integer)("SELECT qty FROM lv_item WHERE id = @{0}", 1).Value)
    End Sub

End Class
