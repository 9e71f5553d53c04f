Imports Xunit
Imports VelnoVik

''' <summary>The connections manager's data layer as a caller uses it, through the SQL Server stand-in.</summary>
Public Class VelnoVikDataLayerTests
    <Fact>
    Public Sub DataSetReadsInsertsAndUpdatesRows()
        UI.Reset()
        Dim tmpCNN As New clsCNN(Db.CNN)
        ' The constructor strips |NOCACHE from the caller's variable: tmpTable goes in as
        ' LocationMst|NOCACHE and comes out as LocationMst, which the next assertion sees only
        ' because a variable is passed.
        Dim tmpTable = "LocationMst|NOCACHE"
        Dim tmpDS As New clsDataSet(tmpTable, tmpCNN.gCNN)
        Assert.Equal("LocationMst", tmpTable)
        Dim tmpRow = tmpDS.Row_New()
        tmpRow("Name") = "SOUTH"
        tmpRow("DefaultLocation") = "N"
        tmpDS.Row_Add(tmpRow)
        ' Matching 'south' against the inserted SOUTH relies on the database comparing names
        ' without regard to case.
        Assert.Equal("N", Db.Exec("SELECT DefaultLocation FROM LocationMst WHERE Name = 'south'"))

        ' Row_Get fetches the row by its query. Changing it and calling Update writes it back, and
        ' the reader below sees the stored X.
        tmpRow = tmpDS.Row_Get("SELECT * FROM LocationMst WHERE Name = 'SOUTH'")
        tmpRow("DefaultLocation") = "X"
        tmpDS.Update()
        Assert.Equal("X", Db.Exec("SELECT DefaultLocation FROM LocationMst WHERE Name = 'SOUTH'"))
        Using tmpReader = tmpDS.ExecuteReader("SELECT DefaultLocation FROM LocationMst WHERE Name = 'SOUTH'")
            Assert.True(tmpReader.Read())
            Assert.Equal("X", tmpReader(0))
        End Using

        Dim tmpLog = "AuditLog|NOCACHE"
        Dim tmpLogDS As New clsDataSet(tmpLog, tmpCNN.gCNN)
        tmpRow = tmpLogDS.Row_New()
        tmpRow("Type") = "TEST"
        tmpRow("DateTime") = Now
        tmpLogDS.Row_Add(tmpRow)
        ' Identity returns the ID of the row this data set just inserted, compared as Long with
        ' the table's highest ID.
        Assert.Equal(CLng(Db.Exec("SELECT MAX(ID) FROM AuditLog")), tmpLogDS.Identity())
        Assert.Empty(UI.Messages)
    End Sub

    <Fact>
    Public Sub ConnectionOpensQueriesWithQuotesFixed()
        UI.Reset()
        Dim tmpCNN As New clsCNN(Db.CNN)
        ' Both names are deleted first so the insert below works on every run.
        tmpCNN.Execute("DELETE FROM LocationMst WHERE Name IN ('O''Brien', 'Jones''')")
        tmpCNN.Execute("INSERT INTO LocationMst (Name, DefaultLocation) VALUES ('O''Brien', 'N'), ('Jones''', 'N')")
        ' Open repairs the quotes: 'Jones'' is read as the name Jones', so one row matches
        ' although the quotes as given do not balance.
        Assert.Equal(1, tmpCNN.Open("SELECT * FROM LocationMst WHERE Name = 'Jones'' AND DefaultLocation = 'N'").Tables(0).Rows.Count)
        ' Here O'Brien is doubled to O''Brien and Jones'' is read as Jones', so both rows match.
        Assert.Equal(2, tmpCNN.Open("SELECT * FROM LocationMst WHERE Name IN ('O'Brien', 'Jones'')").Tables(0).Rows.Count)
        'a reader still open on the shared connection: Open retries the query alone, twice, until it is closed
        Dim tmpReader = New SqlClient.SqlCommand("SELECT Name FROM LocationMst", tmpCNN.gCNN).ExecuteReader()
        ' The reader is closed 800 ms later on another thread, so the Open below must keep
        ' retrying for at least that long.
        Threading.Tasks.Task.Delay(800).ContinueWith(Sub(t) tmpReader.Close())
        Assert.Equal(1, tmpCNN.Open("SELECT * FROM LocationMst WHERE Name = 'O'Brien' AND DefaultLocation = 'N'").Tables(0).Rows.Count)
        Dim tmpSchema = tmpCNN.OpenSchema("SELECT * FROM LocationMst")
        Assert.Equal(0, tmpSchema.Tables(0).Rows.Count)
        Assert.Equal({"Name", "DefaultLocation"}, tmpSchema.Tables(0).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal("SMXBASE", New clsCN(Db.CNN).Database)
        Assert.Empty(UI.Messages)
        'in batch mode a connection that fails reaches the caller, with no dialog to wait for an answer
        Assert.ThrowsAny(Of SqlClient.SqlException)(Function() New clsCNN(Db.CNN.Replace("Password=Mellafen#1", "Password=wrong"), True))
    End Sub

    <Fact>
    Public Sub DSAddsGetsAndUpdatesRows()
        UI.Reset()
        cFrmBTErr = New frmBTErr
        ' Dropped and recreated so IDs restart and the count of two rows below holds on every run.
        Db.Exec("DROP TABLE IF EXISTS PatientHistory")
        Db.Exec("CREATE TABLE PatientHistory (ID INT IDENTITY(1,1) PRIMARY KEY, Acct NVARCHAR(20) NOT NULL, Note NVARCHAR(100) NULL)")
        Dim tmpDS As New clsDS("PatientHistory|NOCACHE", Db.CNN)
        Dim tmpRow = tmpDS.Row_New()
        tmpRow("Acct") = "A1" : tmpRow("Note") = "first"
        tmpDS.Row_Add(tmpRow)
        Assert.Equal(CLng(Db.Exec("SELECT MAX(ID) FROM PatientHistory")), tmpDS.Identity())
        Assert.True(tmpDS.Row_Exists("SELECT * FROM PatientHistory WHERE Acct = 'A1'"))
        Assert.False(tmpDS.Row_Exists("SELECT * FROM PatientHistory WHERE Acct = 'ZZ'"))

        Dim tmpAdd As Boolean
        ' tmpAdd is set True when the query finds no row and a new one is returned, so
        ' Row_AddOrUpdate inserts. The second call finds A2, so it updates instead.
        tmpRow = tmpDS.Row_GetOrCreate("SELECT * FROM PatientHistory WHERE Acct = 'A2'", tmpAdd)
        Assert.True(tmpAdd)
        tmpRow("Acct") = "A2" : tmpRow("Note") = "second"
        tmpDS.Row_AddOrUpdate(tmpRow, tmpAdd)
        tmpRow = tmpDS.Row_GetOrCreate("SELECT * FROM PatientHistory WHERE Acct = 'A2'", tmpAdd)
        Assert.False(tmpAdd)
        tmpRow("Note") = "changed"
        tmpDS.Row_AddOrUpdate(tmpRow, tmpAdd)
        Assert.Equal("changed", Db.Exec("SELECT Note FROM PatientHistory WHERE Acct = 'A2'"))
        Assert.Equal(2, tmpDS.DS_Get("SELECT * FROM PatientHistory").Tables(0).Rows.Count)

        'IF NOT EXISTS ... INSERT ... ELSE ... UPDATE, as built for a row
        tmpRow = tmpDS.Row_New()
        ' The apostrophe in it's means the built statement must quote the value properly, or the
        ' insert fails.
        tmpRow("Acct") = "A3" : tmpRow("Note") = "it's new"
        tmpDS.ExecuteNonQuery(tmpDS.Row_AddOrUpdate_IfExists_SQL(tmpRow, "Acct", "ID"))
        tmpRow("Note") = "updated"
        ' Run again with the changed note, the built statement updates instead of inserting, so
        ' one A3 row remains with Note set to updated. ExecuteNonQueryCEH returns OK on success.
        Assert.Equal("OK", tmpDS.ExecuteNonQueryCEH(tmpDS.Row_AddOrUpdate_IfExists_SQL(tmpRow, "Acct", "ID")))
        Assert.Equal(1L, CLng(Db.Exec("SELECT COUNT(*) FROM PatientHistory WHERE Acct = 'A3' AND Note = 'updated'")))
        ' On failure, ExecuteNonQueryCEH returns text starting with ERROR: rather than raising.
        Assert.StartsWith("ERROR: ", tmpDS.ExecuteNonQueryCEH("UPDATE NoSuchTable SET x = 1"))
        Dim tmpLocationDS As New clsDS("LocationMst|NOCACHE", Db.CNN) 'the statement is built for the instance's own table
        tmpRow = tmpLocationDS.Row_New()
        tmpRow("Name") = "WEST" : tmpRow("DefaultLocation") = "N"
        ' The third argument is optional, and this call gives only the match column, Name.
        Assert.Equal("OK", tmpLocationDS.ExecuteNonQueryCEH(tmpLocationDS.Row_AddOrUpdate_IfExists_SQL(tmpRow, "Name")))
        Assert.Equal("N", Db.Exec("SELECT DefaultLocation FROM LocationMst WHERE Name = 'WEST'"))
        Using tmpReader = tmpDS.ExecuteReader("SELECT Acct FROM PatientHistory ORDER BY Acct")
            Assert.True(tmpReader.Read())
            Assert.Equal("A1", tmpReader(0))
        End Using
        Assert.Empty(UI.Messages)
        UI.OnDialog = Sub(f) 'a statement that fails shows the error dialog
                          UI.Messages.Add(CType(f, frmBTErr).lblError.Text)
                          CType(f, frmBTErr).cmdRetry.PerformClick()
                      End Sub
        tmpDS.ExecuteNonQuery("UPDATE NoSuchTable SET x = 1")
        ' Single requires exactly one dialog: clicking Retry here does not bring the dialog back a
        ' second time.
        Assert.Contains("NoSuchTable", UI.Messages.Single())
    End Sub
End Class
