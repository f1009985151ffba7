Imports System

''' <summary>
''' This public interface defines the contract method needed for an ADO.NET DataAdapter to interact with the 
''' business logic entity objects.
''' You can use this interface to generate a SampleDataAdapterBase class
''' </summary>
Public Interface ISampleDataAdapter

    ''' <summary>
    ''' Takes any DataSet, so the compiler does not check that the table shape matches Sample.
    ''' </summary>
    Function Update(ByVal dataSet As Data.DataSet) As Integer

    '''<summary>
    ''' Executes a simple 'SELECT RecordCount() from Sample'
    ''' query against the table specified in the SelectCommand and 
    ''' returns the record count. Also serves as a simple test for a valid data connection.
    '''</summary>
    '''<returns>Number of rows affected</returns>
    Function GetRecordCount() As Integer

    ''' <summary>
    ''' startRow is zero based and maxRows caps the page size. For example, startRow 0 with
    ''' maxRows 25 asks for the first 25 rows.
    ''' </summary>
    Function FillPage(DataSet As SampleDataSet, startRow As Integer, maxRows As Integer) As Integer

    ''' <summary>
    ''' Passing a SampleDataSet binds to the typed Fill overload rather than this one, because
    ''' VB picks the most specific parameter type.
    ''' </summary>
    Function Fill(ByVal dataSet As Data.DataSet) As Integer

    '''<summary>
    ''' Executes a 'SELECT RecordCount(*) From vwSampleBySampleParentID WHERE SampleParentID = @SampleParentID'
    ''' query against the table specified in the SelectCommand and returns the record count. 
    ''' Also serves as a simple test for a valid data connection
    '''</summary>
    '''<param name="sampleParentID">SampleParentID</param>
    '''<returns>Number of records affected or low negative number if error (such as connection error)</returns>
    Function GetRecordCountBySampleParentID(ByVal sampleParentID as Int64) As Integer

    '''<summary>
    ''' Retrieves a paged subset of records into the passed-in Dataset. The page begins with startRow
    ''' (zero based) and includes up to maxRows (top N) records from all or a matching subset of records
    ''' of the base table, depending on the SelectCommand used. To add filters, sorting or more  
    ''' complex logic add a new "FillPageByXXXX" method. The number of rows affected is returned or a 
    ''' low negative number if an error occurred (such as connection error)        ''' 
    '''</summary>
    ''' <param name="startRow">zero-based starting row number in result set to start page</param>
    ''' <param name="maxRows">maxRows (top N) rows to return</param>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="sampleParentID">SampleParentID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillPageBySampleParentID(DataSet As SampleDataSet, sampleParentID as Int64, startRow As Integer, maxRows As Integer) As Integer

    ''' <summary>
    ''' Populates the passed-in dataset with vwSampleBySampleParentID, using the SelectCommand
    ''' </summary>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="sampleParentID">SampleParentID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillBySampleParentID(ByVal dataSet As SampleDataSet, ByVal sampleParentID as Int64) As Integer

    '''<summary>
    ''' Executes a 'SELECT RecordCount(*) From vwSampleByProjectID WHERE ProjectID = @ProjectID'
    ''' query against the table specified in the SelectCommand and returns the record count. 
    ''' Also serves as a simple test for a valid data connection
    '''</summary>
    '''<param name="projectID">ProjectID</param>
    '''<returns>Number of records affected or low negative number if error (such as connection error)</returns>
    Function GetRecordCountByProjectID(ByVal projectID as integer) As Integer

    '''<summary>
    ''' Retrieves a paged subset of records into the passed-in Dataset. The page begins with startRow
    ''' (zero based) and includes up to maxRows (top N) records from all or a matching subset of records
    ''' of the base table, depending on the SelectCommand used. To add filters, sorting or more  
    ''' complex logic add a new "FillPageByXXXX" method. The number of rows affected is returned or a 
    ''' low negative number if an error occurred (such as connection error)        ''' 
    '''</summary>
    ''' <param name="startRow">zero-based starting row number in result set to start page</param>
    ''' <param name="maxRows">maxRows (top N) rows to return</param>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="projectID">ProjectID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillPageByProjectID(DataSet As SampleDataSet, projectID as integer, startRow As Integer, maxRows As Integer) As Integer

    ''' <summary>
    ''' Populates the passed-in dataset with vwSampleByProjectID, using the SelectCommand
    ''' </summary>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="projectID">ProjectID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillByProjectID(ByVal dataSet As SampleDataSet, ByVal projectID as integer) As Integer

    '''<summary>
    ''' Executes a 'SELECT RecordCount(*) From vwSampleByUserID WHERE UserID = @UserID'
    ''' query against the table specified in the SelectCommand and returns the record count. 
    ''' Also serves as a simple test for a valid data connection
    '''</summary>
    '''<param name="userID">UserID</param>
    '''<returns>Number of records affected or low negative number if error (such as connection error)</returns>
    Function GetRecordCountByUserID(ByVal userID as integer) As Integer

    '''<summary>
    ''' Retrieves a paged subset of records into the passed-in Dataset. The page begins with startRow
    ''' (zero based) and includes up to maxRows (top N) records from all or a matching subset of records
    ''' of the base table, depending on the SelectCommand used. To add filters, sorting or more  
    ''' complex logic add a new "FillPageByXXXX" method. The number of rows affected is returned or a 
    ''' low negative number if an error occurred (such as connection error)        ''' 
    '''</summary>
    ''' <param name="startRow">zero-based starting row number in result set to start page</param>
    ''' <param name="maxRows">maxRows (top N) rows to return</param>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="userID">UserID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillPageByUserID(DataSet As SampleDataSet, userID as integer, startRow As Integer, maxRows As Integer) As Integer

    ''' <summary>
    ''' Populates the passed-in dataset with vwSampleByUserID, using the SelectCommand
    ''' </summary>
    ''' <param name="dataSet">The DataSet to fill. Should be in "Sample" Format</param>
    ''' <param name="userID">UserID parameter expected by the Select proc</param>
    ''' <returns>Number of rows affected</returns>
    Function FillByUserID(ByVal dataSet As SampleDataSet, ByVal userID as integer) As Integer

    ''' <summary>
    ''' Sample and parent IDs are Long, while project and user IDs are Integer. This lookup
    ''' returns Boolean, while the other By methods return Integer.
    ''' </summary>
    Function FillBySampleID(ByVal dataSet As SampleDataSet, ByVal sampleID as long) As boolean

    Function Fill(ByVal dataSet As SampleDataSet) As Integer

    ''' <summary>
    ''' Same Long sample ID as FillBySampleID, but returns Integer.
    ''' </summary>
    Function Fill(ByVal dataSet As SampleDataSet, ByVal sampleID As Long) As Integer

End Interface
