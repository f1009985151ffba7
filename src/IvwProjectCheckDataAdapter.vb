''' <summary>
''' This public interface defines the contract method needed for an ADO.NET DataAdapter to interact with the 
''' business logic entity objects.
''' You can use this interface to generate a vwProjectCheckDataAdapterBase class
''' </summary>
Public Interface IvwProjectCheckDataAdapter

    ''' <summary>
    ''' Typed and untyped FillPage and Fill pairs. A vwProjectCheckDataSet argument binds to the
    ''' typed versions. startRow is zero based and maxRows caps the page. For example, startRow
    ''' 40 with maxRows 20 asks for the 41st to 60th rows.
    ''' </summary>
    Function FillPage(ByVal dataSet As vwProjectCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

    Function Fill(ByVal dataSet As vwProjectCheckDataSet) As Integer

    ''' <summary>
    ''' The parameter is named DataSet like its type. It works because the type is fully
    ''' qualified.
    ''' </summary>
    Function FillPage(DataSet As System.Data.DataSet, startRow As Integer, maxRows As Integer) As Integer

    ''' <summary>
    ''' Accepts any DataSet, so a set in a different format is not caught at compile time. The
    ''' filtered overloads below need both strProjectNo and blnIsActive.
    ''' </summary>
    Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

    '''<summary>
    ''' Executes a 'SELECT RecordCount(*) From vwProjectCheck WHERE ProjectNo = @ProjectNo AND IsActive = @IsActive'
    ''' query against the table specified in the SelectCommand and returns the record count. Also serves as a 
    ''' simple test for a valid data connection
    ''' To implement additional queries and filters simply add a new method that conforms to 
    ''' the FillPage, GetRecordCount, Fill pattern on down.
    '''</summary>
    '''<param name="projectNo">ProjectNo</param>
    '''<param name="isActive">IsActive</param>
    '''<returns>Number of rows affected or low negative number if error (such as connection error)</returns>
    Function GetRecordCount(ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As Integer

    '''<summary>
    ''' Retrieves a paged subset of records into the passed-in Dataset. The page begins with startRow
    ''' (zero based), includes up to maxRows (top N) records
    ''' and returns only records that conform to the WHERE clause built by the method, based 
    ''' on the parameters passed to the method.
    ''' If you pass in the Sql or  'ProjectNo' and 'IsActive'
    '''  Search Keyword for the Item property of the Filter type, this method returns records with matching
    ''' ProjectNo and IsActive (the WHERE clause is built based on the keywords used). The number of rows affected is returned or a 
    ''' low negative number if an error occurred (such as connection error)        ''' 
    '''</summary>
    ''' <param name="startRow">zero-based starting row number in result set to start page</param>
    ''' <param name="maxRows">maxRows (top N) rows to return</param>
    ''' <param name="dataSet">The DataSet to fill. Should be in "vwProjectCheck" Format</param>
    ''' <param name="projectNo">ProjectNo parameter expected by the Select proc</param>
    ''' <param name="isActive">IsActive parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillPage(ByVal dataSet As vwProjectCheckDataSet, ByVal strProjectNo As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

    '''<summary>
    ''' Retrieves  all the records into the passed-in Dataset based on 
    ''' only returns records that conform to the WHERE clause built by the method based
    ''' on the parameters passed to the method.
    ''' If you pass in the Sql or  'ProjectNo' and 'IsActive'
    '''  Search Keyword for the Item property of the Filter type, this method returns records with matching
    ''' ProjectNo and IsActive (the WHERE clause is built based on the keywords used). The number of rows is returned or a 
    ''' low negative number if an error occurred (such as connection error)        ''' 
    '''</summary>
    ''' <param name="dataSet">The DataSet to fill. Should be in "vwProjectCheck" Format</param>
    ''' <param name="projectNo">ProjectNo parameter expected by the Select proc</param>
    ''' <param name="isActive">IsActive parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function Fill(ByVal dataSet As vwProjectCheckDataSet, ByVal strProjectNo As String, ByVal blnIsActive As Boolean) As Integer

    ''' <summary>
    ''' Determines the WHERE clause passed to the SP (or SQL query) to filter the 
    ''' returned records. This 'stateful'/public implemention works but if objects are pooled
    ''' or serialized (as in Web, COM or .NET Remoting contexts) state may not be flushed between 
    ''' invocations. If you need this method to be completely safe implement your own 'parameterized'
    ''' methods like GetByName(string name), get rid of these properties and remove the 'Where' clause
    ''' from your queries/Stored Procedures
    ''' </summary>
    Property Filter() As String

    End Interface
