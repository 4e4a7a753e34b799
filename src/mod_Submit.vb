Imports System.Threading.Thread
Imports Microsoft.Win32.SafeHandles
Namespace ArticleMarketingRobot
''' <summary>
''' Queues article or bookmark submission jobs for the sites ticked in a grid, then folds the result
''' files back into the database and keeps a text progress report. doPreSubmit turns the ticked rows
''' into a comma list of site ids and shows the pre-submit dialog. It then either hands off to the
''' scheduler or writes one ArticleQueue row and shortens the queue timer. SubmitUpdateDB claims
''' each result file by renaming it to ".locked" and splits it into records and fields. It writes
''' batched row updates through cls_dbData, guarded by appData.bDBUpdateInProgress so runs do not
''' overlap. The ThreadStart and completion handlers share sReport, the counters and throttle, and
''' change them only under one SyncLock.
''' </summary>
Module mod_Submit

    ''' <summary>
    ''' Pairs a site id number with a confirmation flag and a pen name.
    ''' </summary>
    Public Structure struct_confirmed
        Dim idno As Integer
        Dim confirmed As Boolean
        Dim PenName As String
    End Structure

    ''' <summary>
    ''' ThreadStart handles the ThreadStart events of both objects; it and the completion handlers
    ''' share oReportLock as their SyncLock target.
    ''' </summary>
    Private WithEvents oSubmit_AMR As cls_Submit
    Private WithEvents oSubmit_Bookmark As cls_Submit_Bookmark
    Private ReadOnly oReportLock As New Object

    ''' <summary>
    ''' One parsed submission result; the update routines fill it from a result-file record, using
    ''' only the fields that record layout carries.
    ''' </summary>
    Public Structure struct_results
        Dim index As Integer
        Dim bSuccess As Boolean
        Dim tmpSubID As Integer
        Dim useSubID As Integer
        Dim artURL As String
        Dim html As String
        Dim bDBUpdated As Boolean
        Dim title As String
        Dim penid As String
        Dim cats() As cat_struct
        Dim quickresult As String
        Dim penname As String
        Dim username As String
        Dim sProduct As String
    End Structure
    Public postcatResults() As struct_results
    Private Declare Function TerminateThread Lib "kernel32" (ByVal hThread As Long, ByVal lExitCode As Long) As Long
    Private Declare Function OpenThread Lib "kernel32" (ByVal dwDesiredAccess As Long, ByVal bInheritHandle As Boolean, ByVal dwThreadID As Long) As Long

    ''' <summary>
    ''' Element 0 is the leading part of the per-site results file name written by both completion
    ''' handlers.
    ''' </summary>
    Private data() As String
    ''' <summary>
    ''' Decremented by one in each completion handler, inside its lock.
    ''' </summary>
    Private throttle As Integer
    ''' <summary>
    ''' Running progress report with the newest line first: ThreadStart prepends a line ending in
    ''' "idno: url", and a completion handler later rewrites that line with its outcome.
    ''' </summary>
    Private sReport As String
    ''' <summary>
    ''' Accumulates one "idno=SY;" or "idno=SN;" entry per parsed result record, e.g.
    ''' "12=SY;40=SN;".
    ''' </summary>
    Public sJudge As String
    Private bFirstDone As Boolean
    ''' <summary>
    ''' Set from each article result record; the completion handlers also use it in the results file
    ''' name, so that name reflects the last article record parsed.
    ''' </summary>
    Private artid As Integer
    ''' <summary>
    ''' Success and failure tallies, incremented only in the completion handlers.
    ''' </summary>
    Private countY, countN As Integer
    Private schedStmp As String
    ''' <summary>
    ''' Decremented for each failed submission reported by a completion handler.
    ''' </summary>
    Private submitCount As Integer
    ''' <summary>
    ''' Keeps rising across calls; each article result record takes the next value for its rowid
    ''' column.
    ''' </summary>
    Public rowid As Integer
    Private bBreakSched As Boolean

    ''' <summary>
    ''' Only "amr" and "bka" in sProduct select a grid, account list and queue location. When bSched
    ''' is set, the caller's idno list is used as given and no dialog is shown.
    ''' </summary>
    Public Function doPreSubmit(ByVal sProduct As String, ByVal bSched As Boolean, ByVal id As String, ByVal email As String, ByVal iArticleMethod As Integer, ByVal artLoc As String, Optional ByVal iLimit As Integer = 99999999, Optional ByVal idno As String = "")
        Dim g As DataGridView
        Dim artLoc_mr As String
        Dim sAccounts As String


        Select Case sProduct
            Case Is = "amr"
                g = frmMain.gridSites
                artLoc_mr = "amr_submit"
                sAccounts = frmMain.lstAccts.Text
                frmPreSubmit.Text = "Article Pre-Submit"
            Case "bka"
                g = frmMain.grid_bka_sites
                artLoc_mr = "bka_submit"
                sAccounts = frmMain.lstBKaccts.Text
                frmPreSubmit.Text = "Bookmark Pre-Submit"
        End Select


        Dim i, ctr As Integer
        Dim result As New System.Text.StringBuilder
        i = 0
        ctr = 0
        ' Interactive path: collect ticked sites. With artLoc "resubmit" nothing is collected, so
        ' idno ends up empty and only the "No Sites Selected" message results.
        If Not bSched Then
            If artLoc = "resubmit" Then
            Else
                appData.bStopSubmitting = False
                For Each row As DataGridViewRow In g.Rows
                    ' Column 0 is the tick box, and its value can arrive as 1 or True. Column 1
                    ' holds the site id, appended with a trailing comma, e.g. "12,45,".
                    If row.Cells(0).Value = 1 Or row.Cells(0).Value = True Then
                        i = i + 1
                        result.Append(row.Cells(1).Value & ",")
                    End If
                    ctr = ctr + 1
                    ' Yields to the message loop every 1000 rows so a large site grid does not
                    ' freeze the window.
                    If ctr >= 1000 Then
                        ctr = 0
                        Application.DoEvents()
                    End If
                Next
            End If
            ' Replaces whatever idno was passed in, so on this path only the ticked sites count.
            idno = result.ToString


        End If
        result = Nothing
        If idno = "" Then
            StatusBar.Panels(1).Text = "No Sites Selected"
        Else
            If Not bSched Then

                If artLoc = "resubmit" Then
                Else
                    frmPreSubmit.sIDnos = idno
                    frmPreSubmit.sEmail = sAccounts
                    Dim tnTemp As TreeNode
                    Dim idArr() As String
                    tnTemp = frmMain.lstArticles.SelectedNode
                    ' UBound greater than 1 needs three or more ids. For "5,9" UBound is 1, so the
                    ' dialog shows the selected item's text rather than "Multiple...".
                    idArr = Split(id, ",")
                    Select Case sProduct
                        Case "amr"
                            If UBound(idArr) > 1 Then
                                frmPreSubmit.sArticle = "Multiple Articles"
                            Else
                                frmPreSubmit.sArticle = tnTemp.Text
                            End If
                        Case "bka"
                            If UBound(idArr) > 1 Then
                                frmPreSubmit.sArticle = "Multiple Bookmarks"
                            Else
                                frmPreSubmit.sArticle = frmMain.lstBookmarks.Text
                            End If

                    End Select

                    frmPreSubmit.sArtIDnos = id
                    frmMain.TopMost = False
                    frmPreSubmit.DoFormLoad()
                    ' ShowDialog blocks until the dialog closes; its bSched and bCancel flags then
                    ' decide whether anything is queued here.
                    frmPreSubmit.ShowDialog()
                    ' Scheduling chosen: set the scheduler flags and timer and return without
                    ' writing a queue row.
                    If frmPreSubmit.bSched = True Then
                        bSched = True
                        iLimit = frmPreSubmit.iLimit
                        appData.bSchedRunningNow = True
                        appData.sheduleTimer = 3
                        Exit Function

                    Else
                        If frmPreSubmit.bCancel Then
                            Exit Function
                        End If
                    End If
                End If
            End If

            ' Writes the job as a new ArticleQueue row: NewStruct names the table, each AddParam
            ' supplies a column value, and DoDB performs the write.
            Dim o As New cls_dbData
            o.NewStruct("select * from ArticleQueue", "")
            o.AddParam("bSched", bSched)
            o.AddParam("id", id)
            o.AddParam("email", email)
            o.AddParam("iArticleMethod", iArticleMethod)
            o.AddParam("artLoc", artLoc_mr)
            o.AddParam("iLimit", iLimit)
            o.AddParam("idno", idno)
            o.sProduct = sProduct
            o.DoDB(False, True)
            o = Nothing
            ' Sets the override flag and drops the queue timer to one second so the new row is
            ' picked up promptly.
            appData.bOverRideQueueIP = True
            frmMain.ArticleQueueTimer.Interval = CInt("1000")
            Exit Function


        End If

    End Function



    ''' <summary>
    ''' Processes the article-specific result file, then the general one, then the bookmark file.
    ''' Each routine clears the in-progress flag when it finishes, so these sequential calls on one
    ''' thread each get to run.
    ''' </summary>
    Public Function SubmitUpdateDB(ByVal bShowStatus As Boolean)
        SubmitUpdateDB_AMR(bShowStatus, appData.runPath & "data\data.submit.amr." & appData.sDBID & ".txt")
        SubmitUpdateDB_AMR(bShowStatus, appData.runPath & "data\data.submit." & appData.sDBID & ".txt")
        SubmitUpdateDB_BKA(bShowStatus)

    End Function
    ''' <summary>
    ''' Bookmark counterpart of SubmitUpdateDB_AMR, writing to bookmarkstosites and
    ''' bookmarkaccountstosites.
    ''' </summary>
    Private Function SubmitUpdateDB_BKA(ByVal bShowStatus As Boolean)
        Dim sFile As String
        sFile = appData.runPath & "data\data.submit.bka." & appData.sDBID & ".txt"
        If appData.bDBUpdateInProgress Then
            Exit Function
        End If
        ' The site lookup below needs the bookmark site list, so nothing is read until it is
        ' loaded.
        If sites_bka Is Nothing Then
            Exit Function
        End If
        Dim oDB As cls_dbData
        oDB = New cls_dbData
        Dim sAuthorPage As String
        sAuthorPage = ""

        ' Number of queued statements after which the batch is flushed; hosted installs flush
        ' after 50 instead of 1000.
        Dim deleteSize As Integer
        deleteSize = 1000
        If appData.bHosted Then
            deleteSize = 50
        End If
        Dim iDBCount As Integer
        ' A ".locked" copy means an earlier run claimed a file and has not deleted it yet, so this
        ' call leaves everything alone.
        If FileExists(sFile & ".locked") Then
            appData.bDBUpdateInProgress = False
        Else
            If FileExists(sFile) Then
                appData.bDBUpdateInProgress = True
                Dim resultsData As String
                Try
                    ' Reading first and then renaming claims the file, so the same results are not
                    ' read twice. If either step throws, the flag is cleared and the file stays
                    ' for a later call.
                    resultsData = modFunctions.GetFileContents(sFile, "")
                    Rename(sFile, sFile & ".locked")
                Catch ex As Exception
                    appData.bDBUpdateInProgress = False
                    Exit Function
                End Try
                oDB = New cls_dbData
                Dim aData() As String
                ' Records are separated by "[amrlf]" and fields by "[amr]". The loop stops before
                ' the last element, which is whatever follows the final separator.
                aData = Split(resultsData, "[amrlf]")
                Dim sitecount As Integer
                Dim siteData() As String
                Dim siteIndex As Integer
                Dim iCount As Integer = 0
                Dim email As String
                Dim articleID As Object
                Dim sQuickResult As String
                Dim o_result As New struct_results

                ' Field layout: 0 email, 1 bookmark id, 2 site idno, 3 success flag, 4 URL, 5
                ' title, 6 quick result. A record whose field 1 is blank is skipped.
                For i As Integer = 0 To UBound(aData) - 1
                    o_result = New struct_results
                    If bShowStatus Then
                        ' With bShowStatus, the status bar is refreshed and the UI pumped once
                        ' every 20 records.
                        If iCount = 20 Then
                            StatusBar.Panels(1).Text = "Preparing Database Update (" & i & " of " & UBound(aData) - 1 & ")"
                            Application.DoEvents()
                            iCount = 0
                        End If
                        iCount = iCount + 1
                    End If

                    siteData = Split(aData(i), "[amr]")
                    ' A record missing fields, or whose success field is no boolean, is skipped.
                    If UBound(siteData) < 6 Then Continue For
                    Try : o_result.bSuccess = siteData(3) : Catch : Continue For : End Try
                    If Not siteData(1).Trim = "" Then
                        email = siteData(0)
                        articleID = siteData(1)
                        sitecount = siteData(2)
                        o_result.bSuccess = siteData(3)
                        o_result.artURL = siteData(4)
                        o_result.title = siteData(5)
                        o_result.quickresult = siteData(6)
                        o_result.sProduct = "bka"

                        ' Targets the row for this email, site and bookmark, with single quotes in
                        ' the email doubled for the SQL text. The AddParam calls that follow
                        ' supply its column values.
                        oDB.NewStruct("select * from bookmarkstosites where email = '" & Replace(email, "'", "''") & "' and idno = " & sitecount & " and bookmarkid = " & CLng(articleID), "")
                        iDBCount = iDBCount + 1

                        oDB.AddParam("comment", "badgers?")
                        oDB.AddParam("approved", "0")

                        oDB.AddParam("email", email)
                        oDB.AddParam("bookmarkid", articleID)
                        ' On success the stored quick result is always "Submitted"; on failure it
                        ' is the text from the result file, and the title is blanked.
                        If o_result.bSuccess Then
                            oDB.AddParam("BookmarkTitle", o_result.title)
                            oDB.AddParam("quickresult", "Submitted")
                            sQuickResult = "Submitted"
                        Else
                            oDB.AddParam("bookmarktitle", "")
                            sQuickResult = o_result.quickresult
                            oDB.AddParam("quickresult", sQuickResult)
                        End If

                        oDB.AddParam("idno", sitecount)

                        Select Case o_result.bSuccess
                            Case True
                                oDB.AddParam("success", 1)
                            Case False
                                oDB.AddParam("success", 0)
                        End Select

                        oDB.AddParam("URL", o_result.artURL)
                        If Not o_result.bSuccess Then
                            sJudge &= sitecount & "=SN;"
                        Else
                            sJudge &= sitecount & "=SY;"
                        End If

                        ' A second statement for the account-per-site row. Each record therefore
                        ' adds 2 to iDBCount.
                        oDB.NewStruct("select email, idno,  authorpage from bookmarkaccountstosites where email = '" & Replace(email, "'", "''") & "' and idno = " & sitecount, "")
                        iDBCount = iDBCount + 1
                        Dim bChanged As Boolean
                        bChanged = False
                        ' Linear search of sites_bka for the record's site idno. Because
                        ' sAuthorPage stays "", authorpage is written empty either way.
                        For i2 As Integer = 0 To UBound(sites_bka)
                            If sites_bka(i2).idno = sitecount Then
                                siteIndex = i2
                                bChanged = True
                                Exit For
                            End If
                        Next


                        If bChanged Then

                            oDB.AddParam("authorpage", sAuthorPage)
                        Else
                            oDB.AddParam("authorpage", "")
                        End If
                        oDB.AddParam("email", email)
                        oDB.AddParam("idno", sitecount)

                        ' With 2 statements per record, a 1000 limit flushes every 500 records and
                        ' the hosted limit of 50 every 25; a fresh cls_dbData starts the next
                        ' batch.
                        If iDBCount >= deleteSize Then
                            oDB.DoDB(False, bShowStatus)
                            iDBCount = 0

                            oDB = New cls_dbData
                        End If
                    End If
                Next
                Application.DoEvents()
                ' Flushes the remainder, then deletes the claimed file and clears the in-progress
                ' flag so the next routine or call can proceed.
                oDB.DoDB(False, bShowStatus)
                oDB = Nothing

                KillFile(sFile & ".locked")
                Application.DoEvents()
                appData.bDBUpdateInProgress = False
                If bShowStatus Then
                    StatusBar.Panels(1).Text = "Done Saving"
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Reads one article result file into articlestosites and accountstosites using the same
    ''' claim-by-rename, batching and flag handling as the bookmark routine.
    ''' </summary>
    Private Function SubmitUpdateDB_AMR(ByVal bShowStatus As Boolean, ByVal sFile As String)
        If appData.bDBUpdateInProgress Then
            Exit Function
        End If
        Dim oDB As cls_dbData
        oDB = New cls_dbData
        Dim deleteSize As Integer
        deleteSize = 1000
        If appData.bHosted Then
            deleteSize = 50
        End If
        Dim iDBCount As Integer
        If FileExists(sFile & ".locked") Then
            appData.bDBUpdateInProgress = False
        Else
            If FileExists(sFile) Then
                appData.bDBUpdateInProgress = True
                Dim resultsData As String
                Try
                    resultsData = modFunctions.GetFileContents(sFile, "")
                    Rename(sFile, sFile & ".locked")
                Catch ex As Exception
                    appData.bDBUpdateInProgress = False
                    Exit Function
                End Try
                Dim aData() As String
                aData = Split(resultsData, "[amrlf]")
                Dim sitecount As Integer
                Dim siteData() As String
                Dim siteIndex As Integer
                Dim iCount As Integer = 0
                Dim email As String
                Dim sQuickResult As String
                Dim o_result As New struct_results
                ' Field layout: 0 email, 1 article id, 2 site idno, 3 success, 4 and 5 submission
                ' ids, 6 URL, 7 title, 8 pen id, 9 pen name, 10 user name, 11 quick result, 12
                ' product.
                For i As Integer = 0 To UBound(aData) - 1
                    o_result = New struct_results
                    If bShowStatus Then
                        If iCount = 20 Then
                            StatusBar.Panels(1).Text = "Preparing Database Update (" & i & " of " & UBound(aData) - 1 & ")"
                            Application.DoEvents()
                            iCount = 0
                        End If
                        iCount = iCount + 1
                    End If

                    siteData = Split(aData(i), "[amr]")
                    ' A record missing fields, or whose success field is no boolean, is skipped.
                    If UBound(siteData) < 12 Then Continue For
                    Try : o_result.bSuccess = siteData(3) : Catch : Continue For : End Try
                    If Not siteData(1).Trim = "" Then
                        email = siteData(0)
                        artid = siteData(1)
                        sitecount = siteData(2)
                        o_result.bSuccess = siteData(3)
                        o_result.tmpSubID = siteData(4)
                        o_result.useSubID = siteData(5)
                        o_result.artURL = siteData(6)
                        o_result.title = siteData(7)
                        o_result.penid = siteData(8)
                        o_result.penname = siteData(9)
                        o_result.username = siteData(10)
                        o_result.quickresult = siteData(11)
                        o_result.sProduct = siteData(12)
                        oDB.NewStruct("select * from articlestosites where email = '" & Replace(email, "'", "''") & "' and idno = " & sitecount & " and articleID = " & artid, "")
                        iDBCount = iDBCount + 1
                        rowid = rowid + 1
                        oDB.AddParam("rowid", rowid)

                        oDB.AddParam("approved", 0)
                        oDB.AddParam("comment", "")

                        oDB.AddParam("email", email)
                        oDB.AddParam("articleID", artid)
                        If o_result.bSuccess Then
                            ' Both outcomes store -1 for the submission ids; only quickresult
                            ' differs, being "Submitted" on success and the file's text on
                            ' failure.
                            oDB.AddParam("articleSubId", -1)
                            oDB.AddParam("articleUsedID", -1)
                            oDB.AddParam("quickresult", "Submitted")
                            sQuickResult = "Submitted"
                        Else
                            oDB.AddParam("articleSubId", -1)
                            oDB.AddParam("articleUsedID", -1)
                            sQuickResult = o_result.quickresult
                            oDB.AddParam("quickresult", sQuickResult)
                        End If

                        oDB.AddParam("idno", sitecount)

                        Select Case o_result.bSuccess
                            Case True
                                oDB.AddParam("success", 1)
                            Case False
                                oDB.AddParam("success", 0)
                        End Select

                        oDB.AddParam("URL", o_result.artURL)
                        oDB.AddParam("attemptCount", 1)

                        oDB.AddParam("articletitle", o_result.title)
                        If Not o_result.bSuccess Then
                            sJudge &= sitecount & "=SN;"

                        Else
                            sJudge &= sitecount & "=SY;"

                        End If

                        ' Account-per-site row; its confirmed, type, status and quickresult values
                        ' come from the in-memory sites entry located below, when there is one.
                        oDB.NewStruct("select email, idno, penid, authorpage, penname, confirmed, status, type, quickresult, confirmcount, badsubmitcount  from accountstosites where email = '" & Replace(email, "'", "''") & "' and idno = " & sitecount, "")
                        iDBCount = iDBCount + 1
                        Dim bChanged As Boolean
                        bChanged = False
                        ' bChanged records whether the site idno was found in sites, which decides
                        ' whether an author page URL is built.
                        For i2 As Integer = 0 To UBound(sites)
                            If sites(i2).idno = sitecount Then
                                siteIndex = i2
                                bChanged = True
                                Exit For
                            End If
                        Next

                        ' Only site types "ams", "ad" and "af" keep the reported pen id; every
                        ' other type stores an empty one.
                        Select Case If(bChanged, sites(siteIndex).type, "")
                            Case Is = "ams", "ad", "af"
                                Try
                                    oDB.AddParam("penid", o_result.penid)
                                Catch
                                    oDB.AddParam("penid", "")

                                End Try
                            Case Else
                                oDB.AddParam("penid", "")
                        End Select
                        If bChanged Then
                            oDB.AddParam("authorpage", GetAuthorAccountHome(siteIndex, o_result.penid, o_result.penname, o_result.username))
                        Else
                            oDB.AddParam("authorpage", "")
                        End If
                        oDB.AddParam("email", email)
                        oDB.AddParam("idno", sitecount)
                        oDB.AddParam("penname", o_result.penname)
                        If bChanged Then
                            oDB.AddParam("confirmed", sites(siteIndex).bConfirmed)
                            oDB.AddParam("type", sites(siteIndex).type)
                            oDB.AddParam("status", sites(siteIndex).status)
                        End If
                        ' Writing this row resets both counters to 0.
                        oDB.AddParam("confirmcount", 0)
                        oDB.AddParam("badsubmitcount", 0)
                        If bChanged Then oDB.AddParam("quickresult", sites(siteIndex).quickResult)
                        If iDBCount >= deleteSize Then
                            oDB.DoDB(False, bShowStatus)
                            iDBCount = 0
                            oDB = New cls_dbData
                        End If
                    End If
                Next
                Application.DoEvents()
                oDB.DoDB(False, bShowStatus)
                oDB = Nothing

                KillFile(sFile & ".locked")
                Application.DoEvents()
                appData.bDBUpdateInProgress = False
                If bShowStatus Then
                    StatusBar.Panels(1).Text = "Done Saving"
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds an author profile URL from the site's base url and the reported account details;
    ''' unknown types, or a pen id of -1 where one is needed, give "". Example with base url U:
    ''' "ams", username "jo", penid "42" gives U &amp; "/profile/jo-42.html". "ad" with penname "Jo
    ''' Smith" and penid "42" gives U &amp; "/myarticles/Jo-Smith/42".
    ''' </summary>
    Public Function GetAuthorAccountHome(ByVal siteIndex As String, ByVal penid As String, ByVal penname As String, ByVal username As String) As String

        Dim sAuthorHomePage As String
        sAuthorHomePage = ""
        Dim sType As String
        Dim id As Integer
        sType = sites(siteIndex).type
        id = sites(siteIndex).idno
        Dim url As String
        url = sites(siteIndex).url
        Select Case sType
            ' These two types build their URL without a pen id, so it is set to a harmless numeric
            ' value.
            Case "wp", "arb"
                penid = "0"
        End Select
        ' Empty or non-numeric pen ids become "-1", so the numeric comparisons below cannot fail
        ' on text and the id-based formats return "".
        If penid = "" Then
            penid = "-1"
        End If
        If Not IsNumeric(penid) Then
            penid = "-1"
        End If

        Select Case sType
            Case Is = "wp"
                sAuthorHomePage = url & "/author/" & username & "/"
            Case Is = "arb"
                ' Spaces in the pen name become %20 for use in the query string.
                penname = Replace(penname, " ", "%20")
                sAuthorHomePage = url & "/index.php?page=author&author_name=" & penname

            Case Is = "ams"
                If penid > -1 Then
                    sAuthorHomePage = url & "/profile/" & username & "-" & penid & ".html"
                End If
            Case Is = "ad"
                If penid > -1 Then
                    penname = Replace(penname, " ", "-")
                    sAuthorHomePage = url & "/myarticles/" & penname & "/" & penid
                End If
            Case Is = "af"
                If penid > -1 Then
                    penname = Replace(penname, " ", "-")
                    sAuthorHomePage = url & "/Author/" & penid & "/" & penname & ".html"
                End If

        End Select
        Return sAuthorHomePage
    End Function



    Private Function GetArticleDetail(ByVal article As String, ByVal detail As String) As String
        Dim i, i2 As Integer
        ' Returns the text between "::{detail}START::" and "::{detail}END::". With detail "TITLE"
        ' and article "::TITLESTART::Hi::TITLEEND::", i points just past the start tag and the
        ' result is "Hi". If the start tag is absent, the user is told to re-spin and "-1" is
        ' returned.
        i = InStr(1, article, "::" & detail & "START::")
        If i > 0 Then
            i = i + Len("::" & detail & "START::")

            i2 = InStr(i, article, "::" & detail & "END::")

            Return Mid(article, i, i2 - i)
        Else
            MsgBox("Error in Article - Re-Spin! Edit your article, Click Spin, Yes for AMR version", MsgBoxStyle.Critical, "Error")
            Return "-1"
        End If
    End Function
    ''' <summary>
    ''' Returns the whole file as one string, or shows a message and returns "-1" when the file does
    ''' not exist.
    ''' </summary>
    Private Function GetArticleFile(ByVal sLoc As String) As String
        Dim sr As System.IO.StreamReader

        If Not FileExists(sLoc) Then
            MsgBox("Article Not Found!", MsgBoxStyle.Critical, "Not Found")
            Return "-1"
        End If

        sr = New System.IO.StreamReader(sLoc)
        Dim details As String
        details = sr.ReadToEnd
        sr.Close()
        Return details
    End Function



    ''' <summary>
    ''' Prepends a "Submitting" line that ends in "idno: url" for the site at index in the list
    ''' matching sProduct; the completion handler finds that tail and appends the outcome.
    ''' </summary>
    Private Sub ThreadStart(ByVal sProduct As String, ByVal index As Integer, ByVal artID As Integer, ByVal email As String) Handles oSubmit_AMR.ThreadStart, oSubmit_Bookmark.ThreadStart
        SyncLock oReportLock
            Select Case sProduct
                Case "amr"
                    sReport = "Submitting: " & email & " - ID: " & artID & " - " & Now & " - (" & sites(index).type & ") - " & sites(index).idno & ": " & sites(index).url.Trim & vbCrLf & sReport
                Case "bka"
                    sReport = "Submitting: " & email & " - ID: " & artID & " - " & Now & " - (" & sites_bka(index).type & ") - " & sites_bka(index).idno & ": " & sites_bka(index).url.Trim & vbCrLf & sReport
            End Select
        End SyncLock
    End Sub

    Private Sub oSubmit_BKA_Complete(ByVal index As Integer, ByVal bsuccess As Boolean, ByVal BookmarkURL As String, ByVal sTitle As String, ByVal html As String) Handles oSubmit_Bookmark.Complete
        ' Serialises completion updates to the shared report, counters and throttle.
        SyncLock oReportLock

            ' The local sites array shadows the module's article list with sites_bka, so the
            ' report code below reads bookmark sites.
            Dim sites() As sites_type = sites_bka
            Dim reason As String
            reason = GetQuickReason(html)

            Dim sResult As String
            If Not bsuccess Then

                sResult = "Failed"
                countN = countN + 1
                submitCount = submitCount - 1

            Else

                sResult = "Success!"
                countY = countY + 1
                ' On success the reason is cleared, so the line shows only "Success!".
                reason = ""
            End If

            If Not sReport Is Nothing Then

                If Not reason = "" Then
                    ' Start 1 and count 1 replace only the first match. Because lines are
                    ' prepended, that is the most recent line for this site.
                    sReport = Replace(sReport, sites(index).idno & ": " & sites(index).url.Trim, sites(index).idno & ": " & sites(index).url.Trim & " - completed - " & sResult & " (" & reason & ")", 1, 1)
                Else
                    sReport = Replace(sReport, sites(index).idno & ": " & sites(index).url.Trim, sites(index).idno & ": " & sites(index).url.Trim & " - completed - " & sResult, 1, 1)
                End If

                ' Once the report reaches 40000 characters it is cut to its first 35000, dropping
                ' the oldest lines at the end.
                If Len(sReport) >= 40000 Then
                    sReport = Mid(sReport, 1, 35000)
                End If
            End If

            ' When enabled, the response html is saved as results\{data(0)}-{artid}-{idno}.html,
            ' replacing any earlier file of that name.
            If appData.bWriteResults Then
                Dim sFile As String
                sFile = appData.runPath & "results\" & data(0) & "-" & artid & "-" & sites(index).idno & ".html"
                KillFile(sFile)
                WriteToFile(sFile, html, False, "UTF-16", False)
            End If

            throttle = throttle - 1
            sites = Nothing
        End SyncLock

    End Sub
    ''' <summary>
    ''' Article counterpart of oSubmit_BKA_Complete, reading from the module's sites list.
    ''' </summary>
    Private Sub oSubmit_Complete(ByVal sProduct As String, ByVal index As Integer, ByVal bsuccess As Boolean, ByVal tmpSubID As Integer, ByVal useSubID As Integer, ByVal artURL As String, ByVal sTitle As String, ByVal html As String, ByVal penid As String, ByVal penname As String, ByVal username As String) Handles oSubmit_AMR.Complete
        SyncLock oReportLock

            Dim reason As String
            reason = GetQuickReason(html)
            Dim sResult As String
            If Not bsuccess Then

                sResult = "Failed"
                countN = countN + 1
                submitCount = submitCount - 1
            Else

                sResult = "Success!"
                countY = countY + 1
                ' A success therefore reports "Success! (Submitted)". On failure, the text from
                ' GetQuickReason is shown when it is not empty.
                reason = "Submitted"
            End If

            If Not sReport Is Nothing Then
                If InStr(sReport, sites(index).idno & ": " & sites(index).url.Trim) = 0 Then
                End If
                If Not reason = "" Then

                    sReport = Replace(sReport, sites(index).idno & ": " & sites(index).url.Trim, sites(index).idno & ": " & sites(index).url.Trim & " - completed - " & sResult & " (" & reason & ")", 1, 1)
                Else

                    sReport = Replace(sReport, sites(index).idno & ": " & sites(index).url.Trim, sites(index).idno & ": " & sites(index).url.Trim & " - completed - " & sResult, 1, 1)
                End If

                If Len(sReport) >= 40000 Then
                    sReport = Mid(sReport, 1, 35000)
                End If
            End If

            ' Saves the returned html under the same naming scheme as bookmark results.
            If appData.bWriteResults Then
                Dim sFile As String
                sFile = appData.runPath & "results\" & data(0) & "-" & artid & "-" & sites(index).idno & ".html"
                KillFile(sFile)
                WriteToFile(sFile, html, False, "UTF-16", False)
            End If

            throttle = throttle - 1
        End SyncLock

    End Sub

End Module
End Namespace
