''' <summary>
''' Exercises the Sample table adapter against a fresh TestDatabase in each test. Rows are seeded
''' through the database helpers, and the adapter comes from the factory. The tests cover ordered
''' and paged fills, counts, key lookups, fills filtered by user, project and parent, and insert,
''' update and delete with their events. They also check that failed updates leave the stored rows
''' unchanged. Assertions compare SampleNo values in row order, so they check ordering as well as
''' membership.
''' </summary>
Public Class SampleDataAdapterTests

    ''' <summary>
    ''' Reads SampleNo from each row of the "Sample" table in the order the fill added them. It
    ''' works on an untyped DataSet too, as long as the fill created a table with that name.
    ''' </summary>
    Private Shared Function Numbers(ByVal ds As DataSet) As String()
        Return ds.Tables("Sample").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("SampleNo"))).ToArray()
    End Function

    ''' <summary>
    ''' Builds a row in the typed set only, without touching the database; it reaches the database
    ''' on the next Update. parentID is an Object so a test can pass DBNull.Value for a root sample
    ''' or a Long key for a child.
    ''' </summary>
    Private Shared Function NewSample(ByVal ds As SampleDataSet, ByVal sampleNo As String, ByVal projectID As Integer, ByVal userID As Integer, ByVal parentID As Object) As SampleDataSet.SampleRow
        Dim row As SampleDataSet.SampleRow = ds.Sample.NewSampleRow()
        row("SampleNo") = sampleNo
        ' Includes a time of day so the round trip in UpdateInsertsChangesAndDeletesWithEvents can
        ' show that only the day part comes back.
        row("SampleDate") = New DateTime(2024, 6, 1, 15, 45, 0)
        row("IsActive") = True
        row.ProjectID = projectID
        row.UserID = userID
        row("SampleParentID") = parentID
        ' Adding the row gives it the Added state, so the next Update sends an insert for it.
        ds.Sample.AddSampleRow(row)
        Return row
    End Function

    <Fact>
    Public Sub FillLoadsSamplesInKeyOrderPagesAndCounts()
        Using db As New TestDatabase()
            Dim p As Integer = db.AddProject("P1", "One")
            Dim u As Integer = db.AddUser("U1", "One")
            For i As Integer = 1 To 4
                db.AddSample("S" & i, p, u)
            Next
            Dim adapter As ISampleDataAdapter = db.Factory.GetSampleDataAdapter()
            Dim all As New SampleDataSet()
            adapter.Fill(all)
            Assert.Equal({"S1", "S2", "S3", "S4"}, Numbers(all))
            Dim plain As New DataSet()
            adapter.Fill(plain)
            Assert.Equal({"S1", "S2", "S3", "S4"}, Numbers(plain))
            Dim page As New SampleDataSet()
            ' In FillPage the first number is a zero-based start row and the second a row count:
            ' start 1, count 2 over S1..S4 gives S2,S3.
            adapter.FillPage(page, 1, 2)
            Assert.Equal({"S2", "S3"}, Numbers(page))
            ' The count covers the whole table, not the page just filled.
            Assert.Equal(4, adapter.GetRecordCount())
        End Using
    End Sub

    <Fact>
    Public Sub LoadsOneSampleByKey()
        Using db As New TestDatabase()
            Dim p As Integer = db.AddProject("P1", "One")
            Dim u As Integer = db.AddUser("U1", "One")
            db.AddSample("S1", p, u)
            Dim id As Long = db.AddSample("S2", p, u)
            Dim adapter As ISampleDataAdapter = db.Factory.GetSampleDataAdapter()
            Dim ds As New SampleDataSet()
            Assert.True(adapter.FillBySampleID(ds, id))
            Assert.Equal({"S2"}, Numbers(ds))
            ' A missing key makes FillBySampleID return False, while the Fill overload taking a
            ' Long key throws SampleNotFoundException for the same case.
            Assert.False(adapter.FillBySampleID(New SampleDataSet(), 99))
            Assert.Throws(Of SampleDataAdapter.SampleNotFoundException)(Sub() adapter.Fill(New SampleDataSet(), 99L))
            Dim byRow As New SampleDataSet()
            Dim concrete As New SampleDataAdapter()
            concrete.Fill(byRow, ds.Sample(0))
            Assert.Equal({"S2"}, Numbers(byRow))
            ' The value set on the first fill parameter stays on the adapter, so the following
            ' parameterless Fill loads only that sample instead of all of them.
            CType(adapter, IDataAdapter).GetFillParameters()(0).Value = id
            Dim byParameter As New SampleDataSet()
            adapter.Fill(byParameter)
            Assert.Equal({"S2"}, Numbers(byParameter))
        End Using
    End Sub

    <Fact>
    Public Sub FillsPagesAndCountsByUserProjectAndParent()
        Using db As New TestDatabase()
            Dim p1 As Integer = db.AddProject("P1", "One")
            Dim p2 As Integer = db.AddProject("P2", "Two")
            Dim u1 As Integer = db.AddUser("U1", "One")
            Dim u2 As Integer = db.AddUser("U2", "Two")
            ' Seeds S1 as a root, S2 and S3 as its children in different projects, and S4
            ' unrelated. User u2 then owns S2..S4 and project p2 holds S3 and S4.
            Dim root As Long = db.AddSample("S1", p1, u1)
            db.AddSample("S2", p1, u2, root)
            db.AddSample("S3", p2, u2, root)
            db.AddSample("S4", p2, u2)
            Dim adapter As ISampleDataAdapter = db.Factory.GetSampleDataAdapter()

            Dim byUser As New SampleDataSet()
            adapter.FillByUserID(byUser, u2)
            Assert.Equal({"S2", "S3", "S4"}, Numbers(byUser))
            Dim userPage As New SampleDataSet()
            adapter.FillPageByUserID(userPage, u2, 1, 1)
            Assert.Equal({"S3"}, Numbers(userPage))
            Assert.Equal(3, adapter.GetRecordCountByUserID(u2))

            Dim byProject As New SampleDataSet()
            adapter.FillByProjectID(byProject, p1)
            Assert.Equal({"S1", "S2"}, Numbers(byProject))
            Dim projectPage As New SampleDataSet()
            adapter.FillPageByProjectID(projectPage, p2, 0, 1)
            Assert.Equal({"S3"}, Numbers(projectPage))
            Assert.Equal(2, adapter.GetRecordCountByProjectID(p2))

            Dim byParent As New SampleDataSet()
            adapter.FillBySampleParentID(byParent, root)
            Assert.Equal({"S2", "S3"}, Numbers(byParent))
            Dim parentPage As New SampleDataSet()
            ' Start 1 with a count of 5 returns only S3, because the parent has just two children
            ' and a page past the remaining rows is simply shorter.
            adapter.FillPageBySampleParentID(parentPage, root, 1, 5)
            Assert.Equal({"S3"}, Numbers(parentPage))
            Assert.Equal(2, adapter.GetRecordCountBySampleParentID(root))
            Assert.Equal(4, adapter.GetRecordCount())
        End Using
    End Sub

    <Fact>
    Public Sub UpdateInsertsChangesAndDeletesWithEvents()
        Using db As New TestDatabase()
            Dim p As Integer = db.AddProject("P1", "One")
            Dim u As Integer = db.AddUser("U1", "One")
            ' The concrete type is used here because the SampleUpdating and SampleUpdated events
            ' are attached to it.
            Dim adapter As New SampleDataAdapter()
            Dim seen As New List(Of String)
            AddHandler adapter.SampleUpdating, Sub(s, e) seen.Add("ing " & e.StatementType.ToString())
            AddHandler adapter.SampleUpdated, Sub(s, e) seen.Add("ed " & e.StatementType.ToString())

            Dim ds As New SampleDataSet()
            Dim parent As SampleDataSet.SampleRow = NewSample(ds, "S1", p, u, DBNull.Value)
            ' Update writes the generated key back into the row, and a fresh database starts keys
            ' at 1.
            adapter.Update(ds)
            Assert.Equal(1L, parent.SampleID)
            ' The child needs the parent's generated key, so the parent must be saved first.
            Dim child As SampleDataSet.SampleRow = NewSample(ds, "S2", p, u, parent.SampleID)
            adapter.Update(ds)
            Assert.Equal(2L, child.SampleID)
            ' The second Update sends only the new child, so each call sends just the rows still
            ' pending, with one before and one after event per row.
            Assert.Equal({"ing Insert", "ed Insert", "ing Insert", "ed Insert"}, seen)

            Dim loaded As New SampleDataSet()
            adapter.Fill(loaded)
            ' The time of day set in NewSample is gone after the round trip.
            Assert.Equal(New DateTime(2024, 6, 1), CDate(loaded.Sample(0)("SampleDate")))
            loaded.Sample(0)("SampleName") = "Root"
            loaded.Sample(1)("SampleName") = "Child"
            seen.Clear()
            adapter.Update(loaded)
            loaded.Sample(1).Delete()
            adapter.Update(loaded)
            Assert.Equal({"ing Update", "ed Update", "ing Update", "ed Update", "ing Delete", "ed Delete"}, seen)
            Dim check As New SampleDataSet()
            adapter.Fill(check)
            Assert.Equal({"S1"}, Numbers(check))
            Assert.Equal("Root", CStr(check.Sample(0)("SampleName")))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateErrorsLeaveTheDatabaseAsItWas()
        Using db As New TestDatabase()
            Dim p As Integer = db.AddProject("P1", "One")
            Dim u As Integer = db.AddUser("U1", "One")
            Dim root As Long = db.AddSample("S1", p, u)
            db.AddSample("S2", p, u, root)
            Dim adapter As ISampleDataAdapter = db.Factory.GetSampleDataAdapter()

            Dim ds As New SampleDataSet()
            NewSample(ds, "N1", p, u, DBNull.Value)
            NewSample(ds, "N2", 99, u, DBNull.Value)
            ' N1 is valid, but the whole update fails on N2's missing project. The later count of
            ' 2 shows N1 was not kept either.
            Assert.Throws(Of SampleDataAdapter.ProjectForeignKeyNotFoundException)(Sub() adapter.Update(ds))
            ds = New SampleDataSet()
            NewSample(ds, "N3", p, 99, DBNull.Value)
            Assert.Throws(Of SampleDataAdapter.UserForeignKeyNotFoundException)(Sub() adapter.Update(ds))
            ds = New SampleDataSet()
            NewSample(ds, "N4", p, u, 99L)
            Assert.Throws(Of SampleDataAdapter.SampleForeignKeyNotFoundException)(Sub() adapter.Update(ds))
            Assert.Equal(2, adapter.GetRecordCount())

            Dim loaded As New SampleDataSet()
            adapter.Fill(loaded)
            ' Changes S2 in the database after it was loaded, so the edit of the stale copy below
            ' is refused with SampleDataChangedException.
            db.Execute("UPDATE [Sample] SET [SampleLocation] = 'Elsewhere' WHERE [SampleNo] = 'S2'")
            loaded.Sample(1)("SampleName") = "Mine"
            Assert.Throws(Of SampleDataAdapter.SampleDataChangedException)(Sub() adapter.Update(loaded))
            Dim fresh As New SampleDataSet()
            adapter.Fill(fresh)
            ' S1 still has S2 as a child, so deleting it is refused and the count stays at 2.
            fresh.Sample(0).Delete()
            Assert.Throws(Of SampleDataAdapter.SampleInvalidDeleteException)(Sub() adapter.Update(fresh))
            Assert.Equal(2, adapter.GetRecordCount())
        End Using
    End Sub

End Class
