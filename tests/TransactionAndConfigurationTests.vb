Imports System.Threading
Imports Microsoft.Practices.EnterpriseLibrary.Common.Configuration

''' <summary>
''' Each test builds its own TestDatabase and checks how adapters join the transaction kept in the
''' thread's named data slot, and how the shared configuration is read and replaced.
''' </summary>
Public Class TransactionAndConfigurationTests

    <Fact>
    Public Sub AdaptersJoinTheThreadsTransactionUntilItEnds()
        Using db As New TestDatabase()
            ' The adapter is obtained before any transaction exists, yet it still joins the
            ' transactions started later on this thread.
            Dim adapter As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()
            ' Starts a transaction for the current thread; AddProject and the counts below run
            ' inside it until it ends.
            Dim tx As Deklarit.Data.IDeklaritTransaction = db.Factory.GetDeklaritTransaction()
            db.AddProject("P1", "Undone")
            Assert.Equal(1, adapter.GetRecordCount())
            tx.Rollback()
            ' Rollback must empty the thread's slot, or later work on this thread would still run
            ' in the ended transaction.
            Assert.Null(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)))
            Assert.Equal(0, adapter.GetRecordCount())

            ' A second transaction on the same thread, with an explicit isolation level, is joined
            ' by the same adapter instance.
            tx = db.Factory.GetDeklaritTransaction(IsolationLevel.Serializable)
            db.AddProject("P2", "Kept")
            db.AddProject("P3", "Kept too")
            tx.Commit()
            Assert.Equal(2, adapter.GetRecordCount())
            ' A newly obtained adapter sees the same two committed rows as the old one.
            Assert.Equal(2, db.Factory.GetProjectDataAdapter().GetRecordCount())
        End Using
    End Sub

    <Fact>
    Public Sub InstancesJoinEachNewTransactionOfTheThread()
        Using db As New TestDatabase()
            ' One project and one user exist before the loop, so each iteration adds a project and
            ' a sample under project p.
            Dim p = db.AddProject("P1", "Alpha"), u = db.AddUser("U1", "Ann")
            Dim projects As IProjectDataAdapter = db.Factory.GetProjectDataAdapter()
            Dim byProject As IvwSampleByProjectIDDataAdapter = db.Factory.GetvwSampleByProjectIDDataAdapter()
            Dim byName As New vwProjectByNameDataReader()
            Dim samples As New vwSampleDataReader()
            Dim seen As New List(Of Integer)
            For Each name As String In {"Beta", "Gamma"}
                Dim tx As Deklarit.Data.IDeklaritTransaction = db.Factory.GetDeklaritTransaction()
                Try
                    db.AddProject(name, name)
                    db.AddSample(name, p, u)
                    ' Worked through: in the first pass the counts are 2 projects, 1 sample for p,
                    ' 1 filled row, 1 project named Beta and 1 Alpha sample; in the second pass
                    ' they become 3, 2, 2, 1, 2.
                    seen.Add(projects.GetRecordCount())
                    seen.Add(byProject.GetRecordCount(p))
                    Dim ds As New vwSampleByProjectIDDataSet()
                    byProject.Fill(ds, p)
                    seen.Add(ds.Sample.Count)
                    Dim byNameRows As New DataTable(), sampleRows As New DataTable()
                    byNameRows.Load(byName.Open(name))
                    ' Each reader is closed right after loading because the same instance is
                    ' opened again in the next iteration.
                    byName.Close()
                    ' Only samples of project Alpha dated inside this range are expected; the
                    ' range includes AddSample's default date.
                    sampleRows.Load(samples.Open("", "", "Alpha", "", #5/1/2024#, #5/20/2024#))
                    samples.Close()
                    seen.Add(byNameRows.Rows.Count)
                    seen.Add(sampleRows.Rows.Count)
                Finally
                    ' Committing in Finally ends the thread's transaction even if a step throws,
                    ' so the next iteration starts a new one.
                    tx.Commit()
                End Try
            Next
            Assert.Equal({2, 1, 1, 1, 1, 3, 2, 2, 1, 2}, seen)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateOfARowThatAnotherTransactionHoldsIsLocked()
        Using db As New TestDatabase()
            db.AddSample("S1", db.AddProject("P1", "One"), db.AddUser("U1", "One"))
            Dim projects As New ProjectDataSet()
            Dim users As New UserDataSet()
            Dim samples As New SampleDataSet()
            ' These copies are filled and edited before the lock exists, so their original values
            ' match the database.
            db.Factory.GetProjectDataAdapter().Fill(projects)
            db.Factory.GetUserDataAdapter().Fill(users)
            db.Factory.GetSampleDataAdapter().Fill(samples)
            projects.Project(0)("ProjectName") = "Mine"
            users.User(0).UserName = "Mine"
            samples.Sample(0)("SampleName") = "Mine"

            ' This thread updates the project row inside an open transaction and does not commit,
            ' so the row stays held until the commit below.
            Dim tx As Deklarit.Data.IDeklaritTransaction = db.Factory.GetDeklaritTransaction()
            Dim holder As New ProjectDataSet()
            db.Factory.GetProjectDataAdapter().Fill(holder)
            holder.Project(0)("ProjectNo") = "Held"
            db.Factory.GetProjectDataAdapter().Update(holder)

            Dim failures As New List(Of Type)
            ' The data slot is per thread, so the other thread has no transaction of its own. Each
            ' attempt is caught separately, which lets all three run.
            Dim other As New Thread(
                Sub()
                    For Each attempt As Action In New Action() {
                            Sub() db.Factory.GetProjectDataAdapter().Update(projects),
                            Sub() db.Factory.GetUserDataAdapter().Update(users),
                            Sub() db.Factory.GetSampleDataAdapter().Update(samples)}
                        Try
                            attempt()
                        Catch ex As Exception
                            failures.Add(ex.GetType())
                        End Try
                    Next
                End Sub)
            other.Start()
            ' The timeout makes a blocked update fail the test instead of hanging it. Joining also
            ' means failures is complete before it is read.
            Assert.True(other.Join(TimeSpan.FromSeconds(30)))
            tx.Commit()
            ' The test expects all three adapters to report a lock, including for the user and
            ' sample rows the holder never touched.
            Assert.Equal({GetType(ProjectDataAdapter.ProjectDataLockedException), GetType(UserDataAdapter.UserDataLockedException), GetType(SampleDataAdapter.SampleDataLockedException)}, failures)
            Dim check As New ProjectDataSet()
            db.Factory.GetProjectDataAdapter().Fill(check)
            Assert.Equal("Held", CStr(check.Project(0)("ProjectNo")))
            ' The held change is kept and the other thread's rename is not applied.
            Assert.Equal("One", CStr(check.Project(0)("ProjectName")))
        End Using
    End Sub

    ''' <summary>
    ''' Serves only as an object of the interface type for the context property.
    ''' </summary>
    Private Class ConfigurationSource
        Implements IConfigurationSource
    End Class

    <Fact>
    Public Sub SharedConfigurationIsReadAndReplaced()
        Using first As New TestDatabase(), second As New TestDatabase()
            Dim factory As New SimpleDataAdapterFactory()
            ' A new factory reports the configuration object that the constructor of second, the
            ' later instance, assigned.
            Assert.Same(second.Factory.IDeklaritConfiguration, factory.IDeklaritConfiguration)
            ' Replacing the configuration here also redirects first.Factory, which is why
            ' first.AddProject writes into first's file.
            factory.IDeklaritConfiguration = New Deklarit.Configuration.Configuration("Data Source=" & first.FilePath)
            first.AddProject("P1", "First")
            Assert.Equal(1, factory.GetProjectDataAdapter().GetRecordCount())
            factory.IDeklaritConfiguration = New Deklarit.Configuration.Configuration("Data Source=" & second.FilePath)
            Assert.Equal(0, factory.GetProjectDataAdapter().GetRecordCount())
            second.AddProject("P2", "Second")
            second.AddProject("P3", "Second")
            Assert.Equal(2, factory.GetProjectDataAdapter().GetRecordCount())

            Dim source As New ConfigurationSource()
            factory.EnterpriseLibraryConfigurationContext = source
            ' The Enterprise Library context is shared in the same way: a new factory sees what
            ' this one stored.
            Assert.Same(source, New SimpleDataAdapterFactory().EnterpriseLibraryConfigurationContext)
            factory.EnterpriseLibraryConfigurationContext = Nothing
            Assert.Null(factory.EnterpriseLibraryConfigurationContext)
            ' The setter accepts any object, and a value that is not a configuration source throws
            ' InvalidCastException.
            Assert.Throws(Of InvalidCastException)(Sub() factory.EnterpriseLibraryConfigurationContext = "not a source")
        End Using
    End Sub

End Class
