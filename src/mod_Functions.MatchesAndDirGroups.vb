Option Explicit On
Imports ADODB
Imports System.Text.RegularExpressions

Imports JRO

Namespace ArticleMarketingRobot
Partial Module mod_Functions

#Region "DB Access"


    ''' <summary>
    ''' Compacts the Jet database into a side file after optionally saving a uniquely named copy of
    ''' the original; every error is caught, and it is reported only when bShow is True, so silent
    ''' callers get no sign of failure.
    ''' </summary>
    Public Sub CleanupDB(Optional ByVal bShow As Boolean = True, Optional ByVal bDoBackup As Boolean = True)
        Try
            ' Releases the shared recordset first so that no open handle holds the database file
            ' during the compact.
            CloseRS()
            If bShow = True Then
                MsgBox("Database Clean up Initiated. Please Note:" & vbNewLine & _
                  "This can take around 10 minutes and will look like AMR is frozen." & vbNewLine & _
                  "Just let it work and things will be ok.", , "Database Cleanup")
            End If
            StatusBar.Panels(1).Text = "Compacting Database - Please Wait (AMR May Appear Frozen)"
            ' Lets the status text repaint before the long blocking compact starts.
            Application.DoEvents()
            ' Dropping these optional HTML columns shrinks the file before compacting; the check
            ' prevents an error when a column is already gone.
            If DoesFieldExist("ArticlesToSites", "html") = True Then runSQL("alter table ArticlesToSites drop column HTML", "")
            If DoesFieldExist("accountstosites", "html") = True Then runSQL("alter table accountstosites drop column HTML", "")

            ' JRO's CompactDatabase requires that the destination file not exist, so any leftover
            ' .bac from an earlier run is deleted first.
            If mod_FileIO.FileExists(appData.dbLoc & ".bac") = True Then
                Kill(appData.dbLoc & ".bac")
            End If
            Dim sPath As String = appData.dbLoc
            If bDoBackup = True Then
                Dim sRecoveryBackup As String
                ' Keeps drawing new random names until one is unused, so an earlier recovery copy
                ' is never overwritten.
                Do
                    sRecoveryBackup = appData.dbLoc & RandomString(&HA) & "PreCompactRepair.mdb"
                Loop While mod_FileIO.FileExists(sRecoveryBackup) = True
                If System.IO.File.Exists(sPath) = True Then
                    System.IO.File.Copy(sPath, sRecoveryBackup)
                End If
            End If
            Dim jEngine As New JetEngine
            ' Engine Type 5 writes the compacted copy in Jet 4.0 format to dbLoc plus ".bac"; the
            ' source file is left unchanged by this call.
            jEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & appData.dbLoc, _
                                           "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & appData.dbLoc & _
                                           ".bac;Jet OLEDB:Engine Type=5")

            mod_FileIO.CopyFile(appData.dbLoc)

        Catch ex As Exception
            If bShow = True Then
                MsgBox("Compact/Repair: " & ex.Message)
            End If
        End Try
    End Sub


#End Region

#Region "Misc Functions"
    ''' <summary>
    ''' Builds a lowercase token from size random draws; a draw of 10 to 35 adds one letter, and any
    ''' other value adds its decimal digits, so the result can be longer than size.
    ''' </summary>
    Public Function RandomString(ByVal size As Integer) As String
        Dim x As Integer
        Dim str As String
        Dim rNum As Integer

        For x = 0 To size - 1
            rNum = RandomNumber(35, &HA)

            ' Example: a draw of 12 gives "C" and a draw of 7 gives "7"; after the final LCase
            ' these become "c7".
            Select Case rNum
                Case 10
                    str = "A"
                Case 11
                    str = "B"
                Case 12
                    str = "C"
                Case 13
                    str = "D"
                Case 14
                    str = "E"
                Case 15
                    str = "F"
                Case 16
                    str = "G"
                Case 17
                    str = "H"
                Case 18
                    str = "I"
                Case 19
                    str = "J"
                Case 20
                    str = "K"
                Case 21
                    str = "L"
                Case 22
                    str = "M"
                Case 23
                    str = "N"
                Case 24
                    str = "O"
                Case 25
                    str = "P"
                Case 26
                    str = "Q"
                Case 27
                    str = "R"
                Case 28
                    str = "S"
                Case 29
                    str = "T"
                Case 30
                    str = "U"
                Case 31
                    str = "V"
                Case 32
                    str = "W"
                Case 33
                    str = "X"
                Case 34
                    str = "Y"
                Case 35
                    str = "Z"

                Case Else
                    str = CStr(rNum)
            End Select

            RandomString += str
        Next x

        RandomString = LCase(RandomString)

    End Function

    Public Function GetPR(ByVal prURL As String) As String
        ' Page Rank
        Dim pr As cls_PageRank = New cls_PageRank
        GetPR = pr.ReturnPageRank(prURL)
        pr = Nothing
    End Function

    ''' <summary>
    ''' Asks the remote lookup service about url, sending the stored serial along with it; only the
    ''' exact reply "false" counts as not found.
    ''' </summary>
    Public Function LookUpDirectory(ByVal url As String) As Boolean
        Dim params As New Chilkat.HttpRequest
        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        params.AddParam("url", url)
        params.AddParam("cb", appData.sSerial)
        Dim navGo As New cls_Nav
        Dim sResp As String = navGo.ChilkatSubmit("http://www." & appData.sURL & "/lookupSite2.php", params, http, False, "", 1, -1)

        Dim bFound As Boolean
        ' Any other reply, including an empty or error text, is treated as found.
        If sResp = "false" Then
            bFound = False
        Else
            bFound = True
        End If

        navGo = Nothing : params = Nothing : http = Nothing
        Return bFound
    End Function


    ''' <summary>
    ''' Takes the numeric prefix from text shaped like "12 - Title" and returns "12"; "Default" or a
    ''' non-numeric prefix returns the string "false", not a Boolean.
    ''' </summary>
    Public Function GetArtID(ByVal sIn As String) As String
        If sIn = "Default" Then Return "false"
        Dim sArr() As String = Split(sIn, " - ")
        If IsNumeric(sArr(0)) = False Then Return "false"
        Return sArr(0)

    End Function

    Public Function RemoveHTML(ByVal sIn As String) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns capture group MatchIndex of the first case-insensitive match; On Error Resume Next
    ''' means that when there is no match the error is skipped and the function returns Nothing.
    ''' </summary>
    Public Function GetSubMatch(ByVal inpStr As String, ByVal inpPattern As String, Optional ByVal MatchIndex As Integer = 0) As String
        On Error Resume Next
        Dim oMatches As Object, oMatch As Object
        Dim oRegExp As Object = CreateObject("VBScript.RegExp")
        oRegExp.Pattern = inpPattern
        oRegExp.IgnoreCase = True
        oRegExp.Global = True
        oMatches = oRegExp.Execute(inpStr)
        oMatch = oMatches(0)
        GetSubMatch = oMatch.SubMatches(MatchIndex)
    End Function

    ''' <summary>
    ''' Gathers every case-insensitive match; with the default SubMatchIndex of -1 it stores whole
    ''' matched text, and otherwise it stores that capture group from each match.
    ''' </summary>
    Public Function GetAllMatch(ByVal patrn As String, ByVal strng As String, Optional ByVal SubMatchIndex As Integer = -1) As Collection
        Dim colMatches As New Collection
        Dim iCount As Object, oMatch As Object, oMatches As Object
        Dim oRegExp As Object = CreateObject("VBScript.RegExp")
        oRegExp.Pattern = patrn
        oRegExp.IgnoreCase = True
        oRegExp.Global = True
        oMatches = oRegExp.Execute(strng)
        For Each oMatch In oMatches
            iCount = iCount + 1
            If SubMatchIndex >= 0 Then
                colMatches.Add(oMatch.SubMatches(SubMatchIndex))
            Else
                colMatches.Add(oMatch.Value)
            End If
        Next
        GetAllMatch = colMatches
    End Function

#End Region


    Public Structure LA_Struct    ' STRUCTURE to contain URL/label pairs.
        Dim url As String
        Dim anchor As String
    End Structure

    ''' <summary>
    ''' Returns Nothing for a Nothing input; otherwise it returns one url/anchor pair per
    ''' &lt;a&gt;...&lt;/a&gt; element in document order, and the non-greedy pattern stops at the
    ''' first closing tag.
    ''' </summary>
    Public Function GetURLandAnchor(ByVal html As String) As LA_Struct()
        Dim i As Integer
        If html Is Nothing Then Exit Function
        Dim mcLinks As MatchCollection = Regex.Matches(html, "(<a\b.*?>.*?</a>)", RegexOptions.Singleline)
        ' The upper bound equals the match count, so the array has one more slot than there are
        ' links and that last slot stays an empty structure.
        ReDim GetURLandAnchor(mcLinks.Count)
        i = 0
        For Each mLink As Match In mcLinks
            Dim sLink As String = mLink.Groups(1).Value
            Dim la As LA_Struct = New LA_Struct()
            Dim mHref As Match = Regex.Match(sLink, "href=\""(.*?)\""", RegexOptions.Singleline)
            If mHref.Success Then
                la.url = mHref.Groups(1).Value
            End If
            ' Comparing with Nothing is also True for an empty string, so both a missing href and
            ' href="" lead to the single-quoted attempt.
            If la.url = Nothing Then
                mHref = Regex.Match(sLink, "href=\'(.*?)\'", RegexOptions.Singleline)
                If mHref.Success Then
                    la.url = mHref.Groups(1).Value
                End If
            End If
            ' Strips every tag along with the whitespace around it, so the anchor of <a href="x">
            ' <b>Hi</b> </a> becomes "Hi".
            Dim sAnchor As String = Regex.Replace(sLink, "\s*<.*?>\s*", "", RegexOptions.Singleline)
            la.anchor = sAnchor
            GetURLandAnchor.SetValue(la, i)
            i += 1
        Next
    End Function

    ''' <summary>
    ''' Maps page text to the configured failure reason; entries are checked in array order,
    ''' case-insensitively, and the first one whose text appears and whose result is set wins.
    ''' </summary>
    Function GetQuickReason(ByRef html As String) As String
        GetQuickReason = "unknown"
        ' An empty reason table returns "Quick Result Error", while a non-empty table with no
        ' match returns "unknown".
        If appData.quickReason.Length = 0 Then Return "Quick Result Error"

        Try
            ''for each reason, if it's in the html, set "GetQuickReason" = to the result.
            For i As Integer = 0 To UBound(appData.quickReason)
                If InStr(1, LCase(html), LCase(appData.quickReason(i).sLookfor)) > 0 Then
                    If Not appData.quickReason(i).sResult Is Nothing Then
                        GetQuickReason = appData.quickReason(i).sResult
                        Exit Function
                    End If
                End If

            Next
        Catch
            ' Any exception raised during the scan returns this same label, not only an
            ' out-of-memory one.
            GetQuickReason = "OutOfMemoryException"
        End Try
    End Function


    ''' <summary>
    ''' Prompts for a group name and inserts it for the current product unless that product already
    ''' has a group with the same name; the combo lists are reloaded afterward, even for a blank
    ''' name.
    ''' </summary>
    Public Function AddDirGroupName()
        Dim sName As String = InputBox("Enter a Directory Group Name", "Add Directory Group")
        ' "Select" is the placeholder first item in every group combo, so a group with that name
        ' could not be told apart from it.
        If sName = "Select" Then
            MsgBox("Invalid Group Name", , "Error")
            Exit Function
        End If
        If Trim(sName) <> "" Then
            ' Doubles single quotes so the name can sit inside a SQL string literal.
            Dim sSafeName As String = Replace(Trim(sName), "'", "''")
            Dim sSafeProduct As String = Replace(frmMain._sProduct, "'", "''")
            Dim sSQL As String = "select name, dirid from dirgroups where name = '" & sSafeName & "' and product = '" & sSafeProduct & "'"
            GetRecord(sSQL, "")
            If rs.EOF Then
                Dim ds As New cls_dbData
                ds.NewStruct("select product, name, dirid from dirgroups where name = '" & sSafeName & "' and product = '" & sSafeProduct & "'", "")
                ds.AddParam("name", Trim(sName))
                ' A dirid of -1 marks the row as the group definition itself, which is the only
                ' kind of row DoLoadDirGroups lists.
                ds.AddParam("dirid", -1)
                ds.AddParam("product", frmMain._sProduct)
                ds.DoDB(False, True)
                ds = Nothing
            Else
                MsgBox("Directory Group Already Exists!", , "Error")
            End If
            CloseRS()
        End If
        LoadDirGroups()
        frm_SelectDirGroup.cboDirGroups.Text = sName.Trim

    End Function

    ''' <summary>
    ''' Fills the combo for "amr" or "bka" and appends the same names to the shared selection combo;
    ''' it does not clear that shared combo.
    ''' </summary>
    Sub DoLoadDirGroups(ByVal sProduct As String)
        Dim cbo As ComboBox = Nothing
        Dim sSQL As String
        Select Case sProduct
            Case "amr"
                cbo = frmMain.cboDirGroups
            Case "bka"
                cbo = frmMain.cbo_bka_groups
        End Select
        sSQL = "select name from dirgroups where dirid = -1 and product = '" & Replace(sProduct, "'", "''") & "'"
        GetRecord(sSQL, "")
        cbo.Items.Clear()
        cbo.Items.Add("Select")
        Do While Not rs.EOF
            cbo.Items.Add(rs.Fields("name").Value)
            frm_SelectDirGroup.cboDirGroups.Items.Add(rs.Fields("name").Value)
            rs.MoveNext()
        Loop
        CloseRS()
        cbo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The shared combo is cleared once here, so after both calls it holds "Select", then the amr
    ''' groups, then the bka groups.
    ''' </summary>
    Sub LoadDirGroups()
        frm_SelectDirGroup.cboDirGroups.Items.Clear()
        frm_SelectDirGroup.cboDirGroups.Items.Add("Select")
        DoLoadDirGroups("amr")
        DoLoadDirGroups("bka")
        frm_SelectDirGroup.cboDirGroups.SelectedIndex = 0
    End Sub

End Module
End Namespace
