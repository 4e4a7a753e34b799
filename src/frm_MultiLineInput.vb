Namespace ArticleMarketingRobot
''' <summary>
''' Asks for several lines of text (InputBox_ in multi-line mode): lblTitle shows the prompt, txt
''' holds the text.
''' </summary>
Public Class frm_MultiLineInput
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
    Friend WithEvents txt As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents cmdOK As New Button With {.Dock = DockStyle.Bottom, .Text = "&OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.ClientSize = New Size(420, 260)
        Me.Controls.Add(txt)
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(cmdOK)
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
End Namespace
