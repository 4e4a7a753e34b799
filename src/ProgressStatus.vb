Namespace ArticleMarketingRobot
''' <summary>
''' The main window's status bar (mod_Functions.StatusBar): panel 0 holds the progress bar, panel 1
''' the status text.
''' </summary>
Public Class ProgressStatus
    Inherits StatusBar

    Public progressBar As New ProgressBar

    Public Sub New()
        ShowPanels = True
        Panels.Add(New StatusBarPanel With {.Width = 160})
        Panels.Add(New StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring})
        progressBar.SetBounds(2, 3, 156, 16)
        Controls.Add(progressBar)
    End Sub
End Class
End Namespace
