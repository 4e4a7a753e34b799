Imports System.IO

''' <summary>The database layer (mod_ConnectDB) over a SQLite file, through the ADODB stand-in.</summary>
Public Class DatabaseTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "amr-db-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(folder)
        appData.runPath = folder
        appData.dbLoc = folder & "test.sqlite"
        appData.bHosted = False
        CreateSQLiteDatabase(appData.dbLoc)
        CreateResourceProfilesTable()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub GetRecordReturnsTheRowsOfTheFileByFieldName()
        runSQL("insert into resourceprofiles (name, resource) values ('first', 'r1')")
        runSQL("insert into resourceprofiles (name, resource) values ('Tom & Jerry <b>''s', 'r2')")
        GetRecord("select id, name, resource from resourceprofiles order by id")
        Assert.Equal(2, rs.RecordCount)
        Assert.Equal("first", rs.Fields("name").Value)
        Assert.Equal(1, rs.Fields("id").Value)
        rs.MoveNext()
        Assert.Equal("Tom & Jerry <b>'s", rs.Fields("name").Value)
        Assert.Equal("r2", rs.Fields("Resource").Value)
        rs.MoveNext()
        Assert.True(rs.EOF)
        CloseRS()
    End Sub
End Class
