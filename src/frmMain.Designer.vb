Namespace ArticleMarketingRobot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Plain layout: one tab page for each part of the program, its controls flowing in order. The
    ''' article, site, article builder and report controls are created for the modules that name them
    ''' but are on no page: no screen or handler of the program uses them.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.TabMain = New TabControl With {.Name = "TabMain", .Dock = DockStyle.Fill}
        Me.cmdKeywordTool = New Button With {.Name = "cmdKeywordTool", .Text = "Keyword Research Tool", .AutoSize = True}

        'Writing service
        Me.txtiWriterUsername = New TextBox With {.Name = "txtiWriterUsername", .Width = 160}
        Me.txtiWriterAPIKey = New TextBox With {.Name = "txtiWriterAPIKey", .Width = 240}
        Me.cmdiWriterLoad = New Button With {.Name = "cmdiWriterLoad", .Text = "Load Projects", .AutoSize = True}
        Me.chkiWriterShowArchived = New CheckBox With {.Name = "chkiWriterShowArchived", .Text = "Show archived", .AutoSize = True}
        Me.cmdiWriterNewProject = New Button With {.Name = "cmdiWriterNewProject", .Text = "New Project", .AutoSize = True}
        Me.cmdiWriterReview = New Button With {.Name = "cmdiWriterReview", .Text = "Approve/Reject", .AutoSize = True}
        Me.lbliWriterBalance = New Label With {.Name = "lbliWriterBalance", .Text = "Current Balance: $0.00", .AutoSize = True}
        Me.lstiWriterProjects = New ListBox With {.Name = "lstiWriterProjects", .Size = New Size(760, 160)}
        Me.lstiWriterArticles = New ListBox With {.Name = "lstiWriterArticles", .Size = New Size(760, 160)}

        'Article
        Me.pArticle = New GroupBox With {.Name = "pArticle", .Size = New Size(760, 20)}
        Me.tbTitle = New RichTextBox With {.Name = "tbTitle", .Size = New Size(760, 24)}
        Me.tbSummary = New RichTextBox With {.Name = "tbSummary", .Size = New Size(760, 48)}
        Me.tbBody = New RichTextBox With {.Name = "tbBody", .Size = New Size(760, 120)}
        Me.tbRes = New RichTextBox With {.Name = "tbRes", .Size = New Size(760, 48)}
        Me.tbKeys = New TextBox With {.Name = "tbKeys", .Width = 240}
        Me.tbCats = New TextBox With {.Name = "tbCats", .Width = 240}
        Me.tbResourceProfile = New TextBox With {.Name = "tbResourceProfile", .Width = 60}
        Me.cboResourceProfile = New ComboBox With {.Name = "cboResourceProfile", .Width = 200}
        Me.lstDef = New ListBox With {.Name = "lstDef", .Size = New Size(370, 80)}
        Me.lstGroups = New ListBox With {.Name = "lstGroups", .Size = New Size(370, 80)}

        'Sites
        Me.gridSites = New DataGridView With {.Name = "gridSites", .Size = New Size(370, 200)}
        Me.grid_bka_sites = New DataGridView With {.Name = "grid_bka_sites", .Size = New Size(370, 200)}
        Me.cboDirGroups = New ComboBox With {.Name = "cboDirGroups", .Width = 200}
        Me.cbo_bka_groups = New ComboBox With {.Name = "cbo_bka_groups", .Width = 200}
        Me.chkAS = New CheckBox With {.Name = "chkAS", .Text = "AS", .AutoSize = True}
        Me.chkElgg = New CheckBox With {.Name = "chkElgg", .Text = "Elgg", .AutoSize = True}
        Me.chkPHPFox = New CheckBox With {.Name = "chkPHPFox", .Text = "PHPFox", .AutoSize = True}
        Me.chkPLD = New CheckBox With {.Name = "chkPLD", .Text = "PLD", .AutoSize = True}
        Me.chkYAD = New CheckBox With {.Name = "chkYAD", .Text = "YAD", .AutoSize = True}
        Me.chkConfirmAfterSU = New CheckBox With {.Name = "chkConfirmAfterSU", .Text = "Confirm after sign up", .AutoSize = True}
        Me.chk_bka_ConfirmAfterSU = New CheckBox With {.Name = "chk_bka_ConfirmAfterSU", .Text = "Confirm after sign up", .AutoSize = True}
        Me.cmdSignUp = New Button With {.Name = "cmdSignUp", .Text = "Sign Up", .AutoSize = True}
        Me.cmdConfirm = New Button With {.Name = "cmdConfirm", .Text = "Confirm", .AutoSize = True}
        Me.cmdStop = New Button With {.Name = "cmdStop", .Text = "Stop", .AutoSize = True}
        Me.cmd_bka_signup = New Button With {.Name = "cmd_bka_signup", .Text = "Sign Up", .AutoSize = True}
        Me.cmd_bka_Confirm = New Button With {.Name = "cmd_bka_Confirm", .Text = "Confirm", .AutoSize = True}
        Me.cmd_bka_stop = New Button With {.Name = "cmd_bka_stop", .Text = "Stop", .AutoSize = True}
        Me.lblMoreAMRSites = New Label With {.Name = "lblMoreAMRSites", .AutoSize = True}

        'Article builder
        Me.txtABUsername = New TextBox With {.Name = "txtABUsername", .Width = 160}
        Me.txtABPassword = New TextBox With {.Name = "txtABPassword", .Width = 160, .UseSystemPasswordChar = True}
        Me.cboABCatetories = New ComboBox With {.Name = "cboABCatetories", .Width = 200}
        Me.cboABMinWords = New ComboBox With {.Name = "cboABMinWords", .Width = 100}
        Me.cboABNumArticles = New ComboBox With {.Name = "cboABNumArticles", .Width = 100}
        Me.cboABResourceProfile = New ComboBox With {.Name = "cboABResourceProfile", .Width = 200}
        Me.lblABApi = New Label With {.Name = "lblABApi", .AutoSize = True}

        'Report
        Me.tbReport = New TextBox With {.Name = "tbReport", .Multiline = True, .Size = New Size(760, 200)}
        Me.browser = New WebBrowser With {.Name = "browser", .Size = New Size(760, 200), .Visible = False}

        Me.SuspendLayout()
        AddPage("Writing Service", New Label With {.Text = "User ID:", .AutoSize = True}, Me.txtiWriterUsername, _
                New Label With {.Text = "API Key:", .AutoSize = True}, Me.txtiWriterAPIKey, Me.cmdiWriterLoad, Me.chkiWriterShowArchived, _
                Me.cmdiWriterNewProject, Me.cmdiWriterReview, Me.lbliWriterBalance, Me.lstiWriterProjects, Me.lstiWriterArticles)
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.TabMain)
        Dim tools As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        tools.Controls.Add(Me.cmdKeywordTool)
        Me.Controls.Add(tools)
        If StatusBar.IsDisposed Then StatusBar = New ProgressStatus 'a main window that closed took its status bar with it
        Me.Controls.Add(StatusBar)
        Me.Name = "frmMain"
        Me.Text = "Article Marketing Robot"
        Me.ResumeLayout(False)

    End Sub

    Private Sub AddPage(ByVal title As String, ByVal ParamArray controls() As Control)
        Dim page As New TabPage(title)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        flow.Controls.AddRange(controls)
        page.Controls.Add(flow)
        Me.TabMain.TabPages.Add(page)
    End Sub

    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents cmdKeywordTool As System.Windows.Forms.Button
    Friend WithEvents txtiWriterUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtiWriterAPIKey As System.Windows.Forms.TextBox
    Friend WithEvents cmdiWriterLoad As System.Windows.Forms.Button
    Friend WithEvents chkiWriterShowArchived As System.Windows.Forms.CheckBox
    Friend WithEvents cmdiWriterNewProject As System.Windows.Forms.Button
    Friend WithEvents cmdiWriterReview As System.Windows.Forms.Button
    Friend WithEvents lbliWriterBalance As System.Windows.Forms.Label
    Friend WithEvents lstiWriterProjects As System.Windows.Forms.ListBox
    Friend WithEvents lstiWriterArticles As System.Windows.Forms.ListBox
    Friend WithEvents pArticle As System.Windows.Forms.GroupBox
    Friend WithEvents tbTitle As System.Windows.Forms.RichTextBox
    Friend WithEvents tbSummary As System.Windows.Forms.RichTextBox
    Friend WithEvents tbBody As System.Windows.Forms.RichTextBox
    Friend WithEvents tbRes As System.Windows.Forms.RichTextBox
    Friend WithEvents tbKeys As System.Windows.Forms.TextBox
    Friend WithEvents tbCats As System.Windows.Forms.TextBox
    Friend WithEvents tbResourceProfile As System.Windows.Forms.TextBox
    Friend WithEvents cboResourceProfile As System.Windows.Forms.ComboBox
    Friend WithEvents lstDef As System.Windows.Forms.ListBox
    Friend WithEvents lstGroups As System.Windows.Forms.ListBox
    Friend WithEvents gridSites As System.Windows.Forms.DataGridView
    Friend WithEvents grid_bka_sites As System.Windows.Forms.DataGridView
    Friend WithEvents cboDirGroups As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_bka_groups As System.Windows.Forms.ComboBox
    Friend WithEvents chkAS As System.Windows.Forms.CheckBox
    Friend WithEvents chkElgg As System.Windows.Forms.CheckBox
    Friend WithEvents chkPHPFox As System.Windows.Forms.CheckBox
    Friend WithEvents chkPLD As System.Windows.Forms.CheckBox
    Friend WithEvents chkYAD As System.Windows.Forms.CheckBox
    Friend WithEvents chkConfirmAfterSU As System.Windows.Forms.CheckBox
    Friend WithEvents chk_bka_ConfirmAfterSU As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSignUp As System.Windows.Forms.Button
    Friend WithEvents cmdConfirm As System.Windows.Forms.Button
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmd_bka_signup As System.Windows.Forms.Button
    Friend WithEvents cmd_bka_Confirm As System.Windows.Forms.Button
    Friend WithEvents cmd_bka_stop As System.Windows.Forms.Button
    Friend WithEvents lblMoreAMRSites As System.Windows.Forms.Label
    Friend WithEvents txtABUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtABPassword As System.Windows.Forms.TextBox
    Friend WithEvents cboABCatetories As System.Windows.Forms.ComboBox
    Friend WithEvents cboABMinWords As System.Windows.Forms.ComboBox
    Friend WithEvents cboABNumArticles As System.Windows.Forms.ComboBox
    Friend WithEvents cboABResourceProfile As System.Windows.Forms.ComboBox
    Friend WithEvents lblABApi As System.Windows.Forms.Label
    Friend WithEvents tbReport As System.Windows.Forms.TextBox
    Friend WithEvents browser As System.Windows.Forms.WebBrowser
End Class
End Namespace
