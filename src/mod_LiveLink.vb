Imports System.Text.RegularExpressions

Namespace ArticleMarketingRobot
    Module mod_LiveLink
        ''' <summary>
        ''' One deduplicated bookmark row read from bookmarkstosites. The only shown code that fills
        ''' it sets articleID from a local that stays 0.
        ''' </summary>
        Structure struct_temp_url
            Dim title As String
            Dim url As String
            Dim siteID As Integer
            Dim articleID As Integer
        End Structure

        ''' <summary>
        ''' Result for one site. index points into sites_bka when filled by LiveLink_bka, and into
        ''' sites when filled by the Complete handler. sLinks, approvalStatus and sTitles are
        ''' parallel arrays read with the same position j.
        ''' </summary>
        Structure struct_results
            Dim index As Integer
            Dim sLinks() As String
            Dim approvalStatus() As String
            Dim sTitles() As String
            Dim html As String
            Dim bDBUpdated As Boolean
        End Structure

        ''' <summary>
        ''' Declared WithEvents so that its Complete and ThreadStart events reach the handlers at
        ''' the end of this module.
        ''' </summary>
        Private WithEvents oLiveLink As cls_LiveLink
        ''' <summary>
        ''' Every writer keeps one empty placeholder slot at the end of this array. Readers
        ''' therefore loop only to UBound(results) - 1, and the Complete handler fills the last slot
        ''' before it grows the array by one.
        ''' </summary>
        Private results() As struct_results
        ''' <summary>
        ''' Decremented once by each Complete event.
        ''' </summary>
        Private throttle As Integer
        ''' <summary>
        ''' Running text report. ThreadStart adds a line with a site's url, and Complete later
        ''' rewrites that line with the site's result count.
        ''' </summary>
        Private sReport As String
        ''' <summary>
        ''' Copied from the dialog's choice to report only the current bookmark. The Complete
        ''' handler reads it to filter titles.
        ''' </summary>
        Private bCurrent As Boolean
        ''' <summary>
        ''' Stays False until at least one Complete event has run, and UpdateFile writes nothing
        ''' before then. LiveLink_bka resets it at the start of each report.
        ''' </summary>
        Private bFirstDone As Boolean = False
        ''' <summary>
        ''' When True, the report takes links of any status; otherwise it takes only links whose
        ''' status is "Approved".
        ''' </summary>
        Private bPending As Boolean = False

        ''' <summary>
        ''' Builds a LiveLink report for the selected bookmark account from stored database rows,
        ''' not from live fetches. It maps the checked site ids in idno to sites_bka indexes, loads
        ''' the account's bookmark URLs, and pairs each URL with one checked site. It then writes
        ''' the links as HTML, CSV, plain text or RSS and opens the file or folder. Every exit path,
        ''' including a cancelled dialog, passes through Finish to restore the UI.
        ''' </summary>
        Public Sub LiveLink_bka(ByVal idno As String)

            Dim iBookmarkID As Integer
            Dim bFlag As Boolean
            Dim bOpenFile As Boolean = True

            ReDim results(0)

            Dim tempUrls() As struct_temp_url
            Dim sFeedLink As String
            Dim sTemp As String = ""

            bFlag = False

            Dim sbIndexes As New System.Text.StringBuilder
            Dim sIndexes() As String
            Dim i As Integer
            Dim sIndexString As String
            Dim iPos As Integer
            Dim iArticleID As Integer

            Dim sSQL, sFilePath, sAccount As String
            Dim sList() As String
            Dim sText As String

            Dim sPart, sFeedTitle As String
            Dim sFileName As String
            Dim j, iCount As Integer

            Dim siteIds() As String
            Dim sItems As String
            Dim iItemCount As Integer
            Dim sFeed As String

            sAccount = frmMain.lstBKaccts.Text

            ' Both guards return before any UI state is changed, so Finish does not need to run
            ' for them.
            If frmMain.lstAccts.Text = "" Then
                MsgBox("You need to create an Author Account first!", , "Create Account") : Exit Sub
            ElseIf idno = "" Then
                MsgBox("Check off a site in the list (Sel) located in Step 3 with a Status of OK", , "Error") : Exit Sub
            End If

            appData.bStopSubmitting = False
            frmMain.wbBKA.Visible = False
            frmMain.txtBKAOutput.Visible = True
            appData.bCaptchaShowing = False

            frm_LiveLink.gbFetchMethod.Enabled = False
            frm_LiveLink.rbDB.Checked = True

            frm_LiveLink.rbAll.Text = "All Bookmarks"
            frm_LiveLink.rbCurrent.Text = "Currently Select Bookmark"

            frm_LiveLink.lblLiveLink.Text = "LiveLink Report for " & sAccount

            ' The dialog is modal, so its results (bOK, bCurrent, format and limit options) are
            ' read only after it closes.
            frm_LiveLink.ShowDialog()

            If frm_LiveLink.bOK = False Then
                GoTo Finish
            End If

            bCurrent = frm_LiveLink.bCurrent

            ToggleButtons(False)
            appData.bPauseSched = True

            ' idno is expected to end with a comma, so the split leaves an empty last element. For
            ' example, "3,7," gives "3", "7" and "", and the loop below stops before that last
            ' element.
            sList = Regex.Split(idno, ",")

            ReDim siteIds(UBound(sites_bka))

            For i = 0 To UBound(sites_bka)
                siteIds(i) = sites_bka(i).idno
            Next

            bFirstDone = False
            StatusBar.Panels(1).Text = "Gathering Stored LiveLink Data - Please Wait"

            ReDim results(0)

            sIndexString = ""

            Dim iTotal As Integer

            ' Each checked id is turned into its position in sites_bka. For example, if sites_bka
            ' holds ids 5, 3 and 7 and the list is 3 and 7, the result is "1,2,". Ids not found
            ' are dropped.
            For i = 0 To UBound(sList) - 1
                iPos = Array.IndexOf(siteIds, sList(i))
                If iPos > -1 Then
                    sbIndexes.Append(iPos & ",")
                End If
                ' Application.DoEvents runs once every 1000 iterations, so the window stays
                ' responsive during long loops. iTotal serves only as this counter until it is
                ' reset before output.
                If iTotal >= 1000 Then
                    Application.DoEvents()
                    iTotal = 0
                End If

                iTotal += 1

            Next

            sIndexString = sbIndexes.ToString

            sReport = ""

            throttle = 0

            sIndexes = Split(sIndexString, ",")

            StatusBar.Panels(1).Text = "Gathering Stored LiveLink Data - Please Wait (Step 1)"

            If frm_LiveLink.rbCurrent.Checked = True Then
                If frmMain.lstBookmarks.Text = "" Then MsgBox("Select a bookmark in the list first", , "Error") : GoTo Finish
                Dim sBookmarkParts() As String
                sBookmarkParts = Split(frmMain.lstBookmarks.Text, " - ")
                ' The bookmark list text is expected to start with the numeric id followed by " -
                ' ". CInt throws if that prefix is not a number.
                iBookmarkID = CInt(sBookmarkParts(0))
                sSQL = "select bookmarktitle, url, idno, bookmarkid from bookmarkstosites where email = '" & Replace(sAccount, "'", "''") & "' and bookmarkid = " & iBookmarkID

            Else
                iBookmarkID = -1
                sSQL = "select bookmarktitle, url, idno, bookmarkid from bookmarkstosites where email = '" & Replace(sAccount, "'", "''") & "' "
            End If

            GetRecord(sSQL, "")
            iCount = 0
            ' ReDim n makes n + 1 slots, so at least one trailing slot stays empty. That slot has
            ' siteID 0 and a Nothing url.
            ReDim tempUrls(rs.RecordCount)
            ReDim sList(rs.RecordCount)

            While rs.EOF = False

                iArticleID = 0
                sText = CStr(rs.Fields("url").Value)

                If sText.Trim <> "" Then
                    ' Each URL is kept once, whichever bookmark row it came from. sList is reused
                    ' here only as the seen-set.
                    If Array.IndexOf(sList, sText) = -1 Then
                        sList(iCount) = sText
                        tempUrls(iCount).title = rs.Fields("bookmarktitle").Value
                        tempUrls(iCount).url = sText
                        tempUrls(iCount).siteID = rs.Fields("idno").Value
                        tempUrls(iCount).articleID = iArticleID
                        iCount += 1
                    End If
                End If

                rs.MoveNext()
            End While

            CloseRS()

            iCount = 0

            StatusBar.Panels(1).Text = "Gathering Stored LiveLink Data - Please Wait (Step 2)"

            ' Step 2 pairs each stored URL with the first checked site whose idno equals the row's
            ' site id. Every pairing is reported with the fixed status "Approved".
            For j = 0 To UBound(tempUrls)
                For i = 0 To UBound(sIndexes) - 1
                    If tempUrls(j).siteID = sites_bka(CInt(sIndexes(i))).idno Then
                        ReDim Preserve results(iCount)
                        results(iCount).index = CInt(sIndexes(i))
                        ReDim results(iCount).sLinks(0)
                        results(iCount).sLinks(0) = tempUrls(j).url
                        ReDim results(iCount).sTitles(0)
                        results(iCount).sTitles(0) = tempUrls(j).title
                        ReDim results(iCount).approvalStatus(0)
                        results(iCount).approvalStatus(0) = "Approved"
                        iCount += 1
                        ' Exit For stops the search after the first match, so a URL produces at
                        ' most one result entry.
                        Exit For
                    End If
                Next

                If iTotal >= 1000 Then
                    Application.DoEvents()
                    iTotal = 0
                End If

                iTotal += 1
            Next

            ' Adds the trailing placeholder slot that the output loop and UpdateFile skip. With no
            ' matches, results keeps just that one empty slot.
            ReDim Preserve results(iCount)

            StatusBar.Panels(1).Text = "Gathering Stored LiveLink Data - Please Wait (Step 3)"

            frmMain.tbReport.Text = sReport

            StatusBar.progressBar.Value = 0
            Application.DoEvents()
            ' UBound(results) equals the number of real entries because of the placeholder slot.
            StatusBar.progressBar.Maximum = UBound(results)

            iTotal = 0

            sText = ""

            ' An unlimited RSS feed goes to a single file in MyDocs named after the account. The
            ' regex strips characters such as ?, :, *, quotes, <, > and | from the name.
            If frm_LiveLink.rbRSS.Checked = True Then
                If frm_LiveLink.cboMax.Text = "Unlimited" Then
                    sFileName = "RSSXML LiveLinks Report for " & sAccount & ".xml"
                    sFilePath = appData.MyDocs & Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                End If
            End If
            sFeedLink = frm_LiveLink.txtURL.Text

            If frm_LiveLink.rbHTML.Checked = True Then
                sText = "<h1>LiveLink Report for " & sAccount & "</H1><br>"
            ElseIf frm_LiveLink.rbCSV.Checked = True Then
                sText = "LiveLink Report for " & sAccount & vbCrLf & vbCrLf
            Else
                'RSS
                sFeedTitle = frm_LiveLink.txtTitle.Text
                sPart = frm_LiveLink.txtFeedDesc.Text
                sFileName = sFeedLink
                ' sPart holds the RSS channel header up to lastBuildDate. Both dates use the "R"
                ' (RFC1123) format, and the header is reused as the prefix of every feed file
                ' written below.
                sPart = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<rss version=""2.0"" xmlns:content=""http://purl.org/rss/1.0/modules/content/"" xmlns:wfw=""http://wellformedweb.org/CommentAPI/"">" & vbCrLf & "<channel>" & vbCrLf
                sPart &= "<title>" & frm_LiveLink.txtTitle.Text & "</title>" & vbCrLf & "<link>" & sFeedLink & "</link>" & vbCrLf & "<ttl>60</ttl>" & vbCrLf & "<pubDate>" & Format(Now, "R") & "</pubDate>" & vbCrLf & "<language>en-us</language>" & vbCrLf & "<description><![CDATA[" & frm_LiveLink.txtFeedDesc.Text & " ]]></description>" & vbCrLf & "<lastBuildDate>" & Format(Now, "R") & "</lastBuildDate>" & vbCrLf
            End If

            ' sList becomes a seen-set sized to the number of entries, so a link shared by several
            ' sites is output only once. The guard below stops writes past its end, while iCount
            ' keeps counting.
            ReDim sList(UBound(results))
            iCount = 0
            For i = 0 To UBound(results) - 1
                For j = 0 To UBound(results(i).sLinks)
                    ' And binds tighter than Or, so this reads as bPending Or (Not bPending And
                    ' approved). In effect, a link passes when bPending is set or its status is
                    ' "Approved".
                    If bPending Or Not bPending And results(i).approvalStatus(j) = "Approved" Then
                        If results(i).sLinks(j) <> "" Then
                            If Array.IndexOf(sList, results(i).sLinks(j)) = -1 Then
                                If iCount <= UBound(sList) Then
                                    sList(iCount) = results(i).sLinks(j)
                                End If
                                iCount += 1
                                If frm_LiveLink.rbHTML.Checked = True Then
                                    sText &= "<p>" & sites_bka(results(i).index).url & ", PR: " & sites_bka(results(i).index).pr & ", " & results(i).sTitles(j) & ", " & results(i).approvalStatus(j) & ", <a href=" & results(i).sLinks(j) & " target=blank>" & results(i).sLinks(j) & "</a></p>"

                                ElseIf frm_LiveLink.rbPlainText.Checked = True Then

                                    sText &= results(i).sLinks(j) & vbCrLf

                                ElseIf frm_LiveLink.rbCSV.Checked = True Then
                                    ' Every field is quoted, and quotes inside the title and link
                                    ' are doubled. "PR: " is written as its own column ahead of
                                    ' the PR value.
                                    sText &= """" & sites_bka(results(i).index).url & """,""PR: ""," & """" & sites_bka(results(i).index).pr & """" & ",""" & Replace(results(i).sTitles(j), """", """""") & """" & ",""" & results(i).approvalStatus(j) & """" & ",""" & Replace(results(i).sLinks(j), """", """""") & """" & vbCrLf
                                Else
                                    'RSS

                                    If InStr(results(i).sLinks(j), "http://") > 0 Or InStr(results(i).sLinks(j), "https://") > 0 Then
                                        Dim sLink As String
                                        sLink = results(i).sLinks(j)

                                        ' Only & is escaped in the link, while the title goes
                                        ' through SecurityElement.Escape. The description is
                                        ' produced by SpinIt2 separately for each item.
                                        sLink = Replace(sLink, "&", "&amp;")

                                        sItems &= "<item>" & vbCrLf & "<title>" & System.Security.SecurityElement.Escape(results(i).sTitles(j)) & "</title>" & vbCrLf & "<link>" & sLink & "</link>" & vbCrLf & "<guid>" & sLink & "</guid>" & vbCrLf & "<pubDate>" & Format(Now, "R") & "</pubDate>" & vbCrLf & "<description><![CDATA[" & SpinIt2(frm_LiveLink.txtArtDesc.Text, "RSS Article Description", False) & "]]></description>" & vbCrLf & "</item>"
                                        iItemCount += 1

                                        ' With a numeric limit, items are flushed in chunks to
                                        ' randomly named files in a per-account folder. For
                                        ' example, a limit of 50 with 120 items writes chunk files
                                        ' at items 50 and 100, and the remaining 20 are written
                                        ' after the loop.
                                        If frm_LiveLink.cboMax.Text <> "Unlimited" Then
                                            If FolderExists(appData.MyDocs & "RSSXML LiveLinks for " & sAccount) = False Then
                                                MkDir(appData.MyDocs & "RSSXML LiveLinks for " & sAccount)
                                            End If

                                            If iItemCount = CDbl(frm_LiveLink.cboMax.Text) Then
                                                ' Once a chunk has been written, the final step
                                                ' opens the folder instead of a single file.
                                                bOpenFile = False
                                                iItemCount = 0
                                                sFileName = RandomString(15) & ".xml"
                                                sFilePath = appData.MyDocs & "RSSXML LiveLinks for " & sAccount & "\" & Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                                                sFeed = sPart & sItems & "</channel>" & vbCrLf & "</rss>"

                                                sItems = ""

                                                sFilePath = appData.MyDocs & "RSSXML LiveLinks for " & sAccount & "\" & Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                                                WriteToFile(sFilePath, sFeed, False, "UTF-16", True)
                                            End If
                                        End If
                                    End If

                                End If

                                ' Counts every new unique link, whatever the format, and this
                                ' count is the total shown in the report and the status bar.
                                iTotal += 1
                            End If

                        End If

                    End If

                Next
            Next

            ' The unlimited feed is written once, to the path built before the loop.
            If frm_LiveLink.cboMax.Text = "Unlimited" Then
                If frm_LiveLink.rbRSS.Checked = True Then
                    Dim sFinalFeed As String

                    sFinalFeed = ""
                    sFinalFeed = sPart & sItems & "</channel>" & vbCrLf & "</rss>"
                    WriteToFile(sFilePath, sFinalFeed, False, "UTF-16", True)
                End If
            ElseIf frm_LiveLink.rbRSS.Checked = True Then
                ' Writes whatever items remain after the last full chunk as one more random file.
                ' When the item count is an exact multiple of the limit, this file holds a channel
                ' with no items.
                If FolderExists(appData.MyDocs & "RSSXML LiveLinks for " & sAccount) = False Then
                    MkDir(appData.MyDocs & "RSSXML LiveLinks for " & sAccount)
                End If

                bOpenFile = False
                iItemCount = 0
                sFileName = RandomString(15) & ".xml"
                sFilePath = appData.MyDocs & "RSSXML LiveLinks for " & sAccount & "\" & Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                sFeed = sPart & sItems & "</channel>" & vbCrLf & "</rss>"

                sItems = ""

                sFilePath = appData.MyDocs & "RSSXML LiveLinks for " & sAccount & "\" & Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                WriteToFile(sFilePath, sFeed, False, "UTF-16", True)
            End If

            ' sPart is reused as the extension marker that decides how the report is saved.
            sPart = ".xml"

            If frm_LiveLink.rbHTML.Checked = True Then
                sText &= "<br><br><p>Total Found Articles: " & iTotal & "</p>"
                sFileName = "LiveLinks Report for " & sAccount & ".html"

                sPart = ".html"
            ElseIf frm_LiveLink.rbCSV.Checked = True Then

                sText &= vbCrLf & "Total Found Articles: " & iTotal
                sFileName = "LiveLinks Report for " & sAccount & ".csv"
                sPart = ".csv"
            ElseIf frm_LiveLink.rbPlainText.Checked = True Then

                sFileName = "LiveLinks Report for " & sAccount & ".txt"
                sPart = ".txt"
            End If

            ' CSV and text go through a save dialog chosen by the user, while HTML is written
            ' directly to MyDocs. RSS was already written above.
            If frm_LiveLink.rbRSS.Checked = False Then
                If sPart = ".csv" Or sPart = ".txt" Then
                    frmMain.TopMost = False

                    sFilePath = SaveFile(sText, sPart)
                    ' SaveFile returns the string "false" when nothing was saved, and Nothing here
                    ' skips opening a file.
                    If sFilePath = "false" Then sFilePath = Nothing
                Else
                    sFileName = Regex.Replace(sFileName, "[?:\/*""<>|]", "")
                    sFilePath = WriteToFile(appData.MyDocs & sFileName, sText, False, "UTF-16", True)
                End If
            End If

            ' Opens the report with its associated program, or the chunk folder when bOpenFile was
            ' cleared. Failures are shown together with the path.
            If sFilePath Is Nothing = False Then
                Try
                    If bOpenFile = True Then

                        Process.Start(sFilePath)
                    Else

                        Process.Start(appData.MyDocs & "RSSXML LiveLinks for " & sAccount)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & sFilePath)
                End Try
            End If

' Shared exit that re-enables the dialog's fetch options and the main buttons and resumes the
' scheduler. iTotal is still 0 when the dialog was cancelled.
Finish:
            frm_LiveLink.gbFetchMethod.Enabled = True
            frm_LiveLink.rbDB.Checked = False
            ToggleButtons(True)
            appData.bPauseSched = False

            ' Resets results to a single empty slot so nothing from this run remains for later
            ' readers.
            ReDim results(0)

            StatusBar.Panels(1).Text = "LiveLink Process Complete - " & iTotal & " Total Links Found"

        End Sub

        ''' <summary>
        ''' Applies the changes queued in livelink.txt to articlestosites, then calls dbData.DoDB
        ''' and deletes the file. The file's first record is the email, and each later record is
        ''' site id, title and url joined by "[amr]", with "[amrlf]" between records. This is the
        ''' format UpdateFile writes.
        ''' </summary>
        Public Sub UpdateDBLiveLink()
            Dim i As Integer
            Dim sParts() As String
            Dim sSQL As String

            Dim sPath As String = appData.runPath & "livelink.txt"

            Dim sUrl As String

            Dim iCount As Integer

            Dim sTitle As String
            Dim iSiteID As Integer

            Dim sError As String = ""

            Dim sContents As String
            sContents = GetFileContents(sPath, sError)
            ' An empty or unreadable file exits early, so the file is not deleted in that case.
            If sContents = "" Then Exit Sub
            Dim sLines() As String
            sLines = Split(sContents, "[amrlf]")

            Dim sEmail As String

            sEmail = sLines(0)

            Dim bDone As Boolean

            bDone = False

            iCount = 0

            StatusBar.progressBar.Maximum = UBound(sLines)

            Dim dbData As New cls_dbData

            ' Starts at 1 because record 0 is the email.
            For i = 1 To UBound(sLines)

                StatusBar.Panels(1).Text = "Updating Database - " & i & "/" & UBound(sLines) & " - Please Wait"

                sParts = Split(sLines(i), "[amr]")

                ' The "[amrlf]" written after the last record leaves an empty final element, which
                ' this check skips.
                If sLines(i) <> "" Then

                    iSiteID = CInt(sParts(0).Trim)
                    sTitle = sParts(1).Trim
                    sUrl = sParts(2).Trim

                    ' Title and url are inserted without further quoting because UpdateFile has
                    ' already doubled their single quotes. Only the email is escaped here.
                    sSQL = "update articlestosites set url = '" & sUrl & "' where email = '" & Replace(sEmail, "'", "''") & "' and idno = " & iSiteID & " and articleTitle = '" & sTitle & "'"
                    runSQL(sSQL, "")

                    StatusBar.progressBar.Maximum = UBound(sLines)
                    StatusBar.progressBar.Value = i

                    iCount += 1
                    ' After every 5 updates, the UI is pumped and the loop sleeps for
                    ' appData.iLoopWait milliseconds.
                    If iCount >= 5 Then
                        Application.DoEvents()
                        Threading.Thread.Sleep(appData.iLoopWait)

                        iCount = 0
                    End If

                End If

            Next

            dbData.DoDB(False, True)

            dbData = Nothing

            StatusBar.progressBar.Value = 0

            ' The file is deleted only after all updates and DoDB have run.
            KillFile(appData.runPath & "livelink.txt")

        End Sub

        ''' <summary>
        ''' Appends result entries not yet flagged to livelink.txt in the format UpdateDBLiveLink
        ''' reads, creating the file with an email header first if needed. Site ids come from sites,
        ''' not sites_bka.
        ''' </summary>
        Private Sub UpdateFile(ByVal sEmail As String)
            ' Nothing is written until at least one Complete event has filled results.
            If bFirstDone = False Then Exit Sub
            Dim sLine As String
            Dim j As Integer

            If FileExists(appData.runPath & "livelink.txt") = False Then
                WriteToFile(appData.runPath & "livelink.txt", sEmail & "[amrlf]", False, "UTF-16", True)
            End If

            Dim i As Integer

            For i = 0 To UBound(results) - 1
                ' The flag is set before writing, so each entry is queued at most once across
                ' repeated calls.
                If results(i).bDBUpdated = False Then
                    results(i).bDBUpdated = True
                    For j = 0 To UBound(results(i).sLinks)
                        If results(i).sLinks(j) <> "" Then
                            ' Single quotes are doubled here so that UpdateDBLiveLink can put the
                            ' values straight into SQL literals. The trailing empty slot that
                            ' Complete leaves in sLinks equals "" and is skipped.
                            sLine = sites(results(i).index).idno & "[amr]" & Replace(results(i).sTitles(j), "'", "''") & "[amr]" & Replace(results(i).sLinks(j), "'", "''") & "[amrlf]"
                            WriteToFile(appData.runPath & "livelink.txt", sLine, True, "UTF-16", True)
                        End If
                    Next

                End If
            Next

        End Sub

        ''' <summary>
        ''' Handles one site's fetched links. artTitle and rowid are "{~}"-joined lists paired by
        ''' position, the form built by GetArticleTitle and GetAllArticleTitles. The handler filters
        ''' and deduplicates the links, stores them in the results placeholder slot, and updates
        ''' that site's report line.
        ''' </summary>
        Private Sub oLiveLink_Complete(ByVal index As Integer, ByVal sLinks() As String, ByVal approvalStatus() As String, ByVal sTitles() As String, ByVal artTitle As String, ByVal rowid As String) Handles oLiveLink.Complete
            ' The lock is on oLiveLink, so the handler bodies run one at a time while they share
            ' results, sReport, throttle and bFirstDone.
            SyncLock oLiveLink

                Dim sRowIDs() As String
                Dim iPending, iApproved As Integer
                Dim sStatuses() As String
                Dim sResult As String

                Dim sLinksFound As String()
                Dim iRowIDs() As Integer

                Dim sTitlesFound() As String
                Dim sTitle As String
                Dim sArtTitles() As String

                Dim i, j, iLinkCount As Integer
                Dim sSeen As String
                Dim k As Integer

                sArtTitles = Split(artTitle, "{~}")
                sRowIDs = Split(rowid, "{~}")

                Try

                    ' A title that has an Approved entry has its Pending duplicates cleared, so
                    ' such an article is reported only as Approved.
                    For i = 0 To UBound(sLinks)
                        If approvalStatus(i) = "Approved" Then
                            sTitle = sTitles(i)

                            For j = 0 To UBound(sLinks)

                                If i <> j Then
                                    If sTitle = sTitles(j) And approvalStatus(j) = "Pending" Then
                                        sTitles(j) = Nothing
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' In current-bookmark mode, only titles equal to the first article title are
                    ' kept. A first title of "-1" turns this filter off.
                    If bCurrent And sArtTitles(0) <> "-1" Then

                        For i = 0 To UBound(sLinks)
                            If sTitles(i) <> sArtTitles(0) Then
                                sTitles(i) = Nothing
                            End If
                        Next

                    End If

                    ' These arrays always keep one empty trailing slot, so their UBound equals the
                    ' number of matches found.
                    ReDim sTitlesFound(0)
                    ReDim sStatuses(0)
                    ReDim sLinksFound(0)
                    ReDim iRowIDs(0)

                    sSeen = ""

                    j = 0
                    For i = 0 To UBound(sLinks)
                        If Not sTitles(i) Is Nothing Then

                            For k = 0 To UBound(sArtTitles)
                                ' A blank article title, such as the one after the trailing "{~}",
                                ' is replaced with a fixed placeholder and row id -10000, so a
                                ' blank fetched title cannot match it.
                                If Trim(sArtTitles(k)) = "" Then
                                    sArtTitles(k) = "asdfasdffxxxasfasdx!"
                                    sRowIDs(k) = "-10000"

                                End If
                                If LCase(sTitles(i)).Trim = LCase(sArtTitles(k)).Trim Then
                                    ' sSeen holds each stored link wrapped in "|" characters, so
                                    ' the same link is recorded only once even when several
                                    ' article titles match.
                                    If InStr(sSeen, "|" & sLinks(i) & "|") = 0 Then

                                        sTitlesFound(j) = sTitles(i).Trim
                                        sStatuses(j) = approvalStatus(i).Trim
                                        sLinksFound(j) = sLinks(i).Trim
                                        ' A row id that is not numeric becomes -1.
                                        Try
                                            iRowIDs(j) = CInt(sRowIDs(k))
                                        Catch
                                            iRowIDs(j) = -1

                                        End Try

                                        sSeen &= "|" & sLinks(i) & "|"
                                        j += 1
                                        ReDim Preserve sTitlesFound(j)
                                        ReDim Preserve sStatuses(j)
                                        ReDim Preserve sLinksFound(j)
                                        ReDim Preserve iRowIDs(j)

                                    End If
                                End If

                            Next

                        End If

                    Next

                    ' Fills the placeholder slot. The ReDim below then adds a new empty slot,
                    ' which keeps the invariant that results ends with an empty slot.
                    results(UBound(results)).index = index
                    results(UBound(results)).sLinks = sLinksFound

                    results(UBound(results)).approvalStatus = sStatuses
                    results(UBound(results)).sTitles = sTitlesFound

                    ' Loops to UBound - 1 to skip the empty trailing slot. Every status other than
                    ' "Approved" is counted as pending.
                    For i = 0 To UBound(sStatuses) - 1
                        If sStatuses(i) = "Approved" Then
                            iApproved += 1
                        Else
                            iPending += 1
                        End If

                    Next

                    iLinkCount = UBound(sLinksFound)

                    sResult = CStr(iApproved) & " Approved Article(s) Found"

                    ReDim Preserve results(UBound(results) + 1)

                Catch ex As Exception
                    ' On any exception, the array is not extended and the site is reported with 0
                    ' approved.
                    sResult = "0 Approved Article(s) Found"

                End Try

                ' For example, "site-url" becomes "site-url - completed - 3 Approved Article(s)
                ' Found". Every occurrence of the url text in the report is replaced.
                If index <= UBound(sites) Then
                    sReport = Replace(sReport, sites(index).url, sites(index).url & " - completed - " & sResult)
                End If

                throttle -= 1

                bFirstDone = True

            End SyncLock
        End Sub

        ''' <summary>
        ''' Puts the site's url on a new first line of the report. The Complete handler later finds
        ''' that text and appends the site's result.
        ''' </summary>
        Private Sub oLiveLink_ThreadStart(ByVal index As Integer) Handles oLiveLink.ThreadStart
            sReport = sites(index).url & vbCrLf & sReport

        End Sub

        ''' <summary>
        ''' Looks up the article chosen in sArt, whose text must start with a numeric id before " -
        ''' ". Each record in articletitles is split on "[amr]", with field 2 the row id, field 3
        ''' the title and field 4 the article id. The function returns "title{~}" and sets
        ''' oLiveLink.rowID to "rowid{~}"; otherwise it returns "notfound" with rowID -1. When
        ''' several records match, the last one wins.
        ''' </summary>
        Private Function GetArticleTitle(ByVal sEmail As String, ByVal idno As String, ByVal sArt As String, ByVal articletitles() As String) As String
            Dim ashow As String = "notfound"

            Dim sParts() As String

            Dim sFields() As String

            Dim iArticleID As Integer

            sParts = Split(sArt, " - ")
            iArticleID = CInt(sParts(0))

            ashow = "notfound"
            oLiveLink.rowID = -1
            For i As Integer = 0 To UBound(articletitles)
                ' The substring test accepts any record in which idno appears between two "[amr]"
                ' markers.
                If InStr(articletitles(i), "[amr]" & idno & "[amr]") > 0 Then
                    sFields = Split(articletitles(i), "[amr]")

                    ' Field 4 is compared as a number with the parsed article id.
                    If sFields(4) = iArticleID Then
                        ashow = sFields(3) & "{~}"
                        oLiveLink.rowID = sFields(2) & "{~}"
                    End If
                End If
            Next

            Return ashow

        End Function

        ''' <summary>
        ''' Collects every title and row id in the records that contain idno, each followed by
        ''' "{~}". The result has the same paired layout that the Complete handler splits, with an
        ''' empty last element. The row ids go to oLiveLink.rowID.
        ''' </summary>
        Private Function GetAllArticleTitles(ByVal sEmail As String, ByVal idno As String, ByVal articletitles() As String) As String
            Dim ashow As String
            Dim sAllrows As String = ""
            Dim sFields() As String

            Dim sTitle As String

            ashow = ""

            For i As Integer = 0 To UBound(articletitles)
                If InStr(articletitles(i), "[amr]" & idno & "[amr]") > 0 Then
                    sFields = Split(articletitles(i), "[amr]")
                    sTitle = sFields(3)
                    ashow &= sTitle.Trim() & "{~}"
                    sAllrows &= sFields(2) & "{~}"

                End If

            Next

            ' With no matching record, both rowID and the returned string are empty.
            oLiveLink.rowID = sAllrows

            Return ashow

        End Function

    End Module
End Namespace
