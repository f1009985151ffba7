Imports System.Data.Common
Imports System.IO
Imports Deklarit.Data
Imports SampleTrackingSystemDK

''' <summary>
''' A host of the back end: it registers the provider name, points the configuration at the
''' database file named on its command line, creates the tables when the file is new, adds a
''' project, a user and a sample, lists every project and the new project's samples.
''' </summary>
Module Program

    ''' <summary>
    ''' Main expects exactly one argument, the database file path, and returns 1 without touching
    ''' anything if it gets a different count. It registers the SqlClient provider, replaces the
    ''' shared Deklarit configuration with a connection string built from that path, and runs
    ''' Schema.sql from the output folder only for a file that did not exist. It then saves a
    ''' project, a user and a sample in that order, because each later row reads the IDs of the
    ''' earlier ones. Last, it prints every project and the new project's samples.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: dotnet run --project example -- <database file>")
            Return 1
        End If
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", System.Data.SqlClient.SqlClientFactory.Instance)
        ' For an existing file the schema script is skipped, so its tables must already be there.
        Dim isNew As Boolean = Not File.Exists(args(0))
        Dim factory As New SimpleDataAdapterFactory()
        ' Configuration.ConnectionString reads this shared instance, so it must be set before the
        ' DataStore below is built.
        factory.IDeklaritConfiguration = New Deklarit.Configuration.Configuration("Data Source=" & args(0))
        If isNew Then
            Using store As New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
                store.GetReadWriteConnection(Nothing).GetCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Schema.sql")), False).ExecuteStmt()
            End Using
        End If

        Dim projects As IProjectDataAdapter = factory.GetProjectDataAdapter()
        Dim added As New ProjectDataSet()
        Dim row As ProjectDataSet.ProjectRow = added.Project.NewProjectRow()
        ' The project number comes from the clock: 14:05:09 gives "P140509", so two runs in the
        ' same second produce the same number.
        row("ProjectNo") = "P" & DateTime.Now.ToString("HHmmss")
        row("ProjectName") = "Example project"
        row("ProjectDate") = DateTime.Today
        row("ProjectIsActive") = True
        added.Project.AddProjectRow(row)
        projects.Update(added)

        Dim users As New UserDataSet()
        Dim user As UserDataSet.UserRow = users.User.NewUserRow()
        ' ProjectID is read after the Update, and its getter throws StrongTypingException if the
        ' insert left it DBNull.
        user.UserNo = "U" & row.ProjectID
        user.UserName = "Example user"
        user.UserIsActive = True
        users.User.AddUserRow(user)
        factory.GetUserDataAdapter().Update(users)

        Dim sampleAdapter As ISampleDataAdapter = factory.GetSampleDataAdapter()
        Dim samples As New SampleDataSet()
        Dim sample As SampleDataSet.SampleRow = samples.Sample.NewSampleRow()
        sample("SampleNo") = "S" & row.ProjectID
        sample("SampleName") = "Example sample"
        sample("SampleDate") = DateTime.Today
        sample("IsActive") = True
        ' The sample points at both rows, so both Updates above must have run first.
        sample.ProjectID = row.ProjectID
        sample.UserID = user.UserID
        samples.Sample.AddSampleRow(sample)
        sampleAdapter.Update(samples)

        Dim all As New ProjectDataSet()
        ' Filling a fresh set keeps the rows already in added from being appended twice.
        projects.Fill(all)
        For Each project As ProjectDataSet.ProjectRow In all.Project
            Console.WriteLine("{0}  {1}  {2}", project.ProjectID, project("ProjectNo"), project("ProjectName"))
        Next
        Dim ofProject As New SampleDataSet()
        sampleAdapter.FillByProjectID(ofProject, row.ProjectID)
        For Each listed In ofProject.Sample
            Console.WriteLine("  sample {0}  {1}  of project {2}", listed.SampleID, listed("SampleNo"), listed.ProjectID)
        Next
        Return 0
    End Function

End Module
