Namespace ArticleMarketingRobot
''' <summary>Picks a directory group: cboDirGroups lists them (LoadDirGroups fills it).</summary>
Public Class frm_SelectDirGroup
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboDirGroups As New ComboBox With {.Dock = DockStyle.Top}
    ''' <summary>
    ''' Setting DialogResult makes a click close the form when it is shown with ShowDialog, which
    ''' then returns DialogResult.OK, so the caller can read the chosen group from cboDirGroups.
    ''' </summary>
    Friend WithEvents cmdOK As New Button With {.Dock = DockStyle.Bottom, .Text = "&OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.ClientSize = New Size(300, 60)
        Me.Controls.Add(cboDirGroups)
        Me.Controls.Add(cmdOK)
        Me.Text = "Select Directory Group"
        ' CenterParent centers the window over its owner when it is opened with ShowDialog.
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
End Namespace
