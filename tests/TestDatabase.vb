Imports System.Data.Common
Imports System.IO
Imports Deklarit.Data

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new database file made from the schema script, with the shared configuration pointed at
''' it, as a host would do. Rows are added through the adapters themselves.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    ''' <summary>
    ''' Each instance has its own factory, but the tests show that the configuration assigned to any
    ''' SimpleDataAdapterFactory is shared by all of them.
    ''' </summary>
    Public ReadOnly Factory As New SimpleDataAdapterFactory()
    ''' <summary>
    ''' A GUID name in the temp folder gives each instance its own file, so two databases can exist
    ''' side by side.
    ''' </summary>
    Public ReadOnly FilePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")

    ''' <summary>
    ''' Runs once, before the first instance is made, and registers the provider under the invariant
    ''' name that Execute passes to DataStore.
    ''' </summary>
    Shared Sub New()
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", System.Data.SqlClient.SqlClientFactory.Instance)
    End Sub

    Public Sub New()
        ' Set before the schema script runs. Because the configuration is shared, the TestDatabase
        ' constructed most recently points every factory at its own file.
        Factory.IDeklaritConfiguration = New Deklarit.Configuration.Configuration("Data Source=" & FilePath)
        Execute(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Schema.sql")))
    End Sub

    ''' <summary>Runs one statement outside the adapters and returns the rows it affected.</summary>
    Public Function Execute(ByVal sql As String) As Integer
        ' The statement goes through no adapter, so tests can change rows behind an adapter's
        ' back; the store is disposed once the statement returns.
        Using store As New DataStore(New SqlServer2005Handler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
            Return store.GetReadWriteConnection(Nothing).GetCommand(sql, False).ExecuteStmt()
        End Using
    End Function

    ''' <summary>
    ''' Fills each column with a fixed value and inserts the row through the project adapter. The ID
    ''' is read from the row after Update, so this relies on the adapter writing the generated key
    ''' back.
    ''' </summary>
    Public Function AddProject(ByVal projectNo As String, ByVal name As String, Optional ByVal active As Boolean = True) As Integer
        Dim ds As New ProjectDataSet()
        Dim row As ProjectDataSet.ProjectRow = ds.Project.NewProjectRow()
        row("ProjectNo") = projectNo
        row("ProjectName") = name
        row("ProjectDate") = New DateTime(2024, 3, 1, 10, 30, 0)
        row("ProjectIsActive") = active
        ds.Project.AddProjectRow(row)
        Factory.GetProjectDataAdapter().Update(ds)
        Return row.ProjectID
    End Function

    Public Function AddUser(ByVal userNo As String, ByVal name As String, Optional ByVal active As Boolean = True) As Integer
        Dim ds As New UserDataSet()
        Dim row As UserDataSet.UserRow = ds.User.NewUserRow()
        row("UserNo") = userNo
        row("UserName") = name
        row("UserPassword") = "secret"
        row("UserIsActive") = active
        ds.User.AddUserRow(row)
        Factory.GetUserDataAdapter().Update(ds)
        Return row.UserID
    End Function

    ''' <summary>
    ''' Parent and date are typed Object so that Nothing means not given. The date then falls back
    ''' to a fixed default, and the parent is stored as DBNull.
    ''' </summary>
    Public Function AddSample(ByVal sampleNo As String, ByVal projectID As Integer, ByVal userID As Integer, Optional ByVal parentID As Object = Nothing, Optional ByVal sampleDate As Object = Nothing, Optional ByVal location As String = "Shelf A") As Long
        Dim ds As New SampleDataSet()
        Dim row As SampleDataSet.SampleRow = ds.Sample.NewSampleRow()
        row("SampleNo") = sampleNo
        row("SampleName") = "Sample " & sampleNo
        row("SampleDate") = If(sampleDate, New DateTime(2024, 5, 10))
        row("SampleLocation") = location
        row("IsActive") = True
        row("ProjectID") = projectID
        row("UserID") = userID
        row("SampleParentID") = If(parentID, DBNull.Value)
        ds.Sample.AddSampleRow(row)
        Factory.GetSampleDataAdapter().Update(ds)
        Return row.SampleID
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled SQLite connections can keep the file open, so the pools are cleared first to let
        ' File.Delete remove it.
        Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        File.Delete(FilePath)
    End Sub

End Class
