''' <summary>
''' Checks the project adapter against a fresh TestDatabase in each test. The tests cover filling
''' everything, by key, by row or record and by page; writing inserts, updates and deletes through
''' Update and its events; and how Update and the argument-less Fill behave when they fail or are
''' narrowed. Each test seeds rows through the TestDatabase helpers, then reads them back through
''' the adapter, taken from db.Factory or constructed directly. It compares ProjectNo values in row
''' order through Numbers. Projects get ids 1, 2, … in the order they are added, and the key, page
''' and insert assertions depend on that.
''' </summary>
Public Class ProjectDataAdapterTests

    ''' <summary>
    ''' The ProjectNo of each row in table order, so an assertion checks both which rows were loaded
    ''' and in what order.
    ''' </summary>
    Private Shared Function Numbers(ByVal ds As ProjectDataSet) As String()
        Return ds.Project.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("ProjectNo"))).ToArray()
    End Function

    <Fact>
    Public Sub FillLoadsAllProjectsInKeyOrderAndPages()
        Using db As New TestDatabase()
            For i As Integer = 1 To 5
                db.AddProject("P" & i, "Project " & i)
            Next
            Dim adapter As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()
            Dim all As New ProjectDataSet()
            adapter.Fill(all)
            ' The argument-less Fill loads every project in key order, and the loaded rows are
            ' already accepted, so they read as Unchanged.
            Assert.Equal({"P1", "P2", "P3", "P4", "P5"}, Numbers(all))
            Assert.Equal(DataRowState.Unchanged, all.Project(0).RowState)

            Dim asDataSet As New ProjectDataSet()
            ' The same Fill works when given the typed set cast to DataSet, and with a plain
            ' DataSet it creates a table named Project holding all five rows.
            adapter.Fill(CType(asDataSet, DataSet))
            Assert.Equal(5, asDataSet.Project.Count)
            Dim plain As New DataSet()
            adapter.Fill(plain)
            Assert.Equal(5, plain.Tables("Project").Rows.Count)

            Dim page As New ProjectDataSet()
            ' The second argument is a start row counted from 0 and the third a page size: start 1
            ' and size 2 skip P1 and give P2 and P3.
            adapter.FillPage(page, 1, 2)
            Assert.Equal({"P2", "P3"}, Numbers(page))
            Dim first As New ProjectDataSet()
            ' Start 0 gives the first two rows in key order.
            adapter.FillPage(first, 0, 2)
            Assert.Equal({"P1", "P2"}, Numbers(first))
            ' The count covers every row, however the pages above were taken.
            Assert.Equal(5, adapter.GetRecordCount())
        End Using
    End Sub

    <Fact>
    Public Sub LoadsOneProjectByKey()
        Using db As New TestDatabase()
            db.AddProject("P1", "One")
            Dim id As Integer = db.AddProject("P2", "Two")
            Dim adapter As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()

            Dim ds As New ProjectDataSet()
            ' FillByProjectID reports whether the key was found; the date and active flag checked
            ' below are the ones AddProject stores when given none.
            Assert.True(adapter.FillByProjectID(ds, id))
            Assert.Equal({"P2"}, Numbers(ds))
            Assert.Equal(New DateTime(2024, 3, 1, 10, 30, 0), CDate(ds.Project(0)("ProjectDate")))
            Assert.True(CBool(ds.Project(0)("ProjectIsActive")))
            ' For a missing key FillByProjectID only returns False, while Fill with a key throws
            ' ProjectNotFoundException.
            Assert.False(adapter.FillByProjectID(New ProjectDataSet(), 99))
            Assert.Throws(Of ProjectDataAdapter.ProjectNotFoundException)(Sub() adapter.Fill(New ProjectDataSet(), 99))

            Dim byRow As New ProjectDataSet()
            ' Both overloads take an existing row or record and load the project it holds, P2
            ' here, into a new data set.
            Dim concrete As New ProjectDataAdapter()
            concrete.Fill(byRow, ds.Project(0))
            Assert.Equal({"P2"}, Numbers(byRow))
            Dim byRecord As New ProjectDataSet()
            ' One Read positions the record on the only row of ds before it is passed to Fill.
            Dim record As DataTableReader = ds.CreateDataReader()
            record.Read()
            concrete.Fill(byRecord, record)
            Assert.Equal({"P2"}, Numbers(byRecord))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateInsertsChangesAndDeletesWithEvents()
        Using db As New TestDatabase()
            db.AddProject("P1", "One")
            Dim adapter As New ProjectDataAdapter()
            Dim seen As New List(Of String)
            ' The handlers log the statement type once before (ing) and once after (ed) each row
            ' is written.
            AddHandler adapter.ProjectUpdating, Sub(s, e) seen.Add("ing " & e.StatementType.ToString())
            AddHandler adapter.ProjectUpdated, Sub(s, e) seen.Add("ed " & e.StatementType.ToString())

            Dim ds As New ProjectDataSet()
            Dim row As ProjectDataSet.ProjectRow = ds.Project.NewProjectRow()
            row("ProjectNo") = "P2"
            row("ProjectName") = "Two"
            row("ProjectDate") = New DateTime(2024, 1, 2)
            row("ProjectIsActive") = False
            ds.Project.AddProjectRow(row)
            adapter.Update(ds)
            ' P1 already took id 1, so the database gives the inserted row 2, and Update writes it
            ' back into the row itself.
            Assert.Equal(2, row.ProjectID)
            Assert.Equal({"ing Insert", "ed Insert"}, seen)

            ds = New ProjectDataSet()
            adapter.Fill(ds)
            ds.Project(0)("ProjectName") = "Renamed"
            ds.Project(1).Delete()
            seen.Clear()
            adapter.Update(ds)
            ' Here the modified row is written before the deleted one, each with its two events in
            ' order.
            Assert.Equal({"ing Update", "ed Update", "ing Delete", "ed Delete"}, seen)

            Dim check As New ProjectDataSet()
            adapter.Fill(check)
            ' Only P1 is left, with its new name; P2 was deleted.
            Assert.Equal(1, check.Project.Count)
            Assert.Equal("Renamed", CStr(check.Project(0)("ProjectName")))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateErrorsLeaveTheDatabaseAsItWas()
        Using db As New TestDatabase()
            Dim used As Integer = db.AddProject("P1", "Used")
            db.AddProject("P2", "Other")
            ' The sample refers to P1, and that reference blocks deleting P1 further down.
            db.AddSample("S1", used, db.AddUser("U1", "User"))
            Dim adapter As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()

            Dim ds As New ProjectDataSet()
            adapter.Fill(ds)
            ' Changing P2 outside the adapter makes the original values held in ds stale for that
            ' row.
            db.Execute("UPDATE [Project] SET [ProjectName] = 'Changed' WHERE [ProjectNo] = 'P2'")
            ds.Project(0)("ProjectName") = "First"
            ds.Project(1)("ProjectName") = "Second"
            ' P1's change is valid on its own, but the check below still finds it named Used, so
            ' the failure on P2 undid the whole Update.
            Assert.Throws(Of ProjectDataAdapter.ProjectDataChangedException)(Sub() adapter.Update(ds))
            Dim check As New ProjectDataSet()
            adapter.Fill(check)
            Assert.Equal("Used", CStr(check.Project(0)("ProjectName")))

            check.Project(0).Delete()
            ' Deleting P1 while a sample refers to it throws SampleInvalidDeleteException, and
            ' both projects remain.
            Assert.Throws(Of ProjectDataAdapter.SampleInvalidDeleteException)(Sub() adapter.Update(check))
            Assert.Equal(2, adapter.GetRecordCount())
            ' A null data set is rejected with ArgumentException before any work is done.
            Assert.Throws(Of ArgumentException)(Sub() adapter.Update(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub FillUsesTheFillParameter()
        Using db As New TestDatabase()
            db.AddProject("P1", "One")
            Dim id As Integer = db.AddProject("P2", "Two")
            Dim adapter As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()
            ' The first fill parameter, set through the IDataAdapter view, narrows the
            ' argument-less Fill to the project with that id.
            CType(adapter, IDataAdapter).GetFillParameters()(0).Value = id
            Dim ds As New ProjectDataSet()
            adapter.Fill(ds)
            Assert.Equal({"P2"}, Numbers(ds))
        End Using
    End Sub

End Class
