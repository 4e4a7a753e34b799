Imports System.Data.OleDb
Imports System.Timers
Imports System.Threading
Imports System.Management
Imports System.Security
Imports System.Security.Permissions
Imports System.Reflection
Imports ADODB
Imports ADOX

Namespace ArticleMarketingRobot
''' <summary>
''' Database layer for the program. It creates and upgrades the schema of a Jet (.mdb) or SQLite
''' (.sqlite) file, runs reads through GetRecord and writes through runSQL, and turns SQLite results
''' and hosted HTTP replies into ADO recordsets by way of persisted XML. When appData.bHosted is
''' set, reads and writes go to hosted endpoints instead of the local file. State lives in module
''' fields (db, rs, db2, rs2), so callers work on one shared result set at a time, and a local
''' runSQL closes it.
''' </summary>
Module mod_ConnectDB

    ''' <summary>
    ''' Set to True after each read attempt in GetRecord and GetRecord2, and back to False in
    ''' CloseRS.
    ''' </summary>
    Private bOpen As Boolean

    ''' <summary>
    ''' Shared Jet connection. DoGetRecord opens it for GetRecord, DoRunSQL opens, executes and
    ''' closes it for runSQL, and CloseRS closes it. It must be closed before the next Open, because
    ''' ADO raises an error when Open is called on an open connection.
    ''' </summary>
    Private db As ADODB.Connection = New ADODB.ConnectionClass
    ''' <summary>
    ''' Public result set that GetRecord fills and callers read directly. On SQLite and hosted paths
    ''' it is replaced by a recordset loaded from XML rather than opened on db. CloseRS recreates it
    ''' when it has been set to Nothing.
    ''' </summary>
    Public rs As ADODB.Recordset = New ADODB.RecordsetClass

    ''' <summary>
    ''' Second connection and recordset pair, used only by GetRecord2 and CloseRS2. A query can stay
    ''' open here while GetRecord and runSQL reuse db and rs.
    ''' </summary>
    Private db2 As ADODB.Connection = New ADODB.ConnectionClass
    Public rs2 As ADODB.Recordset = New ADODB.RecordsetClass

    ''' <summary>
    ''' Brings the schema up to date at startup and does nothing when bHosted is True. A .sqlite
    ''' file gets the whole base schema only when its articles table is missing. A Jet file runs
    ''' every create step and then every upgrade step in a fixed order. Both then run the shared
    ''' bookmark and column steps. Each step first checks for its own table, column or xx marker
    ''' table, so rerunning the sequence repeats no work. Order matters: tables are created before
    ''' they are altered, and later steps use values set by earlier ones.
    ''' </summary>
    Public Sub ModifyDatabaseTables(ByVal bHosted As Boolean)
        '--------------------------------------------
        'From here every table and column
        ' is validated or created
        '--------------------------------------------

        If Not bHosted Then

            ' The extension test is a case-sensitive InStr, so only a path containing lowercase
            ' '.sqlite' takes this branch. CreateBaseSQLiteTables drops and recreates its tables,
            ' which is why it runs only while articles is absent.
            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                If Not TableExists("articles") Then CreateBaseSQLiteTables()
            Else

                '--------------------------------------------
                'Create Tables if needed
                '--------------------------------------------

                CreateAccountsTable()
                ' Every create step is guarded by TableExists, so all tables exist before the
                ' alter steps below touch them.
                CreateAccountsToSitesTable()
                CreateArticlesTable()
                CreateArticlesToSitesTable()
                CreateScheduleTable()
                CreateSitesToLoginTable()
                CreateSynGroupsTable()
                CreateThesaurusTable()
                CreateBlogTable()
                CreateSpunTable()
                CreateBlacklistTable()

                '--------------------------------------------
                'Alter Tables if needed
                '--------------------------------------------

                UpdateArticlesTable()
                UpdateBlogTable()
                UpdateAccountsTable()
                ' SetPrimarySitesToLogin replaces the (idno,username) key that
                ' CreateSitesToLoginTable set up above with (idno,email,username), so it must
                ' follow that create.
                SetPrimarySitesToLogin()
                UpdateArticlesToSites()
                ' Column size changes cannot be detected by column name. These steps therefore
                ' record completion in their own marker tables instead of checking DoesFieldExist.
                AlterEmailFieldSizes()
                AlterEmailFieldSizes2()
                AlterPopFieldSizes()
                ' CreateEZATable has to come before the UpdateEZATable steps, which add used,
                ' Summary and FoundDate to that table.
                CreateEZATable()
                UpdateEZATable()
                UpdateEZATable2()
                CreateProjectsTable()
                CreateProjectsToArticlesTable()
                UpdateEZATable3()
                UpdateArticlesToSitesTable()
                UpdateAccountsToSitesTable()
                ' DirGroups and NicheToCats are created here, before UpdateNicheToCatsTable1
                ' alters NicheToCats.catid and before the shared section adds dirgroups.product.
                CreateDirGroupsTable()
                CreateNicheToCatsTable()
                UpdateArticlesTableAddNicheName()
                UpdateAccountsToSitesAddPenID()
                ' Adds Cats, which ConvertArticleCategories on the next line fills from
                ' cat1..cat6. Swapping the two would make the conversion write to a field that
                ' does not exist yet.
                UpdateArticlesAddCats()
                ConvertArticleCategories()
                UpdateAccountsToSitesAddAuthorPage()
                UpdateBlogsTableAddEmail()
                UpdateNicheToCatsTable1()
                ' CreateDBIDTable sets appData.sDBID, either new or read back.
                ' MoveAndDropSitesTable, two calls later, uses that value to name its export file.
                CreateDBIDTable()
                AlterAuthorFieldSizes()
                MoveAndDropSitesTable()
                ' UpdateArticlesToSitesAddRowID can number every ArticlesToSites row in one long
                ' pass, showing progress in the status bar.
                UpdateArticlesToSitesAddRowID()
                UpdateAccountsToSitesAddPenName()
                CreateContextLinksTable()
                UpdateArticlesTableAddCLIDS()
                ' ArticlesToSites and AccountsToSites are created with an html memo column, and
                ' these two steps remove it. The create steps above must therefore stay before
                ' them.
                UpdateAccountsToSitesDropHTML()
                UpdateArticlesToSitesDropHTML()

            End If

            ' On a Jet file the dbid table already exists after the earlier call, so this call
            ' only reads appData.sDBID back. On SQLite this is the first call, and it creates the
            ' id.
            CreateDBIDTable()
            CreateBookmarksTable()
            CreateBookmarkAccountsTable()
            CreateBookmarkstoSitesTable()
            CreateBookmarkAccountsToSitesTable()
            CreateBookmarkSitesToLoginTable()
            ' The steps below run for both engines. Each step that adds a column branches on
            ' '.mdb' in the path, because DoesFieldExist works only through the Jet provider.
            UpdateArticlesTableAddArticleName()
            UpdateArticlesTableAddSubmitDate()
            CreateResourceProfilesTable()
            UpdateArticleTableAddResourceProfile()
            UpdateBookmarksTableAddFetchSpun()
            UpdateBookmarksToSitesTableAddBookmarkTitle()
            UpdateBookmarkAccountsTableAddDisplayName()
            CreateBKAScheduleTable()
            UpdateDirGroupsTableAddProduct()

        End If
    End Sub

    ''' <summary>
    ''' SQLite counterpart of DoGetRecord. lRS is replaced, through ByRef, with the XML-backed
    ''' recordset that GetSQLiteRecordset builds from the file at appData.dbLoc. The result is True
    ''' unless the Err object holds a nonzero number afterwards. GetRecord calls this in a loop
    ''' until it returns True.
    ''' </summary>
    Public Function DoGetRecordSQLite(ByVal sql As String, ByRef lRS As Recordset, ByVal sDBLoc As String) As Boolean
        Dim bSuccess As Boolean

        lRS = GetSQLiteRecordset(sql)

        bSuccess = True

        If Err.Number <> 0 Then
            bSuccess = False
            Windows.Forms.Application.DoEvents()
        End If

        DoGetRecordSQLite = bSuccess

    End Function

    ''' <summary>
    ''' Opens database on the Jet file at sDBLoc, then opens recSet on it with an optimistic lock
    ''' and a keyset cursor, and returns True on success. The keyset cursor is what lets callers
    ''' read RecordCount and call Update and AddNew on the shared rs. On any error the connection is
    ''' closed again and False is returned, so a retry can call Open on the same connection object.
    ''' </summary>
    Public Function DoGetRecord(ByVal sql As String, ByVal database As ADODB.Connection, ByVal recSet As ADODB.Recordset, ByVal sDBLoc As String) As Boolean
        On Error GoTo GetRecordErr
        Dim bSuccess As Boolean

        ' The Jet 4.0 provider is fixed here, so sDBLoc is always opened as a Jet file whatever
        ' its extension.
        database.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDBLoc
        database.Open()

        With recSet
            .ActiveConnection = database
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .Open(sql)
        End With

        bSuccess = True

' This label is also reached on success. Err.Number is 0 then, so the failure branch is skipped.
GetRecordErr:

        If Err.Number <> 0 Then
            ' State 1 means open. Closing here lets the retry loop in GetRecord open the same
            ' connection again.
            If database.State = 1 Then database.Close()
            bSuccess = False
            Windows.Forms.Application.DoEvents()
        End If

        DoGetRecord = bSuccess

    End Function

    ''' <summary>
    ''' Same steps as DoGetRecord. GetRecord2 calls it with db2 and rs2, so the two result sets
    ''' never share a connection.
    ''' </summary>
    Public Function DoGetRecord2(ByVal sql As String, ByVal database As ADODB.Connection, ByVal recSet As ADODB.Recordset, ByVal sDBLoc As String) As Boolean
        On Error GoTo GetRecordErr
        Dim bSuccess As Boolean

        database.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDBLoc
        database.Open()

        With recSet
            .ActiveConnection = database
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .Open(sql)
        End With

        bSuccess = True

GetRecordErr:

        If Err.Number <> 0 Then
            If database.State = 1 Then database.Close()
            bSuccess = False
            Windows.Forms.Application.DoEvents()
        End If
        DoGetRecord2 = bSuccess
    End Function

    ''' <summary>
    ''' Reports whether tblName has a column named fldName. It opens a fresh Jet connection to
    ''' appData.dbLoc, fills a DataTable from 'Select TOP 1 *' and looks the name up among the
    ''' columns. Fill builds the column list even when the table has no rows, so an empty table
    ''' still gets a correct answer. There is no error handling: a missing table or a non-Jet file
    ''' raises from Open or Fill to the caller.
    ''' </summary>
    Public Function DoesFieldExist(ByVal tblName As String, ByVal fldName As String) As Boolean
        Dim bFound As Boolean

        Dim conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & appData.dbLoc)
        conn.Open()
        'create the datatable to place data in
        Dim tbl As New DataTable

        Dim da As New OleDbDataAdapter("Select TOP 1 * from " & tblName, conn)

        da.Fill(tbl)

        Dim columnNumber As Integer

        ' IndexOf returns -1 when no column has that name; any other value means the column was
        ' found.
        columnNumber = tbl.Columns.IndexOf(fldName)
        If columnNumber = -1 Then

            bFound = False

        Else

            bFound = True

        End If

        'release datatable and oleconnection
        tbl.Dispose()
        conn.Close()
        conn.Dispose()

        Return bFound

    End Function

    ''' <summary>
    ''' Executes sSQL once as a non-query on its own Jet connection to appData.dbLoc. Unlike runSQL
    ''' it has no retry and no error handling, and the statement text is passed through unchanged.
    ''' </summary>
    Public Sub CreateStoredProc(ByVal sSQL As String)

        'Declare Connection and Command Objects
        Dim objConnection As OleDbConnection
        Dim objCommand As New OleDbCommand
        Dim Cn As String


        Cn = "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" & appData.dbLoc

        'Open Connection
        objConnection = New OleDbConnection(Cn)

        'Set Command Objects Paramters
        objCommand.Connection = objConnection
        objCommand.CommandText = sSQL

        'Setup Connection Object
        objConnection.Open()
        'Create Container Procedure
        objCommand.ExecuteNonQuery()

        objConnection.Close()
    End Sub

    ''' <summary>
    ''' Returns whether TableName exists in the file at sDBLoc, or at appData.dbLoc when sDBLoc is
    ''' omitted. A .sqlite path queries sqlite_master; any other path uses the Jet column schema.
    ''' Every create step in this module relies on it. Errors go to the handler: error 5 is treated
    ''' as a corrupt database, and any other error returns whatever bResult holds, which is False if
    ''' the error came before it was set.
    ''' </summary>
    Public Function TableExists(ByVal TableName As String, Optional ByVal sDBLoc As String = "") As Boolean
        On Error GoTo TableExistsErr

        Dim bResult As Boolean

        If sDBLoc = "" Then
            sDBLoc = appData.dbLoc
        End If

        If InStr(sDBLoc, ".sqlite") > 0 Then

            Dim conn As System.Data.SQLite.SQLiteConnection
            conn = New System.Data.SQLite.SQLiteConnection()
            conn.ConnectionString = "Data Source=" & sDBLoc & ";"
            conn.Open()

            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = conn.CreateCommand()
            ' The name is bound as a parameter and compared as text with the name stored in
            ' sqlite_master. It must therefore use the same case as the CREATE TABLE statement.
            cmd.CommandText = "SELECT name FROM sqlite_master WHERE type='table' AND name=@name"
            cmd.Parameters.AddWithValue("@name", TableName)

            Dim r As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader()
            ' Any returned row with a non-null name means the table exists.
            If r.Read() AndAlso r("name") IsNot DBNull.Value Then
                bResult = True
            Else
                bResult = False
            End If

            r.Close()
            cmd.Dispose()
            conn.Close()

        Else


            Dim conn As OleDbConnection = New OleDbConnection()
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDBLoc
            conn.Open()

            'Selecting the specific table from the schema
            'If the table does not exist an empty datatable is returned
            Dim dt As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, TableName})
            ' The Columns schema, restricted to the table name, returns one row per column. A
            ' table that exists yields at least one row; a missing table yields none.
            If dt.Rows.Count <> 0 Then
                'Table(s) found

                bResult = True
            Else
                'No table(s) found
                bResult = False
            End If
            conn.Close()

        End If

TableExistsErr:

        ' Error 5 is handled as a corrupt database: the user is told, dbloc.dat in the run folder
        ' is deleted if present, and frmMain.ExitApp is called. Other error numbers fall through
        ' to the return.
        Select Case Err.Number

            Case 0
                'no error

            Case 5

                MsgBox("Your Database is Corrupt!" & vbNewLine & vbNewLine & "AMR Will Now Quit", MsgBoxStyle.Critical, "Corrupt Database")

                If FileExists(appData.runPath & "dbloc.dat") Then
                    Kill(appData.runPath & "dbloc.dat")
                End If
                frmMain.ExitApp()

        End Select

        Return bResult

    End Function

    ''' <summary>
    ''' Adds an autoincrement idno column to Sites when DoesFieldExist does not find one.
    ''' MoveAndDropSitesTable exports Sites only when idno is present, and orders the rows by it.
    ''' </summary>
    Public Sub UpdateSites()

        If Not DoesFieldExist("Sites", "idno") Then
            Dim sSql1 As String = "alter table Sites ADD COLUMN idno autoincrement"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds the articleTitle memo column to ArticlesToSites once. RemoveSpintextArticleTitle later
    ''' clears values in this column.
    ''' </summary>
    Public Sub UpdateArticlesToSites()

        If Not DoesFieldExist("ArticlesToSites", "articleTitle") Then
            Dim sSql1 As String = "alter table ArticlesToSites ADD COLUMN articleTitle MEMO"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    Public Sub AlterPopFieldSizes()

    End Sub

    ''' <summary>
    ''' Widens accounts.email to 200 characters and blacklist.email to 250. It then creates the
    ''' empty xxIncreaseEmailFieldSize table as a done-flag, because a column's size cannot be
    ''' checked with DoesFieldExist. runSQL repeats each statement until it succeeds, so the marker
    ''' is written only after both ALTERs have gone through.
    ''' </summary>
    Public Sub AlterEmailFieldSizes()

        If TableExists("xxIncreaseEmailFieldSize") Then Exit Sub

        Dim sSql1 As String = ""
        sSql1 = "aLTER TABLE accounts ALTER COLUMN email TEXT(200)"
        runSQL(sSql1)

        sSql1 = "aLTER TABLE blacklist ALTER COLUMN email TEXT(250)"
        'Execute the SQL Command
        runSQL(sSql1)

        ' The marker is an empty one-column table. On later starts, TableExists on its name is the
        ' only check.
        sSql1 = "CREATE TABLE xxIncreaseEmailFieldSize ([id] number);"
        runSQL(sSql1)

    End Sub

    ''' <summary>
    ''' Runs once per file, guarded by the xxSitesDropped marker. When a sites table with an idno
    ''' column exists, every row, ordered by idno, is written to sites.&lt;sDBID&gt;.txt in the run
    ''' folder, and the marker is then created. The sites table itself is left in place. When sites
    ''' is absent no marker is written, so the check repeats on every start.
    ''' </summary>
    Public Sub MoveAndDropSitesTable()

        If TableExists("xxSitesDropped") Then Exit Sub

        If TableExists("sites") Then

            Dim sSql1 As String = ""

            'move data
            If DoesFieldExist("sites", "idno") Then

                Dim sFileData As New Text.StringBuilder
                Dim bUsesMoveFormat As Boolean = False

                sSql1 = "select * from sites order by idno asc"
                GetRecord(sSql1)

                While Not rs.EOF
                    ' Each row becomes one line of five values joined by [amr], in the order idno,
                    ' url, type, pr, status. For example, idno 5 and pr 3 give a line that starts
                    ' '5[amr]' and has '[amr]3[amr]' just before the status.
                    sFileData.Append(rs.Fields("idno").Value & "[amr]" _
                                     & rs.Fields("url").Value & "[amr]" _
                                     & rs.Fields("type").Value & "[amr]" _
                                     & rs.Fields("pr").Value & "[amr]" _
                                     & rs.Fields("status").Value _
                                     & vbNewLine)

                    bUsesMoveFormat = True

                    rs.MoveNext()
                End While

                ' The file is written only when at least one row was read. An empty sites table
                ' leaves no file but still gets the marker below.
                If bUsesMoveFormat Then
                    ' The database id set by CreateDBIDTable is part of the file name, so exports
                    ' from different databases in the same folder get different files.
                    Dim sFilePath As String = appData.runPath & "sites." & appData.sDBID & ".txt"
                    WriteToFile(sFilePath, sFileData.ToString, False, "UTF-16", True)
                End If


                CloseRS()
            End If

            sSql1 = "CREATE TABLE xxSitesDropped ([id] number);"
            runSQL(sSql1)

        End If

    End Sub

    ''' <summary>
    ''' Converts accounts.firstname, lastname, username and website to MEMO, removing the length
    ''' limit of a TEXT column. It records the xxAuthorFieldSizes marker afterwards so the
    ''' conversion runs once. username must already exist; UpdateAccountsTable adds it earlier in
    ''' ModifyDatabaseTables.
    ''' </summary>
    Public Sub AlterAuthorFieldSizes()

        If TableExists("xxAuthorFieldSizes") Then Exit Sub

        Dim sSql1 As String = ""

        sSql1 = "ALTER TABLE accounts ALTER COLUMN firstname MEMO"
        runSQL(sSql1)

        sSql1 = "ALTER TABLE accounts ALTER COLUMN lastname MEMO"
        runSQL(sSql1)

        sSql1 = "ALTER TABLE accounts ALTER COLUMN username MEMO"
        runSQL(sSql1)

        sSql1 = "ALTER TABLE accounts ALTER COLUMN website MEMO"
        runSQL(sSql1)


        sSql1 = "CREATE TABLE xxAuthorFieldSizes ([id] number);"
        runSQL(sSql1)

    End Sub

    ''' <summary>
    ''' Widens accounts.poplogin to 200 characters once. It uses its own xxIncreaseEmailFieldSize2
    ''' marker, so it runs independently of AlterEmailFieldSizes.
    ''' </summary>
    Public Sub AlterEmailFieldSizes2()

        If TableExists("xxIncreaseEmailFieldSize2") Then Exit Sub

        Dim sSql1 As String = ""

        sSql1 = "aLTER TABLE accounts ALTER COLUMN poplogin TEXT(200)"
        runSQL(sSql1)

        sSql1 = "CREATE TABLE xxIncreaseEmailFieldSize2 ([id] number);"
        runSQL(sSql1)

    End Sub

    ''' <summary>
    ''' Adds NicheName as text(100) to articles when it is missing.
    ''' </summary>
    Public Sub UpdateArticlesTableAddNicheName()

        If Not DoesFieldExist("articles", "NicheName") Then

            Dim sSql1 As String = "alter table articles ADD COLUMN NicheName text(100)"

            'Execute the SQL Command
            runSQL(sSql1)
        End If
    End Sub

    ''' <summary>
    ''' Adds the Cats memo column that ConvertArticleCategories fills.
    ''' </summary>
    Public Sub UpdateArticlesAddCats()

        If Not DoesFieldExist("Articles", "Cats") Then

            Dim sSql1 As String = "alter table Articles ADD COLUMN Cats memo"

            'Execute the SQL Command
            runSQL(sSql1)
        End If
    End Sub

    ''' <summary>
    ''' One-time copy of each article's six category columns into one comma-separated Cats value,
    ''' guarded by xxConvertArticleCategories. Columns are read by position, 6 through 11, which are
    ''' cat1 to cat6 in the layout CreateArticlesTable creates. Columns added later by ALTER TABLE
    ''' come after them and do not shift these positions. Each row is updated in place through the
    ''' shared keyset recordset, and the marker is created after the last row.
    ''' </summary>
    Public Sub ConvertArticleCategories()

        If TableExists("xxConvertArticleCategories") Then Exit Sub

        Dim sSql As String = "select * from articles"
        GetRecord(sSql)
        Do While Not rs.EOF

            Dim sCats As String = ""
            ' Positions 6 to 10 are each followed by a comma; position 11 is not. For cat1..cat6
            ' of '12','7','3','','','' the result is '12,7,3,,,', with five commas when every read
            ' succeeds. A failed read of one position is skipped by the empty Catch.
            For i As Integer = 6 To 10
                Try
                    sCats = sCats & rs.Fields(i).Value & ","
                Catch ex2 As Exception

                End Try
            Next
            Try
                sCats = sCats & rs.Fields(11).Value
            Catch ex2 As Exception

            End Try

            ' Writing to cats needs the column added by UpdateArticlesAddCats. The keyset cursor
            ' from GetRecord allows Update on the current row.
            rs.Fields("cats").Value = sCats

            rs.Update()

            rs.MoveNext()

        Loop
        CloseRS()

        sSql = "CREATE TABLE xxConvertArticleCategories ([id] number);"
        runSQL(sSql)

    End Sub

    ''' <summary>
    ''' Clears articletitle on every ArticlesToSites row whose title contains '{', then records
    ''' xxRemoveSpintextArticleTitle so this happens only once. It uses its own connection and
    ''' recordset, db3 and rs3, so the shared db and rs are left alone. frmMain.TabMain is disabled
    ''' while it runs and enabled again at the end, including when no rows match.
    ''' </summary>
    Public Sub RemoveSpintextArticleTitle()

        If TableExists("xxRemoveSpintextArticleTitle") Then Exit Sub
        'clears spintext data from the articletitle field

        frmMain.TabMain.Enabled = False

        Dim db3 As ADODB.Connection = New ADODB.ConnectionClass
        Dim rs3 As ADODB.Recordset = New ADODB.RecordsetClass
        Dim sSql As String
        Dim bGet As Boolean

        ' Jet's InStr in the WHERE clause selects titles that contain '{'. When there are no such
        ' rows, the code jumps straight to DoClose.
        sSql = "SELECT  email, articleid, articlesubid, idno, articletitle FROM (ArticlesToSites) WHERE InStr([articletitle],'{') > 0"
        bGet = DoGetRecord(sSql, db3, rs3, appData.dbLoc)


        StatusBar.Panels(1).Text = "Modifying Database - ArticlesToSites"

        Dim iTotal As Integer
        Dim iDoneCount As Integer
        Dim iWordCount As Integer

        ' RecordCount is used only for the progress text. The keyset cursor opened by DoGetRecord
        ' gives an exact count.
        If Not rs3.EOF Then
            iTotal = rs3.RecordCount
        Else
            GoTo DoClose
        End If


        Do While Not rs3.EOF

            Try
                ' The title is set to an empty string, not Null. A failed assignment is ignored,
                ' and the row is still updated and passed.
                rs3.Fields("articletitle").Value = ""
            Catch ex As Exception

            End Try

            rs3.Update()

            rs3.MoveNext()

            iWordCount += 1
            iDoneCount += 1

            ' The status text and DoEvents run once per 100 rows. For 250 matches the text is
            ' refreshed at 100 and 200, and then shows Done.
            If iWordCount >= 100 Then
                iWordCount = 0
                StatusBar.Panels(1).Text = "Modifying Database - ArticlesToSites - " & iDoneCount & "/" & iTotal
                Application.DoEvents()
            End If
        Loop

' Reached after the loop and also directly when nothing matched. Either way the marker table is
' created and the tab is re-enabled.
DoClose:

        StatusBar.Panels(1).Text = "Modifying Database - ArticlesToSites - Done"

        rs3.Close()
        db3.Close()

        sSql = "CREATE TABLE xxRemoveSpintextArticleTitle ([id] number);"
        runSQL(sSql)

        frmMain.TabMain.Enabled = True

    End Sub


    ''' <summary>
    ''' Adds dirgroups.product with the default 'amr'. On a path containing '.mdb', checked
    ''' case-insensitively, the column is added only when DoesFieldExist does not find it. On any
    ''' other path the ALTER is sent every time. A repeat is absorbed by DoRunSQL, which reports
    ''' success for an ALTER TABLE that fails with a 'duplicate column' message.
    ''' </summary>
    Public Sub UpdateDirGroupsTableAddProduct()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then
            If Not DoesFieldExist("dirgroups", "product") Then

                Dim sSql1 As String = "alter table dirgroups ADD COLUMN [product] text(10) default 'amr'"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table dirgroups add product TEXT default 'amr'")
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for bookmarkaccounts.displayname: a checked add on Jet, and elsewhere an
    ''' unconditional add that relies on DoRunSQL treating a duplicate column as success.
    ''' </summary>
    Public Sub UpdateBookmarkAccountsTableAddDisplayName()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then
            If Not DoesFieldExist("bookmarkaccounts", "displayname") Then

                Dim sSql1 As String = "alter table bookmarkaccounts ADD COLUMN [displayname] MEMO"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table bookmarkaccounts add displayname TEXT")
        End If
    End Sub

    ''' <summary>
    ''' Adds BookmarkTitle to bookmarkstosites with an empty-string default, so rows inserted
    ''' without a title read '' rather than Null.
    ''' </summary>
    Public Sub UpdateBookmarksToSitesTableAddBookmarkTitle()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then
            If Not DoesFieldExist("bookmarkstosites", "BookmarkTitle") Then

                Dim sSql1 As String = "alter table bookmarkstosites ADD COLUMN [BookmarkTitle] MEMO default ''"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table bookmarkstosites add BookmarkTitle TEXT DEFAULT ''")

        End If
    End Sub


    ''' <summary>
    ''' Adds fetchspun as a Jet bit column, or on other files as a NUMERIC column defaulting to 0.
    ''' </summary>
    Public Sub UpdateBookmarksTableAddFetchSpun()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then
            If Not DoesFieldExist("bookmarks", "fetchspun") Then

                Dim sSql1 As String = "alter table bookmarks ADD COLUMN [fetchspun] bit"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table bookmarks add fetchspun NUMERIC DEFAULT 0")
        End If
    End Sub

    ''' <summary>
    ''' Adds resourceprofile as a number on Jet and as an integer elsewhere. GetSQLiteSchema
    ''' declares it as an int field.
    ''' </summary>
    Public Sub UpdateArticleTableAddResourceProfile()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then

            If Not DoesFieldExist("articles", "resourceprofile") Then

                Dim sSql1 As String = "alter table articles ADD COLUMN [resourceprofile] number"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table articles add resourceprofile integer")
        End If
    End Sub


    ''' <summary>
    ''' On Jet, submitdate is a real DATETIME column; on other files it is TEXT. Values read back
    ''' therefore have a different type on the two engines.
    ''' </summary>
    Public Sub UpdateArticlesTableAddSubmitDate()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then

            If Not DoesFieldExist("articles", "submitdate") Then

                Dim sSql1 As String = "alter table articles ADD COLUMN [submitdate] DATETIME"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table articles add submitdate TEXT")
        End If
    End Sub


    ''' <summary>
    ''' Adds articlename as text(200) on Jet and as unbounded TEXT elsewhere.
    ''' </summary>
    Public Sub UpdateArticlesTableAddArticleName()

        If InStr(LCase(appData.dbLoc), ".mdb") > 0 Then

            If Not DoesFieldExist("articles", "articlename") Then

                Dim sSql1 As String = "alter table articles ADD COLUMN [articlename] text(200)"

                'Execute the SQL Command
                runSQL(sSql1)
            End If
        Else
            runSQL("alter table articles add articlename TEXT")
        End If
    End Sub

    ''' <summary>
    ''' Adds clids, occurs and appendresource to articles. Each column is checked separately, so a
    ''' partly upgraded table gets only the missing ones. When appendresource is newly added, every
    ''' existing row is set to True.
    ''' </summary>
    Public Sub UpdateArticlesTableAddCLIDS()

        Dim sSql1 As String

        If Not DoesFieldExist("articles", "clids") Then

            sSql1 = "alter table articles ADD COLUMN [clids] text(200)"

            'Execute the SQL Command
            runSQL(sSql1)
        End If


        If Not DoesFieldExist("articles", "occurs") Then

            sSql1 = "alter table articles ADD COLUMN [occurs] number"

            'Execute the SQL Command
            runSQL(sSql1)
        End If

        If Not DoesFieldExist("articles", "appendresource") Then

            sSql1 = "alter table articles ADD COLUMN [appendresource] bit"

            'Execute the SQL Command
            runSQL(sSql1)
            ' Concatenating True produces the statement 'update articles set appendresource =
            ' True', which Jet accepts as a Boolean literal.
            runSQL("update articles set appendresource = " & True)
        End If
    End Sub

    ''' <summary>
    ''' Adds Blogs.Email. Only on that first run, it copies each blog's email from the
    ''' AccountsToSites row whose idno equals the blog id, using Jet's UPDATE ... INNER JOIN ... SET
    ''' form. Blogs without a matching row keep Null.
    ''' </summary>
    Public Sub UpdateBlogsTableAddEmail()

        If Not DoesFieldExist("Blogs", "Email") Then

            Dim sSql1 As String = "alter table Blogs ADD COLUMN [Email] text(200)"

            'Execute the SQL Command
            runSQL(sSql1)

            ' The join matches blogs.id with accountstosites.idno, so a blog takes the email of
            ' each account row with that idno.
            sSql1 = "UPDATE blogs INNER JOIN accountstosites ON (blogs.id = accountstosites.idno) SET blogs.email = [accountstosites].[email];"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Sets appData.bRowIDAutoNumber from the ADO type of ArticlesToSites.rowid. It is True only
    ''' for adInteger, which is the type Jet reports for an autoincrement (Long) column. A RowID
    ''' added by UpdateArticlesToSitesAddRowID is a Jet NUMBER, which ADO reports as a double. On
    ''' SQLite the schema template declares RowID as float. Both therefore give False.
    ''' </summary>
    Public Sub GetArticlesToSitesRowIDDataType()

        Dim sSql As String


        sSql = "select rowid from articlestosites "

        GetRecord(sSql)

        ' Only the field's type is read, so the check works even when the table has no rows.
        If (rs.Fields("rowid").Type = ADODB.DataTypeEnum.adInteger) Then
            appData.bRowIDAutoNumber = True
        Else
            appData.bRowIDAutoNumber = False
        End If


        CloseRS()
    End Sub

    ''' <summary>
    ''' Drops the html column from AccountsToSites when DoesFieldExist finds it.
    ''' CreateAccountsToSitesTable still creates that column, so on new files this step runs after
    ''' it.
    ''' </summary>
    Public Sub UpdateAccountsToSitesDropHTML()

        If DoesFieldExist("AccountsToSites", "HTML") Then

            runSQL("alter table accountstosites drop column html")

        End If
    End Sub

    ''' <summary>
    ''' Drops the html column from ArticlesToSites when present. CreateArticlesToSitesTable still
    ''' creates it, so on new files this step runs after it.
    ''' </summary>
    Public Sub UpdateArticlesToSitesDropHTML()

        If DoesFieldExist("ArticlesToSites", "HTML") Then

            runSQL("alter table ArticlesToSites drop column html")

        End If
    End Sub

    ''' <summary>
    ''' One-time numbering of ArticlesToSites rows, run only when the RowID column is missing. Every
    ''' row with a null RowID gets 1, 2, 3 and so on, in the order returned. The main tab is
    ''' disabled while it runs and the status bar shows progress. Every 5000 rows the recordset is
    ''' queried again for rows that are still null, so the set being walked shrinks and numbered
    ''' rows never come back.
    ''' </summary>
    Public Sub UpdateArticlesToSitesAddRowID()

        If Not DoesFieldExist("ArticlesToSites", "RowID") Then

            frmMain.TabMain.Enabled = False

            ' CleanupDB(False, True) is called here, before the column is added, again whenever
            ' the file reaches the size limit checked below, and once at the end.
            CleanupDB(False, True)


            'Add the needed field...
            Dim sSql As String = "alter table ArticlesToSites ADD COLUMN [RowID] number"
            ' runSQL closes the shared rs first, so the column has to be added before GetRecord
            ' opens the rows to number.
            runSQL(sSql)

            sSql = "select rowid from ArticlesToSites where rowid is null"
            GetRecord(sSql)
            Dim fi As IO.FileInfo
            ' total comes from the first query only and is used only in the progress text. idx
            ' keeps counting across re-queries, so the numbering has no gaps.
            Dim total As Integer = rs.RecordCount
            Dim idx As Integer = 1
            Dim modcounter As Integer = 0
            Dim RowCht As Integer
            StatusBar.Panels(1).Text = "Modifying Database - Please Wait"

            Do While Not rs.EOF


                rs.Fields("rowid").Value = idx

                rs.Update()

                idx += 1
                modcounter += 1
                RowCht += 1
                ' Status text and DoEvents run every 1000 rows. idx - 1 is the number of rows done
                ' so far, shown for example as 'Please Wait (3000/12000)'.
                If modcounter >= 1000 Then
                    modcounter = 0
                    System.Windows.Forms.Application.DoEvents()
                    StatusBar.Panels(1).Text = "Modifying Database (ArticlesToSites) - Please Wait (" & idx - 1 & "/" & total & ") (This is a one time procedure)"
                End If

                rs.MoveNext()

                ' After 5000 rows in the current batch the rows are fetched again. With 12000 null
                ' rows: rows 1-5000 are numbered from the full query. A 'top 6000' query then
                ' returns 6000 of the remaining 7000, and rows 5001-10000 are numbered. The next
                ' query returns the last 2000, which run to EOF without another re-query.
                If RowCht >= 5000 Then

                    fi = My.Computer.FileSystem.GetFileInfo(appData.dbLoc)

                    ' At or above 1,200,000,000 bytes the file goes through CleanupDB, followed by
                    ' an unlimited re-query. Below that size, only the next 6000 null rows are
                    ' fetched.
                    If fi.Length >= 1200000000 Then
                        CloseRS()
                        CleanupDB(False, True)
                        sSql = "select rowid from ArticlesToSites where rowid is null"
                        GetRecord(sSql)
                    Else
                        CloseRS()
                        sSql = "select top 6000 rowid from ArticlesToSites where rowid is null"
                        GetRecord(sSql)
                    End If

                    ' Resetting the per-batch counter puts the next re-query 5000 rows after this
                    ' one.
                    RowCht = 0
                End If

            Loop

            CloseRS()

            ' A final CleanupDB runs before the tab is enabled again. The whole block runs only
            ' while RowID is missing, so a finished file skips it on later starts.
            CleanupDB(False, True)

            frmMain.TabMain.Enabled = True

            StatusBar.Panels(1).Text = "Done Modifying Database"

        End If


    End Sub

    ''' <summary>
    ''' Adds AuthorPage as text(200) to AccountsToSites when missing.
    ''' </summary>
    Public Sub UpdateAccountsToSitesAddAuthorPage()

        If Not DoesFieldExist("AccountsToSites", "AuthorPage") Then

            Dim sSql1 As String = "alter table AccountsToSites ADD COLUMN AuthorPage text(200)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds PenID as text(100) to AccountsToSites when missing.
    ''' </summary>
    Public Sub UpdateAccountsToSitesAddPenID()

        If Not DoesFieldExist("AccountsToSites", "PenID") Then

            Dim sSql1 As String = "alter table AccountsToSites ADD COLUMN PenID text(100)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub
    ''' <summary>
    ''' Adds PenName as text(100) to AccountsToSites when missing.
    ''' </summary>
    Public Sub UpdateAccountsToSitesAddPenName()

        If Not DoesFieldExist("AccountsToSites", "PenName") Then

            Dim sSql1 As String = "alter table AccountsToSites ADD COLUMN PenName text(100)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds email as text(150) to articles when missing. This is the first upgrade step run on Jet
    ''' files.
    ''' </summary>
    Public Sub UpdateArticlesTable()

        If Not DoesFieldExist("articles", "email") Then

            Dim sSql1 As String = "alter table articles ADD COLUMN email text(150)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds quickresult as text(200) to AccountsToSites when missing.
    ''' </summary>
    Public Sub UpdateAccountsToSitesTable()

        If Not DoesFieldExist("AccountsToSites", "quickresult") Then

            Dim sSql1 As String = "alter table AccountsToSites ADD COLUMN quickresult text(200)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds quickresult as text(200) to ArticlesToSites when missing.
    ''' </summary>
    Public Sub UpdateArticlesToSitesTable()

        If Not DoesFieldExist("ArticlesToSites", "quickresult") Then

            Dim sSql1 As String = "alter table ArticlesToSites ADD COLUMN quickresult text(200)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Moves the SitesToLogin primary key from (idno,username) to (idno,email,username), once per
    ''' file, tracked by xxSetPrimarySitesToLogin.
    ''' </summary>
    Public Sub SetPrimarySitesToLogin()

        If TableExists("xxSetPrimarySitesToLogin") Then Exit Sub

        ' The old constraint, which CreateSitesToLoginTable named PrimaryKey, is dropped first
        ' because the new constraint reuses that name.
        runSQL("alter table SitesToLogin drop constraint PrimaryKey")

        runSQL("alter table SitesToLogin Add constraint PrimaryKey primary key (idno,email,username)")

        runSQL("CREATE TABLE xxSetPrimarySitesToLogin ([id] number);")

    End Sub

    ''' <summary>
    ''' Adds accounts.username. Only when the column was just added, it fills it for every account
    ''' with firstname followed directly by lastname: 'ab' and 'cd' give 'abcd', with no separator.
    ''' </summary>
    Public Sub UpdateAccountsTable()

        If Not DoesFieldExist("accounts", "username") Then

            Dim sSql1 As String = "alter table accounts ADD COLUMN username text(100)"

            'Execute the SQL Command
            runSQL(sSql1)


            ' The select includes the two source columns and the new one, so the keyset recordset
            ' can read both names and write username in the same row.
            sSql1 = "select firstname, lastname, username from accounts"
            GetRecord(sSql1)
            While Not rs.EOF

                rs.Fields("username").Value = rs.Fields("firstname").Value & rs.Fields("lastname").Value

                rs.Update()

                rs.MoveNext()
            End While

        End If
    End Sub

    ''' <summary>
    ''' Adds blogs.type as text(10) when missing.
    ''' </summary>
    Public Sub UpdateBlogTable()

        If Not DoesFieldExist("blogs", "type") Then

            Dim sSql1 As String = "alter table blogs ADD COLUMN type text(10)"

            'Execute the SQL Command
            runSQL(sSql1)

        End If
    End Sub
    ''' <summary>
    ''' Creates Thesaurus with keyword and thes memo columns, then adds a two-column primary key
    ''' over both in a second statement.
    ''' </summary>
    Public Sub CreateThesaurusTable()

        If Not TableExists("Thesaurus") Then

            Dim sSql1 As String = "CREATE TABLE Thesaurus ([keyword] memo, [thes] memo);"
            runSQL(sSql1)

            sSql1 = "alter table Thesaurus Add constraint PrimaryKey primary key (keyword,thes)"
            runSQL(sSql1)

        End If

    End Sub


    ''' <summary>
    ''' Creates SynGroups with an autoincrement id, then adds the primary key on id in a second
    ''' statement.
    ''' </summary>
    Public Sub CreateSynGroupsTable()

        If Not TableExists("SynGroups") Then

            Dim sSql1 As String = "CREATE TABLE SynGroups ([id] autoincrement, [keyword] memo, [SynGroup] memo);"
            runSQL(sSql1)

            sSql1 = "alter table SynGroups Add constraint PrimaryKey primary key (id)"
            runSQL(sSql1)

        End If

    End Sub

    ''' <summary>
    ''' Creates the resource profiles table when missing, using DDL specific to each engine. On
    ''' SQLite, id is declared INTEGER PRIMARY KEY AUTOINCREMENT, which gives the table a row in
    ''' sqlite_sequence that NextValue reads. On Jet, id is an autoincrement column and no key is
    ''' added.
    ''' </summary>
    Public Sub CreateResourceProfilesTable()

        If Not TableExists("resourceprofiles") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                'sqlite doesn't accept the autoincrement column type as a part of the create statement
                'rather the column type needs to be an integer primary key so that it auto-increments
                xmlStr = <a>
                CREATE TABLE resourceprofiles (
                `id` INTEGER PRIMARY KEY AUTOINCREMENT,
                `name` text,
                `email` text,
                `resource` text, 
                `keywords` text,
                `categories` text
                );
                </a>
                ' Assigning the XML literal to a String yields the element's text content. This
                ' lets the SQL inside <a> span several lines without concatenation.
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                Dim sSql2 As String = "CREATE TABLE ResourceProfiles ([id] autoincrement, [name] text(250), [email] text(250), [resource] memo, [keywords] memo, [categories] memo );"
                runSQL(sSql2)

            End If


        End If

    End Sub

    ''' <summary>
    ''' Creates BookmarkSitesToLogin keyed on (idno,email). The key is declared inline in the SQLite
    ''' CREATE, and added by a follow-up ALTER on Jet.
    ''' </summary>
    Public Sub CreateBookmarkSitesToLoginTable()

        If Not TableExists("BookmarkSitesToLogin") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then

                xmlStr = <a>
                CREATE TABLE BookmarkSitesToLogin (
                `idno` number,
                `username` text(100),
                `password` text(100), 
                `email` text(250),
                PRIMARY KEY (`idno`,`email`) 
                );
                </a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                Dim sSql2 As String = "CREATE TABLE BookmarkSitesToLogin ([idno] number, [username] text(100), [password] text(100), [email] text(250) );"
                runSQL(sSql2)
                sSql2 = "alter table BookmarkSitesToLogin Add constraint PrimaryKey primary key (idno,email)"
                runSQL(sSql2)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Creates SitesToLogin keyed on (idno,username). SetPrimarySitesToLogin later widens that key
    ''' to include email.
    ''' </summary>
    Public Sub CreateSitesToLoginTable()

        If Not TableExists("SitesToLogin") Then

            Dim sSql1 As String = "CREATE TABLE SitesToLogin ([idno] number, [username] text(100), [password] text(100), [email] text(250) );"
            runSQL(sSql1)

            sSql1 = "alter table SitesToLogin Add constraint PrimaryKey primary key (idno,username)"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates Sites with url as the primary key and a datestamp that defaults to the insert time
    ''' through Jet's NOW().
    ''' </summary>
    Public Sub CreateSitesTable()

        If Not TableExists("Sites") Then

            Dim sSql1 As String = "CREATE TABLE Sites ([url] text(200), [type] text(50), [status] text(50), [pr] number, [datestamp] DATETIME DEFAULT NOW());"
            runSQL(sSql1)

            sSql1 = "alter table Sites Add constraint PrimaryKey primary key (url)"
            runSQL(sSql1)

        End If
    End Sub


    ''' <summary>
    ''' Creates BookmarkSchedule with the same columns and (email,articleid) key as schedule. The
    ''' SQLite text also includes IF NOT EXISTS.
    ''' </summary>
    Public Sub CreateBKAScheduleTable()

        If Not TableExists("BookmarkSchedule") Then

            Dim xmlStr2 As XElement
            Dim sSql2 As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                xmlStr2 = <a>
            CREATE TABLE IF NOT EXISTS `BookmarkSchedule` (
  `email` TEXT ,
  `articleid` INTEGER ,
  `idnos` TEXT ,
  `sites` INTEGER ,
  `hours` INTEGER ,
  `success` INTEGER ,
  `failed` INTEGER ,
  `lastsenddatetime` INTEGER ,
  `artmethod` INTEGER ,
  `errorcode` INTEGER ,
  `sitessubmitted` TEXT ,
  `artloc` TEXT ,
   PRIMARY KEY (`email`,`articleid`)
) ;</a>
                sSql2 = xmlStr2
                runSQL(sSql2)
            Else

                sSql2 = "CREATE TABLE BookmarkSchedule ([email] text(250), [articleID] Number, [idnos] memo, [sites] Number, [hours] number, [success] number, [failed] number, [lastSendDateTime] number, [ArtMethod] number, [ErrorCode] number, [sitesSubmitted] memo, [artLoc] memo);"
                runSQL(sSql2)

                sSql2 = "alter table BookmarkSchedule Add constraint PrimaryKey primary key (email,articleid)"
                runSQL(sSql2)
            End If



        End If
    End Sub


    ''' <summary>
    ''' Creates schedule on Jet, keyed on (email,articleid), so one articleID has at most one
    ''' schedule row per email.
    ''' </summary>
    Public Sub CreateScheduleTable()

        If Not TableExists("schedule") Then


            Dim sSql1 As String = "CREATE TABLE schedule ([email] text(250), [articleID] Number, [idnos] memo, [sites] Number, [hours] number, [success] number, [failed] number, [lastSendDateTime] number, [ArtMethod] number, [ErrorCode] number, [sitesSubmitted] memo, [artLoc] memo);"
            runSQL(sSql1)

            sSql1 = "alter table schedule Add constraint PrimaryKey primary key (email,articleid)"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates BookmarksToSites keyed on (email,BookmarkID,idno). date defaults to the current
    ''' time: CURRENT_TIMESTAMP on SQLite, NOW() on Jet.
    ''' </summary>
    Public Sub CreateBookmarkstoSitesTable()

        If Not TableExists("BookmarksToSites") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                xmlStr = <a>
                CREATE TABLE BookmarksToSites (
                `email` TEXT,
                `BookmarkID` INTEGER,
                `idno` INTEGER, 
                `date` NUMERIC DEFAULT CURRENT_TIMESTAMP,
                `success` INTEGER, 
                `comment` TEXT, 
                `url` TEXT,
                `approved` INTEGER,
                `quickresult` TEXT,
                PRIMARY KEY (email, bookmarkid, idno)
                );
                </a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                Dim sSql2 As String = "CREATE TABLE BookmarksToSites ([email] text(250), [BookmarkID] number, [idno] number, [date] DATETIME DEFAULT NOW(), [success] bit, [comment] memo, [url] memo, [approved] bit, [quickresult] text(200) );"
                runSQL(sSql2)
                sSql2 = "alter table BookmarksToSites Add constraint PrimaryKey primary key (email,BookmarkID,idno)"
                runSQL(sSql2)
            End If


        End If
    End Sub


    ''' <summary>
    ''' Creates ArticlesToSites keyed on (email,articleid,articlesubid,idno). It includes an html
    ''' memo column that UpdateArticlesToSitesDropHTML removes later in the same startup sequence.
    ''' </summary>
    Public Sub CreateArticlesToSitesTable()

        If Not TableExists("ArticlesToSites") Then

            Dim sSql1 As String = "CREATE TABLE ArticlesToSites ([email] text(250), [articleID] number, [articleSubID] Number, [idno] number, [date] DATETIME DEFAULT NOW(), [success] bit, [comment] memo, [articleUsedID] number, [url] memo, [approved] bit, [attemptCount] number, [html] memo);"
            runSQL(sSql1)

            sSql1 = "alter table ArticlesToSites Add constraint PrimaryKey primary key (email,articleid,articlesubid,idno)"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates Articles with the columns in the order id, title, summary, body, resource, keywords,
    ''' cat1..cat6. ConvertArticleCategories relies on cat1..cat6 being at positions 6 to 11.
    ''' </summary>
    Public Sub CreateArticlesTable()

        If Not TableExists("Articles") Then

            Dim sSql1 As String = "CREATE TABLE Articles ([id] autoincrement, [title] memo, [summary] memo, [body] memo, [resource] memo, [keywords] memo, [cat1] text(50), [cat2] text(50), [cat3] text(50), [cat4] text(50), [cat5] text(50), [cat6] text(50));"
            runSQL(sSql1)

            sSql1 = "alter table Articles Add constraint PrimaryKey primary key (id)"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates Bookmarks with an auto-incrementing id. SQLite uses INTEGER PRIMARY KEY
    ''' AUTOINCREMENT; Jet uses an autoincrement column plus a separately added key.
    ''' </summary>
    Public Sub CreateBookmarksTable()

        If Not TableExists("Bookmarks") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                'sqlite creates auto incrementing integer keys via a column
                'typed as INTEGER PRIMARY KEY AUTOINCREMENT.
                xmlStr = <a>
                CREATE TABLE Bookmarks (
                `id` INTEGER PRIMARY KEY AUTOINCREMENT,
                `email` TEXT,
                `name` TEXT, 
                `title` TEXT, 
                `url` TEXT,
                `cats` TEXT,
                `tags` TEXT, 
                `description` TEXT 
                            );</a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                'other database systems (Access)
                Dim sSql2 As String = "CREATE TABLE Bookmarks ([id] autoincrement, [email] text(250), [name] memo, [title] memo, [url] memo, [cats] memo, [tags] memo, [description] memo );"
                runSQL(sSql2)

                sSql2 = "alter table Bookmarks Add constraint PrimaryKey primary key (id)"
                runSQL(sSql2)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Creates BookmarkAccountsToSites keyed on (email,idno). The key is inline on SQLite and added
    ''' by a second statement on Jet.
    ''' </summary>
    Public Sub CreateBookmarkAccountsToSitesTable()

        If Not TableExists("BookmarkAccountsToSites") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                xmlStr = <a>
               CREATE TABLE BookmarkAccountsToSites (
               `email` TEXT, 
               `idno` INTEGER, 
               `confirmed` NUMERIC, 
               `status` TEXT, 
               `type` TEXT, 
               `quickresult` TEXT, 
               `authorpage` TEXT,
                PRIMARY KEY (`email`,`idno`)
               );
                </a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                Dim sSql2 As String = "CREATE TABLE BookmarkAccountsToSites ([email] text(250), [idno] number, [confirmed] bit, [status] text(50), [type] text(50), [quickresult] text(200), [authorpage] text(250) );"
                runSQL(sSql2)
                sSql2 = "alter table BookmarkAccountsToSites Add constraint PrimaryKey primary key (email,idno)"
                runSQL(sSql2)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Creates AccountsToSites keyed on (email,idno). Its html memo column is dropped again by
    ''' UpdateAccountsToSitesDropHTML.
    ''' </summary>
    Public Sub CreateAccountsToSitesTable()

        If Not TableExists("AccountsToSites") Then

            Dim sSql1 As String = "CREATE TABLE AccountsToSites ([email] text(250), [idno] number, [confirmed] bit, [status] text(50), [type] text(50), [confirmcount] number, [badsubmitcount] number, [html] memo);"
            runSQL(sSql1)

            sSql1 = "alter table AccountsToSites Add constraint PrimaryKey primary key (email,idno)"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates BookmarkAccounts keyed on email alone, so each email address has one row.
    ''' </summary>
    Public Sub CreateBookmarkAccountsTable()

        If Not TableExists("BookmarkAccounts") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                xmlStr = <a>
                CREATE TABLE BookmarkAccounts (
                `email` TEXT, 
                `password` TEXT, 
                `firstname` TEXT, 
                `lastname` TEXT,
                `username` TEXT, 
                `website` TEXT, 
                `popserver` TEXT, 
                `popport` TEXT,
                `ssl` TEXT, 
                `poplogin` TEXT,
                `poppassword` TEXT, 
                `spa` numeric,
                `delete` numeric,
                PRIMARY KEY (`email`)
                );</a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
            Else
                Dim sSql1 As String = "CREATE TABLE BookmarkAccounts ([email] text(250), [password] text(50), [firstname] memo, [lastname] memo, [username] memo, [website] memo, [popserver] text(250), [popport] text(50), [ssl] text(50), [poplogin] text(100), [poppassword] text(100), [spa] bit, [delete] bit);"
                runSQL(sSql1)

                sSql1 = "alter table BookmarkAccounts Add constraint PrimaryKey primary key (email)"
                runSQL(sSql1)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Creates Accounts keyed on email. The SQLite text reuses Jet type names such as text(250),
    ''' memo and bit, which SQLite accepts as declared types. On Jet the key comes from a second
    ''' statement.
    ''' </summary>
    Public Sub CreateAccountsTable()

        If Not TableExists("Accounts") Then

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                Dim sSql1 As String = "CREATE TABLE Accounts ([email] text(250) PRIMARY KEY, [password] text(50), [firstname] text(50), [lastname] text(50), [address] text(200), [zip] text(50), [city] text(50), [state] text(50), [country] text(50), [phone] text(50), [fax] text(50), [about] memo, [website] text(250), [countryValue] number, [popserver] text(250), [popport] text(50), [ssl] text(50), [poplogin] text(100), [poppassword] text(100), [spa] bit, [delete] bit);"
                runSQL(sSql1)
            Else
                Dim sSql1 As String = "CREATE TABLE Accounts ([email] text(250), [password] text(50), [firstname] text(50), [lastname] text(50), [address] text(200), [zip] text(50), [city] text(50), [state] text(50), [country] text(50), [phone] text(50), [fax] text(50), [about] memo, [website] text(250), [countryValue] number, [popserver] text(250), [popport] text(50), [ssl] text(50), [poplogin] text(100), [poppassword] text(100), [spa] bit, [delete] bit);"
                runSQL(sSql1)
                sSql1 = "alter table Accounts Add constraint PrimaryKey primary key (email)"
                runSQL(sSql1)
            End If



        End If
    End Sub

    ''' <summary>
    ''' Creates DBMove, with a single one-character column, when it is missing.
    ''' </summary>
    Public Sub CreateDBMoveTable()

        If Not TableExists("DBMove") Then

            Dim sSql1 As String = "CREATE TABLE DBMove ([nothinghere] text(1));"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates blogs with no primary key. id is a plain number column, not autoincrement.
    ''' </summary>
    Public Sub CreateBlogTable()

        If Not TableExists("blogs") Then

            Dim sSql1 As String = "CREATE TABLE blogs ([id] number, [URL] TEXT(150), [active] BIT);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Drops blogs unconditionally through runSQL.
    ''' </summary>
    Public Sub DropBlogTable()

        Dim sSql1 As String = "drop table blogs;"
        runSQL(sSql1)

    End Sub

    ''' <summary>
    ''' Creates Projects with an autoincrement id, a name and an email, and no primary key.
    ''' </summary>
    Public Sub CreateProjectsTable()

        If Not TableExists("Projects") Then

            Dim sSql1 As String = "Create table Projects ([id] autoincrement, [Name] text(100), [email] text(200));"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Widens NicheToCats.catid to TEXT(50) once. The marker here is named UpdateNicheToCats1,
    ''' without the xx prefix the other markers use.
    ''' </summary>
    Public Sub UpdateNicheToCatsTable1()

        If Not TableExists("UpdateNicheToCats1") Then

            Dim sSql1 As String = "aLTER TABLE NicheToCats ALTER COLUMN catid TEXT(50)"
            runSQL(sSql1)

            sSql1 = "CREATE TABLE UpdateNicheToCats1 ([id] number);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Makes sure the database has an identifier and loads it into appData.sDBID. A missing dbid
    ''' table is created and given a new GUID; an existing table has its value read. This id is sent
    ''' as the dbid parameter with every hosted request, written into each row MoveTable uploads,
    ''' used to filter NextValue in hosted mode, and used to name the sites export file.
    ''' </summary>
    Public Sub CreateDBIDTable()

        If Not TableExists("dbid") Then

            Dim xmlStr As XElement
            Dim sSqliteSQl As String

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                xmlStr = <a>
                CREATE TABLE dbid (
                `dbid` TEXT
                );</a>
                sSqliteSQl = xmlStr
                runSQL(sSqliteSQl)
                ' The new GUID goes into appData before the insert, so the running session uses
                ' the same value that is stored in the table.
                appData.sDBID = Guid.NewGuid.ToString
                runSQL("insert into dbid (dbid) values ('" & appData.sDBID & "')")
            Else
                Dim sSql1 As String = "Create table dbid ([dbid] text(50));"
                runSQL(sSql1)

                ' Just after CREATE the table is empty, so AddNew always runs here and the GUID
                ' becomes the table's only row.
                GetRecord("select dbid from dbid")

                If rs.EOF Then
                    rs.AddNew()
                End If


                appData.sDBID = Guid.NewGuid.ToString

                rs.Fields("dbid").Value = appData.sDBID
                rs.Update()
                CloseRS()
            End If

        Else

            'store the DBID from the table

            GetRecord("select dbid from dbid")

            ' Reads the dbid of the first row; any further rows are never looked at.
            appData.sDBID = rs.Fields("dbid").Value

            CloseRS()


        End If

    End Sub

    ''' <summary>
    ''' Creates ArticleQueue when missing. Its CREATE statement contains the word articlequeue, so
    ''' runSQL sends it to the hosted runsql endpoint rather than the local file, while TableExists
    ''' checks the local file.
    ''' </summary>
    Public Sub CreateArticleQueueTable()

        If Not TableExists("ArticleQueue") Then

            Dim sSql1 As String = "Create table ArticleQueue ([qid] autoincrement,[bSched] BIT, [id] memo, [email] text(200), [iArticleMethod] number, [artLoc] memo, [iLimit] number default 99999999, [idno] memo);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates ContextLinks with an autoincrement clid and memo columns for keywords and urls.
    ''' </summary>
    Public Sub CreateContextLinksTable()

        If Not TableExists("ContextLinks") Then

            Dim sSql1 As String = "Create table ContextLinks ([clid] autoincrement, [keywords] memo, [urls] memo);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates NicheToCats. catid starts as text(50) here, the same size UpdateNicheToCatsTable1
    ''' sets on older files.
    ''' </summary>
    Public Sub CreateNicheToCatsTable()

        If Not TableExists("NicheToCats") Then

            Dim sSql1 As String = "Create table NicheToCats ([id] autoincrement,[dirid] number, [catid] text(50), [catdesc] text(200), [Name] text(100));"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Copies the local tables to hosted storage one table at a time, then registers the database
    ''' and updates dbloc.dat. For each of the 18 listed tables, 'delete from _&lt;table&gt;' is run
    ''' through runSQL first. MoveTable is then repeated, with the delete run again before each
    ''' retry, until one attempt uploads every row, so a failed attempt leaves no partial rows
    ''' behind. After all tables, a dbtocb call is made and dbloc.dat gets three new entries.
    ''' </summary>
    Public Sub MoveAccessDatabase()

        Dim bSuccess As Boolean
        Dim sTables() As String = {"accounts", "accountstosites", "articlequeue", "articles", "articlestosites", "blacklist", "blogs", "categories2", "dirgroups", "nichetocats", "projects", "projectstoarticles", "schedule", "sites", "sitestologin", "spun", "syngroups", "thesaurus"}

        For i As Integer = 0 To UBound(sTables)
            runSQL("delete from _" & sTables(i))
            Do
                bSuccess = MoveTable(sTables(i))
                If Not bSuccess Then runSQL("delete from _" & sTables(i))
            Loop Until bSuccess

        Next


        ' Registers the database through cls_dbData with bInsert set, sending the serial from
        ' appData.sSerial and the name from appData.sDBName under the dbtocb name.
        Dim cb As New cls_dbData
        cb.AddParam("cb", appData.sSerial)
        cb.AddParam("dbname", appData.sDBName)
        cb.bInsert = True
        Dim xmlstr As String = cb.DoDB("dbtocb", True)
        cb = Nothing


        ' dbloc.dat in the run folder gets its dbloc entry set to '!', plus the current dbid and
        ' dbname. These are written only after every table has moved.
        UpdateFile_new(1, "dbloc", "!", appData.runPath & "dbloc.dat")
        UpdateFile_new(1, "dbid", appData.sDBID, appData.runPath & "dbloc.dat")
        UpdateFile_new(1, "dbname", appData.sDBName, appData.runPath & "dbloc.dat")

    End Sub

    ''' <summary>
    ''' Escapes a value for XML, but only when appData.bHosted is True; otherwise the value is
    ''' returned as given, and Nothing becomes ''. The ampersand is replaced first so the entities
    ''' added after it are not escaped again: a&lt;b&amp;"c" becomes
    ''' a&amp;lt;b&amp;amp;&amp;quot;c&amp;quot;. The parameter is untyped, so the Replace calls
    ''' bind at run time and the value must be a String.
    ''' </summary>
    Public Function MoveFormat(ByVal sIn) As Object

        If sIn Is Nothing Then Return ""

        If Not appData.bHosted Then
            Return sIn
        End If

        sIn = sIn.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")

        Return sIn

    End Function

    ''' <summary>
    ''' Turns the amr_ placeholder words back into characters. 'x amr_lt y amr_amp z' becomes 'x
    ''' &lt; y &amp; z'; amr_backslash becomes a backslash and amr_apt an apostrophe.
    ''' </summary>
    Public Function UndoMoveFormat(ByVal sIn As String) As String

        sIn = Replace(sIn, "amr_backslash", "\")

        sIn = Replace(sIn, "amr_lt", "<")

        sIn = Replace(sIn, "amr_gt", ">")

        sIn = Replace(sIn, "amr_apt", "'")

        sIn = Replace(sIn, "amr_amp", "&")


        Return sIn

    End Function

    ''' <summary>
    ''' Uploads every row of sTable to the hosted insert endpoint in batches of at most 100 rows. It
    ''' returns True when every batch is answered with 'success', or at once when the table is
    ''' empty. Each row is serialized as amr_row followed by amr_field=name amr_value=value pairs,
    ''' starting with the database's dbid. The first reply other than 'success' returns False with
    ''' the earlier batches already uploaded, which is why MoveAccessDatabase clears the target
    ''' before each retry.
    ''' </summary>
    Public Function MoveTable(ByVal sTable As String) As Boolean

        Dim iMoveCount As Integer = 1
        Dim sqlFld As String = "select * from " & sTable
        GetRecord(sqlFld)
        ' An empty table closes the shared recordset and counts as moved.
        If rs.EOF Then CloseRS() : Return True


        ' The Chilkat HTTP object is unlocked with appData.unlockChilkatHTTP before any batch is
        ' sent through nav.ChilkatSubmitRS.
        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim req As New Chilkat.HttpRequest
        Dim sData As New Text.StringBuilder()
        Dim nav As New cls_Nav
        Dim bMaxRows As Boolean = False
        Dim sResult As String
        Dim i2 As Integer = 0
        Dim sCol As String

        While Not rs.EOF


            ' iMoveCount is the number of rows in the current batch plus one. When it reaches 101,
            ' this pass adds nothing and does not move the cursor; it only sets bMaxRows so the
            ' batch is sent. The same row is then taken on the next pass.
            If iMoveCount <= 100 Then

                sData.Append("amr_row")

                ' Every row starts with the current dbid pair, before the table's own columns.
                sData.Append("amr_field=" & "dbid" & "amr_value=" & appData.sDBID)

                For iIdx As Integer = 0 To rs.Fields.Count - 1

                    sCol = rs.Fields(iIdx).Name
                    ' ssl and delete are sent as bssl and bdelete. GetRecordExt maps them back
                    ' when appData.bConvertBoolean is set.
                    Select Case sCol
                        Case "ssl"
                            sCol = "bssl"
                        Case "delete"
                            sCol = "bdelete"
                    End Select

                    If rs.Fields(iIdx).Value Is DBNull.Value = False Then
                        Dim sValue As String
                        ' Boolean fields, and the ssl column whatever its type, are sent as the
                        ' text True or False. The check uses the original field name, because sCol
                        ' may already have been renamed to bssl.
                        If rs.Fields(iIdx).Type = ADODB.DataTypeEnum.adBoolean Or rs.Fields(iIdx).Name = "ssl" Then
                            If rs.Fields(iIdx).Value = True Then
                                sValue = "True"
                            Else
                                sValue = "False"
                            End If
                        Else
                            sValue = rs.Fields(iIdx).Value
                        End If

                        sData.Append("amr_field=" & sCol & "amr_value=" & MoveFormat(sValue))

                    Else
                        ' A Null value is sent as the field name with an empty value.
                        sData.Append("amr_field=" & sCol _
                         & "amr_value=")
                    End If


                Next

                iMoveCount += 1
                i2 += 1
                rs.MoveNext()


            Else

                bMaxRows = True

            End If

            ' A batch is posted when it is full or when the last row has been read. With 250 rows:
            ' the first 100 are posted on the 101st pass, the next 100 when the batch fills again,
            ' and the last 50 as soon as the cursor reaches EOF. itemcount is therefore 100, 100
            ' and 50.
            If bMaxRows Or rs.EOF Then


                bMaxRows = False

                ' itemcount is iMoveCount - 1 because the counter starts at 1. The target table is
                ' the source name with an underscore in front.
                req.AddParam("itemcount", iMoveCount - 1)
                req.AddParam("data", sData.ToString)
                req.AddParam("cb", appData.sSerial)
                req.AddParam("func", "insert")
                req.AddParam("table", "_" & sTable)
                iMoveCount = 1

                ' The endpoint host comes from appData.sURL. Only the exact reply 'success' counts
                ' as accepted.
                sResult = nav.ChilkatSubmitRS("https://" & appData.sURL & "/db/insert.php", req, http)

                If sResult <> "success" Then
                    Return False
                End If

                ' New HTTP, request and buffer objects start the next batch empty, so no parameter
                ' or row is sent twice.
                http = New Chilkat.Http
                req = New Chilkat.HttpRequest

                sData = New Text.StringBuilder()

                ' i2 counts every row sent so far and is shown against the recordset's total.
                StatusBar.Panels(1).Text = "Moving Database (" & sTable & ") - " & i2 & "/" & rs.RecordCount
                Application.DoEvents()

            End If

        End While

        sData = Nothing

        http = Nothing
        req = Nothing
        nav = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Creates DirGroups with an autoincrement id, a name and a dirid. product is added later by
    ''' UpdateDirGroupsTableAddProduct.
    ''' </summary>
    Public Sub CreateDirGroupsTable()

        If Not TableExists("DirGroups") Then

            Dim sSql1 As String = "Create table DirGroups ([id] autoincrement, [Name] text(100), [dirid] number);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates ProjectsToArticles, which links artID to projID, with its own autoincrement id.
    ''' </summary>
    Public Sub CreateProjectsToArticlesTable()

        If Not TableExists("ProjectsToArticles") Then

            Dim sSql1 As String = "Create table ProjectsToArticles ([id] autoincrement, [artID] number, [projID] number);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates EZA with author, title, url, body, signature, link counts, word count and a text
    ''' publication date. used, Summary and FoundDate are added by the UpdateEZATable steps.
    ''' </summary>
    Public Sub CreateEZATable()
        If Not TableExists("EZA") Then

            Dim sSql1 As String = "Create table EZA ([AuthorName] text(150), [Title] memo, [url] text(200), [AuthorLink] text(150), [Body] memo, [Sig] memo, [SigLinks] number, [BodyLinks] number, [WordCount] number, [PubDate] text(100));"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds used to eza as a BIT column when missing.
    ''' </summary>
    Public Sub UpdateEZATable()

        'adding the column used 
        If Not DoesFieldExist("eza", "used") Then

            Dim sSql1 As String = "alter table eza ADD COLUMN used BIT"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Adds eza.FoundDate, gives it a NOW() default, and stamps every existing row with the current
    ''' time. The rows that were already there do not get the default, so the loop fills them.
    ''' </summary>
    Public Sub UpdateEZATable3()

        'adding the column founddate
        If Not DoesFieldExist("eza", "FoundDate") Then

            Dim sSql1 As String = "alter table eza ADD COLUMN FoundDate DateTime "
            runSQL(sSql1)

            ' The default is set in a separate ALTER, after the column exists.
            sSql1 = "ALTER TABLE eza ALTER founddate DATETIME DEFAULT NOW()"
            runSQL(sSql1)

            ' Every existing row gets the same Now() value, taken row by row as the loop runs.
            sSql1 = "select founddate from eza"
            GetRecord(sSql1)
            While Not rs.EOF

                rs.Fields("founddate").Value = Now()

                rs.Update()

                rs.MoveNext()
            End While
            CloseRS()

        End If

    End Sub
    ''' <summary>
    ''' Adds the Summary memo column to eza when missing.
    ''' </summary>
    Public Sub UpdateEZATable2()

        'adding the column summary
        If Not DoesFieldExist("eza", "Summary") Then

            Dim sSql1 As String = "alter table eza ADD COLUMN Summary Memo"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates spun with an id and a spun bit flag, and no key.
    ''' </summary>
    Public Sub CreateSpunTable()
        If Not TableExists("spun") Then

            Dim sSql1 As String = "CREATE TABLE spun ([id] number, [spun] BIT);"
            runSQL(sSql1)

        End If
    End Sub

    ''' <summary>
    ''' Creates blacklist, pairing an email with an idno, and no key.
    ''' </summary>
    Public Sub CreateBlacklistTable()

        If Not TableExists("blacklist") Then
            Dim sSql1 As String = "CREATE TABLE blacklist ([email] TEXT(150), [idno] number);"
            runSQL(sSql1)
        End If


    End Sub

    ''' <summary>
    ''' Runs a SELECT into the second pair, db2 and rs2, so a query can stay open while GetRecord
    ''' uses rs. It always opens the Jet provider on sDBloc, or on appData.dbLoc when sDBloc is
    ''' empty, whatever the extension. DoGetRecord2 is repeated until it reports success. An empty
    ''' sql returns without touching rs2.
    ''' </summary>
    Public Sub GetRecord2(ByVal sql As String, Optional ByVal sDBloc As String = "")
        '------------------------------------------------
        'Run a Select SQL command against the database
        '------------------------------------------------
        If sql = "" Then Exit Sub

        Dim bUseHTTP As Boolean = appData.bHosted

        If InStr(LCase(sql), "articlequeue") > 0 Then bUseHTTP = True


        If sDBloc = "" Then sDBloc = appData.dbLoc

tryagain:


        ' Closing first lets DoGetRecord2 reopen db2 and rs2 without an 'already open' error.
        CloseRS2()

        Dim bSuccess As Boolean

getrecord:

        bSuccess = DoGetRecord2(sql, db2, rs2, sDBloc)

        bOpen = True

        ' The retry jumps back without calling CloseRS2, because DoGetRecord2 has already closed
        ' db2 on failure.
        If Not bSuccess Then GoTo getrecord

        ' A Nothing rs2 starts over from CloseRS2.
        If rs2 Is Nothing Then GoTo tryagain

    End Sub

    ''' <summary>
    ''' Runs SQLString on a new connection built from ConnectionString and saves the result to
    ''' FullPath in ADO's XML persistence format. It returns True only when Save completes; an
    ''' earlier error jumps to the handler with the result still False. The handler runs in both
    ''' cases and closes the connection if it is open.
    ''' </summary>
    Public Function SaveRSToXML(ByVal ConnectionString As String, ByVal SQLString As String, ByVal FullPath As String) As Boolean
        '-- Function name  : SaveRSToXML
        '-- Inputs         : ConnectionString
        '--                : SQLString
        '--                : FullPath
        '-- Returns        : TRUE or FALSE
        '-- Args           : This routine will create an XML File from
        '--                : a disconnected Recordset.
        '-- Note           : FULL Path should be specified alongwith
        '--                : the File Name
        Dim cn As ADODB.Connection
        Dim cmd As ADODB.Command
        Dim rs As ADODB.Recordset

        cn = New ADODB.Connection()
        cmd = New ADODB.Command()

        On Error GoTo ErrHandler
        cn.ConnectionString = ConnectionString
        cn.Open()

        cmd.ActiveConnection = cn
        cmd.CommandText = SQLString
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText

        rs = cmd.Execute()

        rs.Save(FullPath, ADODB.PersistFormatEnum.adPersistXML)

        SaveRSToXML = True

ErrHandler:
        On Error Resume Next
        rs = Nothing
        cmd = Nothing

        If cn.State Then

            cn.Close()
        End If

        cn = Nothing

    End Function

    ''' <summary>
    ''' Opens a recordset from an ADO XML file through the MSPersist provider, forward-only and
    ''' read-only. It returns Nothing when the file does not exist or Open raises an error.
    ''' GetRecord reacts to Nothing by retrying the whole query.
    ''' </summary>
    Public Function LoadRsFromXML(ByVal FullPath As String) As ADODB.Recordset
        '-- Function name  : LoadRsFromXML
        '-- Inputs         : FullPath
        '-- Returns        : Disconnected Recordset
        '-- Args           : This loads disconnected recordset object
        '--                : from a XML file

        Dim XMLRs As ADODB.Recordset
        XMLRs = New ADODB.Recordset

        On Error Resume Next

        ' Dir returns an empty string for a missing file, so the function exits with its default
        ' of Nothing.
        If Dir(FullPath) = "" Then Exit Function

        XMLRs.Open(FullPath, "Provider=MSPersist;", ADODB.CursorTypeEnum.adOpenForwardOnly, _
            ADODB.LockTypeEnum.adLockReadOnly, 1)

        ' Only an error-free Open hands the recordset back; otherwise the function ends with
        ' Nothing.
        If Err.Number = 0 Then
            LoadRsFromXML = XMLRs
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Sends a SELECT to the hosted select endpoint of the product named by sProduct, 'amr' or
    ''' 'bka', each with its own serial and host. The XML reply is turned into an ADO recordset
    ''' through a file. The SQL is rewritten first: tables after ' from ' get an underscore prefix,
    ''' and the first one is lowercased. Any other sProduct sends nothing and leaves xmlStr unset.
    ''' </summary>
    Public Function GetRecordExt2(ByVal sSelectStatement As String, ByVal sProduct As String) As ADODB.Recordset

        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim xmlFile As String
        Dim req As New Chilkat.HttpRequest
        Dim nav As New cls_Nav

        ' Every lowercase ' from ' gets the prefix unless the statement already has ' from _'.
        ' 'select * from Articles where id = 3' becomes 'select * from _Articles where id = 3'.
        ' The match is case-sensitive, so ' FROM ' is left alone.
        If InStr(sSelectStatement, " from _") = 0 Then sSelectStatement = Replace(sSelectStatement, " from ", " from _")

        'flip table names to lowercase
        Dim ifrom As Integer = InStr(sSelectStatement, " from ") + Len(" from ")
        ' The table name runs from just after ' from ' to the next space, so '_Articles' is then
        ' replaced by '_articles'. When no space follows, the name runs to the end of the
        ' statement.
        Dim ispace As Integer = InStr(ifrom, sSelectStatement, " ")


        If ispace = 0 Then ispace = Len(sSelectStatement) + 1 'place cursor at end of statement
        Dim sTable As String = Mid(sSelectStatement, ifrom, ispace - ifrom)

        sSelectStatement = Replace(sSelectStatement, " from " & sTable, " from " & LCase(sTable))

        req.AddParam("sql", sSelectStatement)
        req.AddParam("dbid", appData.sDBID)
        ' manualqueue=1 is added only when appData.bOverRideQueueIP is set.
        If appData.bOverRideQueueIP Then
            req.AddParam("manualqueue", "1")
        End If
        Dim xmlStr As String
        Select Case sProduct

            Case "amr"
                req.AddParam("cb", appData.sSerial)
                xmlStr = nav.ChilkatSubmitRS("https://www.primary-vendor.example/db/select.php", req, http)

            Case "bka"
                req.AddParam("cb", appData.bkaSerial)
                xmlStr = nav.ChilkatSubmitRS("https://www.second-vendor.example/db/select.php", req, http)

        End Select

        Dim rs As New ADODB.Recordset
        ' Empty attributes in the reply get default values, so these numeric fields load numbers
        ' instead of empty text. maxvalue becomes -1, the value NextValue treats as 'no rows' in
        ' hosted mode.
        xmlStr = Replace(xmlStr, "maxvalue=''", "maxvalue='-1'")
        xmlStr = Replace(xmlStr, "errorcode=''", "errorcode='0'")
        xmlStr = Replace(xmlStr, "success=''", "success='0'")
        xmlStr = Replace(xmlStr, "failed=''", "failed='0'")
        xmlStr = Replace(xmlStr, "lastsenddatetime=''", "lastsenddatetime='0'")
        ' The reply is written to a file from NewXMLFile and loaded from there. The file is then
        ' deleted, and a failed delete is ignored.
        xmlFile = NewXMLFile()
        WriteToFile(xmlFile, xmlStr, False, "UTF-16", True)

        rs = LoadRsFromXML(xmlFile)

        If FileExists(xmlFile) Then
            Try
                Kill(xmlFile)
            Catch

            End Try
        End If

        GetRecordExt2 = rs

        rs = Nothing
        http = Nothing
        req = Nothing
        nav = Nothing

    End Function

    ''' <summary>
    ''' Hosted form of GetRecord's read. It rewrites the SELECT as GetRecordExt2 does, moves a
    ''' trailing limit clause into its own parameter, and posts the query with the serial and dbid
    ''' to the select endpoint on appData.sURL. It then patches empty attributes in the reply and
    ''' loads the result through an XML file. It returns Nothing for an empty statement or a reply
    ''' that cannot be loaded.
    ''' </summary>
    Public Function GetRecordExt(ByVal sSelectStatement As String) As ADODB.Recordset

        If sSelectStatement = "" Then Exit Function

        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim xmlFile As String
        Dim req As New Chilkat.HttpRequest
        Dim nav As New cls_Nav

        If InStr(sSelectStatement, " from _") = 0 Then sSelectStatement = Replace(sSelectStatement, " from ", " from _")

        'FLIP TABLE NAMES TO LOWERCASE

        Dim ifrom As Integer = InStr(sSelectStatement, " from ") + Len(" from ")
        Dim ispace As Integer = InStr(ifrom, sSelectStatement, " ")


        If ispace = 0 Then ispace = Len(sSelectStatement) + 1 'place cursor at end of statement
        Dim sTable As String = Mid(sSelectStatement, ifrom, ispace - ifrom)

        sSelectStatement = Replace(sSelectStatement, " from " & sTable, " from " & LCase(sTable))

        ' Everything from ' limit ' to the end is cut out and sent separately, trimmed. 'select *
        ' from _articles where x=1 limit 10' goes out as sql 'select * from _articles where x=1'
        ' and limit 'limit 10'.
        ifrom = InStr(sSelectStatement, " limit ")
        If ifrom > 0 Then
            Dim sLimit As String = Mid(sSelectStatement, ifrom, Len(sSelectStatement))
            sSelectStatement = Replace(sSelectStatement, sLimit, "")
            req.AddParam("limit", sLimit.Trim())
        End If

        req.AddParam("sql", sSelectStatement)
        req.AddParam("dbid", appData.sDBID)

        req.AddParam("cb", appData.sSerial)
        Dim xmlStr As New Text.StringBuilder
        xmlStr.Append(nav.ChilkatSubmitRS("https://" & appData.sURL & "/db/select.php", req, http))

        nav = Nothing

        ' Same defaults as GetRecordExt2, plus occurs set to 0 and Approved set to false.
        xmlStr.Replace("maxvalue=''", "maxvalue='-1'")
        xmlStr.Replace("errorcode=''", "errorcode='0'")
        xmlStr.Replace("success=''", "success='0'")
        xmlStr.Replace("failed=''", "failed='0'")
        xmlStr.Replace("occurs=''", "occurs='0'")
        xmlStr.Replace("Approved=''", "Approved='false'")
        xmlStr.Replace("lastsenddatetime=''", "lastsenddatetime='0'")

        ' Reverses MoveTable's renaming of ssl and delete. StringBuilder.Replace acts on the whole
        ' reply, data values included.
        If appData.bConvertBoolean Then
            xmlStr.Replace("bssl", "ssl")
            xmlStr.Replace("bdelete", "delete")
        End If

        xmlFile = NewXMLFile()

        WriteToFile(xmlFile, xmlStr.ToString, False, "UTF-16", True)

        xmlStr = Nothing

        Dim rs As New ADODB.Recordset


        ' A Nothing result here makes GetRecord wait and ask again.
        rs = LoadRsFromXML(xmlFile)

        If FileExists(xmlFile) Then
            Kill(xmlFile)
        End If

        GetRecordExt = rs

        rs = Nothing
        http = Nothing
        req = Nothing

    End Function

    ''' <summary>
    ''' Main read routine: fills the shared rs with the result of sql. A given sDBLoc always reads
    ''' that local file. Otherwise appData.bHosted chooses between the hosted endpoint, through
    ''' GetRecordExt, and the local file at appData.dbLoc. Local reads go to SQLite or Jet depending
    ''' on '.sqlite' in the path and repeat until they succeed. The routine starts over whenever rs
    ''' comes back Nothing. Callers read rs and finish with CloseRS, and must not call runSQL while
    ''' still walking rs.
    ''' </summary>
    Public Sub GetRecord(ByVal sql As String, Optional ByVal sDBLoc As String = "")
        '------------------------------------------------
        'Run a Select SQL command against the database
        '------------------------------------------------

        If sql = "" Then Exit Sub
        Dim bSkipChecking As Boolean

        ' An explicit path marks the call as local only, even in hosted mode.
        If sDBLoc = "" Then
            sDBLoc = appData.dbLoc
            bSkipChecking = False
        Else
            bSkipChecking = True
        End If

tryagain:


        ' CloseRS runs before every attempt, so db can be reopened and rs is a live object again.
        CloseRS()

        Dim bSuccess As Boolean

        Dim bUseHTTP As Boolean = False

        If bSkipChecking Then
            bUseHTTP = False
        ElseIf appData.bHosted Then
            bUseHTTP = True
        End If

        If Not bUseHTTP Then

            If InStr(sDBLoc, ".sqlite") > 0 Then
                Do
                    ' Each SQLite attempt adds one more trailing space to sql; the statement runs
                    ' the same way.
                    sql = sql & " "
                    bSuccess = DoGetRecordSQLite(sql, rs, sDBLoc)
                    bOpen = True
                Loop Until bSuccess

            Else
                ' DoGetRecord closes db itself on failure, so the next pass can open it again.
                Do
                    bSuccess = DoGetRecord(sql, db, rs, sDBLoc)
                    bOpen = True
                Loop Until bSuccess
            End If

        Else
            ' When the reply is Nothing, the routine waits five seconds before the jump below asks
            ' again.
            rs = GetRecordExt(sql)
            If rs Is Nothing Then Thread.Sleep(5000)
        End If

        If rs Is Nothing Then GoTo tryagain

    End Sub

    ''' <summary>
    ''' Executes one non-query statement against the file at sDBLoc and reports success. SQLite
    ''' paths use a fresh SQLiteConnection; other paths use the shared db connection, opened and
    ''' closed around the statement. On error both connections are closed. An ALTER TABLE that fails
    ''' because the column already exists counts as success. This lets the non-Jet upgrade steps
    ''' send the same ADD on every start while runSQL waits for True.
    ''' </summary>
    Private Function DoRunSQL(ByVal sql As String, ByVal database As ADODB.Connection, ByVal sDBLoc As String) As Boolean
        On Error GoTo RunSQLErr
        Dim bSuccess As Boolean
        Dim conn As System.Data.SQLite.SQLiteConnection


        ' The whole sql text goes into one command. CreateBaseSQLiteTables passes its
        ' multi-statement script this way.
        If InStr(sDBLoc, ".sqlite") > 0 Then

            conn = New System.Data.SQLite.SQLiteConnection()
            conn.ConnectionString = "Data Source=" & sDBLoc & ";"
            conn.Open()

            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = conn.CreateCommand()
            cmd.CommandText = sql

            cmd.ExecuteNonQuery()

            cmd.Dispose()
            conn.Close()
        Else
            db.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDBLoc
            db.Open()

            ' The statement runs on the shared db, which runSQL has already closed through
            ' CloseRS, so the Open above does not collide with an open read.
            db.Execute(sql)

            db.Close()

        End If

        bSuccess = True

RunSQLErr:

        If Err.Number <> 0 Then
            If conn IsNot Nothing Then conn.Close()
            If db.State = 1 Then db.Close()
            ' The ALTER TABLE test uses the lowercased statement, but the message check is
            ' case-sensitive: only a description containing 'duplicate column' in lowercase
            ' counts.
            If InStr(LCase(sql), "alter table") > 0 Then
                If InStr(Err.Description, "duplicate column") > 0 Then
                    Return True
                End If
            End If
            bSuccess = False
        End If

        DoRunSQL = bSuccess

    End Function


    ''' <summary>
    ''' Sends one statement to the runsql endpoint of the product named by sProduct, 'amr' or 'bka',
    ''' with that product's serial and the current dbid. Table names are rewritten first as in
    ''' GetRecordExt2, for ' from ' and also for 'insert into '. Any other sProduct sends nothing.
    ''' </summary>
    Public Sub runSQLHosted(ByVal sql As String, ByVal sProduct As String)

        Dim chilkatError As String
        Dim istart As Integer
        Dim ispace As Integer
        Dim ifrom As String = ""

        ' 'delete from Articles' becomes 'delete from _Articles', and 'insert into Articles ...'
        ' becomes 'insert into _Articles ...'. Both matches are lowercase only.
        If InStr(sql, " from _") = 0 Then sql = Replace(sql, " from ", " from _")
        If InStr(sql, "insert into _") = 0 Then sql = Replace(sql, "insert into ", "insert into _")

        ' A statement with neither marker, such as an UPDATE, leaves ifrom empty. InStr then
        ' returns 1, the table token becomes the first word, for example 'update', and the
        ' lowercasing below changes at most that word, leaving the table name as written.
        If InStr(sql, " from ") > 0 Then
            ifrom = " from "
        ElseIf InStr(sql, "insert into ") > 0 Then
            ifrom = "insert into "
        End If


        'flip table names to lowercase
        istart = InStr(sql, ifrom) + Len(ifrom)
        ispace = InStr(istart, sql, " ")

        If ispace = 0 Then ispace = Len(sql) + 1 'place cursor at end of statement
        ' The token runs from istart to the next space, or to the end of the statement when there
        ' is no space.
        Dim sTable As String = Mid(sql, istart, ispace - istart)

        sql = Replace(sql, ifrom & sTable, ifrom & LCase(sTable))

        Dim http As New Chilkat.Http, req As New Chilkat.HttpRequest, nav As New cls_Nav
        http.UnlockComponent(appData.unlockChilkatHTTP)
        req.AddParam("sql", sql)
        req.AddParam("dbid", appData.sDBID)
        ' The product decides both the serial sent as cb and the endpoint host.
        Select Case sProduct

            Case "amr"
                req.AddParam("cb", appData.sSerial)
                chilkatError = nav.ChilkatSubmitRS("https://www.primary-vendor.example/db/runsql.php", req, http)

            Case "bka"
                req.AddParam("cb", appData.bkaSerial)
                chilkatError = nav.ChilkatSubmitRS("https://www.second-vendor.example/db/runsql.php", req, http)

        End Select

        nav = Nothing
        req = Nothing
        http = Nothing

    End Sub

    ''' <summary>
    ''' Main write routine. Statements go over HTTP to the runsql endpoint on appData.sURL when
    ''' appData.bHosted is set, or when the text contains articlequeue in any case. Everything else
    ''' runs locally after CloseRS, repeated through DoRunSQL until it reports success. Because of
    ''' that CloseRS, any local runSQL ends a loop over the shared rs, so callers must finish
    ''' reading before they write.
    ''' </summary>
    Public Sub runSQL(ByVal sql As String, Optional ByVal sDBLoc As String = "")

        If sDBLoc = "" Then sDBLoc = appData.dbLoc

        Dim bUseHTTP As Boolean = appData.bHosted

        If InStr(LCase(sql), "articlequeue") > 0 Then bUseHTTP = True

        If bUseHTTP Then

            Dim chilkatError As String
            Dim istart As Integer
            Dim ispace As Integer
            Dim ifrom As String = ""

            ' The same underscore prefix and lowercasing as runSQLHosted, applied to ' from ' and
            ' 'insert into ' statements.
            If InStr(sql, " from _") = 0 Then sql = Replace(sql, " from ", " from _")
            If InStr(sql, "insert into _") = 0 Then sql = Replace(sql, "insert into ", "insert into _")

            If InStr(sql, " from ") > 0 Then
                ifrom = " from "
            ElseIf InStr(sql, "insert into ") > 0 Then
                ifrom = "insert into "
            End If


            'flip table names to lowercase
            istart = InStr(sql, ifrom) + Len(ifrom)
            ispace = InStr(istart, sql, " ")

            If ispace = 0 Then ispace = Len(sql) + 1 'place cursor at end of statement
            Dim sTable As String = Mid(sql, istart, ispace - istart)

            sql = Replace(sql, ifrom & sTable, ifrom & LCase(sTable))

            Dim http As New Chilkat.Http, req As New Chilkat.HttpRequest, nav As New cls_Nav
            http.UnlockComponent(appData.unlockChilkatHTTP)
            req.AddParam("sql", sql)
            req.AddParam("cb", appData.sSerial)
            req.AddParam("dbid", appData.sDBID)
            ' Unlike runSQLHosted, the host here is always appData.sURL and the serial is always
            ' appData.sSerial.
            chilkatError = nav.ChilkatSubmitRS("https://" & appData.sURL & "/db/runsql.php", req, http)

            nav = Nothing
            req = Nothing
            http = Nothing

        Else
            CloseRS()

            Dim bSuccess As Boolean

tryRun:

            ' A failing statement is sent again at once. For a repeated ALTER ... ADD on SQLite,
            ' DoRunSQL's duplicate-column rule is what ends the repeats.
            bSuccess = DoRunSQL(sql, db, sDBLoc)

            If Not bSuccess Then GoTo tryRun

        End If


    End Sub

    ''' <summary>
    ''' Closes db2 and rs2 when their State is 1, meaning open. A Nothing rs2 is left as it is.
    ''' </summary>
    Public Sub CloseRS2()

        If db2.State = 1 Then
            db2.Close()
        End If

        If rs2 IsNot Nothing Then
            If rs2.State = 1 Then rs2.Close()
        End If

    End Sub

    Public Sub CloseRS()
        '------------------------------------------------
        'Close the Recordset and Connection Objects and
        'other extraneous program variables
        '------------------------------------------------

        If db.State = 1 Then db.Close()

        ' rs can be Nothing after an XML load fails. It is replaced with a fresh Recordset, so
        ' later calls to rs.State and rs.Open have an object to work on.
        If rs Is Nothing = False Then
            If rs.State = 1 Then rs.Close()
        Else
            rs = New ADODB.RecordsetClass
        End If

        bOpen = False

    End Sub

    ''' <summary>
    ''' Returns the next id for inTable: the largest existing value plus one, or initialVal when
    ''' there is none, and never less than initialVal. A maximum of 41 with initialVal 1 gives 42; a
    ''' maximum of 5 with initialVal 100 gives 100. sID names the column only in hosted mode; the
    ''' local queries always use ID or id.
    ''' </summary>
    Public Function NextValue(ByVal inTable As String, ByVal initialVal As Integer, Optional ByVal sID As String = "ID") As Long

        Dim x As Long
        Dim SQL As String

        If appData.bHosted Then
            ' Hosted tables carry the underscore prefix, added here unless it is already first.
            ' The maximum is taken over this database's rows only.
            If InStr(inTable, "_") <> 1 Then inTable = "_" & inTable
            SQL = "select max(" & sID & ") as maxvalue from " & inTable & " where dbid = '" & appData.sDBID & "'"
        Else

            If InStr(appData.dbLoc, ".sqlite") > 0 Then
                Select Case inTable
                    ' blogs and articles use max(id). Every other table reads the counter SQLite
                    ' keeps in sqlite_sequence for AUTOINCREMENT columns, which stays at the
                    ' largest id ever assigned even after rows are deleted.
                    Case "blogs", "articles"
                        SQL = "select max(id) as maxvalue from " & inTable
                    Case Else
                        ' GetSQLiteRecordset strips the apostrophes around the table name during
                        ' its schema lookup, which leaves text like ' projects ' in the WHERE
                        ' clause. That is why GetSQLiteSchema keeps the WHERE clause for
                        ' sqlite_sequence queries. A table with no inserts yet has no
                        ' sqlite_sequence row, so EOF gives initialVal.
                        SQL = "SELECT seq as maxvalue FROM SQLITE_SEQUENCE WHERE name= '" & inTable & "' "
                End Select
            Else
                SQL = "select max(ID) as maxvalue from " & inTable

            End If
        End If

        GetRecord(SQL)

        If appData.bHosted Then
            ' In hosted mode an empty maximum arrives as -1, because GetRecordExt rewrites
            ' maxvalue='' to -1.
            If rs.Fields("maxvalue").Value = -1 Then
                x = initialVal
            Else
                x = rs.Fields("maxvalue").Value + 1
            End If
        Else

            If rs.EOF Then
                x = initialVal
            Else
                ' Locally, an empty Jet table gives a Null maximum. On SQLite, GetSQLiteRecordset
                ' turns an empty maxvalue into 0, so the result is 1, and the clamp below raises
                ' it to initialVal when initialVal is larger.
                If rs.Fields("maxvalue").Value Is DBNull.Value Then
                    x = initialVal
                Else
                    x = rs.Fields("maxvalue").Value + 1
                End If
            End If

        End If
        If x < initialVal Then x = initialVal

        CloseRS()

        Return x

    End Function

    ''' <summary>
    ''' Creates the SQLite file at sDBLoc by opening and closing a connection to it, which makes the
    ''' file when it is missing, and then builds the base tables. CreateBaseSQLiteTables writes
    ''' through runSQL to appData.dbLoc, not to sDBLoc, so that setting must already point at the
    ''' same file. Only a COMException is turned into False.
    ''' </summary>
    Public Function CreateSQLiteDatabase(ByVal sDBLoc) As Boolean
        '------------------------------------------------
        'Creates a database to save our information in
        '------------------------------------------------
        Try
            Dim sqConnection As New System.Data.SQLite.SQLiteConnection()

            sqConnection.ConnectionString = "Data Source=" & sDBLoc & ";"
            sqConnection.Open()
            sqConnection.Close()
            CreateSQLiteDatabase = True
            Call CreateBaseSQLiteTables()
        Catch ex As System.Runtime.InteropServices.COMException
            CreateSQLiteDatabase = False
        End Try
    End Function

    ''' <summary>
    ''' Creates an empty Jet database at sDBLoc through ADOX when no file exists there. An existing
    ''' file returns True untouched, without its contents being checked. Only a COMException from
    ''' Create is turned into False. The new file has no tables; ModifyDatabaseTables creates them.
    ''' </summary>
    Public Function CreateAccessDatabase(ByVal sDBLoc) As Boolean
        '------------------------------------------------
        'Creates a database to save our information in
        '------------------------------------------------
        Try
            If FileExists(sDBLoc) Then
                Return True
            End If
            Dim cat As New ADOX.Catalog()
            Dim sConnectionstring As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDBLoc
            cat.Create(sConnectionstring)
            CreateAccessDatabase = True
        Catch ex As System.Runtime.InteropServices.COMException
            CreateAccessDatabase = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the complete SQLite schema in one script. Each table is dropped if present and
    ''' created again, so running it on a populated file discards that data. The schema already
    ''' includes columns that the Jet upgrade steps add one by one, such as username, penid, Cats,
    ''' clids and RowID. The script is the text content of the XML literal, run through runSQL
    ''' against appData.dbLoc.
    ''' </summary>
    Public Function CreateBaseSQLiteTables()

        Dim xmlStr As XElement
        Dim sSqliteSQl As String


        ' Composite keys match the Jet tables. AUTOINCREMENT ids put entries in sqlite_sequence,
        ' which NextValue reads.
        xmlStr = <a>
DROP TABLE IF EXISTS `accounts`;
CREATE TABLE IF NOT EXISTS `accounts` (
  `email` TEXT ,
  `password` TEXT ,
  `firstname` TEXT ,
  `lastname` TEXT ,
  `address` TEXT ,
  `zip` TEXT ,
  `city` TEXT ,
  `state` TEXT ,
  `country` TEXT ,
  `phone` TEXT ,
  `fax` TEXT ,
  `about` TEXT ,
  `website` TEXT ,
  `countryValue` INTEGER,
  `popserver` TEXT ,
  `popport` TEXT ,
  `poplogin` TEXT ,
  `poppassword` TEXT ,
  `username` TEXT ,
  `spa` NUMERIC DEFAULT 0,
  `delete` NUMERIC  DEFAULT 0,
  `ssl` NUMERIC  DEFAULT 0,
  PRIMARY KEY (`email`)
) ;


DROP TABLE IF EXISTS `accountstosites`;
CREATE TABLE IF NOT EXISTS `accountstosites` (
  `email` TEXT ,
  `idno` INTEGER ,
  `confirmed` NUMERIC DEFAULT 0,
  `status` TEXT ,
  `type` TEXT ,
  `confirmcount` INTEGER,
  `badsubmitcount` INTEGER,
  `quickresult` TEXT ,
  `penid` TEXT ,
  `authorpage` TEXT ,
  `penname` TEXT,  
  PRIMARY KEY (`email`,`idno`)
) ;

DROP TABLE IF EXISTS `articles`;
CREATE TABLE IF NOT EXISTS `articles` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT ,
  `title` TEXT ,
  `summary` TEXT ,
  `body` TEXT ,
  `resource` TEXT ,
  `keywords` TEXT ,
  `email` TEXT ,
  `NicheName` TEXT ,
  `Cats` TEXT ,
  `cat1` varchar(2) ,
  `cat2` varchar(2) ,
  `cat3` varchar(2) ,
  `cat4` varchar(2) ,
  `cat5` varchar(2) ,
  `cat6` varchar(2) ,
  `clids` TEXT ,
  `occurs` INTEGER  DEFAULT '0',
  `appendresource` INTEGER  DEFAULT 'True'
);

DROP TABLE IF EXISTS `articlestosites`;
CREATE TABLE IF NOT EXISTS `articlestosites` (
  `email` TEXT ,
  `articleID` INTEGER,
  `articleSubID` INTEGER,
  `idno` INTEGER ,
  `date` NUMERIC DEFAULT CURRENT_TIMESTAMP,
  `success` NUMERIC  DEFAULT 0,
  `comment` TEXT ,
  `articleUsedID` INTEGER,
  `URL` TEXT ,
  `Approved` INTEGER ,
  `AttemptCount` INTEGER,
  `ArticleTitle` TEXT ,
  `quickresult` TEXT ,
  `RowID` INTEGER,
  PRIMARY KEY (email,articleid,articlesubid,idno)
);


DROP TABLE IF EXISTS `blacklist`;
CREATE TABLE IF NOT EXISTS `blacklist` (
  `email` TEXT ,
  `idno` INTEGER 
);


DROP TABLE IF EXISTS `blogs`;
CREATE TABLE IF NOT EXISTS `blogs` (
  `id` INTEGER ,
  `url` TEXT ,
  `active` NUMERIC ,
  `type` TEXT ,
  `email` TEXT 
 ) ;

DROP TABLE IF EXISTS `contextlinks`;
CREATE TABLE IF NOT EXISTS `contextlinks` (
  `clid` INTEGER PRIMARY KEY AUTOINCREMENT,
  `keywords` TEXT,
  `urls` TEXT
  ) ;


DROP TABLE IF EXISTS `dirgroups`;
CREATE TABLE IF NOT EXISTS `dirgroups` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT,
  `name` TEXT ,
  `dirid` INTEGER
) ;


DROP TABLE IF EXISTS `eza`;
CREATE TABLE IF NOT EXISTS `eza` (
  `AuthorName` TEXT,
  `Title` TEXT,
  `url` TEXT,
  `AuthorLink` TEXT,
  `Body` TEXT,
  `Sig` TEXT ,
  `SigLinks` INTEGER ,
  `BodyLinks` INTEGER ,
  `WordCount` INTEGER ,
  `PubDate` TEXT ,
  `used` NUMERIC  DEFAULT 0,
  `Summary` TEXT ,
  `FoundDate` timestamp DEFAULT CURRENT_TIMESTAMP
) ;

DROP TABLE IF EXISTS `nichetocats`;
CREATE TABLE IF NOT EXISTS `nichetocats` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT,
  `dirid` INTEGER  DEFAULT '-1',
  `catid` TEXT ,
  `catdesc` TEXT ,
  `name` TEXT
) ;

DROP TABLE IF EXISTS `projects`;
CREATE TABLE IF NOT EXISTS `projects` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT,
  `name` TEXT ,
  `email` TEXT
);

DROP TABLE IF EXISTS `projectstoarticles`;
CREATE TABLE IF NOT EXISTS `projectstoarticles` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT,
  `artid` INTEGER ,
  `projid` INTEGER 
) ;

DROP TABLE IF EXISTS `schedule`;
CREATE TABLE IF NOT EXISTS `schedule` (
  `email` TEXT ,
  `articleid` INTEGER ,
  `idnos` TEXT ,
  `sites` INTEGER ,
  `hours` INTEGER ,
  `success` INTEGER ,
  `failed` INTEGER ,
  `lastsenddatetime` INTEGER ,
  `artmethod` INTEGER ,
  `errorcode` INTEGER ,
  `sitessubmitted` TEXT ,
  `artloc` TEXT ,
   PRIMARY KEY (`email`,`articleid`)
) ;


DROP TABLE IF EXISTS `sitestologin`;
CREATE TABLE IF NOT EXISTS `sitestologin` (
  `idno` INTEGER ,
  `username` TEXT ,
  `password` TEXT ,
  `email` TEXT ,
  PRIMARY KEY (`idno`,`username`)
) ;

DROP TABLE IF EXISTS `spun`;
CREATE TABLE IF NOT EXISTS `spun` (
  `id` INTEGER ,
  `spun` tinyint(1) 
) ;

DROP TABLE IF EXISTS `syngroups`;
CREATE TABLE IF NOT EXISTS `syngroups` (
  `id` INTEGER PRIMARY KEY AUTOINCREMENT,
  `keyword` TEXT ,
  `syngroup` TEXT 
) ;

DROP TABLE IF EXISTS `thesaurus`;
CREATE TABLE IF NOT EXISTS `thesaurus` (
  `keyword` TEXT ,
  `thes` TEXT 
) ;</a>

        sSqliteSQl = xmlStr
        runSQL(sSqliteSQl)


    End Function

    ''' <summary>
    ''' Runs a SELECT against the SQLite file at appData.dbLoc and returns the rows as an ADO
    ''' recordset, so code written for Jet recordsets can read SQLite data. It takes a hand-written
    ''' XML schema for the queried table from GetSQLiteSchema, rewrites a few Jet idioms in the SQL,
    ''' and renders each row as a z:row element with one attribute per column. The rows go in at the
    ''' placeholder in the schema, and the text is written to a file and loaded with LoadRsFromXML.
    ''' Every table read this way needs a template in GetSQLiteSchema; without one, sSchema is
    ''' Nothing when Trim is called.
    ''' </summary>
    Public Function GetSQLiteRecordset(ByVal sql As String) As ADODB.Recordset

        'All data is converted into the ADO XML Recordset Format

        'the schema is generated from a template which is then filled with the rows
        'data is kept inside z:row nodes with one attribute per field

        Dim iRowCounter As Integer
        Dim sReturn As String
        Dim sColname As String
        Dim sValue As String
        Dim sSchema As String
        Dim iStopWatch As Integer

        ' The schema lookup works on a lowercased copy with apostrophes removed and a space
        ' appended. A table name at the very end, as in 'select * from articles', then still
        ' appears as ' articles '.
        Dim sSchemaLookup As String = LCase(Replace(sql, "'", ""))

        sSchemaLookup &= " "
        sSchema = GetSQLiteSchema(sSchemaLookup)
        'parse the table name, also look for select count
        sql = Replace(sql, " = true", " = 1")
        ' Jet-style Boolean comparisons become 1 or 0 for SQLite. Only the exact lowercase forms
        ' with ' = ' before true, 'true', false or 'false' are changed.
        sql = Replace(sql, " = 'true'", " = 1")

        sql = Replace(sql, " = false", " = 0")
        sql = Replace(sql, " = 'false'", " = 0")

        ' Jet's ISNULL is renamed to SQLite's ifnull. Only the uppercase spelling is matched.
        sql = Replace(sql, "ISNULL", "ifnull")

        Dim conn As System.Data.SQLite.SQLiteConnection
        conn = New System.Data.SQLite.SQLiteConnection()
        ' The connection always uses appData.dbLoc, whatever file the caller had in mind.
        conn.ConnectionString = "Data Source=" & appData.dbLoc & ";"
        conn.Open()

        Dim cmd As System.Data.SQLite.SQLiteCommand
        cmd = conn.CreateCommand()
        cmd.CommandText = sql

        'Get the data via a reader
        Dim r As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader()

        Dim xmlstring As New Text.StringBuilder

        iRowCounter = 0

        sSchema = sSchema.Trim()

        Dim sLine As String
        Dim sDataType As String

        'Process the data reader into the XML that can be processed by ADO/Recordset
        While r.Read()
            iRowCounter += 1
            ' Each row gets an ID attribute counting from 1, and is closed with '/>' after its
            ' columns.
            xmlstring.Append("<z:row ID='" & iRowCounter & "' ")

            'Loop through the fields and pick out the data/row
            For i As Integer = 0 To r.FieldCount - 1

                sColname = r.GetName(i)

                ' A Null becomes an empty value here. The type and name rules below may then
                ' replace it with 0 or a default.
                If r.GetValue(i) Is DBNull.Value Then
                    sValue = ""
                Else
                    Select Case LCase(sColname)
                        ' Values of a column named date that contain '/' are rewritten as
                        ' year-month-day with 24-hour time.
                        Case "date"

                            sValue = r.GetString(i)

                            If InStr(sValue, "/") <> 0 Then
                                Dim sValueAr() As String = Split(sValue)
                                Dim sDateAr() As String = Split(sValueAr(0), "/")
                                Dim sNewDate As String

                                ' The number of space-separated parts decides the order. Exactly
                                ' two parts (date and time) are read as day/month/year; any other
                                ' count as month/day/year. 'DD/MM/YYYY hh:mm:ss' becomes
                                ' 'YYYY-MM-DD hh:mm:ss', and 'MM/DD/YYYY h:mm:ss PM' becomes
                                ' 'YYYY-MM-DD' followed by the converted time.
                                If UBound(sValueAr) = 1 Then
                                    sNewDate = sDateAr(2) & "-" & sDateAr(1) & "-" & sDateAr(0)

                                Else
                                    'UK dates like this: 24-09-2011.  US Dates this: 10-24-2011
                                    sNewDate = sDateAr(2) & "-" & sDateAr(0) & "-" & sDateAr(1)
                                End If

                                ' When there is a time part, PM hours become 24-hour values by
                                ' hour Mod 12 + 12: 2 PM gives 14 and 12 PM stays 12. AM hours are
                                ' kept as they are. The time needs three colon-separated parts.
                                ' Without a time part, 00:00:00 is appended.
                                If UBound(sValueAr) > 0 Then

                                    Dim sTimeAr() As String = Split(sValueAr(1), ":")
                                    If UBound(sValueAr) > 1 Then
                                        If UCase(sValueAr(2)) = "PM" Then
                                            sTimeAr(0) = sTimeAr(0) Mod 12 + 12
                                        End If
                                    End If

                                    sNewDate = sNewDate & " " & sTimeAr(0) & ":" & sTimeAr(1) & ":" & sTimeAr(2)

                                Else

                                    sNewDate = sNewDate & " 00:00:00"

                                End If

                                sValue = sNewDate

                            End If

                        Case Else

                            sValue = r.GetValue(i)

                    End Select

                End If

                ' Columns declared as INTEGER or DATE turn an empty value into 0, so the field
                ' loads as a number.
                sDataType = UCase(r.GetDataTypeName(i))

                Select Case sDataType
                    Case "INTEGER"
                        If sValue = "" Then sValue = "0"
                    Case "DATE"
                        If sValue = "" Then sValue = "0"
                End Select

                ' MoveFormat escapes only in hosted mode. The replacements after it escape
                ' ampersands, apostrophes, quotes and angle brackets for use inside the attribute,
                ' with & first so the other entities are not escaped twice.
                sValue = MoveFormat(sValue)
                sValue = Replace(sValue, "&", "&amp;")
                sValue = Replace(sValue, "'", "&apos;")
                sValue = Replace(sValue, """", "&quot;")
                sValue = Replace(sValue, "<", "&lt;")
                sValue = Replace(sValue, ">", "&gt;")

                sLine = sColname & "='" & sValue & "' "
                ' A value that is a single comma produces col=',' here, which this replacement
                ' turns into col='', an empty value. No other value can contain ',' between
                ' apostrophes, because its own apostrophes were escaped above.
                sLine = Replace(sLine, "','", "''")

                xmlstring.Append(sLine)

            Next

            xmlstring.Append("/>")

            iStopWatch += 1

            ' DoEvents runs every 1000 rows, letting the message loop process pending messages
            ' during large reads.
            If iStopWatch >= 1000 Then
                iStopWatch = 0
                System.Windows.Forms.Application.DoEvents()
            End If

        End While

        ' Empty values for these attributes get defaults after all rows are built. The match is on
        ' the text before =, so date='' also hits attributes ending in date, such as founddate and
        ' submitdate, which then get the same fixed timestamp.
        xmlstring = xmlstring.Replace("lastsenddatetime=''", "lastsenddatetime='0'")
        xmlstring = xmlstring.Replace("confirmed=''", "confirmed='0'")
        xmlstring = xmlstring.Replace("maxvalue=''", "maxvalue='0'")
        xmlstring = xmlstring.Replace("date=''", "date='2012-01-26 21:07:44'")
        xmlstring = xmlstring.Replace("Approved=''", "Approved='0'")

        ' The rows replace the placeholder word inside rs:data of the chosen template.
        sReturn = Replace(sSchema, "replacesomeshithere", xmlstring.ToString)

        'Cleanup
        cmd.Dispose()
        conn.Close()

        Dim rs As ADODB.Recordset

        ' The XML goes through a file because LoadRsFromXML opens from a path. The file is deleted
        ' once the recordset is loaded.
        Dim sXmlFile As String = NewXMLFile()

        WriteToFile(sXmlFile, sReturn, False, "UTF-16", True)

        rs = LoadRsFromXML(sXmlFile)

        If FileExists(sXmlFile) Then Kill(sXmlFile)

        Return rs

    End Function

    ''' <summary>
    ''' Returns the ADO XML schema template for the table a query names. Each template has a
    ''' placeholder word inside rs:data, where GetSQLiteRecordset puts the rows. The input is the
    ''' lowercased, space-padded query. A table is recognised by its name with a space on each side,
    ''' so ' articles ' and ' articlestosites ' never match each other. Every block is tested in
    ''' turn and a later match overwrites an earlier one, so a query naming several known tables
    ''' gets the template of the last one in this order.
    ''' </summary>
    Public Function GetSQLiteSchema(ByVal Sql_or_Table As String) As String

        Dim sOut As String

        Dim sIn As String = Sql_or_Table

        ' The WHERE clause is dropped, so a table named only in a condition does not choose the
        ' template. sqlite_sequence queries are the exception, because there the table of interest
        ' appears only in the WHERE clause.
        If InStr(sIn, "sqlite_sequence") = 0 Then
            If InStr(sIn, " where ") > 0 Then
                Dim sParts() As String = Split(LCase(sIn), "where")
                sIn = sParts(0)
            End If
        End If

        ' Template for rows with cb, dbid and dbname string fields, chosen when the query names
        ' dbtocb.
        If InStr(sIn, " dbtocb ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='cb' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='dbid' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                                <s:AttributeType name='dbname' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
            replacesomeshithere
	        </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' accounts: ssl, popport and the other server settings are declared as strings, and spa
        ' and delete as Booleans. The rowcount field gives a declared column to queries that alias
        ' a count as rowcount.
        If InStr(sIn, " accounts ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='password' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='firstname' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='lastname' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='address' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='zip' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='city' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='state' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='country' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='phone' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='fax' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='about' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='website' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='countryValue' rs:number='14' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='popserver' rs:number='15' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='popport' rs:number='16' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='ssl' rs:number='17' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='poplogin' rs:number='18' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='poppassword' rs:number='19' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='spa' rs:number='20' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='delete' rs:number='21' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='username' rs:number='22' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='23' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>

                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
                        </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' accountstosites: idno, confirmcount and badsubmitcount are declared as strings here, so
        ' they load as text even though the SQLite columns are INTEGER. confirmed is a Boolean,
        ' which is why GetSQLiteRecordset fills an empty confirmed with 0.
        If InStr(sIn, " accountstosites ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='idno' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='8'/>
                                </s:AttributeType>
                                <s:AttributeType name='confirmed' rs:number='3' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='status' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='type' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='confirmcount' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='5'/>
                                </s:AttributeType>
                                <s:AttributeType name='badsubmitcount' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='5'/>
                                </s:AttributeType>
                                <s:AttributeType name='quickresult' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='PenID' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='AuthorPage' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='PenName' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>

                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
            replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' articles: id is an int and the six cat columns are strings. MaxValue is declared as a
        ' float, so NextValue's 'max(id) as maxvalue' query on articles has a column to load into.
        If InStr(sIn, " articles ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='title' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='summary' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='body' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='resource' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='keywords' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat1' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat2' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat3' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat4' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat5' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='cat6' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='email' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='NicheName' rs:number='14' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='Cats' rs:number='15' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='MaxValue' rs:number='16' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='clids' rs:number='17' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='occurs' rs:number='18' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='appendresource' rs:number='19' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='5' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='20' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='articlename' rs:number='21' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='resourceprofile' rs:number='22' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:long='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                        replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' articlestosites: the numeric ids, RowID included, are floats. date is a dateTime that
        ' needs the year-month-day form GetSQLiteRecordset produces, and success and approved are
        ' Booleans.
        If InStr(sIn, " articlestosites ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleID' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleSubID' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='idno' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='date' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='dateTime' rs:dbtype='variantdate' dt:maxLength='16' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='success' rs:number='6' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='comment' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleUsedID' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='url' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='approved' rs:number='10' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='attemptCount' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleTitle' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='quickresult' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='RowID' rs:number='14' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='MaxValue' rs:number='15' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='16' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                               
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                            replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' blacklist: an email string and a float idno.
        If InStr(sIn, " blacklist ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='idno' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' blogs: id is a float and active a Boolean. maxvalue covers NextValue's max(id) query on
        ' blogs.
        If InStr(sIn, " blogs ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='URL' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='150'/>
                                </s:AttributeType>
                                <s:AttributeType name='active' rs:number='3' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='type' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='10'/>
                                </s:AttributeType>
                                <s:AttributeType name='Email' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='maxvalue' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' categories2: an int id, a float dirid and a long string cats.
        If InStr(sIn, " categories2 ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='dirid' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='cats' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                                        replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' contextlinks: an int clid with keywords and urls as long strings. MaxValue is declared
        ' for maximum queries.
        If InStr(sIn, " contextlinks ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='clid' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='6'/>
                                </s:AttributeType>
                                <s:AttributeType name='keywords' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='urls' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='MaxValue' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                                            replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' dirgroups: includes the product column added by UpdateDirGroupsTableAddProduct.
        If InStr(sIn, " dirgroups ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='Name' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='dirid' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='product' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' eza: siglinks, bodylinks, wordcount and used are not nullable, and founddate is a
        ' dateTime.
        If InStr(sIn, " eza ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='authorname' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='150'/>
                                </s:AttributeType>
                                <s:AttributeType name='title' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='url' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='authorlink' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='150'/>
                                </s:AttributeType>
                                <s:AttributeType name='body' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='sig' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='siglinks' rs:number='7' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='bodylinks' rs:number='8' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='wordcount' rs:number='9' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='pubdate' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='used' rs:number='11' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='summary' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='founddate' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='dateTime' rs:dbtype='variantdate' dt:maxLength='16' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='14' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType><strong></strong>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' nichetocats: catid is a string of up to 50 characters, the same size it is widened to on
        ' Jet.
        If InStr(sIn, " nichetocats ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='dirid' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='catid' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='50'/>
                                </s:AttributeType>
                                <s:AttributeType name='catdesc' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='Name' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' projects: an int id with Name and email strings.
        If InStr(sIn, " projects ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='Name' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='email' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' projectstoarticles: an int id linking the float columns artID and projID.
        If InStr(sIn, " projectstoarticles ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='artID' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='projID' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' schedule: the counters and lastSendDateTime are floats. Empty lastsenddatetime values
        ' are replaced with 0 before loading, so they load as numbers.
        If InStr(sIn, " schedule ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleID' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='idnos' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='sites' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='hours' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='success' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='failed' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='lastSendDateTime' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='ArtMethod' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='ErrorCode' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='sitesSubmitted' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='artLoc' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarkschedule: the same fields as schedule.
        If InStr(sIn, " bookmarkschedule ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='articleID' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='idnos' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='sites' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='hours' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='success' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='failed' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='lastSendDateTime' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='ArtMethod' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='ErrorCode' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='sitesSubmitted' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='artLoc' rs:number='12' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='13' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' sitestologin: a float idno with username, password and email strings.
        If InStr(sIn, " sitestologin ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='idno' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='username' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='password' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='100'/>
                                </s:AttributeType>
                                <s:AttributeType name='email' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='200'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' spun: a float id and a non-nullable Boolean spun.
        If InStr(sIn, " spun ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='spun' rs:number='2' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' syngroups: an int id with keyword and SynGroup as long strings.
        If InStr(sIn, " syngroups ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='keyword' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='SynGroup' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' thesaurus: keyword and thes as long strings.
        If InStr(sIn, " thesaurus ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='keyword' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='thes' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='rowcount' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarks: id is an autoincrement int, fetchspun a Boolean, and MaxValue is declared for
        ' maximum queries.
        If InStr(sIn, " bookmarks ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                               <s:AttributeType name='cats' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='cats'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='id' rs:number='1' rs:maydefer='true' rs:writeunknown='true' rs:basetable='bookmarks'
			                         rs:basecolumn='id' rs:autoincrement='true'>
			                        <s:datatype dt:type='int' dt:maxLength='4' rs:precision='10' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='name' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='name'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='title' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='title'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='url' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='url'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='email' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='email'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='description' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='description'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='tags' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarks'
			                         rs:basecolumn='tags'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='MaxValue' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='fetchspun' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:extends type='rs:rowbase'/>
                            </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
          </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarkaccounts: matched with a trailing space only, so any name that ends in
        ' bookmarkaccounts also selects this template. It includes displayname.
        If InStr(sIn, "bookmarkaccounts ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly' rs:updatable='true'>
		                        <s:AttributeType name='delete' rs:number='13' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='delete'>
			                        <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='email' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='email'>
			                        <s:datatype dt:type='string' dt:maxLength='250'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='firstname' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='firstname'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='lastname' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='lastname'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='password' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='password'>
			                        <s:datatype dt:type='string' dt:maxLength='50'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='poplogin' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='poplogin'>
			                        <s:datatype dt:type='string' dt:maxLength='100'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='poppassword' rs:number='11' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='poppassword'>
			                        <s:datatype dt:type='string' dt:maxLength='100'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='popport' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='popport'>
			                        <s:datatype dt:type='string' dt:maxLength='50'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='popserver' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='popserver'>
			                        <s:datatype dt:type='string' dt:maxLength='250'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='spa' rs:number='12' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='spa'>
			                        <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='ssl' rs:number='9' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='ssl'>
			                        <s:datatype dt:type='string' dt:maxLength='50'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='username' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='username'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='website' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='website'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='displayname' rs:number='14' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='bookmarkaccounts'
			                         rs:basecolumn='displayname'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:extends type='rs:rowbase'/>
	                        </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
          </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarkstosites: includes BookmarkTitle and a dateTime date.
        If InStr(sIn, " bookmarkstosites ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly' rs:updatable='true'>
		                        <s:AttributeType name='idno' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='idno'>
			                        <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='quickresult' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='quickresult'>
			                        <s:datatype dt:type='string' dt:maxLength='200'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='success' rs:number='2' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='success'>
			                        <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='url' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='url'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='email' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='email'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='bookmarkid' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='bookmarkid'>
			                        <s:datatype dt:type='float' dt:maxLength='8' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='date' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='dateTime' rs:dbtype='variantdate' dt:maxLength='16' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='comment' rs:number='8' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='comment'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
                                 <s:AttributeType name='approved' rs:number='9' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='BookmarkTitle' rs:number='10' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='comment'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:extends type='rs:rowbase'/>
	                        </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarkaccountstosites: confirmed is a Boolean; the other fields are a float idno and
        ' strings.
        If InStr(sIn, " bookmarkaccountstosites ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                           <s:ElementType name='row' content='eltOnly' rs:updatable='true'>
		                        <s:AttributeType name='confirmed' rs:number='2' rs:maydefer='true' rs:write='true' rs:basetable='BookmarkAccountsToSites'
			                         rs:basecolumn='confirmed'>
			                        <s:datatype dt:type='boolean' dt:maxLength='2' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='idno' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarkAccountsToSites'
			                         rs:basecolumn='idno'>
			                        <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='status' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarkAccountsToSites'
			                         rs:basecolumn='status'>
			                        <s:datatype dt:type='string' dt:maxLength='50'/>
		                        </s:AttributeType>
                                <s:AttributeType name='email' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='email'>
			                        <s:datatype dt:type='string' dt:maxLength='250' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='type' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='url'>
			                        <s:datatype dt:type='string' dt:maxLength='50' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='quickresult' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='quickresult'>
			                        <s:datatype dt:type='string' dt:maxLength='200' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='authorpage' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='authorpage'>
			                        <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
		                        </s:AttributeType>
		                        <s:extends type='rs:rowbase'/>
	                        </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' bookmarksitestologin: an idno with email, username and password strings.
        If InStr(sIn, " bookmarksitestologin ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                           <s:ElementType name='row' content='eltOnly' rs:updatable='true'>
                                <s:AttributeType name='idno' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarkAccountsToSites'
			                         rs:basecolumn='idno'>
			                        <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
		                        </s:AttributeType>
		                        <s:AttributeType name='email' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='email'>
			                        <s:datatype dt:type='string' dt:maxLength='250' rs:long='true'/>
		                        </s:AttributeType>
                               
                                <s:AttributeType name='username' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='username'>
			                        <s:datatype dt:type='string' dt:maxLength='200' rs:long='true'/>
		                        </s:AttributeType>
                                <s:AttributeType name='password' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:write='true' rs:basetable='BookmarksToSites'
			                         rs:basecolumn='password'>
			                        <s:datatype dt:type='string' dt:maxLength='200' rs:long='true'/>
		                        </s:AttributeType>
                                
		                        <s:extends type='rs:rowbase'/>
	                        </s:ElementType>
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' dbid: one long string field, which loads CreateDBIDTable's 'select dbid from dbid'.
        If InStr(sIn, " dbid ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='dbid' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                             </s:ElementType>   
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If

        ' resourceprofiles: a float id, long string fields and MaxValue.
        If InStr(sIn, " resourceprofiles ") >= 1 Then
            Dim xmlStr As XElement
            xmlStr = <a><![CDATA[<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'
                        xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'
                        xmlns:rs='urn:schemas-microsoft-com:rowset'
                        xmlns:z='#RowsetSchema'>
                        <s:Schema id='RowsetSchema'>
                            <s:ElementType name='row' content='eltOnly'>
                                <s:AttributeType name='id' rs:number='1' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='name' rs:number='2' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='email' rs:number='3' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='keywords' rs:number='4' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='categories' rs:number='5' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='resource' rs:number='6' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='string' dt:maxLength='536870910' rs:long='true'/>
                                </s:AttributeType>
                                <s:AttributeType name='MaxValue' rs:number='7' rs:nullable='true' rs:maydefer='true' rs:writeunknown='true'>
                                    <s:datatype dt:type='float' dt:maxLength='8' rs:precision='15' rs:fixedlength='true'/>
                                </s:AttributeType>
                             </s:ElementType>   
                        </s:Schema>
                        <rs:data>
                replacesomeshithere
	         </rs:data></xml>]]></a>
            sOut = xmlStr
        End If


        ' Nothing when no template matched.
        Return sOut

    End Function

End Module
End Namespace
