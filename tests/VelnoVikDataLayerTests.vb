Imports Xunit
Imports VelnoVik

''' <summary>The connections manager's data layer as a caller uses it, through the SQL Server stand-in.</summary>
Public Class VelnoVikDataLayerTests
    <Fact>
    Public Sub DataSetReadsInsertsAndUpdatesRows()
        UI.Reset()
        Dim tmpCNN As New clsCNN(Db.CNN)
        Dim tmpTable = "LocationMst|NOCACHE"
        Dim tmpDS As New clsDataSet(tmpTable, tmpCNN.gCNN)
        Assert.Equal("LocationMst", tmpTable)
        Dim tmpRow = tmpDS.Row_New()
        tmpRow("Name") = "SOUTH"
        tmpRow("DefaultLocation") = "N"
        tmpDS.Row_Add(tmpRow)
        Assert.Equal("N", Db.Exec("SELECT DefaultLocation FROM LocationMst WHERE Name = 'south'"))

        tmpRow = tmpDS.Row_Get("SELECT * FROM LocationMst WHERE Name = 'SOUTH'")
        tmpRow("DefaultLocation") = "X"
        tmpDS.Update()
        Assert.Equal("X", Db.Exec("SELECT DefaultLocation FROM LocationMst WHERE Name = 'SOUTH'"))

        Dim tmpLog = "AuditLog|NOCACHE"
        Dim tmpLogDS As New clsDataSet(tmpLog, tmpCNN.gCNN)
        tmpRow = tmpLogDS.Row_New()
        tmpRow("Type") = "TEST"
        tmpRow("DateTime") = Now
        tmpLogDS.Row_Add(tmpRow)
        Assert.Equal(CLng(Db.Exec("SELECT MAX(ID) FROM AuditLog")), tmpLogDS.Identity())
        Assert.Empty(UI.Messages)
    End Sub
End Class
