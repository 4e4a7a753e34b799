Namespace ArticleMarketingRobot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_iWriter_ApproveReject
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_iWriter_ApproveReject))
        Me.lblArticle = New System.Windows.Forms.Label
        Me.rbApprove = New System.Windows.Forms.RadioButton
        Me.rbReject = New System.Windows.Forms.RadioButton
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.cboRating = New System.Windows.Forms.ComboBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSubmit = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblArticle
        '
        Me.lblArticle.AutoSize = True
        Me.lblArticle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArticle.Location = New System.Drawing.Point(12, 9)
        Me.lblArticle.Name = "lblArticle"
        Me.lblArticle.Size = New System.Drawing.Size(165, 15)
        Me.lblArticle.TabIndex = 0
        Me.lblArticle.Text = "Article Title goes Here!!!!"
        '
        'rbApprove
        '
        Me.rbApprove.AutoSize = True
        Me.rbApprove.Location = New System.Drawing.Point(15, 61)
        Me.rbApprove.Name = "rbApprove"
        Me.rbApprove.Size = New System.Drawing.Size(65, 17)
        Me.rbApprove.TabIndex = 1
        Me.rbApprove.TabStop = True
        Me.rbApprove.Text = "Approve"
        Me.rbApprove.UseVisualStyleBackColor = True
        '
        'rbReject
        '
        Me.rbReject.AutoSize = True
        Me.rbReject.Location = New System.Drawing.Point(15, 84)
        Me.rbReject.Name = "rbReject"
        Me.rbReject.Size = New System.Drawing.Size(56, 17)
        Me.rbReject.TabIndex = 2
        Me.rbReject.TabStop = True
        Me.rbReject.Text = "Reject"
        Me.rbReject.UseVisualStyleBackColor = True
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(71, 137)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(271, 106)
        Me.txtComment.TabIndex = 3
        '
        'cboRating
        '
        Me.cboRating.FormattingEnabled = True
        Me.cboRating.Location = New System.Drawing.Point(71, 110)
        Me.cboRating.Name = "cboRating"
        Me.cboRating.Size = New System.Drawing.Size(271, 21)
        Me.cboRating.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(288, 249)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(55, 21)
        Me.cmdCancel.TabIndex = 118
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Location = New System.Drawing.Point(227, 249)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(55, 21)
        Me.cmdSubmit.TabIndex = 119
        Me.cmdSubmit.Text = "Submit"
        Me.cmdSubmit.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(277, 13)
        Me.Label2.TabIndex = 120
        Me.Label2.Text = "Does the Article Pass the test? Approve or Reject it Now!"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 113)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "Rating:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 122
        Me.Label3.Text = "Comment:"
        '
        'frm_iWriter_ApproveReject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 282)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cboRating)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.rbReject)
        Me.Controls.Add(Me.rbApprove)
        Me.Controls.Add(Me.lblArticle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_iWriter_ApproveReject"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Approve or Reject Article"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblArticle As System.Windows.Forms.Label
    Friend WithEvents rbApprove As System.Windows.Forms.RadioButton
    Friend WithEvents rbReject As System.Windows.Forms.RadioButton
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents cboRating As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
