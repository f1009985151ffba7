Imports System.Collections

Public Class OrderStringTests

    <Fact>
    Public Sub GetOrderStringJoinsColumnsAndFlipsDirections()
        Dim order As New ArrayList From {
            New vwProjectByNameDataAdapter.OrderAttribute(vwProjectByNameDataAdapter.Attribute.ProjectName),
            New vwProjectByNameDataAdapter.OrderAttribute(vwProjectByNameDataAdapter.Attribute.ProjectID, False)}
        ' With True each attribute keeps its own direction, so only the one made with False gets
        ' DESC; the two blanks before each column are part of the expected text.
        Assert.Equal(" ORDER BY  TM1.[ProjectName],  TM1.[ProjectID] DESC", vwProjectByNameDataAdapter.GetOrderString(order, True))
        ' False flips every direction: the ascending column gets DESC and the descending one loses
        ' it.
        Assert.Equal(" ORDER BY  TM1.[ProjectName] DESC,  TM1.[ProjectID]", vwProjectByNameDataAdapter.GetOrderString(order, False))
        ' An empty list gives no clause at all, not a bare ORDER BY.
        Assert.Equal("", vwProjectByNameDataAdapter.GetOrderString(New ArrayList(), True))
    End Sub

End Class
