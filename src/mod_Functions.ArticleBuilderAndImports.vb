Imports System.Web.HttpUtility
Imports System.Text
Imports System.IO
Imports System.IO.File
Imports System.Management

Namespace ArticleMarketingRobot
Partial Module mod_Functions

#Region "      AB - Load Data ------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Signs in to the article-writing service, then reuses the returned session token for three
    ''' more requests: categories, the daily query maximum and the queries used so far. The replies
    ''' fill the category, minimum-word and article-count lists and the quota label. It ends by
    ''' reloading the resource profile lists. The function returns no value that callers can use.
    ''' </summary>
    Public Function LoadABData()
        Dim http As New Chilkat.Http()
        Dim request As New Chilkat.HttpRequest()
        ' The component is unlocked before this Http object sends any of the four requests below.
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim nBusiness As New cls_Nav()
        Dim xDoc As Xml.XmlDocument
        ' The label is cleared first, so an early exit on blank credentials leaves it empty rather
        ' than showing a stale quota.
        frmMain.lblABApi.Text = ""
        Dim sABUsername As String = frmMain.txtABUsername.Text
        Dim sABPassword As String = frmMain.txtABPassword.Text
        Dim responseHtml As String
        ' The shared stop flag is reset on every call, even when the credentials turn out to be
        ' blank.
        appData.bStopSubmitting = False
        ' Both fields must hold non-blank text, or nothing is requested and the category and count
        ' lists keep their earlier contents.
        If sABUsername.Trim = "" Or sABPassword.Trim = "" Then Exit Function
        'authenticate
        request.AddParam("action", "authenticate")
        request.AddParam("format", "xml")
        request.AddParam("username", sABUsername)
        request.AddParam("password", sABPassword)
        responseHtml = nBusiness.ChilkatSubmit("http://articlebuilder.net/api.php", request, http, False, "", 1, -1)
        xDoc = New Xml.XmlDocument
        ' With no resolver, LoadXml will not fetch external DTDs or entities that a reply might
        ' reference.
        xDoc.XmlResolver = Nothing

        Dim xSession As Xml.XmlNodeList
        'respose failed
        If InStr(responseHtml, "<error>") > 0 Then
            xDoc.LoadXml(responseHtml)
            xSession = xDoc.SelectNodes("/articlebuilder/error")
            frmMain.lblABApi.Text = "False - " & xSession.Item(0).InnerText
            Exit Function
        End If
        Dim iMaxQueries As Integer
        Dim sSession As String
        xDoc.LoadXml(responseHtml)
        ' Only the first session node is read, and its text authorizes every later request in this
        ' function.
        xSession = xDoc.SelectNodes("/articlebuilder/session")
        sSession = xSession.Item(0).InnerText
        'load categories
        request = New Chilkat.HttpRequest()
        request.AddParam("format", "xml")
        request.AddParam("action", "categories")
        request.AddParam("session", sSession)
        responseHtml = nBusiness.ChilkatSubmit("http://articlebuilder.net/api.php", request, http, False, "", 1, -1)
        ' A failed category request stops the function before the list is cleared, so the previous
        ' categories stay in place.
        If InStr(responseHtml, "<error>") > 0 Then
            xDoc.LoadXml(responseHtml)
            xSession = xDoc.SelectNodes("/articlebuilder/error")
            frmMain.lblABApi.Text = "False - " & xSession.Item(0).InnerText
            Exit Function
        End If
        'got categories
        frmMain.cboABCatetories.Items.Clear()
        ' Categories are pulled out by text splitting rather than XML: "<12>Health</12>" splits
        ' into "12>Health" and "/12>", so only the fragment whose tag is numeric ("12") adds
        ' "Health".
        Dim sSplit() As String = Split(responseHtml, "<")
        For i = 0 To UBound(sSplit)
            Dim sCatSplit() As String = Split(sSplit(i), ">")
            If IsNumeric(sCatSplit(0)) Then
                frmMain.cboABCatetories.Items.Add(sCatSplit(1).Trim)
            End If
        Next
        ' This needs at least one parsed category; with an empty list, setting index 0 raises an
        ' exception.
        frmMain.cboABCatetories.SelectedIndex = 0
        'get max queries
        request = New Chilkat.HttpRequest()
        request.AddParam("session", sSession)
        request.AddParam("action", "apiMaxQueries")
        responseHtml = nBusiness.ChilkatSubmit("http://articlebuilder.net/api.php", request, http, False, "", 1, -1)
        ' Stripping the fixed wrapper leaves the bare number, e.g.
        ' "<articlebuilder><success>true</success><output>50</output></articlebuilder>" becomes
        ' "50"; any other reply text makes CInt throw.
        responseHtml = Strings.Replace(responseHtml, "<articlebuilder><success>true</success><output>", "")
        responseHtml = Strings.Replace(responseHtml, "</output></articlebuilder>", "")
        iMaxQueries = CInt(responseHtml)
        'get remaining queries
        request = New Chilkat.HttpRequest()
        request.AddParam("session", sSession)
        request.AddParam("action", "apiQueries")
        responseHtml = nBusiness.ChilkatSubmit("http://articlebuilder.net/api.php", request, http, False, "", 1, -1)
        responseHtml = Strings.Replace(responseHtml, "<articlebuilder><success>true</success><output>", "")
        responseHtml = Strings.Replace(responseHtml, "</output></articlebuilder>", "")
        Dim iRemainingQueries As Integer
        ' The reply holds the queries already used, and it is converted implicitly from text: a
        ' maximum of 50 with "12" used gives 38.
        iRemainingQueries = iMaxQueries - responseHtml
        frmMain.lblABApi.Text = "Remaining Daily API Queries: " & iRemainingQueries & " out of " & iMaxQueries
        frmMain.cboABMinWords.Items.Clear()
        ' Fills the list with minimum word counts from 300 to 1000 in steps of 100.
        For i = 3 To 10
            frmMain.cboABMinWords.Items.Add(i * 100)
        Next
        frmMain.cboABMinWords.SelectedIndex = 0
        frmMain.cboABNumArticles.Items.Clear()
        ' When the remaining count is below 1, the loop adds nothing and setting index 0 throws,
        ' so the handler leaves a single 0 entry.
        Try
            For i = 1 To iRemainingQueries
                frmMain.cboABNumArticles.Items.Add(i)
            Next
            frmMain.cboABNumArticles.SelectedIndex = 0
        Catch
            frmMain.cboABNumArticles.Items.Add(0)
        End Try

        ' -1 asks for no preselected profile, so both profile lists show "Select".
        LoadResourceProfiles(-1)
    End Function

    ''' <summary>
    ''' Fills both resource profile lists from the resourceprofiles table as "id - name" entries
    ''' after a leading "Select". It reads them through the shared recordset that GetRecord opens
    ''' and CloseRS releases. A non -1 iResID selects the matching entry by its text.
    ''' </summary>
    Public Function LoadResourceProfiles(ByVal iResID As Integer)
        'list of existing profiles
        Dim sProfile As String = ""
        Dim bFoundProfile As Boolean = False
        Dim sQuery As String = "select id, name from resourceprofiles"
        GetRecord(sQuery, "")
        frmMain.cboABResourceProfile.Items.Clear()
        frmMain.cboResourceProfile.Items.Clear()
        frmMain.cboABResourceProfile.Items.Add("Select")
        frmMain.cboResourceProfile.Items.Add("Select")
        Dim sStr As String
        With rs
            Do While Not .EOF
                sStr = .Fields("id").Value & " - " & .Fields("name").Value
                ' If no row has the requested id, sProfile stays empty and both lists are given
                ' empty text.
                If iResID = .Fields("id").Value Then sProfile = sStr
                frmMain.cboABResourceProfile.Items.Add(sStr)
                frmMain.cboResourceProfile.Items.Add(sStr)
                .MoveNext()
            Loop
        End With
        ' The recordset is released only after the loop, because the loop reads rows from it.
        CloseRS()
        If iResID <> -1 Then
            frmMain.cboABResourceProfile.Text = sProfile
            frmMain.cboResourceProfile.Text = sProfile
        Else
            frmMain.cboABResourceProfile.SelectedIndex = 0
            frmMain.cboResourceProfile.SelectedIndex = 0
        End If

    End Function
#End Region

#Region "       Remove Imported Site Data -------------------------------------------------------------------------------"
    ''' <summary>
    ''' Removes the selected imported sites for product "amr" or "bka". It deletes their link rows
    ''' from the database in batches of 100 ids. It then rewrites the product's imported-site file
    ''' without them. In memory, imported sites carry negative ids, and the file stores the same ids
    ''' as positive numbers.
    ''' </summary>
    Public Function DeleteFromImported(ByVal sProduct As String)
        Dim grid As DataGridView
        Dim lclSites() As sites_type
        ' Any other product value leaves grid and lclSites unset.
        Select Case sProduct
            Case "amr"
                grid = frmMain.gridSites
                lclSites = sites
            Case "bka"
                grid = frmMain.grid_bka_sites
                lclSites = sites_bka
        End Select

        ' When the import form is open, its grid supplies the selection, while the site array
        ' still comes from the product.
        If frm_ImportSiteList.bShowing Then
            grid = frm_ImportSiteList.grid
        End If

        Dim sIDList As String = ""
        Dim arIDs As New StringBuilder
        Dim bDeleted As Boolean = False
        Dim iCounter As Integer = 0
        Dim iTotal As Integer = 0
        Dim sNewFile As StringBuilder
        Dim arExAccDB As New StringBuilder
        'load excluded accounts to site
        For i = 0 To UBound(lclSites)
            If Not lclSites(i).bPublic Then
                arExAccDB.Append("{" & lclSites(i).idno & "}")
            End If
        Next
        Dim sExAccDB As String = arExAccDB.ToString
        arExAccDB = Nothing
        For Each row As DataGridViewRow In grid.Rows
            If row.Selected Then
                ' Only selected rows whose id belongs to a non-public site are queued; each id is
                ' followed by a comma.
                If InStr(sExAccDB, "{" & row.Cells("id").Value & "}") > 0 Then bDeleted = True : arIDs.Append(row.Cells("id").Value & ",")
                iCounter += 1 : iTotal += 1
                ' Every 100 selected rows, the status text is refreshed and DoEvents lets the
                ' window repaint during long selections.
                If iCounter >= 100 Then iCounter = 0 : StatusBar.Panels(1).Text = "Preparing Data - " & iTotal : Application.DoEvents()
            End If
        Next

        ' bDeleted is set only when at least one qualifying id was queued.
        If Not bDeleted Then MsgBox("Highlight at least one imported site!", MsgBoxStyle.OkOnly, "Error") : Exit Function

        sIDList = arIDs.ToString
        arIDs = Nothing
        ' The trailing comma leaves an empty last element, for example "-3,-7," gives
        ' "-3","-7","", which is why the loop stops one short of UBound.
        Dim sIDArray() As String = Split(sIDList, ",")
        Dim sDBIDs As String = ""
        Dim iLv1 As Integer = 0
        Dim bWriteNewFile As Boolean = False
        Dim iLv2 As Integer = 0
        Dim iTotal2 As Integer = 0
        Dim bFoundNegID As Boolean = False
        Dim id As Integer
        For i = 0 To UBound(sIDArray) - 1
            iTotal2 += 1 : iLv2 += 1
            id = CInt(sIDArray(i))
            ' Everything after Then is conditional: only negative ids join the batch, and a comma
            ' is added while the batch holds fewer than 100, so the 100th id has none.
            If id < 0 Then sDBIDs &= id : iLv1 += 1 : If iLv1 < 100 Then sDBIDs &= ","
            ' A full batch of 100 ids is deleted from every link table of the product, and then
            ' the batch starts again.
            If iLv1 >= 100 Then
                Select Case sProduct
                    Case "amr"
                        runSQL("delete from accountstosites where idno in (" & sDBIDs & ")", "")
                        runSQL("delete from articlestosites where idno in (" & sDBIDs & ")", "")
                        runSQL("delete from blacklist where idno in (" & sDBIDs & ")", "")
                        runSQL("delete from sitestologin where idno in (" & sDBIDs & ")", "")
                    Case "bka"
                        runSQL("delete from bookmarkaccountstosites where idno in (" & sDBIDs & ")", "")
                        runSQL("delete from bookmarkstosites where idno in (" & sDBIDs & ")", "")
                        runSQL("delete from bookmarksitestologin where idno in (" & sDBIDs & ")", "")
                End Select

                sDBIDs = "" : iLv1 = 0
            End If
            If iLv2 >= 100 Then Application.DoEvents() : iLv2 = 0 : StatusBar.Panels(1).Text = "Removing Sites and Updating Database - " & iTotal2 & " / " & UBound(sIDArray) - 1
        Next

        ' The last partial batch loses its trailing comma, and its tables are chosen by
        ' frmMain._sProduct.
        If sDBIDs.Trim <> "" Then
            If Mid(sDBIDs, Len(sDBIDs), 1) = "," Then sDBIDs = Mid(sDBIDs, 1, Len(sDBIDs) - 1)
            Select Case frmMain._sProduct
                Case "amr"
                    runSQL("delete from accountstosites where idno in (" & sDBIDs & ")", "")
                    runSQL("delete from articlestosites where idno in (" & sDBIDs & ")", "")
                    runSQL("delete from blacklist where idno in (" & sDBIDs & ")", "")
                    runSQL("delete from sitestologin where idno in (" & sDBIDs & ")", "")
                Case "bka"
                    runSQL("delete from bookmarkaccountstosites where idno in (" & sDBIDs & ")", "")
                    runSQL("delete from bookmarkstosites where idno in (" & sDBIDs & ")", "")
                    runSQL("delete from bookmarksitestologin where idno in (" & sDBIDs & ")", "")
            End Select
        End If

        'rewrite file
        sNewFile = New StringBuilder
        iTotal2 = 0 : iLv2 = 0
        For i = 0 To UBound(lclSites)
            iLv2 += 1 : iTotal2 += 1
            bFoundNegID = False
            ' Sites are matched against the removed ids by the string form of their idno.
            If Array.IndexOf(sIDArray, CStr(lclSites(i).idno)) > -1 Then bFoundNegID = True
            If Not bFoundNegID Then
                id = lclSites(i).idno
                ' Comparing with Nothing tests against 0, so zero ids and public sites are never
                ' written.
                If id <> Nothing AndAlso Not lclSites(i).bPublic Then
                    ' Sites of type "blog" or with an empty type are dropped from the rewritten
                    ' file.
                    Select Case lclSites(i).type
                        Case "blog" 'delete
                        Case ""
                        Case Else
                            ' A kept site -42 is written as
                            ' "42[amr]url[amr]type[amr]pr[amr]active".
                            id = id * -1
                            sNewFile.Append(CStr(id) & "[amr]" & lclSites(i).url & "[amr]" & lclSites(i).type & "[amr]" & lclSites(i).pr & "[amr]" & "active" & vbNewLine)
                            bWriteNewFile = True
                    End Select
                End If
            End If
            If iLv2 >= 100 Then Application.DoEvents() : iLv2 = 0 : StatusBar.Panels(1).Text = "Rendering New Imported File - " & iTotal2 & " / " & UBound(lclSites)
        Next

        ' Each product has its own file name, keyed by sDBID and written as UTF-16.
        Select Case sProduct
            Case "amr"
                WriteToFile(appData.runPath & "sites." & appData.sDBID & ".txt", sNewFile.ToString, False, "UTF-16", True)
            Case "bka"
                WriteToFile(appData.runPath & "sites.bka." & appData.sDBID & ".txt", sNewFile.ToString, False, "UTF-16", True)
        End Select

    End Function
#End Region

#Region "       Update Selected Imported Sites PR -----------------------------------------------------------------------"
    ''' <summary>
    ''' Refreshes the page rank of the selected imported rows and rewrites the imported-site file.
    ''' The array parameter refers to the caller's array, so the new pr values are visible to the
    ''' caller. The import form is disabled while the updates run.
    ''' </summary>
    Public Function UpdatePRImported(ByVal grid As DataGridView, ByVal lclSites() As sites_type)
        Dim bFoundSel As Boolean = False
        Dim iTotal As Integer = 0
        For Each row As DataGridViewRow In grid.Rows
            If row.Selected Then bFoundSel = True : iTotal += 1
        Next
        If Not bFoundSel Then MsgBox("Highlight at least one row", MsgBoxStyle.OkOnly, "Error") : Exit Function

        ' Disabling the form blocks clicks while DoEvents pumps messages inside the loop below.
        frm_ImportSiteList.Enabled = False
        Dim sNewFile As New StringBuilder
        Dim bWriteFile As Boolean = False
        Dim iCount As Integer
        Dim id As Integer
        For Each row As DataGridViewRow In grid.Rows
            If row.Selected Then
                iCount += 1
                StatusBar.Panels(1).Text = "Updating PR " & iCount & " / " & iTotal
                Application.DoEvents()
                ' Rows with a positive id are not imported sites and are skipped.
                id = CInt(row.Cells("id").Value)
                If id < 0 Then
                    ' Every array entry is scanned for each selected row, so all entries sharing
                    ' that id get the new rank.
                    For i = 0 To UBound(lclSites)
                        If lclSites(i).idno = id Then
                            Dim iPR As Integer = GetPR(lclSites(i).url)
                            lclSites(i).pr = iPR
                            bWriteFile = True
                        End If
                    Next
                End If
            End If
        Next
        ' Every imported site is written back, not only the updated ones, with its id made
        ' positive.
        For i = 0 To UBound(lclSites)
            id = lclSites(i).idno
            If id < 0 Then
                id = id * -1
                sNewFile.Append(CStr(id) & "[amr]" & lclSites(i).url & "[amr]" & lclSites(i).type & "[amr]" & lclSites(i).pr & "[amr]" & "active" & vbNewLine)
            End If
        Next
        ' The file is written only when some selected row matched a site, and always to the "amr"
        ' file name.
        If bWriteFile Then
            WriteToFile(appData.runPath & "sites." & appData.sDBID & ".txt", sNewFile.ToString, False, "UTF-16", True)
        End If
        frm_ImportSiteList.Enabled = True
    End Function
#End Region

#Region "       Remove Duplicates Imported Sites ------------------------------------------------------------------------"
    ''' <summary>
    ''' Keeps the first imported site for each normalized URL and drops later ones. The kept sites
    ''' are written to the product's file as ASCII lines, then the kept and removed counts are
    ''' reported. Sites with a positive id are ignored.
    ''' </summary>
    Public Function RemoveDuplicates(ByVal grid As DataGridView, ByVal lclSites() As sites_type, ByVal sProduct As String)
        ' The key array is sized to the site list, so it can never overflow, since at most one key
        ' is stored per site.
        Dim sProcessed(UBound(lclSites)) As String
        ' The array grows by one after each add, so it always ends with an empty slot, which
        ' WriteAllLines writes as a final blank line.
        Dim sNewFile(0) As String
        Dim iTotal As Integer = 0
        Dim iKeptCount As Integer = 0
        Dim iRemovedCount As Integer = 0
        Dim iProcessedCount As Integer = 0
        Dim iNewFileCount As Integer = 0
        Dim iListCount As Integer = 0
        Dim bFoundItem As Boolean = False
        Dim iCounter As Integer
        For i = 0 To UBound(lclSites)
            iListCount += 1
            If lclSites(i).idno < 0 Then
                Dim sURL As String = lclSites(i).url
                sURL = Strings.Replace(sURL, "http://", "")
                sURL = Strings.Replace(sURL, "www.", "")
                If sURL IsNot Nothing Then
                    ' Wrapping keys in pipes makes this element test compare whole normalized
                    ' URLs.
                    If sProcessed.Contains("|" & sURL & "|") = False Then
                        sProcessed(iProcessedCount) = "|" & sURL & "|"
                        iProcessedCount += 1
                        Dim iID As Integer = lclSites(i).idno
                        iID = iID * -1
                        sNewFile(iNewFileCount) = CStr(iID) & "[amr]" & lclSites(i).url & "[amr]" & lclSites(i).type & "[amr]" & lclSites(i).pr & "[amr]" & "active"
                        iNewFileCount += 1
                        ReDim Preserve sNewFile(iNewFileCount)
                        bFoundItem = True
                        iKeptCount += 1
                    Else
                        iRemovedCount += 1
                    End If
                End If
            End If
            iCounter += 1
            ' The status text and DoEvents run every 500 entries, whether or not they are
            ' imported.
            If iCounter >= 500 Then
                Application.DoEvents()
                iCounter = 0
                StatusBar.Panels(1).Text = "Checking for Duplicates - " & iListCount & "/" & UBound(lclSites)
            End If
        Next
        iProcessedCount = 0
        iCounter = 0
        ' When no imported site was kept, no file is written and the existing file is left
        ' unchanged.
        If bFoundItem Then
            Select Case sProduct
                Case "amr"
                    File.WriteAllLines(appData.runPath & "sites." & appData.sDBID & ".txt", sNewFile, Encoding.ASCII)
                Case "bka"
                    File.WriteAllLines(appData.runPath & "sites.bka." & appData.sDBID & ".txt", sNewFile, Encoding.ASCII)
            End Select
        End If

        MsgBox(iRemovedCount & " URLs Removed - " & iKeptCount & " URLs Kept", MsgBoxStyle.OkOnly, "Remove Duplicates")

    End Function
#End Region

#Region "       CharCount -----------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Counts overlapping occurrences of Chars by comparing the substring at every start position,
    ''' e.g. "aaa" with "aa" gives 2. The comparison ignores case unless CaseSensitive is set. An
    ''' empty OrigString returns 0, and an empty Chars matches at StrLen+1 positions.
    ''' </summary>
    Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long
        Dim i As Long, Count As Long, Temp As String
        Dim StrLen As Long, CharsLen As Long, MaxStarts As Long
        Dim CompMode As Byte '### CompareMethod enumeration
        Select Case OrigString
            Case ""
            Case Else
                StrLen = Len(OrigString)
                CharsLen = Len(Chars)
                MaxStarts = StrLen - CharsLen + 1
                ' IIf returns an Object, which is narrowed to the Byte that StrComp receives.
                CompMode = IIf(CaseSensitive, CompareMethod.Binary, CompareMethod.Text)
                For i = 1 To MaxStarts
                    Temp = Mid$(OrigString, i, CharsLen)
                    If StrComp(Temp, Chars, CompMode) = 0 Then Count = Count + 1
                Next i
                CharCount = Count
        End Select
    End Function
#End Region


#Region "       Get url and anchor text ---------------------------------------------------------------------------------"
    ''' <summary>
    ''' Returns the trimmed URL of the first link whose anchor text contains sAnchor, ignoring case,
    ''' or "" when there is none. Because UBound must exceed 0, a page with exactly one link also
    ''' returns "".
    ''' </summary>
    Public Function GetURLFromAnchor(ByVal html As String, ByVal sAnchor As String) As String
        Dim ar() As LA_Struct = GetURLandAnchor(html)
        Dim sURL As String = ""
        If ar IsNot Nothing AndAlso UBound(ar) > 0 Then
            For i = 0 To UBound(ar)
                If InStr(LCase(ar(i).anchor), LCase(sAnchor)) > 0 Then
                    sURL = ar(i).url
                    Exit For
                End If
            Next
        End If
        ' This guards against a matched entry whose url field is Nothing.
        If sURL IsNot Nothing Then
            sURL = sURL.Trim
        Else
            sURL = ""
        End If
        Return sURL
    End Function
#End Region

#Region "       Get Name from ID ---------------------------------------------------------------------------------"
    ''' <summary>
    ''' Finds the name attribute of the element carrying a given id. When "name=ID" appears, ID
    ''' itself is returned. Otherwise the code walks back from "id=" to the opening "&lt;", isolates
    ''' the tag up to "&gt;" and reads the name value up to the next space. For &lt;input id=q
    ''' name=query type=text&gt; it returns "query"; any failure returns ID.
    ''' </summary>
    Public Function GetNameFromID(ByVal html As String, ByVal ID As String) As String
        ' Quotes are removed so that attribute values can be compared and cut without them.
        html = Strings.Replace(html, """", "")
        Try
            If InStr(html, "name=" & ID) > 0 Then
                Return ID
            Else
                'just find the name within the html element with the id
                Dim bSearch As Boolean = False
                Dim iStart As Integer
                Dim iEnd As Integer
                Dim sData As String
                ' When the id is absent, InStr gives 0, and the Mid call below throws on a start
                ' of 0, which sends control to the handler.
                iStart = InStr(LCase(html), "id=" & LCase(ID))
                Dim i As Integer = iStart
                Do
                    sData = Mid(html, i, 1)
                    If sData = "<" Then
                        bSearch = True
                        iStart = i
                    Else
                        i -= 1
                    End If
                Loop Until bSearch

                iEnd = InStr(iStart, html, ">")
                sData = Mid(html, iStart, iEnd - iStart)
                ' Adding 5 skips past "name=" itself; a tag with no name gives back ID.
                If InStr(sData, "name=") = 0 Then Return ID
                iStart = InStr(sData, "name=") + 5
                ' When name is the last attribute before ">", the value runs to the end of the tag.
                iEnd = InStr(iStart, sData, " ")
                If iEnd = 0 Then iEnd = Len(sData) + 1
                sData = Mid(sData, iStart, iEnd - iStart)
                Return sData
            End If
        Catch
            Return ID
        End Try
    End Function

#End Region

End Module
End Namespace
