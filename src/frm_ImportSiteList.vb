Namespace ArticleMarketingRobot
''' <summary>
''' The imported-sites list: while it shows (bShowing), its grid supplies the selected sites.
''' </summary>
Public Class frm_ImportSiteList
    Inherits System.Windows.Forms.Form

    Public bShowing As Boolean
    Friend WithEvents grid As New DataGridView With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.ClientSize = New Size(600, 400)
        Me.Controls.Add(grid)
        Me.Text = "Imported Sites"
    End Sub

    Private Sub frm_ImportSiteList_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        bShowing = Me.Visible
    End Sub
End Class
End Namespace
