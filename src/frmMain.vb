Namespace ArticleMarketingRobot
''' <summary>
''' The main window: holds the controls and members that the modules use by the name frmMain.
''' </summary>
Public Class frmMain

    Private Sub cmdKeywordTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeywordTool.Click
        frm_KeywordTool.ShowDialog()
    End Sub

End Class
End Namespace
