Imports System.Data.Common
Imports System.IO
Imports Deklarit.Data
Imports SampleTrackingSystemDK

''' <summary>
''' A host of the back end: it registers the provider name, points the configuration at the
''' database file named on its command line, creates the tables when the file is new, adds a
''' project and lists every project.
''' </summary>
Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: dotnet run --project example -- <database file>")
            Return 1
        End If
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", System.Data.SqlClient.SqlClientFactory.Instance)
        Dim isNew As Boolean = Not File.Exists(args(0))
        Dim factory As New SimpleDataAdapterFactory()
        factory.IDeklaritConfiguration = New Deklarit.Configuration.Configuration("Data Source=" & args(0))
        If isNew Then
            Using store As New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
                store.GetReadWriteConnection(Nothing).GetCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Schema.sql")), False).ExecuteStmt()
            End Using
        End If

        Dim projects As IProjectDataAdapter = factory.GetProjectDataAdapter()
        Dim added As New ProjectDataSet()
        Dim row As ProjectDataSet.ProjectRow = added.Project.NewProjectRow()
        row("ProjectNo") = "P" & DateTime.Now.ToString("HHmmss")
        row("ProjectName") = "Example project"
        row("ProjectDate") = DateTime.Today
        row("ProjectIsActive") = True
        added.Project.AddProjectRow(row)
        projects.Update(added)

        Dim all As New ProjectDataSet()
        projects.Fill(all)
        For Each project As ProjectDataSet.ProjectRow In all.Project
            Console.WriteLine("{0}  {1}  {2}", project.ProjectID, project("ProjectNo"), project("ProjectName"))
        Next
        Return 0
    End Function

End Module
