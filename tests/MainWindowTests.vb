Imports System.IO

''' <summary>
''' The main window as the program starts it: the default instance that the modules name frmMain.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' The program's default frmMain instance, shown once per test; the modules reach this same
    ''' form object.
    ''' </summary>
    Private ReadOnly main As frmMain

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test starts with the default
    ''' main window shown and the demo credentials from SignIn already set.
    ''' </summary>
    Public Sub New()
        main = My.MyProject.Forms.frmMain
        main.Show()
        SignIn()
    End Sub

    ''' <summary>
    ''' Closing the shown default form disposes it, so the next test's My.MyProject.Forms.frmMain
    ''' gives a new window.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        main.Close()
    End Sub

    ''' <summary>
    ''' Reads every table name from sqlite_master of the database file at appData.dbLoc. The list
    ''' comes in SQLite's order, and the second-start check compares the whole list.
    ''' </summary>
    Private Shared Function Tables() As List(Of String)
        Dim list As New List(Of String)
        Using conn As New System.Data.SQLite.SQLiteConnection("Data Source=" & appData.dbLoc & ";")
            conn.Open()
            Dim cmd = conn.CreateCommand()
            cmd.CommandText = "select name from sqlite_master where type = 'table'"
            Using r = cmd.ExecuteReader()
                While r.Read() : list.Add(r.GetString(0)) : End While
            End Using
        End Using
        Return list
    End Function

    <Fact>
    Public Sub StartCreatesTheDatabaseAndASecondStartFindsIt()
        ' Both the constructor's window and the database file are removed, so the Show below has
        ' to create the database itself.
        main.Close()
        File.Delete(appData.dbLoc)
        Dim ui As New UI
        ' With no steps, Run only pumps messages while the window starts, and it records any
        ' message box that appears.
        ui.Run(Sub() My.MyProject.Forms.frmMain.Show())
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory & "amr.sqlite", appData.dbLoc)
        Dim created = Tables()
        ' All eight tables must exist after a start from no file.
        For Each t In {"accounts", "articles", "articlestosites", "thesaurus", "dbid", "Bookmarks", "BookmarkSchedule", "resourceprofiles"}
            Assert.Contains(t, created)
        Next
        My.MyProject.Forms.frmMain.Close()

        ' A second start against the existing file must show no message box, leave the table list
        ' unchanged and keep the window up.
        ui.Run(Sub() My.MyProject.Forms.frmMain.Show())
        Assert.Empty(ui.Messages)
        Assert.Equal(created, Tables())
        Assert.True(My.MyProject.Forms.frmMain.Visible)
    End Sub

    <Fact>
    Public Sub ProjectsAndBalanceAreListedAndArchivedOnesOnRequest()
        main.txtiWriterUsername.Text = "demo"
        main.txtiWriterAPIKey.Text = "demo-key"
        main.cmdiWriterLoad.PerformClick()
        ' The balance label shows a dollar sign and two decimals.
        Assert.Equal("Current Balance: $42.50", main.lbliWriterBalance.Text)
        ' A project item reads id, statuses and name, joined by " - ".
        Assert.Contains("101 - Incomplete - UnWritten - Pending Review - Tips for small gardens", main.lstiWriterProjects.Items.Cast(Of String)())
        Assert.Contains("102 - Incomplete - Being Written - Articles on sleeping well", main.lstiWriterProjects.Items.Cast(Of String)())
        ' Project 90 is archived, so it stays hidden until the archived box is checked.
        Assert.DoesNotContain(main.lstiWriterProjects.Items.Cast(Of String)(), Function(p) p.StartsWith("90 - "))
        ' Loading writes the key into record 1 of the registration file under iwriterapi.
        Assert.Equal("demo-key", GetFromFile_new(1, "iwriterapi", appData.registration))

        main.chkiWriterShowArchived.Checked = True
        Assert.Contains("90 - Complete - Written - Finished project", main.lstiWriterProjects.Items.Cast(Of String)())
        main.chkiWriterShowArchived.Checked = False
    End Sub

    <Fact>
    Public Sub WrongCredentialsShowAZeroBalanceAndOpenNoNewProjectScreen()
        main.txtiWriterUsername.Text = "demo"
        main.txtiWriterAPIKey.Text = "wrong"
        main.cmdiWriterLoad.PerformClick()
        ' With a refused key the label still shows a balance, which is zero.
        Assert.Equal("Current Balance: $0.00", main.lbliWriterBalance.Text)

        ' The label is cleared so that the check below proves the New Project click filled it in
        ' again: "" becomes "$0.00" again.
        main.lbliWriterBalance.Text = ""
        Call New UI().Run(Sub() main.cmdiWriterNewProject.PerformClick())
        Assert.Equal("Current Balance: $0.00", main.lbliWriterBalance.Text)
        ' No new-project form opens, and the main window stays visible.
        Assert.Null(UI.Open(Of frm_iWriter_NewProject)())
        Assert.True(main.Visible)
    End Sub

    <Fact>
    Public Sub SelectingAProjectListsItsDownloadedPendingAndUnwrittenArticles()
        ' No credentials are typed here; the click runs with what the constructor's SignIn left.
        main.cmdiWriterLoad.PerformClick()
        ' FindString returns the first item that starts with "101 - ". Selecting it fills the
        ' article list.
        main.lstiWriterProjects.SelectedIndex = main.lstiWriterProjects.FindString("101 - ")
        Dim articles = main.lstiWriterArticles.Items.Cast(Of String)().ToList()
        ' There are three kinds of item: downloaded (keyword - text), pending (id, then two
        ' spaces, then Pending Approval) and unwritten (keyword, then two spaces, then UnWritten).
        Assert.Contains("watering roses - Water roses deeply twice a week", articles)
        Assert.Contains("5004 -  Pending Approval - Cedar boards last longest", articles)
        Assert.Contains("garden tools -  UnWritten - Tools every gardener needs", articles)
        ' The first article is selected on its own.
        Assert.Equal(0, main.lstiWriterArticles.SelectedIndex)
    End Sub

    <Fact>
    Public Sub ApproveRejectOnAPendingArticleTakesItOutOfPending()
        main.cmdiWriterLoad.PerformClick()
        main.lstiWriterProjects.SelectedIndex = main.lstiWriterProjects.FindString("101 - ")
        main.lstiWriterArticles.SelectedIndex = main.lstiWriterArticles.FindString("5002 - ")
        Dim ui As New UI
        ' Review opens the approve/reject dialog modally. The step returns False until that dialog
        ' is visible, so the step stays queued for the next tick.
        ui.Run(Sub() main.cmdiWriterReview.PerformClick(),
               Function()
                   Dim f = UI.Open(Of frm_iWriter_ApproveReject)()
                   If f Is Nothing OrElse Not f.Visible Then Return False
                   ' The dialog receives the project and article ids taken from the two
                   ' selections.
                   Assert.Equal("101", f.sProjID)
                   Assert.Equal("5002", f.sArtID)
                   Assert.Equal("5002 -  Pending Approval - Prune flowering shrubs after bloom", f.lblArticle.Text)
                   f.rbReject.Checked = True
                   f.txtComment.Text = "Please cover evergreen shrubs too."
                   f.cmdSubmit.PerformClick()
                   Return True
               End Function)
        Assert.Equal({"Article Marketing Robot: Article status has been updated"}, ui.Messages)
        Dim articles = main.lstiWriterArticles.Items.Cast(Of String)().ToList()
        ' Once rejected, 5002 leaves the pending list, and its keyword comes back as an unwritten
        ' article.
        Assert.DoesNotContain(articles, Function(a) a.StartsWith("5002 - "))
        Assert.Contains("pruning shrubs -  UnWritten - When to prune shrubs", articles)
    End Sub

    <Fact>
    Public Sub NewProjectIsPostedAndAppearsInTheList()
        main.cmdiWriterLoad.PerformClick()
        Dim ui As New UI
        ' The service's balance has a decimal point, whatever the user's culture.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is switched before the form opens. At that point the service's "42.50" is
        ' read as a number and then shown as "$42,5": de-DE uses a comma, and the trailing zero is
        ' dropped.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ui.Run(Sub() main.cmdiWriterNewProject.PerformClick(),
               Function()
                   Dim f = UI.Open(Of frm_iWriter_NewProject)()
                   If f Is Nothing OrElse Not f.Visible Then Return False
                   ' The original culture is restored before the checks, so the rest of the step
                   ' runs as normal.
                   Threading.Thread.CurrentThread.CurrentCulture = culture
                   Assert.Equal("Create New Project - Current Balance: $42,5 - Total Project Cost: $0", f.lblProjStats.Text)
                   f.txtTitle.Text = "Camping gear"
                   f.cboCategory.SelectedIndex = f.cboCategory.FindString("20 - ")
                   ' The empty entry between the double comma is not counted. Three keywords give
                   ' a cost of $9 here, and the service is later shown to hold exactly 3.
                   f.txtKeywords.Text = "tents, sleeping bags,, stoves"
                   Assert.EndsWith("Total Project Cost: $9", f.lblProjStats.Text)
                   f.txtPurpose.Text = "Gear guides for beginners"
                   f.cmdPost.PerformClick()
                   Return True
               End Function)
        Assert.Equal({"Article Marketing Robot: Project Successfully Created!"}, ui.Messages)
        ' The new project is listed with its purpose as the last field.
        Assert.Contains(main.lstiWriterProjects.Items.Cast(Of String)(), Function(p) p.EndsWith(" - Incomplete - UnWritten - Gear guides for beginners"))
        ' Ask queries the service directly rather than reading the screen.
        Dim project = Ask("get_projects", "<show_archived>0</show_archived>").Elements("project").Single(Function(p) p.Element("name").Value = "Camping gear")
        Assert.Equal(3, Ask("get_project_status", "<proj_id>" & project.Element("id").Value & "</proj_id>").Elements("keyword").Count())
    End Sub

    <Fact>
    Public Sub NewProjectRefusesMissingFieldsInOrderAndShowsTheServiceError()
        main.cmdiWriterLoad.PerformClick()
        ' The project count is taken before posting, so the check at the end can prove that
        ' nothing was created.
        Dim before = Ask("get_projects", "<show_archived>0</show_archived>").Elements("project").Count()
        Dim ui As New UI
        Dim form As frm_iWriter_NewProject = Nothing
        ui.Run(Sub() main.cmdiWriterNewProject.PerformClick(),
               Function()
                   form = UI.Open(Of frm_iWriter_NewProject)()
                   If form Is Nothing OrElse Not form.Visible Then Return False
                   ' Each Post below lacks exactly one field, in the order title, category,
                   ' keywords, purpose. The expected messages come in that same order.
                   form.txtKeywords.Text = "tents"
                   form.txtPurpose.Text = "Guides"
                   form.cmdPost.PerformClick()
                   form.txtTitle.Text = "Trips"
                   form.cmdPost.PerformClick()
                   ' Index 1 is the first real category after the "Select a Category" item.
                   form.cboCategory.SelectedIndex = 1
                   form.txtKeywords.Text = ""
                   form.cmdPost.PerformClick()
                   form.txtKeywords.Text = "tents"
                   form.txtPurpose.Text = ""
                   form.cmdPost.PerformClick()
                   ' Only commas: the screen counts no keyword but posts, and the service refuses.
                   form.txtKeywords.Text = ", ,"
                   form.txtPurpose.Text = "Guides"
                   form.cmdPost.PerformClick()
                   Return True
               End Function,
               Function()
                   Assert.True(form.Visible)
                   form.cmdCancel.PerformClick()
                   Return True
               End Function)
        ' Each recorded message is "caption: text", so removing the caption prefix leaves only the
        ' box text.
        Assert.Equal({"Please provide a title.", "Please select a category.", "Please provide at least one keyword.",
                      "Please provide the article purpose.", "Project Creation Failed - Missing keywords."},
                     ui.Messages.Select(Function(m) m.Replace("Article Marketing Robot: ", "")))
        Assert.Equal(before, Ask("get_projects", "<show_archived>0</show_archived>").Elements("project").Count())
    End Sub
End Class
