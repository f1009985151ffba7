' Declares the members an adapter must provide to fill a vwProjectDataSet or any
' System.Data.DataSet, either whole through Fill or a window of rows through FillPage, with a
' read-write Filter string. The filtered overloads and GetRecordCount take project number, project
' name and an active flag in the same order, so callers can pass one set of criteria to all three.
Option Strict On
Option Explicit On 


Public Interface IvwProjectDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwProjectDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwProjectDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwProjectDataSet, ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwProjectDataSet, ByVal strProjectNo As String, ByVal strProjectName As String, ByVal blnIsActive As Boolean) As Integer
	
	Property Filter() As String

End Interface
