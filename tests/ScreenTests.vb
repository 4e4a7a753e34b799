''' <summary>The screens opened from the main window.</summary>
Public Class ScreenTests

    <Fact>
    Public Sub KeywordToolOpensFromMainWindowAndRunsStartStopClose()
        ' The test makes its own frmMain, not the default instance that MainWindowTests uses.
        Dim main As New frmMain
        main.Show()
        Dim ui As New UI
        Dim tool As frm_KeywordTool = Nothing
        ' The tool opens modally from the button. One step types two phrases, then starts, stops
        ' and closes the tool in a single tick.
        ui.Run(Sub() main.cmdKeywordTool.PerformClick(),
               Function()
                   tool = UI.Open(Of frm_KeywordTool)()
                   If tool Is Nothing OrElse Not tool.Visible Then Return False
                   tool.txtPhrases.Text = "first phrase" & vbCrLf & "second phrase"
                   tool.cmdStart.PerformClick()
                   tool.cmdStop.PerformClick()
                   tool.cmdClose.PerformClick()
                   Return True
               End Function)
        ' After Close the form is hidden, yet its caption can still be read.
        Assert.False(tool.Visible)
        Assert.Equal("Keyword Research Tool", tool.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub ApproveOffersTwoToFiveAndRejectOneToThreeWithRequiredComment()
        ' The dialog is shown directly, without any project or article ids.
        Dim f As New frm_iWriter_ApproveReject
        f.Show()
        f.rbApprove.Checked = True
        ' Approving offers ratings 2 to 5 and preselects 2. Rejecting switches the list to 1 to 3.
        Assert.Equal({2, 3, 4, 5}, f.cboRating.Items.Cast(Of Integer)())
        Assert.Equal("2", f.cboRating.Text)
        f.rbReject.Checked = True
        Assert.Equal({1, 2, 3}, f.cboRating.Items.Cast(Of Integer)())
        ' Rejecting fills the comment box with placeholder text, which counts as no comment.
        Assert.StartsWith("Required - In", f.txtComment.Text)

        ' The placeholder is no comment: the rejection stops with a message and the screen stays.
        Dim ui As New UI
        ui.Run(Sub() f.cmdSubmit.PerformClick())
        Assert.Single(ui.Messages)
        Assert.Contains("reason for rejection", ui.Messages(0))
        Assert.True(f.Visible)
        f.Close()
    End Sub
End Class

''' <summary>The writing-service screens against the stand-in.</summary>
Public Class ReviewTests

    <Fact>
    Public Sub ApprovalPostsToTheServiceAndTheArticleLeavesPending()
        SignIn()
        Assert.Contains("5003", PendingArticleIds())
        ' The ids are set before Show, as the review button does when it opens the dialog.
        Dim f As New frm_iWriter_ApproveReject With {.sProjID = "101", .sArtID = "5003"}
        f.Show()
        f.rbApprove.Checked = True
        ' With approval's items {2,3,4,5}, index 2 picks a rating of 4.
        f.cboRating.SelectedIndex = 2
        Dim ui As New UI
        ui.Run(Sub() f.cmdSubmit.PerformClick())
        Assert.Equal({"Article Marketing Robot: Article status has been updated"}, ui.Messages)
        Assert.False(f.Visible)
        Assert.DoesNotContain("5003", PendingArticleIds())
        ' The approved article shows up among the project's downloaded articles.
        Assert.Contains("compost bins", Ask("download_articles", "<proj_id>101</proj_id>").ToString())
    End Sub

    <Fact>
    Public Sub NewProjectScreenWithARefusedKeyShowsNoBalanceAndNoCategories()
        SignIn(key:="wrong")
        Using f As New frm_iWriter_NewProject
            f.Show()
            ' This screen shows the zero balance as "$0", not "$0.00".
            Assert.Equal("Create New Project - Current Balance: $0 - Total Project Cost: $0", f.lblProjStats.Text)
            ' With the key refused, only the placeholder category is listed.
            Assert.Equal({"Select a Category"}, f.cboCategory.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ReplyOtherThanOkLeavesTheScreenOpen()
        SignIn()
        ' Article 9999 is not pending. The service's reply is then something other than ok, so no
        ' message appears and the dialog stays open.
        Dim f As New frm_iWriter_ApproveReject With {.sProjID = "101", .sArtID = "9999"}
        f.Show()
        f.rbApprove.Checked = True
        Dim ui As New UI
        ui.Run(Sub() f.cmdSubmit.PerformClick())
        Assert.Empty(ui.Messages)
        Assert.True(f.Visible)
        f.Close()
    End Sub
End Class
