' Declares the members an adapter must provide to fill a vwSampleDataSet or any DataSet, whole
' through Fill or in pages through FillPage, with a read-write Filter string. GetRecordCount and
' the filtered overloads share six criteria in one order: sample number, sample name, project
' name, sample location, then a start date and an end date.
Option Strict On
Option Explicit On 


Public Interface IvwSampleDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       ''' <summary>
       ''' Date is a value type, so unlike the four string criteria these two parameters can never
       ''' be Nothing and always carry a date.
       ''' </summary>
       Function GetRecordCount(ByVal strSampleNo As String, ByVal strSampleName As String, ByVal strProjectName As String, ByVal strSampleLocation As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwSampleDataSet, ByVal strSampleNo As String, ByVal strSampleName As String, ByVal strProjectName As String, ByVal strSampleLocation As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwSampleDataSet, ByVal strSampleNo As String, ByVal strSampleName As String, ByVal strProjectName As String, ByVal strSampleLocation As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date) As Integer
	
	Property Filter() As String

End Interface
