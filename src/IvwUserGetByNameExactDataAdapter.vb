' Declares the members an adapter must provide to fill a vwUserGetByNameExactDataSet or any
' DataSet, whole via Fill or in pages via FillPage, with a read-write Filter string. A single user
' name string is the only criterion, accepted by GetRecordCount and by the filtered Fill and
' FillPage overloads.
Option Strict On
Option Explicit On 


Public Interface IvwUserGetByNameExactDataAdapter

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserGetByNameExactDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserGetByNameExactDataSet) As Integer

       Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

       Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

       Function GetRecordCount(ByVal strUserName As String) As Integer

	Function FillPage(ByVal dataSet As SampleTrackingSystemDK.vwUserGetByNameExactDataSet, ByVal strUserName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer

	Function Fill(ByVal dataSet As SampleTrackingSystemDK.vwUserGetByNameExactDataSet, ByVal strUserName As String) As Integer
	
	Property Filter() As String

End Interface
