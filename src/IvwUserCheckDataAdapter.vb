' Declares the members an adapter must provide to fill a vwUserCheckDataSet or any DataSet, either
' whole via Fill or a window of rows via FillPage, with a read-write Filter string. GetRecordCount
' and the filtered overloads share a user number and an active flag, in that order, and the
' filtered FillPage puts both ahead of the paging arguments.
Option Strict On
Option Explicit On 


Public Interface IvwUserCheckDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserCheckDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserCheckDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer

       Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserCheckDataSet, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserCheckDataSet, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer
	
	Property Filter() As String

End Interface
