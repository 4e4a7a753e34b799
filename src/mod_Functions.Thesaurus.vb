Imports ArticleMarketingRobot.cls_Search
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Web
Imports Microsoft.Win32
Imports mshtml
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Data.SQLite
Imports SHDocVw

Namespace ArticleMarketingRobot
Partial Module mod_Functions

    Public Function CleanURL(ByVal sURL As String) As String

        Dim sScheme As String = If(sURL.Trim.StartsWith("https://"), "https://", "http://")
        sURL = Replace(sURL, sScheme, "")
        sURL = Replace(sURL, "//", "/")
        sURL = sScheme & sURL
        sURL = Replace(sURL, "<br/>", "")
        sURL = Replace(sURL, "<input", "")
        sURL = Replace(sURL, "/>", "")
        Return sURL.Trim

    End Function


    ''' <summary>
    ''' The loop draws random numbers until the path does not exist on disk. The file itself is not
    ''' created here. runPath is concatenated directly, so it must end with a path separator.
    ''' </summary>
    Public Function NewImageFile() As String

        Dim NewName As String
        Do
            NewName = appData.runPath & "captchas\" & RandomNumber(1000000, 1) & "image.jpg"
        Loop Until Not FileExists(NewName)

        Return NewName

    End Function

    ''' <summary>
    ''' Works the same way as NewImageFile, but for the xml folder with an "rs.xml" suffix.
    ''' </summary>
    Public Function NewXMLFile() As String

        Dim NewName As String
        Do
            NewName = appData.runPath & "xml\" & RandomNumber(1000000, 1) & "rs.xml"
        Loop Until Not FileExists(NewName)

        Return NewName

    End Function

    ''' <summary>
    ''' An empty or non-numeric reply from datetime.php falls back to appData.currentDate, so the
    ''' caller always gets a string. The result is returned by assigning to the function name.
    ''' </summary>
    Public Function GetDateFromServer() As String

        Dim sDate As String = "", N As New cls_Nav

        Dim sURL As String = "http://www." & appData.sURL & "/datetime.php"

        sDate = N.QuickGetStr(sURL)
        If Not (IsNumeric(sDate)) Then sDate = ""

        If sDate = "" Then
            GetDateFromServer = appData.currentDate
        Else
            GetDateFromServer = sDate
        End If

        N = Nothing

    End Function


#Region " Startup "
    ''' <summary>
    ''' This parameterized property reads and writes the per-user Run key. Get also repairs entries.
    ''' The path check looks for any value whose data equals the exe path plus CommandLine, and
    ''' renames it to ProductName. The name check rewrites ProductName's data if it differs. For
    ''' example, an entry "Old"=path checked with Either is renamed and sets bPath; the name check
    ''' then finds the new entry and sets bName, so the result is True. Any exception is swallowed,
    ''' and Get then returns False.
    ''' </summary>
    Public Property Runonstartup(Optional ByVal CommandLine As String = Nothing, Optional ByVal Criteria As StartupCheckCriteria = StartupCheckCriteria.Either) As Boolean
        Get
            Try
                Dim sKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                ' Trim drops the trailing space left when CommandLine is Nothing or empty, so the
                ' stored value is just the exe path.
                Dim sCorrectString As String = Trim(Application.ExecutablePath & " " & CommandLine)
                Dim bName As Boolean
                Dim bPath As Boolean
                Dim sLookup As String
                If Not Criteria = StartupCheckCriteria.NameOnly Then
                    ' GetValueNames returns an array, so deleting a value inside the loop does not
                    ' disturb the enumeration. The loop stops at the first match anyway.
                    For Each sLookup In sKey.GetValueNames
                        If sKey.GetValue(sLookup) = sCorrectString Then
                            ' The entry is renamed by deleting it and writing the same data under
                            ' ProductName.
                            If Not sLookup = My.Application.Info.ProductName Then
                                sKey.DeleteValue(sLookup)
                                sKey.SetValue(My.Application.Info.ProductName, sCorrectString)
                            End If
                            bPath = True
                            Exit For
                        End If
                    Next
                End If
                If Not Criteria = StartupCheckCriteria.PathOnly Then
                    If sKey.GetValueNames.Contains(My.Application.Info.ProductName) Then
                        If Not sKey.GetValue(My.Application.Info.ProductName) = sCorrectString Then
                            sKey.SetValue(My.Application.Info.ProductName, sCorrectString)
                        End If
                        bName = True
                    End If
                End If
                ' The key is closed before the Select returns, because each Case returns directly.
                sKey.Close()
                Select Case Criteria
                    Case StartupCheckCriteria.Both : Return (bName And bPath)
                    Case StartupCheckCriteria.Either : Return (bName Or bPath)
                    Case StartupCheckCriteria.NameOnly : Return bName
                    Case StartupCheckCriteria.PathOnly : Return bPath
                End Select
            Catch : End Try
        End Get
        Set(ByVal value As Boolean)
            ' True writes or overwrites the ProductName entry. False deletes it only if it exists.
            ' All errors are ignored.
            Try
                Dim sKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                If value Then
                    sKey.SetValue(My.Application.Info.ProductName, Trim(Application.ExecutablePath & " " & CommandLine))
                Else
                    If sKey.GetValueNames.Contains(My.Application.Info.ProductName) Then
                        sKey.DeleteValue(My.Application.Info.ProductName)
                    End If
                End If
                sKey.Close()
            Catch : End Try
        End Set
    End Property
    ''' <summary>
    ''' This writes to the machine-wide Run key under a fixed value name, using a quoted path built
    ''' from programFiles. It is independent of the per-user entry managed by Runonstartup. There is
    ''' no Try, so registry errors reach the caller. DeleteValue with False does not throw when the
    ''' value is absent.
    ''' </summary>
    Public Sub RunAtStartup(ByVal bYes As Boolean)

        Dim sKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)

        If bYes = True Then
            sKey.SetValue("ArticleMarketingRobot", Chr(34) & appData.programFiles & "Article Marketing Robot.exe" & Chr(34))
        Else
            sKey.DeleteValue("ArticleMarketingRobot", False)
        End If

        sKey.Close()

    End Sub
#End Region


    ''' <summary>
    ''' Only LF is replaced, so a CRLF pair becomes CR followed by "&lt;br&gt;".
    ''' </summary>
    Public Function ConvertToHTML(ByVal sIn As String) As String

        Return Replace(sIn, vbLf, "<br>")

    End Function

    ''' <summary>
    ''' Set only by a populating DoThes call. Later non-populating calls keep reporting and looking
    ''' up this first keyword.
    ''' </summary>
    Dim v As String 'kw searched for, used with multi-part thes lookups
    ''' <summary>
    ''' A pipe-delimited list such as "|def1|def2|" of definitions already shown in lstDef. It
    ''' deduplicates across calls and is reset only when bPopulate is True.
    ''' </summary>
    Dim x As String 'got previous words
    ''' <summary>
    ''' bPopulate True starts a fresh lookup: it resets thes, x, v and lstDef. False appends to the
    ''' existing thes. Online and offline data are joined, split into sections on "--related--",
    ''' records on "--eol--", and fields on "|". Field 0 is display text, field 2 the definition and
    ''' field 4 the keyword. Every record is stored in thes, but only unseen definitions are listed.
    ''' No value is assigned to the function result.
    ''' </summary>
    Public Function DoThes(ByVal keyword As String, ByVal bPopulate As Boolean)

        Dim Nav As New Chilkat.Http
        Nav.UnlockComponent(appData.unlockChilkatHTTP)
        Nav.ConnectTimeout = 15

        Dim sSearch As String
        Dim sData(0) As String
        Dim sIn(0) As String
        Dim sOut() As String

        Dim i As Integer
        Dim iCount As Integer

        ' Records are written into the last slot of thes, and the array then grows by one. After
        ' each loop the final slot is therefore left unfilled.
        If bPopulate Then
            ReDim thes(0)
            x = "|"
            v = keyword
        Else
            ReDim Preserve thes(UBound(thes) + 1)
        End If

        With frmMain

            If bPopulate Then
                .lstDef.Items.Clear()
            End If

            .lstGroups.Items.Clear()


            '- Build lookup keyword
            keyword = LCase(Trim(keyword))
            sSearch = URLEncode(keyword)


            ' The originalkeyword comes from v, the keyword of the last populating call, not
            ' necessarily the keyword passed now.
            appData.originalkeyword = v


            LoadGroups()
            ' -1 clears any synonym group selection after LoadGroups refills the group list.
            appData.synGroupID = -1
            .pArticle.Text = "Original Word: " & appData.originalkeyword

            'retrieve thes data
            Dim OnlineData As String
            Dim OfflineData As String

            ' GetThesOnline markers: an empty string leaves the function with the lists already
            ' cleared, while "false" and "noresults" mean no online data. When contextualThes is
            ' off, OnlineData stays Nothing, which concatenates as "".
            If appData.contextualThes Then
                StatusBar.Panels(1).Text = "Retrieving Thesaurus Data"
                OnlineData = GetThesOnline(keyword)
                If OnlineData = "" Then Exit Function
                If OnlineData = "false" Then
                    OnlineData = ""
                End If
                If OnlineData = "noresults" Then
                    OnlineData = ""
                End If
            End If
            StatusBar.Panels(1).Text = "Done"
            Application.DoEvents()

            If appData.localThes Then
                ' The separator is added only when online data exists, which decides where offline
                ' data lands. With no online data, offline text becomes section 0. Online
                ' "m--related--r" plus offline gives three sections, with local at index 2. Online
                ' "m" alone plus offline gives two sections, and offline is then treated as
                ' related.
                If OnlineData <> "" Then OnlineData = OnlineData & "--related--"
                OfflineData = GetThesOffline1(appData.originalkeyword)
                OnlineData = OnlineData & OfflineData
            End If
            OnlineData = Replace(OnlineData, "&nbsp;", "")
            'one long string with all def seperated by --related--

            sData = Split(OnlineData, "--related--")
            '-1st line is definitions
            '-2nd line is related words
            '-3rd line is local thes
            'if it is the synsonyms then get the 3rd line
            sIn = Split(sData(0), "--eol--") 'maindef

            iCount = 0
            ' Each record ends in "--eol--", so the piece after the last one is empty and skipped.
            ' For example, "a--eol--b--eol--" splits into 3 pieces, and indices 0 and 1 are read.
            ' Records need at least five fields, or sOut(4) throws.
            For i = 0 To UBound(sIn) - 1
                sOut = Split(sIn(i), "|")

                ' The record is listed only if its definition is not already in x. It is still
                ' stored in thes below.
                If InStr(1, x, "|" & sOut(2) & "|") = 0 Then

                    'add to combo only if it is a primary def
                    'the first two defs are from the return and the replaced
                    If bPopulate Then
                        If appData.contextualThes Then
                            .lstDef.Items.Add(Trim(sOut(0)) & " - " & sOut(2))
                        Else
                            .lstDef.Items.Add(Trim(sOut(0)))
                        End If
                    End If
                    x = x & sOut(2) & "|"
                End If

                'add it to the collection
                thes(UBound(thes)).keyword = Trim(sOut(4))
                thes(UBound(thes)).def = sOut(2)
                thes(UBound(thes)).related = False
                thes(UBound(thes)).recent = False
                ReDim Preserve thes(UBound(thes) + 1)
                iCount = iCount + 1 'add to counter
                Application.DoEvents()
            Next

            ' With three sections, the local thesaurus is at index 2. It is processed before the
            ' related section so its definitions claim x first.
            If UBound(sData) = 2 Then
                'local if any
                ReDim sIn(0)
                sIn(0) = "-1"
                sIn = Split(sData(2), "--eol--")
                ' The header is added only when the section has a non-empty first record.
                If sIn(0) <> "-1" And sIn(0) <> "" Then
                    If bPopulate Then
                        .lstDef.Items.Add("---Local Thes---")
                    End If
                End If
                For i = 0 To UBound(sIn) - 1
                    sOut = Split(sIn(i), "|")

                    If InStr(1, x, "|" & sOut(2) & "|") = 0 Then

                        'add to combo only if it is a primary def
                        'the first two defs are from the return and the replaced
                        If bPopulate Then
                            .lstDef.Items.Add(Trim(sOut(0)))
                        End If
                        x = x & sOut(2) & "|"
                    End If

                    'add it to the collection
                    thes(UBound(thes)).keyword = Trim(sOut(4))
                    thes(UBound(thes)).def = sOut(2)
                    thes(UBound(thes)).related = False
                    thes(UBound(thes)).recent = False
                    ReDim Preserve thes(UBound(thes) + 1)
                    iCount = iCount + 1 'add to counter
                Next
            End If

            'this is only if it is message 1
            If UBound(sData) > 0 Then

                ReDim sIn(0)
                sIn(0) = "-1"
                sIn = Split(sData(1), "--eol--")
                If sIn(0) <> "-1" And sIn(0) <> "" Then
                    If bPopulate Then
                        .lstDef.Items.Add("-----Related-----")
                    End If
                End If
                For i = 0 To UBound(sIn) - 1
                    sOut = Split(sIn(i), "|")

                    If InStr(1, x, "|" & sOut(2) & "|") = 0 Then

                        'add to combo only if it is a primary def
                        'the first two defs are from the return and the replaced
                        If bPopulate Then
                            .lstDef.Items.Add(Trim(sOut(4)) & " - " & sOut(2))
                        End If
                        x = x & sOut(2) & "|"
                    End If

                    'add it to the collection
                    thes(UBound(thes)).keyword = Trim(sOut(4))
                    thes(UBound(thes)).def = sOut(2)
                    thes(UBound(thes)).related = True
                    thes(UBound(thes)).recent = False
                    ReDim Preserve thes(UBound(thes) + 1)
                    iCount = iCount + 1 'add to counter
                Next
            End If

            ' With zero records, the list is cleared and given a placeholder even on a
            ' non-populating call, which discards earlier entries.
            If iCount = 0 Then
                .lstDef.Items.Clear()
                .lstDef.Items.Add("No Results")
            End If

            If bPopulate Then
                If .lstDef.Items.Count > 0 Then
                    .lstDef.SelectedIndex = 0
                    ' Selecting the first item and calling DoLstDefClick loads its details as if
                    ' the user had clicked it.
                    .DoLstDefClick()
                End If
            End If

        End With


    End Function

    ''' <summary>
    ''' The serial-keyed lookup is tried first. Its "noresults" or any non-blank reply is returned
    ''' as is. A blank reply triggers scraping of thesaurus.com pages; the raw HTML is then
    ''' converted through PostThes. When returning normally, the result is never empty: every
    ''' remaining empty case ends in the fallback below, which maps an empty reply to "noresults".
    ''' </summary>
    Public Function GetThesOnline(ByVal kw As String) As String

        Dim Nav As New cls_Nav
        Dim html As String = ""
        Dim Output As String
        Dim iPage As Integer = 1
        Dim bFound As Boolean = False
        Dim sReturn As String = ""
        Dim Final As String = ""
        Dim filtered As String
        Dim UKWORD As String
        Dim sURL As String

        UKWORD = URLEncode(kw)
        '--we should first try to use the old algorithm.
        sURL = "http://www.publisher.example/GetThes.php?cb=" & appData.sSerial & "&kw=" & UKWORD
        Output = Nav.QuickGetStr(sURL)
        If Output = "noresults" Then
            Final = Output
        Else
            If Trim(Output) = "" Then

                Do
                    Output = Nav.QuickGetStr("http://thesaurus.com/browse/" & UKWORD & "?page=" & CStr(iPage))
                    html = html & Output

                    ' Both markers are tested against the accumulated HTML, not just the latest
                    ' page. On page 1, the absence of a PREVIOUS link ends the loop after a single
                    ' request.
                    If InStr(1, html, "id=" & Chr(34) & "nea" & Chr(34) & ">NEXT") > 0 Then
                        bFound = True
                    End If
                    If iPage = 1 And InStr(1, html, "id=" & Chr(34) & "nea" & Chr(34) & ">PREVIOUS") = 0 Then
                        bFound = True
                    End If

                    iPage = iPage + 1
                    Application.DoEvents()

                Loop Until bFound = True

                If bFound Then
                    If InStr(1, LCase(html), "no thesaurus results") > 0 Then
                        Final = "noresults"
                    Else
                        sReturn = PostThes(kw, html)
                        filtered = sReturn

                        ' An empty PostThes reply leaves Final empty, so the fallback below
                        ' queries the lookup URL again.
                        If filtered = "" Then
                            Output = Nav.QuickGetStr(sURL)
                        Else
                            Final = filtered
                        End If

                    End If
                End If
            Else
                Final = Output
            End If

        End If
        If Final = "" Then
            Output = Nav.QuickGetStr(sURL)
            If Output = "" Then Output = "noresults"
            Final = Output
        End If
        Return Final
    End Function

    ''' <summary>
    ''' The lowercased page is split on "the_content", and the text before the first marker is
    ''' skipped. Each chunk is cut at its first "&lt;/table&gt;". Mid keeps P characters, so
    ''' "abc&lt;/table&gt;" gives "abc&lt;". Regexes then strip tags and turn labels into [[...]]
    ''' markers. The joined text is posted to InsertThes.php, and the server's reply is the result.
    ''' </summary>
    Public Function PostThes(ByVal kw As String, ByVal html As String) As String

        Dim newhtml As String
        newhtml = LCase(html)

        Dim P As Integer
        'strip out all but thes info

        Dim ss As String = ""
        Dim bg As Boolean = False

        Dim sPa() As String = Split(newhtml, "the_content")

        For i As Integer = 1 To UBound(sPa)

            newhtml = sPa(i)
            P = InStr(1, newhtml, "</table>")
            If P > 0 Then
                newhtml = Mid(newhtml, 1, P)
            End If

            Dim RX As Regex

            ' "." does not match newlines, so "(.|\n)+?" lets each lazy pattern span lines while
            ' stopping at the first closing token.
            RX = New Regex("notes:(.|\n)+?</tr>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<script(.|\n)+?</script>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<style(.|\n)+?</style>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<a class(.|\n)+?>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<table(.|\n)+?>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</table>")
            newhtml = RX.Replace(newhtml, "")

            ' A plain "<td>" must go first. The "<td(.|\n)+?>" pattern needs at least one
            ' character before ">", so on "<td>" it would run on to the next ">" and remove text.
            RX = New Regex("<td>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<td(.|\n)+?>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</td>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<tr>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</tr>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<b>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</b>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</a>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<h2>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</h2>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<span>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</span>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<i>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</i>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("thesaurus results")
            newhtml = RX.Replace(newhtml, "]]")

            RX = New Regex("main entry:")
            newhtml = RX.Replace(newhtml, "[[main entry]]")

            RX = New Regex("part of speech:")
            newhtml = RX.Replace(newhtml, "[[part of speech]]")

            RX = New Regex("definition:")
            newhtml = RX.Replace(newhtml, "[[definition]]")

            RX = New Regex("synonyms:")
            newhtml = RX.Replace(newhtml, "[[synonyms]]")

            RX = New Regex("antonyms:")
            newhtml = RX.Replace(newhtml, "[[antonyms]]")

            ' The full informal-usage note is removed before bare asterisks. Otherwise " =
            ' informal/non-formal usage" would be left behind.
            RX = New Regex("\* = informal/non-formal usage")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("\*")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("related words(.|\n)+?</html>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<a(.|\n)+?>")
            newhtml = RX.Replace(newhtml, "")

            ' Bare "<div>" tags are removed first so their content survives. The block pattern
            ' after this removes attributed divs together with their contents.
            RX = New Regex("<div>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("<div(.|\n)+?</div>")
            newhtml = RX.Replace(newhtml, "")

            RX = New Regex("</div>")
            newhtml = RX.Replace(newhtml, "")

            ' Removing quotes and any remaining angle brackets leaves plain text with only the
            ' [[...]] and ]] markers as structure.
            newhtml = Replace(newhtml, Chr(34), "")
            newhtml = Replace(newhtml, ">", "")
            newhtml = Replace(newhtml, "<", "")

            bg = False

            If InStr(newhtml, "<div>related") > 0 Then bg = True
            ' Chunks containing "concept:" are left out of the posted text.
            If InStr(newhtml, "concept:") > 0 Then bg = True

            If bg = False Then ss = ss & newhtml

        Next

        Dim sURL As String = "http://www.publisher.example"
        newhtml = ""

        Dim req As New Chilkat.HttpRequest
        Dim N As New Chilkat.Http
        N.UnlockComponent(appData.unlockChilkatHTTP)
        req.Path = "InsertThes.php"
        req.AddParam("html", ss)
        req.AddParam("kw", kw)
        req.AddParam("cb", appData.sSerial)


        ' The request is sent as a form POST to port 80 without SSL, with 30-second timeouts.
        req.UsePost()

        Dim port As Long = 80
        Dim ssl As Boolean = False

        N.ConnectTimeout = 30
        N.ReadTimeout = 30

        Dim respt As Chilkat.HttpResponse = N.SynchronousRequest(sURL, CInt(port), ssl, req)
        ' With bRetryTO set, the request is always sent a second time, and only the second
        ' response is kept.
        If appData.bRetryTO Then respt = N.SynchronousRequest(sURL, CInt(port), ssl, req)

        ' Check for failure
        If (respt Is Nothing) Then
            ' When there is no response, Chilkat's error text is returned. Callers then receive it
            ' as non-empty data.
            newhtml = N.LastErrorText
        Else
            newhtml = respt.BodyStr
        End If

        Return newhtml

    End Function

    ''' <summary>
    ''' Dir keeps enumeration state between calls, so this loop must not be interleaved with another
    ''' Dir search. An empty directory returns 0.
    ''' </summary>
    Public Function CountFiles(ByVal dirIn As String) As Integer

        Dim intRUN As Long
        Dim sFile As String

        sFile = Dir$(dirIn & "\" & "*.*")

        Do While Len(sFile)
            intRUN = intRUN + 1
            sFile = Dir()
        Loop

        Return CInt(intRUN)

    End Function
    Public Function SetAttrFunc(ByVal loc As String) As Boolean

        ' On success, execution falls through into errTrap with Err.Number 0 and returns True. Any
        ' error jumps there with a non-zero number and returns False.
        On Error GoTo errTrap

        Dim Success As Boolean = True

        SetAttr(loc, vbNormal)

errTrap:
        If Not Err.Number = 0 Then
            Success = False
        End If

        Return Success

    End Function
    ''' <summary>
    ''' CommandLine receives the process command line with the separator removed. The separator is
    ''' present only when this is a relaunch carrying the updater's parameters. In that case, the
    ''' leftover autoupdate.exe is deleted and no check runs. Otherwise, update1.dat is read as
    ''' "version|value".
    ''' </summary>
    Public Function AutoUpdate(ByRef CommandLine As String) As Boolean

        Dim sSep As String = "&**#@!"

        Dim sProgName As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Name

        Dim sCurrentVerFile As String = "update1.dat"
        Dim sURL As String = "http://www.publisher.example/latest/"
        Dim sPath As String = sURL

        CommandLine = Replace(Command(), sSep, "")
        If InStr(Command(), sSep) > 0 Then
            Try
                System.IO.File.Delete(Application.StartupPath & "\autoupdate.exe")
            Catch ex As Exception

            End Try
            Return False
        End If

        Dim bUpdate As Boolean = False

        Try

            Dim nAV As New cls_Nav
            Dim html As String = nAV.QuickGetStr(sPath & sCurrentVerFile)

            If html <> "" Then

                Dim sa() As String = Split(html, "|")

                ' This compares two strings, not numeric versions.
                If sa(0) > Application.ProductVersion Then

                    ' The updater receives a pipe-delimited list: exe path, base URL, the second
                    ' field of update1.dat, the separator and the original command line. Passing
                    ' the separator back is how the relaunch is recognised above.
                    Dim sParameters As String = _
                        Application.ExecutablePath & _
                        "|" & sPath & "|" & sa(1) & "|" & sSep & "|" & Command()

                    Dim sN() As Byte = nAV.ckQuickNoHTTPBytes(sURL & "autoupdate.exe")

                    If sN.Length > 0 Then

                        Dim FS As New FileStream(Application.StartupPath & "\autoupdate.exe", FileMode.Create)
                        FS.Write(sN, 0, sN.Length)
                        FS.Close()
                        Process.Start(Application.StartupPath & "\autoupdate.exe", sParameters)

                    End If

                    nAV = Nothing
                    ' bUpdate becomes True whenever a newer version is reported, even if the
                    ' download was empty and no updater was started.
                    bUpdate = True

                End If

            End If

        Catch ex As Exception

            ' Any exception lands here, including a reply without "|", where sa(1) throws. The
            ' build is then treated as expired and the user is offered the program folder or the
            ' website.
            bUpdate = True
            appData.bHideSplash = True

            Dim iAnswer As Integer = MsgBox("This Build of Article Marketing Robot has Expired" & _
                    vbNewLine & vbNewLine & "You have two options on how to update your software." & _
                    vbNewLine & vbNewLine & "Option 1 - For Vista and 7 Users (Click Yes):" & _
                    vbNewLine & vbNewLine & "Step 1: A folder to " & Chr(34) & "Program Files\Article Marketing Robot" & Chr(34) & " will open." & _
                    vbNewLine & vbNewLine & "Step 2: Right-Click " & Chr(34) & "Article Marketing Robot.exe" & Chr(34) & " " & _
                    vbNewLine & vbNewLine & "Step 3: Select " & Chr(34) & "Run as Administrator" & Chr(34) & _
                    vbNewLine & vbNewLine & "This will allow the software to automatically self-update." & _
                    vbNewLine & vbNewLine & "Option 2 (Click No):" & _
                    vbNewLine & vbNewLine & "You will be taken to the Article Marketing Robot Website" & _
                    vbNewLine & "where you can find further instructions on how to update " & _
                    vbNewLine & "your software manually.", vbYesNo, "Expired Article Marketing Robot Build")
            If iAnswer = vbYes Then
                Process.Start("explorer.exe", appData.programFiles)
            Else
                OpenBrowser("http://www.publisher.example/latest.php", False)
            End If

        End Try

        Return bUpdate

    End Function

End Module
End Namespace
