Imports System.Xml
Imports Chilkat
Imports System.Web

Namespace ArticleMarketingRobot
''' <summary>
''' Shows an order form for a writing service and keeps a running cost estimate beside the account
''' balance. On load, GetDetails posts two XML requests through cls_Nav.ChilkatSubmit, one for the
''' balance and one for the categories. It stores the balance in dBalance, fills the category list,
''' sets default selections and calls UpdateProjStats. After that, edits to the keywords or the
''' length choice recompute dCost locally, with no network traffic. Post checks the fields in order,
''' fills placeholders in an XML template and submits it. It closes the form only when the response
''' reports an ok status.
''' </summary>
Public Class frm_iWriter_NewProject
    Public sApiKey As String
    ''' <summary>
    ''' Balance parsed from the get_balance reply at load; only displayed, never compared with the
    ''' cost before posting.
    ''' </summary>
    Private dBalance As Double
    ''' <summary>
    ''' Keyword count times the rate for the chosen length, rewritten on every UpdateProjStats call.
    ''' </summary>
    Private dCost As Double

    Private Sub frm_iWriter_NewProject_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetDetails()
    End Sub

    ''' <summary>
    ''' Both requests share one Http object and one XmlDocument; each LoadXml replaces the previous
    ''' document, and a reply that is no XML (none at all, or a refusal in plain text) loads
    ''' nothing. A reply without a balance element leaves the balance at 0, and one without
    ''' categories leaves only the prompt.
    ''' </summary>
    Private Sub GetDetails()

        Dim lclass As New ArticleMarketingRobot.cls_Nav
        Dim nod As XmlNode
        Dim nodList As XmlNodeList
        Dim req As New Chilkat.HttpRequest
        Dim http As New Chilkat.Http
        http.UnlockComponent(mod_AppData.appData.unlockChilkatHTTP)
        Dim xml As New XmlDocument
        Dim resp As String
        Dim reqstr As String

        'get balance
        req = New Chilkat.HttpRequest
        ' The XML literal is turned into text first, and then its placeholder tokens are replaced
        ' with values escaped by SecurityElement.Escape, so characters like & and < arrive as
        ' entities.
        reqstr = <request>
                     <user_id>replaceusername</user_id>
                     <api_key>replaceapi</api_key>
                     <func_name>get_balance</func_name>
                 </request>.ToString()

        reqstr = Replace(reqstr, "replaceusername", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterUsername))
        reqstr = Replace(reqstr, "replaceapi", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterAPIKey))
        req = New Chilkat.HttpRequest
        req.AddParam("xml", reqstr)
        resp = lclass.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)
        If LTrim(resp).StartsWith("<") Then xml.LoadXml(resp)
        nodList = xml.SelectNodes("/result/balance")
        If nodList.Count > 0 Then Me.dBalance = Val(nodList.Item(0).InnerText)

        'get categories
        reqstr = <request>
                     <user_id>replaceusername</user_id>
                     <api_key>replaceapi</api_key>
                     <func_name>get_categories</func_name>
                 </request>.ToString()
        reqstr = Replace(reqstr, "replaceusername", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterUsername))
        reqstr = Replace(reqstr, "replaceapi", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterAPIKey))
        req = New Chilkat.HttpRequest
        req.AddParam("xml", reqstr)
        resp = lclass.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)
        If LTrim(resp).StartsWith("<") Then xml.LoadXml(resp)
        nodList = xml.SelectNodes("/result/category")
        Me.cboCategory.Items.Clear()
        Me.cboCategory.Items.Add("Select a Category")
        For Each nod In nodList
            ' Each entry joins the category's first two child values with " - ". cmdPost splits on
            ' that separator and sends only the first part, so for children 12 and Health it sends
            ' 12.
            Me.cboCategory.Items.Add(nod.ChildNodes.Item(0).InnerText & " - " & nod.ChildNodes.Item(1).InnerText)
        Next
        ' Index 0 is the "Select a Category" prompt, which cmdPost refuses to submit.
        Me.cboCategory.SelectedIndex = 0
        ' Index 2 is 500 in the designer list; setting it raises SelectedIndexChanged, which
        ' already runs UpdateProjStats once before the explicit call below.
        cboWords.SelectedIndex = 2
        cboWritingStyle.SelectedIndex = 0

        Call UpdateProjStats()

    End Sub

    ''' <summary>
    ''' Counts comma-separated keywords that are not blank, multiplies by the rate for the length,
    ''' and rewrites the label. Worked example: "a, b,,c" splits into four pieces, one blank, giving
    ''' 3 keywords; at 500 words the cost is 3 × 3 = 9.
    ''' </summary>
    Private Sub UpdateProjStats()

        Dim i As Integer
        Dim dPerWord As Double
        Dim aKeys As String()
        Dim iKeys As Integer = 0
        Dim sKeys As String = Me.txtKeywords.Text.Trim

        ' Blank input leaves aKeys as Nothing, so the loop is skipped and the cost becomes 0.
        If sKeys <> "" Then
            aKeys = Split(sKeys, ",")
        End If

        If Not aKeys Is Nothing Then
            For i = 0 To UBound(aKeys)
                If aKeys(i).Trim <> "" Then
                    iKeys = iKeys + 1
                End If
            Next
        End If

        ' The combo text is compared numerically against each case. A value matching none of them
        ' leaves dPerWord at 0, which makes the cost 0.
        Select Case cboWords.Text
            Case 150
                dPerWord = 1.25
            Case 300
                dPerWord = 2
            Case 500
                dPerWord = 3
            Case 700
                dPerWord = 7
            Case 1500
                dPerWord = 7.5
        End Select

        Me.dCost = iKeys * dPerWord
        ' Values are concatenated with default formatting, so a cost of 9 shows as "$9" rather
        ' than "$9.00".
        Me.lblProjStats.Text = "Create New Project - Current Balance: $" & dBalance & " - Total Project Cost: $" & Me.dCost


    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Title, category, keywords and purpose are checked in that order. The first one that fails
    ''' shows a message and exits before any request is built or sent.
    ''' </summary>
    Private Sub cmdPost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPost.Click

        Dim reqstr As String

        'the xml to call
        reqstr = <request>
                     <user_id>replaceusername</user_id>
                     <api_key>replaceapi</api_key>
                     <func_name>add_project</func_name>
                     <title>replacetitle</title>
                     <category>replacecategory</category>
                     <art_len>replacelen</art_len>
                     <submit_tier></submit_tier>
                     <price_per></price_per>
                     <keywords>replacekeywords</keywords>
                     <writing_style>replacestyle</writing_style>
                     <art_purpose>replacepurpose</art_purpose>
                     <special_instructions>replacespecial</special_instructions>
                     <to_writers></to_writers>
                     <wait_period></wait_period>
                 </request>.ToString()

        Dim aCat() As String
        Dim resp As String = ""
        Dim sTitle As String = ""
        Dim req As Chilkat.HttpRequest
        Dim http As Chilkat.Http
        Dim xmlca As XmlDocument

        'title
        sTitle = Me.txtTitle.Text.Trim
        If sTitle = "" Then
            MsgBox("Please provide a title.", , "Article Marketing Robot")
            Exit Sub
        Else
            reqstr = Replace(reqstr, "replacetitle", System.Security.SecurityElement.Escape(sTitle))
        End If

        'category
        sTitle = Me.cboCategory.Text
        If LCase(sTitle) = "select a category" Then
            MsgBox("Please select a category.", , "Article Marketing Robot")
            Exit Sub
        Else
            ' "12 - Health" yields "12"; only the part before the first separator is sent.
            aCat = Split(sTitle, " - ")
            reqstr = Replace(reqstr, "replacecategory", System.Security.SecurityElement.Escape(aCat(0)))
        End If

        'word length
        reqstr = Replace(reqstr, "replacelen", System.Security.SecurityElement.Escape(Me.cboWords.Text))

        'keywords
        sTitle = Me.txtKeywords.Text.Trim
        If LCase(sTitle) = "" Then
            MsgBox("Please provide at least one keyword.", , "Article Marketing Robot")
            Exit Sub
        Else
            ' Only the whole field is trimmed, so "a, b" becomes "a", a line feed and " b". Blank
            ' entries stay as empty lines, whereas UpdateProjStats skips them when counting.
            sTitle = Replace(sTitle, ",", vbLf)  'replace commas with enter so keywords are displayed in separate lines
            reqstr = Replace(reqstr, "replacekeywords", System.Security.SecurityElement.Escape(sTitle))
        End If

        'writing style
        sTitle = Me.cboWritingStyle.Text
        ' "1 - Friendly Tone" yields "1".
        aCat = Split(sTitle, " - ")
        reqstr = Replace(reqstr, "replacestyle", System.Security.SecurityElement.Escape(aCat(0)))

        'article purpose
        sTitle = Me.txtPurpose.Text.Trim
        If LCase(sTitle) = "" Then
            MsgBox("Please provide the article purpose.", , "Article Marketing Robot")
            Exit Sub
        Else
            reqstr = Replace(reqstr, "replacepurpose", System.Security.SecurityElement.Escape(sTitle))
        End If

        'special instructions
        sTitle = Me.txtSpecialInstructions.Text.Trim
        ' Optional field; an empty value leaves the element empty.
        reqstr = Replace(reqstr, "replacespecial", System.Security.SecurityElement.Escape(sTitle))

        reqstr = Replace(reqstr, "replaceusername", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterUsername))
        reqstr = Replace(reqstr, "replaceapi", System.Security.SecurityElement.Escape(mod_AppData.appData.sIWriterAPIKey))

        Dim c As New ArticleMarketingRobot.cls_Nav

        req = New Chilkat.HttpRequest
        http = New Chilkat.Http
        http.UnlockComponent(mod_AppData.appData.unlockChilkatHTTP)
        req.AddParam("xml", reqstr)
        resp = c.ChilkatSubmit("https://www.iwriter.com/api/", req, http, False, "", 1, -1)

        xmlca = New Xml.XmlDocument
        ' The reply is parsed before the status check, so a reply that is not XML throws before
        ' any message is shown.
        xmlca.LoadXml(resp)

        ' Success is decided by an exact substring match on the raw reply. Anything else takes the
        ' error branch, which reads /result/error_message.
        If InStr(resp, "<status>ok</status>") > 0 Then
            MsgBox("Project Successfully Created!", , "Article Marketing Robot")
            Call LoadiWriterProjects()
            Me.Close()
        Else
            Dim xn As XmlNodeList = xmlca.SelectNodes("/result/error_message")
            Dim sError As String = xn.Item(0).InnerText
            MsgBox("Project Creation Failed - " & sError, , "Article Marketing Robot")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' A length change recomputes the cost locally with no request.
    ''' </summary>
    Private Sub cboWords_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWords.SelectedIndexChanged
        Call UpdateProjStats()
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so the estimate tracks the keyword list as it is typed.
    ''' </summary>
    Private Sub txtKeywords_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKeywords.TextChanged
        Call UpdateProjStats()
    End Sub

End Class
End Namespace
