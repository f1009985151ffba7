' Declares the members an adapter must provide to fill a vwSampleByProjectIDDataSet or any
' DataSet, whole through Fill or a range of rows through FillPage, with a read-write Filter
' string. A single integer project ID is the only criterion; GetRecordCount and both filtered
' overloads take it, and in the filtered FillPage it comes before startRow and maxRows.
Option Strict On
Option Explicit On 


Public Interface IvwSampleByProjectIDDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleByProjectIDDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleByProjectIDDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal intProjectID As Integer) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleByProjectIDDataSet, ByVal intProjectID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleByProjectIDDataSet, ByVal intProjectID As Integer) As Integer
	
	Property Filter() As String

End Interface
