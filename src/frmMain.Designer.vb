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

    Private Sub InitializeComponent()
        Me.cmdKeywordTool = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdKeywordTool
        '
        Me.cmdKeywordTool.Location = New System.Drawing.Point(12, 12)
        Me.cmdKeywordTool.Name = "cmdKeywordTool"
        Me.cmdKeywordTool.Size = New System.Drawing.Size(160, 23)
        Me.cmdKeywordTool.TabIndex = 0
        Me.cmdKeywordTool.Text = "Keyword Research Tool"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.cmdKeywordTool)
        Me.Name = "frmMain"
        Me.Text = "Article Marketing Robot"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdKeywordTool As System.Windows.Forms.Button
End Class
End Namespace
