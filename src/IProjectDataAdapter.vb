''' <summary>
''' This public interface defines the contract method needed for an ADO.NET DataAdapter to interact with the 
''' business logic entity objects.
''' You can use this interface to generate a ProjectDataAdapterBase class
''' </summary>
Public Interface IProjectDataAdapter

    '''<summary>
    ''' Executes one of the DataAdapter commands depending on the 
    ''' RowState property. The default interface only supports one update
    ''' command (a stored procedure). Not overloads are defined to
    ''' handle inline queries. You can easily add additional
    ''' if you need other custom commands. Note that you do
    ''' need to change your  DataAccessLayer to pass a different command 
    ''' name in this case (the command name is passed to the names methods)
    ''' to make this work right however
    '''</summary>
    '''<param name="dataSet">The DataSet to Update. Must be in "Project" Format</param>
    '''<returns>Number of rows affected</returns>
    Function Update(ByVal dataSet As Data.DataSet) As Integer

    '''<summary>
    ''' Executes a simple 'SELECT RecordCount() from Project'
    ''' query against the table specified in the SelectCommand and 
    ''' returns the record count. Also serves as a simple test for a valid data connection.
    '''</summary>
    '''<returns>Number of records affected or low negative number if error (such as connection error)</returns>
    Function GetRecordCount() As Integer

    ''' <summary>
    ''' startRow is zero based and maxRows caps the page size. For example, startRow 20 with
    ''' maxRows 10 asks for the 21st to 30th rows.
    ''' </summary>
    Function FillPage(ByVal dataSet As ProjectDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

    Function Fill(ByVal dataSet As Data.DataSet) As Integer

    ''' <summary>
    ''' Returns Boolean, unlike the Fill overloads, which return Integer.
    ''' </summary>
    Function FillByProjectID(ByVal dataSet  As ProjectDataSet, ByVal projectID as Integer) As Boolean

    Function Fill(ByVal dataSet As ProjectDataSet) As Integer

    ''' <summary>
    ''' Passing a ProjectDataSet selects this typed overload over the one taking Data.DataSet,
    ''' because VB picks the most specific parameter type.
    ''' </summary>
    Function Fill(ByVal dataSet As ProjectDataSet, ByVal projectID As Integer) As Integer

    End Interface
