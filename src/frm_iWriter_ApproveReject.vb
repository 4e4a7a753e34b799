Namespace ArticleMarketingRobot
Public Class frm_iWriter_ApproveReject

#Region "Declarations"
    ''' <summary>
    ''' Article and project identifiers that are inserted into the article_id and proj_id elements
    ''' when the review is submitted.
    ''' </summary>
    Public sArtID As String
    Public sProjID As String
#End Region

    ''' <summary>
    ''' Approving offers ratings 2 to 5 and loads the optional placeholder comment; index 0 makes 2
    ''' the default rating.
    ''' </summary>
    Private Sub rbApprove_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbApprove.CheckedChanged
        txtComment.Text = "Optional - Write a short comment to praise the author"
        cboRating.Items.Clear()
        For i = 2 To 5
            cboRating.Items.Add(i)
        Next
        cboRating.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rejecting offers ratings 1 to 3, with 1 as the default; the placeholder starts with
    ''' "Required - In", which the Enter handler and the submit check both look for.
    ''' </summary>
    Private Sub rbReject_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReject.CheckedChanged
        txtComment.Text = "Required - In order to reject this article, please state your reason for rejecting. This will help the article writer know what they've done wrong, and hopefully correct the problem the next time around. Please choose your appropriate rating and be sure you wish to reject this article."
        cboRating.Items.Clear()
        For i = 1 To 3
            cboRating.Items.Add(i)
        Next
        cboRating.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Clears the placeholder so the user types into an empty box. The approve text must match
    ''' exactly, but the reject text is matched by its prefix, so any comment containing "Required -
    ''' In" is also wiped.
    ''' </summary>
    Private Sub txtComment_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.Enter
        If txtComment.Text = "Optional - Write a short comment to praise the author" OrElse InStr(txtComment.Text, "Required - In") > 0 Then
            txtComment.Text = ""
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        Dim xDoc As New System.Xml.XmlDocument
        Dim oHttp As Chilkat.Http
        Dim oSubmit As cls_Nav
        Dim oReq As Chilkat.HttpRequest
        Dim sResponse As String

        Dim sOperation As String = ""
        Dim sRate As String = ""
        Dim sComment As String = ""
        Dim sXML As String = ""
        oSubmit = New cls_Nav

        ' The XML literal only fixes the element layout; each replace token is later swapped in by
        ' plain string substitution.
        Dim xRequest As XElement = _
     <request>
         <user_id>replaceusername</user_id>
         <api_key>replaceapi</api_key>
         <proj_id>replaceprojid</proj_id>
         <article_id>replaceartid</article_id>
         <func_name>review_article</func_name>
         <operation>replaceoperation</operation>
         <rate>replacerate</rate>
         <comment>replacecomment</comment>
     </request>
        sXML = xRequest.ToString
        sComment = txtComment.Text.Trim
        sRate = cboRating.Text
        ' The comment is trimmed before this exact-match test, which still works because the
        ' placeholder has no outer spaces; the placeholder becomes an empty comment.
        If rbApprove.Checked = True Then
            sOperation = "approve"
            If sComment = "Optional - Write a short comment to praise the author" Then
                sComment = ""
            End If

        Else
            ' A rejection needs a real comment: empty text or text still holding the placeholder
            ' prefix ends the handler before any request is built.
            sOperation = "reject"
            If sComment = "" Then
                MsgBox("A comment is require to notify the author the reason for rejection.", MsgBoxStyle.OkOnly, "Article Marketing Robot")
                Exit Sub
            ElseIf InStr(sComment, "Required - In") > 0 Then
                MsgBox("A comment is require to notify the author the reason for rejection.", MsgBoxStyle.OkOnly, "Article Marketing Robot")
                Exit Sub
            ElseIf sRate = "Select" Then
                MsgBox("A rating is require to notify the author the level of their authorship.", MsgBoxStyle.OkOnly, "Article Marketing Robot")
                Exit Sub
            End If
        End If
        ' Only the comment is XML-escaped, so "A & B" is sent as "A &amp; B"; the credentials,
        ' identifiers, operation and rating go in unchanged.
        sXML = Replace(sXML, "replaceusername", appData.sIWriterUsername)
        sXML = Replace(sXML, "replaceapi", appData.sIWriterAPIKey)
        sXML = Replace(sXML, "replaceprojid", sProjID)
        sXML = Replace(sXML, "replaceartid", sArtID)
        sXML = Replace(sXML, "replaceoperation", sOperation)
        sXML = Replace(sXML, "replacerate", sRate)
        sXML = Replace(sXML, "replacecomment", System.Security.SecurityElement.Escape(sComment))

        oReq = New Chilkat.HttpRequest
        oHttp = New Chilkat.Http

        Call oHttp.UnlockComponent(appData.unlockChilkatHTTP)
        ' The whole request document travels as one form parameter named xml.
        Call oReq.AddParam("xml", sXML)
        sResponse = oSubmit.ChilkatSubmit("https://www.iwriter.com/api/", _
                                          oReq, oHttp, False, "", 1, -1)
        ' Success is found by a substring search for an ok status. Any other response leaves the
        ' form open and shows no message.
        If InStr(sResponse, "<status>ok</status>") > 0 Then
            MsgBox("Article status has been updated", MsgBoxStyle.OkOnly, "Article Marketing Robot")
            Me.Close()
        End If
    End Sub
End Class
End Namespace
