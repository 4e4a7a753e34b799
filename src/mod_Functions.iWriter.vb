Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.IO
Imports mshtml
Imports System.Web
Imports System.Xml
Imports System.Text
Imports Microsoft.Win32
Imports System.Math
Imports System.Security.Permissions

Namespace ArticleMarketingRobot
Partial Module mod_Functions

    ''' <summary>
    ''' Expects the combo entry in the form "id - name". Empty text exits silently, while the
    ''' "Select" placeholder writes a prompt to the status bar instead. Otherwise it loads the
    ''' profile's keywords, categories and resource into three text boxes and records the profile id
    ''' on the current article (appData.articleID).
    ''' </summary>
    Sub UseResourceProfile()
        If frmMain.cboResourceProfile.Text = "" Then Exit Sub
        If frmMain.cboResourceProfile.Text = "Select" Then StatusBar.Panels(1).Text = "Select a Resource Profile" : Exit Sub

        Dim rpArray() As String
        Dim sSQL As String
        Dim profileID As Long

        ' For example, "12 - Health" gives rpArray(0) = "12". A non-numeric first part makes
        ' TryParse fail and the sub exits before any query, so only a parsed Long is ever placed
        ' into the SQL text.
        rpArray = Split(frmMain.cboResourceProfile.Text, " - ")
        If Not Long.TryParse(rpArray(0), profileID) Then Exit Sub

        sSQL = "select keywords, categories, resource from resourceprofiles where id = " & profileID
        ' GetRecord fills the shared rs that the next lines read. CloseRS runs only after the
        ' update below, so rs stays open while runSQL executes.
        GetRecord(sSQL, "")

        frmMain.tbKeys.Text = rs.Fields("keywords").Value
        frmMain.tbCats.Text = rs.Fields("categories").Value
        frmMain.tbRes.Text = rs.Fields("resource").Value
        ' Only the id part is stored here, not the full "id - name" entry.
        frmMain.tbResourceProfile.Text = rpArray(0)

        runSQL("update articles set resourceprofile = " & profileID & " where id = " & appData.articleID, "")
        CloseRS()
    End Sub

    ''' <summary>
    ''' Sends two requests to the writing service's API through one Http object: get_projects fills
    ''' the project list, then get_balance sets the balance label. The article list is cleared along
    ''' with the project list, so articles from an earlier project selection do not stay visible. On
    ''' the credentials error it returns False and shows a zero balance before any XML is parsed.
    ''' </summary>
    Function LoadiWriterProjects()
        Dim xmldoc As New XmlDocument With {.XmlResolver = Nothing}
        Dim clsNav As New cls_Nav
        Dim objNode As XmlNode
        Dim objNodes As XmlNodeList
        Dim http As Chilkat.Http
        Dim req As Chilkat.HttpRequest
        Dim projname As String
        Dim resultStr As String
        Dim strXML As String
        Dim projStatus As String
        Dim projid As String
        Dim projReview As String
        Dim projContentStatus As String
        Dim projWriteStatus As String
        Dim output As String
        Dim worddue As String
        Dim leVar As Object
        ' Placeholder tokens are swapped by plain text Replace after ToString, so the credentials
        ' go into the request exactly as stored.
        Dim elRequest As XElement = <request>
                                        <user_id>replaceusername</user_id>
                                        <api_key>replaceapi</api_key>
                                        <func_name>get_projects</func_name>
                                        <show_archived>replaceshowarchived</show_archived>
                                    </request>

        strXML = elRequest.ToString
        strXML = Replace(strXML, "replaceusername", appData.sIWriterUsername)
        strXML = Replace(strXML, "replaceapi", appData.sIWriterAPIKey)

        If frmMain.chkiWriterShowArchived.Checked Then
            ' Replace converts the integer to the string "1" or "0", so show_archived follows the
            ' checkbox.
            strXML = Replace(strXML, "replaceshowarchived", 1)
        Else
            strXML = Replace(strXML, "replaceshowarchived", 0)
        End If

        req = New Chilkat.HttpRequest
        http = New Chilkat.Http
        ' The component is unlocked only here, and this same http object is reused for the balance
        ' request further down.
        http.UnlockComponent(appData.unlockChilkatHTTP)
        req.AddParam("xml", strXML)
        resultStr = clsNav.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)

        ' The text check runs before LoadXml, so a credentials failure returns early and leaves
        ' both lists as they were.
        If InStr(resultStr, "Bad API credentials.") > 0 Then
            frmMain.lbliWriterBalance.Text = "Current Balance: $0.00"
            Return False
        End If

        xmldoc.LoadXml(resultStr)

        objNodes = xmldoc.SelectNodes("/result/project")

        projid = ""
        projStatus = ""
        projname = ""
        projReview = ""
        projContentStatus = ""
        output = ""
        worddue = ""
        projWriteStatus = ""

        frmMain.lstiWriterArticles.Items.Clear()
        frmMain.lstiWriterProjects.Items.Clear()

        ' Each project's fields are read by child position, not by element name. The response must
        ' therefore keep its child order: 0 id, 1 status text, 2 name, 3 content flag, 4 write
        ' flag, 5 review flag, 6 words due.
        For Each objNode In objNodes

            projid = objNode.ChildNodes.Item(0).InnerText
            projStatus = objNode.ChildNodes.Item(1).InnerText
            ' A 150-character text becomes its first 100 characters followed by "...".
            If Len(projStatus) > 100 Then projStatus = Mid(projStatus, 1, 100) & "..."
            projname = objNode.ChildNodes.Item(2).InnerText
            projContentStatus = objNode.ChildNodes.Item(3).InnerText
            projWriteStatus = objNode.ChildNodes.Item(4).InnerText

            projReview = objNode.ChildNodes.Item(5).InnerText
            worddue = objNode.ChildNodes.Item(6).InnerText

            If projWriteStatus = "1" Then
                projWriteStatus = "Being Written"
            Else
                If projContentStatus = "1" Then
                    projWriteStatus = "UnWritten"
                Else
                    projWriteStatus = "Written"
                End If
            End If

            If projContentStatus = "1" Then projContentStatus = "Incomplete" Else projContentStatus = "Complete"
            If projReview = "1" Then projReview = " - Pending Review" Else projReview = ""

            ' Produces, for example, "42 - Incomplete - UnWritten - Pending Review - text", since
            ' projReview carries its own separator. LoadiWriterArticles splits on " - " and takes
            ' element 0, so the id must stay first.
            output = projid & " - " & projContentStatus & " - " & projWriteStatus & projReview & " - " & projStatus

            frmMain.lstiWriterProjects.Items.Add(output)
        Next

        req = New Chilkat.HttpRequest
        elRequest = <request>
                        <user_id>replaceusername</user_id>
                        <api_key>replaceapi</api_key>
                        <func_name>get_balance</func_name>
                    </request>

        strXML = elRequest.ToString
        strXML = Replace(strXML, "replaceusername", appData.sIWriterUsername)
        strXML = Replace(strXML, "replaceapi", appData.sIWriterAPIKey)

        ' A fresh request object is used so that the xml parameter from the projects call is not
        ' sent a second time.
        req = New Chilkat.HttpRequest
        req.AddParam("xml", strXML)
        resultStr = clsNav.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)
        xmldoc.LoadXml(resultStr)

        objNodes = xmldoc.SelectNodes("/result/balance")

        ' The first balance node's text goes straight into the label, so "12.50" shows as "Current
        ' Balance: $12.50".
        frmMain.lbliWriterBalance.Text = "Current Balance: $" & objNodes.Item(0).InnerText

        Return leVar
    End Function

    ''' <summary>
    ''' Takes the project id from the selected project line and makes three calls. download_articles
    ''' lists the finished articles, and get_pending_articles returns pending articles for all
    ''' projects, which are filtered to this one. get_project_status lists the keywords still open
    ''' as unwritten. Each call appends to the article list, and the first entry is selected if
    ''' anything was added.
    ''' </summary>
    Function LoadiWriterArticles()
        Dim xmldoc As New XmlDocument With {.XmlResolver = Nothing}
        Dim req As New Chilkat.HttpRequest
        Dim http As New Chilkat.Http
        Dim objNode As XmlNode
        Dim objNodes As XmlNodeList
        Dim articlename As String
        Dim resultStr As String
        Dim strXML As String = ""
        Dim sResponse As String
        Dim clsNav As cls_Nav
        Dim projid() As String
        Dim sProjID As String
        Dim sArticleDesc As String
        Dim bHasArticles As Boolean
        Dim leVar As Object
        Dim elRequest As XElement

        ' The text before the first " - " is the id that LoadiWriterProjects placed at the start
        ' of each project line.
        projid = Split(frmMain.lstiWriterProjects.Text, " - ")
        sProjID = projid(0)

        clsNav = New cls_Nav

        'once for the proj
        elRequest = <request>
                        <user_id>replaceusername</user_id>
                        <api_key>replaceapi</api_key>
                        <proj_id>replaceprojid</proj_id>
                        <func_name>download_articles</func_name>
                    </request>

        strXML = elRequest.ToString
        strXML = Replace(strXML, "replaceusername", appData.sIWriterUsername)
        strXML = Replace(strXML, "replaceapi", appData.sIWriterAPIKey)
        strXML = Replace(strXML, "replaceprojid", sProjID)

        http.UnlockComponent(appData.unlockChilkatHTTP)
        req.AddParam("xml", strXML)

        sResponse = clsNav.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)

        xmldoc.LoadXml(sResponse)
        objNodes = xmldoc.SelectNodes("/result/article")

        articlename = ""
        sArticleDesc = ""
        bHasArticles = False
        resultStr = ""

        frmMain.lstiWriterArticles.Items.Clear()

        ' Child 0 is the article name and child 1 is its description, which is cut to 100
        ' characters plus "..." when longer.
        For Each objNode In objNodes
            articlename = objNode.ChildNodes.Item(0).InnerText
            sArticleDesc = objNode.ChildNodes.Item(1).InnerText
            If Len(sArticleDesc) > 100 Then sArticleDesc = Mid(sArticleDesc, 1, 100) & "..."

            resultStr = articlename & " - " & sArticleDesc

            frmMain.lstiWriterArticles.Items.Add(resultStr)
            bHasArticles = True
        Next

        'get pending and review projs
        elRequest = <request>
                        <user_id>replaceusername</user_id>
                        <api_key>replaceapi</api_key>
                        <func_name>get_pending_articles</func_name>
                    </request>

        strXML = elRequest.ToString
        strXML = Replace(strXML, "replaceusername", appData.sIWriterUsername)
        strXML = Replace(strXML, "replaceapi", appData.sIWriterAPIKey)
        strXML = Replace(strXML, "replaceprojid", sProjID)

        req = New Chilkat.HttpRequest
        req.AddParam("xml", strXML)

        sResponse = clsNav.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)

        xmldoc.LoadXml(sResponse)

        objNodes = xmldoc.SelectNodes("/result/article")

        ' Only pending articles whose first child exactly matches the selected project id as a
        ' string are listed. In these nodes the name and description sit one position later than
        ' in the download response.
        For Each objNode In objNodes
            If sProjID = objNode.ChildNodes.Item(0).InnerText Then
                articlename = objNode.ChildNodes.Item(1).InnerText
                sArticleDesc = objNode.ChildNodes.Item(2).InnerText
                If Len(sArticleDesc) > 100 Then sArticleDesc = Mid(sArticleDesc, 1, 100) & "..."

                resultStr = articlename & " -  Pending Approval - " & sArticleDesc

                frmMain.lstiWriterArticles.Items.Add(resultStr)
                bHasArticles = True
            End If
        Next

        'get unwritten 'open' articles
        elRequest = <request>
                        <user_id>replaceusername</user_id>
                        <api_key>replaceapi</api_key>
                        <proj_id>replaceprojid</proj_id>
                        <func_name>get_project_status</func_name>
                    </request>

        strXML = elRequest.ToString
        strXML = Replace(strXML, "replaceusername", appData.sIWriterUsername)
        strXML = Replace(strXML, "replaceapi", appData.sIWriterAPIKey)
        strXML = Replace(strXML, "replaceprojid", sProjID)

        req = New Chilkat.HttpRequest
        req.AddParam("xml", strXML)

        sResponse = clsNav.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)

        xmldoc.LoadXml(sResponse)

        objNodes = xmldoc.SelectNodes("/result/keyword")

        For Each objNode In objNodes
            articlename = objNode.ChildNodes.Item(0).InnerText
            sArticleDesc = objNode.ChildNodes.Item(1).InnerText

            ' Only keywords whose third child is "open" are listed, tagged UnWritten. The
            ' truncation is applied only inside that branch.
            If objNode.ChildNodes.Item(2).InnerText = "open" Then
                If Len(sArticleDesc) > 100 Then sArticleDesc = Mid(sArticleDesc, 1, 100) & "..."

                resultStr = articlename & " -  UnWritten - " & sArticleDesc

                frmMain.lstiWriterArticles.Items.Add(resultStr)
                bHasArticles = True
            End If
        Next

        ' SelectedIndex is set only when an entry was added, since index 0 on an empty list would
        ' throw.
        If bHasArticles Then
            frmMain.lstiWriterArticles.SelectedIndex = 0
        End If

        Return leVar
    End Function

    ''' <summary>
    ''' Runs each text through SpinIt2 and the body through ClidIt, builds one HTML page, writes it
    ''' to preview.html in runPath and opens it in the browser. When bImage is set, the body is
    ''' treated as a local image path and the resource is shown unspun.
    ''' </summary>
    Sub PreviewArticle(ByVal fName As String, _
                        ByVal lName As String, _
                        ByVal sBody As String, _
                        ByVal sTitle As String, _
                        ByVal sRes As String, _
                        ByVal sSum As String, _
                        Optional ByVal bImage As Boolean = False)

        Dim sAuthor As String
        Dim sHTMLarticle As String
        Dim sFile As StreamWriter
        Dim arrWords() As String
        Dim trailHTML As String
        Dim trailLINK As String
        Dim cleanBody As String
        Dim sRandom As Integer
        Dim summ As String
        Dim aTitle As String
        Dim aRes As String
        Dim aBody As String

        sAuthor = SpinIt2(fName, "First Name", True) & " " & SpinIt2(lName, "Last Name", True)
        aBody = SpinIt2(sBody, "Body", True)
        aBody = ClidIt(aBody, "Body", appData.CLIDs)
        aTitle = SpinIt2(sTitle, "Title", True)

        ' With the append flag on, the resource is spun. Otherwise, image mode keeps sRes as
        ' given, and text mode shows an explanatory message in its place.
        If appData.CLIDs.bAppendResource Then
            aRes = SpinIt2(sRes, "Resource", True)
        Else
            If bImage Then
                aRes = sRes
            Else
                aRes = "Contextual Links - You have chosen not to include the resource for this article (This message won't show during actual submission and only applies to WordPress directories/blogs)"
            End If
        End If

        summ = SpinIt2(sSum, "Summary", True)

        'remove html
        cleanBody = Replace(aBody, "<br><br>", " ")
        cleanBody = Replace(cleanBody, "<br>", " ")
        ' Line feeds in the displayed body become br tags, so line breaks show in the preview.
        aBody = Replace(aBody, vbLf, "<br>")

        arrWords = Split(cleanBody, " ")

        trailLINK = ""
        trailHTML = ""

        ' When the first trial link is non-empty, RandomNumber is given the array's upper bound
        ' and 0 to pick an index. The chosen link is trimmed and appended, and a trial notice is
        ' added as well.
        If appData.trialLinks(0) <> "" Then
            sRandom = RandomNumber(UBound(appData.trialLinks, 1), 0)
            trailLINK = "<p>" & Trim(appData.trialLinks(sRandom)) & "</p>"
            trailHTML = "<p>NOTE: You are using the FREE TRIAL. You may notice an extra link appended to the end of you article. This will not appear in the PAID VERSION.</p>"
        End If

        sHTMLarticle = "<head><title>Article Preview</title>" & _
        "<link rel='Stylesheet' href='http://www." & appData.sURL & "/mainstyle.css' type='text/css' media='screen' ></head>" & _
        "<body><div align='center'><table class='maintable' cellspacing='0' cellpadding='4' width='750'><tr><td height='480' valign='top'>" & _
        "<h2>Article preview</h2>"

        sHTMLarticle = sHTMLarticle + "<p class='articletitle'>" & _
            aTitle & _
            "- <span style='font-weight: 400;'><font color='#000080' size='1'>By: " & _
            sAuthor & _
            "  </font></span></p>"

        sHTMLarticle = sHTMLarticle + "<p class='articletitle'>Summary</p>"
        sHTMLarticle = sHTMLarticle + "<p class='articletext'>" & summ & "</p>"

        sHTMLarticle = sHTMLarticle + "<p class='articletitle'>Body</p>"
        If bImage Then
            aBody = Replace(aBody, "\", "/")
            sHTMLarticle = sHTMLarticle + "<p class='articletext'><img src=""file:///" & aBody & """></p>"
        Else
            sHTMLarticle = sHTMLarticle + "<p class='articletext'>" & aBody & "</p>"
        End If


        ' The count is UBound + 1 of the space split, so "one two three" gives 3. Consecutive
        ' spaces add empty pieces to the count.
        sHTMLarticle = sHTMLarticle + "<p class='articletitle'>Resource</p>" & _
            "<p class='articletext'>" & aRes & "</p>" & _
            trailLINK & _
            "<p>Body Word Count: " & UBound(arrWords) + 1 & trailHTML & _
            "</td></tr></table></body>"

        ' False overwrites any earlier preview. Characters outside ISO-8859-1 cannot be
        ' represented in the file.
        sFile = New StreamWriter(appData.runPath & "preview.html", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        sFile.Write(sHTMLarticle)
        sFile.Close()

        OpenBrowser(appData.runPath & "preview.html", False)
    End Sub

    ''' <summary>
    ''' In multi-line mode the shared frm_MultiLineInput instance is filled and shown modally. Its
    ''' text box content is returned after it closes, however it was closed. Single-line mode uses
    ''' the VB InputBox, which returns an empty string on Cancel.
    ''' </summary>
    Function InputBox_(ByVal Prompt As String, _
    Optional ByVal sTitle As String = "", _
    Optional ByVal sDefaultText As String = "", _
    Optional ByVal bMultiLine As Boolean = False) As String

        If bMultiLine Then
            frm_MultiLineInput.Text = sTitle

            frm_MultiLineInput.lblTitle.Text = Prompt
            frm_MultiLineInput.txt.Text = sDefaultText

            frm_MultiLineInput.ShowDialog()

            Return frm_MultiLineInput.txt.Text
        Else
            Return InputBox(Prompt, sTitle, sDefaultText)
        End If

    End Function

    Public Sub ResumeDrawing(ByVal Target As Control, ByVal Redraw As Boolean)
        ' Sends WM_SETREDRAW to the control's handle with 1 as the third argument. SuspendDrawing
        ' sends the same message with 0, and Refresh then repaints the control when Redraw is
        ' True.
        SendMessage(Target.Handle, WM_SETREDRAW, 1, 0)
        If Redraw Then
            Target.Refresh()
        End If
    End Sub

    Public Sub SuspendDrawing(ByVal Target As Control)
        ' Reading Target.Handle creates the window handle if the control does not yet have one.
        SendMessage(Target.Handle, WM_SETREDRAW, 0, 0)
    End Sub

    Sub ResumeDrawing(ByVal Target As Control)
        ' This overload always refreshes after resuming.
        ResumeDrawing(Target, True)
    End Sub

    Sub SaveProxiesToDisk()
        ' Overwrites proxies.txt with one proxy per line. In ASCII encoding, characters outside
        ' that set are written as "?".
        File.WriteAllLines(appData.runPath & "proxies.txt", appData.sProxies, System.Text.Encoding.ASCII)
    End Sub

    Sub ReadProxiesFromDisk()
        ' Whenever the file exists, proxy use is switched on, even if the file is empty. When the
        ' file is missing, sProxies and bUseProxy keep their current values.
        If FileExists(appData.runPath & "proxies.txt") Then
            appData.sProxies = File.ReadAllLines(appData.runPath & "proxies.txt", System.Text.Encoding.ASCII)
            appData.bUseProxy = True
        End If
    End Sub

End Module
End Namespace
