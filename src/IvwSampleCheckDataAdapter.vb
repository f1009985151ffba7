' Declares the members an adapter must provide to fill a vwSampleCheckDataSet or any DataSet,
' whole via Fill or page by page via FillPage, with a read-write Filter string. One sample number
' string is the shared criterion: GetRecordCount takes it alone, and the filtered FillPage puts it
' before startRow and maxRows.
Option Strict On
Option Explicit On 


Public Interface IvwSampleCheckDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleCheckDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal strSampleNo As String) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleCheckDataSet, ByVal strSampleNo As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleCheckDataSet, ByVal strSampleNo As String) As Integer
	
	Property Filter() As String

End Interface
