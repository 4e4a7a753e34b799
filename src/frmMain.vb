Namespace ArticleMarketingRobot
''' <summary>
''' The main window: holds the controls and members that the modules use by the name frmMain.
''' </summary>
Public Class frmMain

    ''' <summary>The product the site and directory-group screens work on: "amr" or "bka".</summary>
    Public _sProduct As String = "amr"

    Private Sub cmdKeywordTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeywordTool.Click
        frm_KeywordTool.ShowDialog()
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
