''' <summary>
''' The nine search adapters on a real database file: criteria, count, first page (TOP), later
''' page, page past the end, Order, Filter, the stored-criteria repeat and the shared paths.
''' </summary>
Public Class SearchAdapterTests

    ''' <summary>One column of the rows a fill puts in a new typed set, joined by commas.</summary>
    Private Shared Function Rows(Of T As {DataSet, New})(ByVal fill As Action(Of T), ByVal column As String) As String
        ' Builds a new set of type T, runs the fill on it and joins one column of its first table
        ' with commas. An empty result gives "". The New constraint lets the same helper serve
        ' typed sets and plain DataSet.
        Dim ds As New T()
        fill(ds)
        ' Only Tables(0) is read, so the fill must put its rows into the set's first table.
        Return String.Join(",", ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(column).ToString()))
    End Function

    ''' <summary>Each adapter from the factory, as IDataAdapter, with a new typed set of its own.</summary>
    Private Shared Function Adapters(ByVal f As SimpleDataAdapterFactory) As (Adapter As IDataAdapter, Data As DataSet)()
        ' Casting each adapter to IDataAdapter lets the shared tests call the same members on all
        ' nine. Each call hands out new sets, so no rows carry over between loops.
        Return {
            (CType(f.GetvwProjectByNameDataAdapter(), IDataAdapter), New vwProjectByNameDataSet()),
            (CType(f.GetvwProjectCheckDataAdapter(), IDataAdapter), New vwProjectCheckDataSet()),
            (CType(f.GetvwProjectDataAdapter(), IDataAdapter), New vwProjectDataSet()),
            (CType(f.GetvwSampleByProjectIDDataAdapter(), IDataAdapter), New vwSampleByProjectIDDataSet()),
            (CType(f.GetvwSampleCheckDataAdapter(), IDataAdapter), New vwSampleCheckDataSet()),
            (CType(f.GetvwSampleDataAdapter(), IDataAdapter), New vwSampleDataSet()),
            (CType(f.GetvwUserCheckDataAdapter(), IDataAdapter), New vwUserCheckDataSet()),
            (CType(f.GetvwUserDataAdapter(), IDataAdapter), New vwUserDataSet()),
            (CType(f.GetvwUserGetByNameExactDataAdapter(), IDataAdapter), New vwUserGetByNameExactDataSet())}
    End Function

    <Fact>
    Public Sub ProjectByNameFindsEqualNames()
        Using db As New TestDatabase()
            ' Three projects share the exact name. The "Alphabet" and "Beta" projects below must
            ' not match, which shows the name is compared for equality, not containment.
            Dim p1 = db.AddProject("P1", "Alpha"), p2 = db.AddProject("P2", "Alpha"), p3 = db.AddProject("P3", "Alpha")
            db.AddProject("P4", "Alphabet") : db.AddProject("P5", "Beta")
            Dim a = db.Factory.GetvwProjectByNameDataAdapter()
            ' Order is reached through the concrete type because the factory returns the
            ' interface. A descending ProjectID order makes results come out p3,p2,p1.
            DirectCast(a, vwProjectByNameDataAdapter).Order.Add(New vwProjectByNameDataAdapter.OrderAttribute(vwProjectByNameDataAdapter.Attribute.ProjectID, False))
            Dim got = Function(fill As Action(Of vwProjectByNameDataSet)) Rows(fill, "ProjectID")
            Assert.Equal($"{p3},{p2},{p1}", got(Sub(ds) a.Fill(ds, "Alpha")))
            Assert.Equal(3, a.GetRecordCount("Alpha"))
            ' Page 0,1 takes the first ordered row, and page 1,2 takes the next two.
            Assert.Equal($"{p3}", got(Sub(ds) a.FillPage(ds, "Alpha", 0, 1)))
            Assert.Equal($"{p2},{p1}", got(Sub(ds) a.FillPage(ds, "Alpha", 1, 2)))
            ' A start of 3 lies past the three matches and yields an empty set rather than an
            ' error.
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "Alpha", 3, 2)))
            ' A Fill without criteria repeats the criteria of the last call, here "Alpha".
            Assert.Equal($"{p3},{p2},{p1}", got(Sub(ds) a.Fill(ds)))
            Assert.Equal($"{p2}", got(Sub(ds) a.FillPage(ds, 1, 1)))
            ' The cast picks the DataSet overload, which still loads the typed set's table.
            Assert.Equal($"{p3},{p2},{p1}", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal($"{p3},{p2},{p1}", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "ProjectID"))
            Assert.Equal($"{p2}", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "ProjectID"))
            ' GetRecordCount also stores its criteria, so the next parameterless Fill returns the
            ' "Beta" project. Its key is "5" because it was the fifth project added.
            Assert.Equal(1, a.GetRecordCount("Beta"))
            Assert.Equal("5", got(Sub(ds) a.Fill(ds)))
            ' Filter takes a SQL condition against the TM1 alias and narrows the search on top of
            ' the criteria, dropping p2.
            a.Filter = $"TM1.[ProjectID] <> {p2}"
            Assert.Equal($"{p3},{p1}", got(Sub(ds) a.Fill(ds, "Alpha")))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectCheckFindsNumberAndActiveFlag()
        Using db As New TestDatabase()
            ' Three active projects share number P1. D also has P1 but is inactive, and E has
            ' another number, so only A, B and C match P1 with True.
            db.AddProject("P1", "A") : db.AddProject("P1", "B") : db.AddProject("P1", "C")
            db.AddProject("P1", "D", False) : db.AddProject("P2", "E")
            Dim a = db.Factory.GetvwProjectCheckDataAdapter()
            DirectCast(a, vwProjectCheckDataAdapter).Order.Add(New vwProjectCheckDataAdapter.OrderAttribute(vwProjectCheckDataAdapter.Attribute.ProjectName, False))
            Dim got = Function(fill As Action(Of vwProjectCheckDataSet)) Rows(fill, "ProjectName")
            Assert.Equal("C,B,A", got(Sub(ds) a.Fill(ds, "P1", True)))
            Assert.Equal(3, a.GetRecordCount("P1", True))
            Assert.Equal("C", got(Sub(ds) a.FillPage(ds, "P1", True, 0, 1)))
            Assert.Equal("B,A", got(Sub(ds) a.FillPage(ds, "P1", True, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "P1", True, 3, 2)))
            Assert.Equal("C,B,A", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("B", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("C,B,A", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal("C,B,A", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "ProjectName"))
            Assert.Equal("B", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "ProjectName"))
            ' False matches only inactive rows, not all rows, so just D comes back.
            Assert.Equal("D", got(Sub(ds) a.Fill(ds, "P1", False)))
            ' The stored criteria are now "P1" and False, so the repeat fill returns D again.
            Assert.Equal("D", got(Sub(ds) a.Fill(ds)))
            a.Filter = "TM1.[ProjectName] <> 'B'"
            Assert.Equal("C,A", got(Sub(ds) a.Fill(ds, "P1", True)))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectFindsContainedTextsAndActiveFlag()
        Using db As New TestDatabase()
            ' Number and name are matched as contained text. X-10, X-11 and X-12 contain both
            ' "X-1" and "reen". X-13 is inactive, Y-10 fails the number and X-14 fails the name.
            db.AddProject("X-10", "Green lab") : db.AddProject("X-11", "Greenhouse") : db.AddProject("X-12", "Evergreen")
            db.AddProject("X-13", "Green", False) : db.AddProject("Y-10", "Green") : db.AddProject("X-14", "Blue")
            Dim a = db.Factory.GetvwProjectDataAdapter()
            DirectCast(a, vwProjectDataAdapter).Order.Add(New vwProjectDataAdapter.OrderAttribute(vwProjectDataAdapter.Attribute.ProjectNo, False))
            Dim got = Function(fill As Action(Of vwProjectDataSet)) Rows(fill, "ProjectNo")
            Assert.Equal("X-12,X-11,X-10", got(Sub(ds) a.Fill(ds, "X-1", "reen", True)))
            Assert.Equal(3, a.GetRecordCount("X-1", "reen", True))
            Assert.Equal("X-12", got(Sub(ds) a.FillPage(ds, "X-1", "reen", True, 0, 1)))
            Assert.Equal("X-11,X-10", got(Sub(ds) a.FillPage(ds, "X-1", "reen", True, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "X-1", "reen", True, 3, 2)))
            Assert.Equal("X-12,X-11,X-10", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("X-11", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("X-12,X-11,X-10", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal("X-12,X-11,X-10", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "ProjectNo"))
            Assert.Equal("X-11", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "ProjectNo"))
            Assert.Equal("X-13", got(Sub(ds) a.Fill(ds, "X-1", "reen", False)))
            Assert.Equal("X-13", got(Sub(ds) a.Fill(ds)))
            a.Filter = "TM1.[ProjectNo] <> 'X-11'"
            Assert.Equal("X-12,X-10", got(Sub(ds) a.Fill(ds, "X-1", "reen", True)))
        End Using
    End Sub

    <Fact>
    Public Sub SampleByProjectIDFindsTheProjectsSamples()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P1", "Alpha"), p2 = db.AddProject("P2", "Beta"), u = db.AddUser("U1", "Ann")
            db.AddSample("S1", p1, u) : db.AddSample("S2", p1, u) : db.AddSample("S3", p1, u) : db.AddSample("S4", p2, u)
            Dim a = db.Factory.GetvwSampleByProjectIDDataAdapter()
            ' Order is replaced by a new ArrayList here instead of being added to, so the property
            ' is settable and holds OrderAttribute items.
            DirectCast(a, vwSampleByProjectIDDataAdapter).Order = New ArrayList From {New vwSampleByProjectIDDataAdapter.OrderAttribute(vwSampleByProjectIDDataAdapter.Attribute.SampleNo, False)}
            Dim got = Function(fill As Action(Of vwSampleByProjectIDDataSet)) Rows(fill, "SampleNo")
            Assert.Equal("S3,S2,S1", got(Sub(ds) a.Fill(ds, p1)))
            ' The view joins the project, so every row carries its project's name.
            Assert.Equal("Alpha,Alpha,Alpha", Rows(Of vwSampleByProjectIDDataSet)(Sub(ds) a.Fill(ds, p1), "ProjectName"))
            Assert.Equal(3, a.GetRecordCount(p1))
            Assert.Equal("S3", got(Sub(ds) a.FillPage(ds, p1, 0, 1)))
            Assert.Equal("S2,S1", got(Sub(ds) a.FillPage(ds, p1, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, p1, 3, 2)))
            Assert.Equal("S3,S2,S1", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("S2", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("S3,S2,S1", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal("S3,S2,S1", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "SampleNo"))
            Assert.Equal("S2", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "SampleNo"))
            ' The count for p2 stores that criterion, and the repeat fill returns its single
            ' sample S4.
            Assert.Equal(1, a.GetRecordCount(p2))
            Assert.Equal("S4", got(Sub(ds) a.Fill(ds)))
            a.Filter = "TM1.[SampleNo] <> 'S2'"
            Assert.Equal("S3,S1", got(Sub(ds) a.Fill(ds, p1)))
        End Using
    End Sub

    <Fact>
    Public Sub SampleCheckFindsSampleNumber()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P1", "Alpha"), p2 = db.AddProject("P2", "Beta"), u = db.AddUser("U1", "Ann")
            ' S-1 appears in two projects and twice in p1. Each sample gets its own location, so
            ' ordering by location can tell the rows apart.
            db.AddSample("S-1", p1, u, location:="L1") : db.AddSample("S-1", p2, u, location:="L2")
            db.AddSample("S-1", p1, u, location:="L3") : db.AddSample("S-2", p1, u, location:="L4")
            Dim a = db.Factory.GetvwSampleCheckDataAdapter()
            DirectCast(a, vwSampleCheckDataAdapter).Order.Add(New vwSampleCheckDataAdapter.OrderAttribute(vwSampleCheckDataAdapter.Attribute.SampleLocation, False))
            Dim got = Function(fill As Action(Of vwSampleCheckDataSet)) Rows(fill, "SampleLocation")
            Assert.Equal("L3,L2,L1", got(Sub(ds) a.Fill(ds, "S-1")))
            ' Rows come in L3,L2,L1 order, so their project names read Alpha, Beta, Alpha.
            Assert.Equal("Alpha,Beta,Alpha", Rows(Of vwSampleCheckDataSet)(Sub(ds) a.Fill(ds, "S-1"), "ProjectName"))
            Assert.Equal(3, a.GetRecordCount("S-1"))
            Assert.Equal("L3", got(Sub(ds) a.FillPage(ds, "S-1", 0, 1)))
            Assert.Equal("L2,L1", got(Sub(ds) a.FillPage(ds, "S-1", 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "S-1", 3, 2)))
            Assert.Equal("L3,L2,L1", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("L2", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("L3,L2,L1", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal("L3,L2,L1", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "SampleLocation"))
            Assert.Equal("L2", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "SampleLocation"))
            Assert.Equal(1, a.GetRecordCount("S-2"))
            Assert.Equal("L4", got(Sub(ds) a.Fill(ds)))
            ' Filter may refer to joined columns; T2 is the alias whose ProjectName column is
            ' tested here.
            a.Filter = "T2.[ProjectName] = 'Alpha'"
            Assert.Equal("L3,L1", got(Sub(ds) a.Fill(ds, "S-1")))
        End Using
    End Sub

    <Fact>
    Public Sub SampleFindsContainedTextsAndDateRange()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P1", "Alpha lab"), p2 = db.AddProject("P2", "Beta"), u = db.AddUser("U1", "Ann")
            db.AddSample("A-1", p1, u, sampleDate:=#5/1/2024#, location:="Shelf 1")
            db.AddSample("A-2", p1, u, sampleDate:=#5/10/2024#, location:="Shelf 2")
            db.AddSample("A-3", p1, u, sampleDate:=#5/20/2024#, location:="Shelf 3")
            db.AddSample("A-4", p1, u, sampleDate:=#5/21/2024#, location:="Shelf 4")
            db.AddSample("A-5", p2, u, location:="Shelf 5")
            db.AddSample("A-6", p1, u, location:="Freezer")
            db.AddSample("A-7", p1, u, sampleDate:=#4/30/2024#, location:="Shelf 7")
            db.AddSample("B-1", p1, u, location:="Shelf 6")
            Dim a = db.Factory.GetvwSampleDataAdapter()
            DirectCast(a, vwSampleDataAdapter).Order.Add(New vwSampleDataAdapter.OrderAttribute(vwSampleDataAdapter.Attribute.SampleNo, False))
            Dim got = Function(fill As Action(Of vwSampleDataSet)) Rows(fill, "SampleNo")
            ' The range runs from A-1's date (d0) to A-3's date (d1).
            Dim d0 = #5/1/2024#, d1 = #5/20/2024#
            ' Both ends of the range are inclusive, since A-1 falls on d0 and A-3 on d1. A-4 lies
            ' a day past d1 and A-7 a day before d0. A-5 fails "lph" through its project, A-6
            ' fails "helf" with its location, and B-1 fails "A-".
            Assert.Equal("A-3,A-2,A-1", got(Sub(ds) a.Fill(ds, "A-", "ample", "lph", "helf", d0, d1)))
            Assert.Equal(3, a.GetRecordCount("A-", "ample", "lph", "helf", d0, d1))
            Assert.Equal("A-3", got(Sub(ds) a.FillPage(ds, "A-", "ample", "lph", "helf", d0, d1, 0, 1)))
            Assert.Equal("A-2,A-1", got(Sub(ds) a.FillPage(ds, "A-", "ample", "lph", "helf", d0, d1, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "A-", "ample", "lph", "helf", d0, d1, 3, 2)))
            Assert.Equal("A-3,A-2,A-1", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("A-2", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("A-3,A-2,A-1", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal("A-3,A-2,A-1", Rows(Of DataSet)(Sub(ds) a.Fill(ds), "SampleNo"))
            Assert.Equal("A-2", Rows(Of DataSet)(Sub(ds) a.FillPage(ds, 1, 1), "SampleNo"))
            ' B-1 also passes the date range, so the date AddSample gives by default lies between
            ' d0 and d1.
            Assert.Equal(1, a.GetRecordCount("B-", "ample", "lph", "helf", d0, d1))
            Assert.Equal("B-1", got(Sub(ds) a.Fill(ds)))
            ' Removes A-2 through its location while the six criteria stay in force.
            a.Filter = "TM1.[SampleLocation] <> 'Shelf 2'"
            Assert.Equal("A-3,A-1", got(Sub(ds) a.Fill(ds, "A-", "ample", "lph", "helf", d0, d1)))
        End Using
    End Sub

    <Fact>
    Public Sub UserCheckFindsNumberAndActiveFlag()
        Using db As New TestDatabase()
            ' Three active users share number U1. Dan is inactive and Eve has another number.
            db.AddUser("U1", "Ann") : db.AddUser("U1", "Bob") : db.AddUser("U1", "Cid")
            db.AddUser("U1", "Dan", False) : db.AddUser("U2", "Eve")
            Dim a = db.Factory.GetvwUserCheckDataAdapter()
            DirectCast(a, vwUserCheckDataAdapter).Order.Add(New vwUserCheckDataAdapter.OrderAttribute(vwUserCheckDataAdapter.Attribute.UserName, False))
            Dim got = Function(fill As Action(Of vwUserCheckDataSet)) Rows(fill, "UserName")
            Assert.Equal("Cid,Bob,Ann", got(Sub(ds) a.Fill(ds, "U1", True)))
            Assert.Equal(3, a.GetRecordCount("U1", True))
            Assert.Equal("Cid", got(Sub(ds) a.FillPage(ds, "U1", True, 0, 1)))
            Assert.Equal("Bob,Ann", got(Sub(ds) a.FillPage(ds, "U1", True, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "U1", True, 3, 2)))
            Assert.Equal("Cid,Bob,Ann", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("Bob", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("Cid,Bob,Ann", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            ' False returns only the inactive user with that number.
            Assert.Equal("Dan", got(Sub(ds) a.Fill(ds, "U1", False)))
            a.Filter = "TM1.[UserName] <> 'Bob'"
            Assert.Equal("Cid,Ann", got(Sub(ds) a.Fill(ds, "U1", True)))
        End Using
    End Sub

    <Fact>
    Public Sub UserFindsContainedTextsAndActiveFlag()
        Using db As New TestDatabase()
            db.AddUser("N-10", "Ann Lee") : db.AddUser("N-11", "Ann Marie") : db.AddUser("N-12", "Joanne")
            db.AddUser("N-13", "Ann", False) : db.AddUser("M-10", "Ann") : db.AddUser("N-14", "Bob")
            Dim a = db.Factory.GetvwUserDataAdapter()
            DirectCast(a, vwUserDataAdapter).Order.Add(New vwUserDataAdapter.OrderAttribute(vwUserDataAdapter.Attribute.UserNo, False))
            Dim got = Function(fill As Action(Of vwUserDataSet)) Rows(fill, "UserNo")
            ' The name text comes first here, then the number text. Ann Lee, Ann Marie and Joanne
            ' contain "nn" and have numbers containing "N-1". N-13 is inactive, M-10 fails the
            ' number and Bob fails the name.
            Assert.Equal("N-12,N-11,N-10", got(Sub(ds) a.Fill(ds, "nn", "N-1", True)))
            Assert.Equal(3, a.GetRecordCount("nn", "N-1", True))
            Assert.Equal("N-12", got(Sub(ds) a.FillPage(ds, "nn", "N-1", True, 0, 1)))
            Assert.Equal("N-11,N-10", got(Sub(ds) a.FillPage(ds, "nn", "N-1", True, 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "nn", "N-1", True, 3, 2)))
            Assert.Equal("N-12,N-11,N-10", got(Sub(ds) a.Fill(ds)))
            Assert.Equal("N-11", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal("N-12,N-11,N-10", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            ' With False only the inactive N-13 is returned, and the next parameterless fill
            ' repeats those stored criteria.
            Assert.Equal("N-13", got(Sub(ds) a.Fill(ds, "nn", "N-1", False)))
            Assert.Equal("N-13", got(Sub(ds) a.Fill(ds)))
            a.Filter = "TM1.[UserNo] <> 'N-11'"
            Assert.Equal("N-12,N-10", got(Sub(ds) a.Fill(ds, "nn", "N-1", True)))
        End Using
    End Sub

    <Fact>
    Public Sub UserGetByNameExactFindsEqualNames()
        Using db As New TestDatabase()
            ' Three users share the exact name. "Anne" below must not match, so names are compared
            ' for equality.
            Dim u1 = db.AddUser("U1", "Ann"), u2 = db.AddUser("U2", "Ann"), u3 = db.AddUser("U3", "Ann")
            db.AddUser("U4", "Anne") : db.AddUser("U5", "Bob")
            Dim a = db.Factory.GetvwUserGetByNameExactDataAdapter()
            DirectCast(a, vwUserGetByNameExactDataAdapter).Order.Add(New vwUserGetByNameExactDataAdapter.OrderAttribute(vwUserGetByNameExactDataAdapter.Attribute.UserID, False))
            Dim got = Function(fill As Action(Of vwUserGetByNameExactDataSet)) Rows(fill, "UserID")
            Assert.Equal($"{u3},{u2},{u1}", got(Sub(ds) a.Fill(ds, "Ann")))
            Assert.Equal(3, a.GetRecordCount("Ann"))
            Assert.Equal($"{u3}", got(Sub(ds) a.FillPage(ds, "Ann", 0, 1)))
            Assert.Equal($"{u2},{u1}", got(Sub(ds) a.FillPage(ds, "Ann", 1, 2)))
            Assert.Equal("", got(Sub(ds) a.FillPage(ds, "Ann", 3, 2)))
            Assert.Equal($"{u3},{u2},{u1}", got(Sub(ds) a.Fill(ds)))
            Assert.Equal($"{u2}", got(Sub(ds) a.FillPage(ds, 1, 1)))
            Assert.Equal($"{u3},{u2},{u1}", got(Sub(ds) a.Fill(CType(ds, DataSet))))
            Assert.Equal(1, a.GetRecordCount("Bob"))
            ' "5" is Bob's key, as the fifth user added, found by repeating the stored "Bob"
            ' criterion.
            Assert.Equal("5", got(Sub(ds) a.Fill(ds)))
            a.Filter = $"TM1.[UserID] <> {u2}"
            Assert.Equal($"{u3},{u1}", got(Sub(ds) a.Fill(ds, "Ann")))
        End Using
    End Sub

    <Fact>
    Public Sub FillSchemaReturnsTheDataSetsTables()
        Using db As New TestDatabase()
            For Each x In Adapters(db.Factory)
                ' An extra table is added before the call. The assertion shows FillSchema returns
                ' every table already in the set, in its order, including the extra one.
                x.Data.Tables.Add("Extra")
                Assert.Equal(x.Data.Tables.Cast(Of DataTable)().ToArray(), x.Adapter.FillSchema(x.Data, SchemaType.Mapped))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FillWithoutStoredCriteriaAndUpdateThrow()
        Using db As New TestDatabase()
            For Each x In Adapters(db.Factory)
                ' Each adapter here is new and has no stored criteria, so a parameterless Fill
                ' throws ArgumentException instead of returning rows.
                Assert.Throws(Of ArgumentException)(Function() x.Adapter.Fill(x.Data))
                ' Update throws InvalidOperationException, so these search adapters never write
                ' back.
                Assert.Throws(Of InvalidOperationException)(Function() x.Adapter.Update(x.Data))
            Next
        End Using
    End Sub

End Class
