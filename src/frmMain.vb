Namespace ArticleMarketingRobot
''' <summary>
''' The main window: holds the controls and members that the modules use by the name frmMain.
''' </summary>
Public Class frmMain

    ''' <summary>The product the site and directory-group screens work on: "amr" or "bka".</summary>
    Public _sProduct As String = "amr"

    ''' <summary>
    ''' Fills the paths, creates the database when it is missing, validates or creates its tables,
    ''' and reads back the writing-service credentials from the settings file.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        appData.runPath = AppDomain.CurrentDomain.BaseDirectory
        appData.dbLoc = appData.runPath & "amr.sqlite"
        appData.registration = appData.runPath & "registration.dat"

        If Not FileExists(appData.dbLoc) Then CreateSQLiteDatabase(appData.dbLoc)
        ModifyDatabaseTables(appData.bHosted)

        txtiWriterUsername.Text = Replace(GetFromFile_new(1, "iwriteruser", appData.registration), "!", "")
        txtiWriterAPIKey.Text = Replace(GetFromFile_new(1, "iwriterapi", appData.registration), "!", "")
    End Sub

    Private Sub cmdKeywordTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeywordTool.Click
        frm_KeywordTool.ShowDialog()
    End Sub

    Private Sub txtiWriterUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtiWriterUsername.TextChanged
        appData.sIWriterUsername = txtiWriterUsername.Text.Trim
    End Sub

    Private Sub txtiWriterAPIKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtiWriterAPIKey.TextChanged
        appData.sIWriterAPIKey = txtiWriterAPIKey.Text.Trim
    End Sub

    ''' <summary>Keeps the credentials in the settings file and lists the account's projects.</summary>
    Private Sub cmdiWriterLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdiWriterLoad.Click
        UpdateFile_new(1, "iwriteruser", appData.sIWriterUsername, appData.registration)
        UpdateFile_new(1, "iwriterapi", appData.sIWriterAPIKey, appData.registration)
        LoadiWriterProjects()
    End Sub

    Private Sub chkiWriterShowArchived_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkiWriterShowArchived.CheckedChanged
        LoadiWriterProjects()
    End Sub

    Private Sub lstiWriterProjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstiWriterProjects.SelectedIndexChanged
        If lstiWriterProjects.SelectedIndex >= 0 Then LoadiWriterArticles()
    End Sub

    ''' <summary>Opens the New Project screen once the service has taken the credentials.</summary>
    Private Sub cmdiWriterNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdiWriterNewProject.Click
        If Object.Equals(LoadiWriterProjects(), False) Then Exit Sub 'False: the service refused the credentials
        Using f As New frm_iWriter_NewProject
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Opens the review screen for the selected pending article; the ids are the text before the
    ''' first " - " of the project and article lines. The articles are listed again afterwards.
    ''' </summary>
    Private Sub cmdiWriterReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdiWriterReview.Click
        If InStr(lstiWriterArticles.Text, " -  Pending Approval - ") = 0 Then
            MsgBox("Please select an article that is pending approval.", MsgBoxStyle.OkOnly, "Article Marketing Robot")
            Exit Sub
        End If
        Dim f As New frm_iWriter_ApproveReject
        f.sProjID = Split(lstiWriterProjects.Text, " - ")(0)
        f.sArtID = Split(lstiWriterArticles.Text, " - ")(0)
        f.lblArticle.Text = lstiWriterArticles.Text
        f.ShowDialog()
        LoadiWriterArticles()
    End Sub

    ''' <summary>Shows in the status bar the words that DoThes found for the selected definition.</summary>
    Public Sub DoLstDefClick()
        If thes Is Nothing OrElse lstDef.SelectedIndex < 0 Then Exit Sub
        Dim sDef As String = CStr(lstDef.SelectedItem)
        Dim sWords As String = ""
        For Each t In thes
            If t.def <> "" AndAlso InStr(sDef, t.def) > 0 Then sWords &= t.keyword & ", "
        Next
        StatusBar.Panels(1).Text = sWords.TrimEnd(" "c, ","c)
    End Sub

    ''' <summary>Ends the program.</summary>
    Public Sub ExitApp()
        Application.Exit()
    End Sub

End Class
End Namespace
