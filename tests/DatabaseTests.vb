Imports System.IO

''' <summary>The database layer (mod_ConnectDB) over a SQLite file, through the ADODB stand-in.</summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, so tests never share a database; the trailing
    ''' separator is needed because dbLoc below is built by plain concatenation.
    ''' </summary>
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
        ' The name mixes XML markup characters with a doubled quote, which SQL reads as one quote;
        ' the later assertion expects it back unchanged.
        runSQL("insert into resourceprofiles (name, resource) values ('Tom & Jerry <b>''s', 'r2')")
        GetRecord("select id, name, resource from resourceprofiles order by id")
        Assert.Equal(2, rs.RecordCount)
        Assert.Equal("first", rs.Fields("name").Value)
        ' The expected value is a boxed Integer, so the id must come back typed as an int, not as
        ' text.
        Assert.Equal(1, rs.Fields("id").Value)
        rs.MoveNext()
        Assert.Equal("Tom & Jerry <b>'s", rs.Fields("name").Value)
        ' The case differs from the column name on purpose, because field lookup ignores case.
        Assert.Equal("r2", rs.Fields("Resource").Value)
        rs.MoveNext()
        Assert.True(rs.EOF)
        CloseRS()
    End Sub

    <Fact>
    Public Sub StoredDatesKeepTheirTime()
        runSQL("insert into articlestosites (email, date) values ('us', '10/24/2011 2:05:33 PM')")
        runSQL("insert into articlestosites (email, date) values ('uk', '24/10/2011 14:05:33')")
        runSQL("insert into articlestosites (email, date) values ('day', '10/24/2011')")
        ' Ordered by email, the rows are day, uk, us: the date-only row reads as midnight, and the
        ' month-first and day-first forms must both give 24 October 2011 at 14:05:33.
        GetRecord("select email, date from articlestosites order by email")
        Assert.Equal(New Date(2011, 10, 24), rs.Fields("date").Value)
        rs.MoveNext()
        Assert.Equal(New Date(2011, 10, 24, 14, 5, 33), rs.Fields("date").Value)
        rs.MoveNext()
        Assert.Equal(New Date(2011, 10, 24, 14, 5, 33), rs.Fields("date").Value)
        CloseRS()
    End Sub
End Class
