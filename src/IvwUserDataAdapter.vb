' Declares the members an adapter must provide to fill a vwUserDataSet or any DataSet, whole via
' Fill or page by page via FillPage, with a read-write Filter string. GetRecordCount and the
' filtered overloads share three criteria in one order: user name, then user number, then an
' active flag, so callers can pass one set of values to all three.
Option Strict On
Option Explicit On 


Public Interface IvwUserDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserDataSet, ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserDataSet, ByVal strUserName As String, ByVal strUserNo As String, ByVal blnUserIsActive As Boolean) As Integer
	
	Property Filter() As String

End Interface
