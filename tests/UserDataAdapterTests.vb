''' <summary>
''' Tests the user adapter against a fresh database per test: filling everything, paging and
''' counting; loading one user by key, row, record or fill parameter; and updating with its events
''' and its concurrency and reference errors. Numbers reads UserNo in row order, so each assertion
''' checks both which users were loaded and their key order.
''' </summary>
Public Class UserDataAdapterTests

    Private Shared Function Numbers(ByVal ds As DataSet) As String()
        ' Looks the table up by the name "User", so it works on typed and untyped DataSets alike.
        Return ds.Tables("User").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("UserNo"))).ToArray()
    End Function

    <Fact>
    Public Sub FillLoadsUsersInKeyOrderPagesAndCounts()
        Using db As New TestDatabase()
            For i As Integer = 1 To 4
                db.AddUser("U" & i, "User " & i)
            Next
            Dim adapter As IUserDataAdapter = db.Factory.GetUserDataAdapter()
            Dim all As New UserDataSet()
            adapter.Fill(all)
            Assert.Equal({"U1", "U2", "U3", "U4"}, Numbers(all))
            Assert.Equal("secret", all.User(0).UserPassword)
            Dim plain As New DataSet()
            ' Fill creates a "User" table in an untyped DataSet as well.
            adapter.Fill(plain)
            Assert.Equal(4, plain.Tables("User").Rows.Count)
            Dim page As New UserDataSet()
            ' With U1 to U4 stored, start 2 skips the first two users and size 5 is more than the
            ' two that remain, so only U3 and U4 come back.
            adapter.FillPage(page, 2, 5)
            Assert.Equal({"U3", "U4"}, Numbers(page))
            Assert.Equal(4, adapter.GetRecordCount())
        End Using
    End Sub

    <Fact>
    Public Sub LoadsOneUserByKey()
        Using db As New TestDatabase()
            db.AddUser("U1", "One")
            Dim id As Integer = db.AddUser("U2", "Two")
            Dim adapter As IUserDataAdapter = db.Factory.GetUserDataAdapter()
            Dim ds As New UserDataSet()
            Assert.True(adapter.FillByUserID(ds, id))
            Assert.Equal({"U2"}, Numbers(ds))
            ' A missing key makes FillByUserID return False, while Fill with a key throws
            ' UserNotFoundException.
            Assert.False(adapter.FillByUserID(New UserDataSet(), 99))
            Assert.Throws(Of UserDataAdapter.UserNotFoundException)(Sub() adapter.Fill(New UserDataSet(), 99))

            Dim concrete As New UserDataAdapter()
            Dim byRow As New UserDataSet()
            ' The concrete adapter also takes the key from a DataRow or from the current record of
            ' a reader.
            concrete.Fill(byRow, ds.User(0))
            Assert.Equal({"U2"}, Numbers(byRow))
            Dim record As DataTableReader = ds.CreateDataReader()
            record.Read()
            Dim byRecord As New UserDataSet()
            concrete.Fill(byRecord, record)
            Assert.Equal({"U2"}, Numbers(byRecord))

            ' A value set on the first fill parameter stays on the adapter, so a plain Fill
            ' afterwards loads only that user.
            CType(adapter, IDataAdapter).GetFillParameters()(0).Value = id
            Dim byParameter As New UserDataSet()
            adapter.Fill(byParameter)
            Assert.Equal({"U2"}, Numbers(byParameter))
            Assert.Equal(New DataTable() {byParameter.User}, concrete.FillSchema(byParameter, SchemaType.Source))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateInsertsChangesAndDeletesWithEvents()
        Using db As New TestDatabase()
            db.AddUser("U1", "One")
            Dim adapter As New UserDataAdapter()
            Dim seen As New List(Of String)
            AddHandler adapter.UserUpdating, Sub(s, e) seen.Add("ing " & e.StatementType.ToString())
            AddHandler adapter.UserUpdated, Sub(s, e) seen.Add("ed " & e.StatementType.ToString())

            Dim ds As New UserDataSet()
            Dim row As UserDataSet.UserRow = ds.User.NewUserRow()
            row.UserNo = "U2"
            row.UserName = "Two"
            row.UserIsActive = False
            ds.User.AddUserRow(row)
            adapter.Update(ds)
            ' U1 took key 1 in this fresh database, so the inserted row gets 2, written back into
            ' the row.
            Assert.Equal(2, row.UserID)

            ds = New UserDataSet()
            adapter.Fill(ds)
            ds.User(0).UserName = "Renamed"
            ' Rows are in key order, so index 1 is U2. One Update call then renames U1 and deletes
            ' U2.
            ds.User(1).Delete()
            adapter.Update(ds)
            ' The events come in pairs, one statement at a time: the insert from the first Update,
            ' then the update before the delete.
            Assert.Equal({"ing Insert", "ed Insert", "ing Update", "ed Update", "ing Delete", "ed Delete"}, seen)
            Dim check As New UserDataSet()
            adapter.Fill(check)
            Assert.Equal({"U1"}, Numbers(check))
            Assert.Equal("Renamed", check.User(0).UserName)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateErrors()
        Using db As New TestDatabase()
            Dim used As Integer = db.AddUser("U1", "Used")
            db.AddSample("S1", db.AddProject("P1", "Project"), used)
            Dim adapter As IUserDataAdapter = db.Factory.GetUserDataAdapter()
            Dim ds As New UserDataSet()
            adapter.Fill(ds)
            ' The name is changed outside the adapter, so the stored row no longer matches ds's
            ' original values and Update reports a change.
            db.Execute("UPDATE [User] SET [UserName] = 'Changed'")
            ds.User(0).UserName = "Mine"
            Assert.Throws(Of UserDataAdapter.UserDataChangedException)(Sub() adapter.Update(ds))

            Dim fresh As New UserDataSet()
            adapter.Fill(fresh)
            fresh.User(0).Delete()
            ' U1 is still referenced by sample S1, so the delete is refused and the user count
            ' stays at one.
            Assert.Throws(Of UserDataAdapter.SampleInvalidDeleteException)(Sub() adapter.Update(fresh))
            Assert.Equal(1, adapter.GetRecordCount())
        End Using
    End Sub

End Class
