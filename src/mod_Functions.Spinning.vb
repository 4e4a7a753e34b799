Imports System.Text
Imports ArticleMarketingRobot
Imports System.Text.RegularExpressions

Namespace ArticleMarketingRobot
Partial Module mod_Functions

    '------------------------------------------------------------------------------------

    Public Function GetWebError(ByVal html As String) As Boolean
        Dim I As Integer
        ' The result starts False, and a blank or whitespace-only page counts as an error. The
        ' pattern loop still runs afterwards but can only set True again.
        GetWebError = False
        If Trim(html) = "" Then GetWebError = True
        For I = 0 To UBound(appData.webErrors)
            ' The page and each pattern are both lower-cased before the binary InStr, so the match
            ' ignores case. The first pattern found ends the search.
            If InStr(1, LCase(html), LCase(appData.webErrors(I)), CompareMethod.Binary) > 0 Then
                GetWebError = True
                Exit For
            End If
        Next
    End Function

    '------------------------------------------------------------------------------------

    Public Sub GetLoginDetails(ByVal sProduct As String, ByVal email As String, ByVal idno As Integer, ByRef uname As String, ByRef pword As String)

        Dim sDBTable As String = ""
        Dim sAccountTable As String = ""
        Dim sSQL As String
        Dim gotLoginDetails As Boolean = False
        Dim sTemplate As String
        Dim sitesX() As sites_type
        ' Single quotes are doubled so the address can sit inside a quoted SQL literal.
        Dim sEmail As String = Replace(email, "'", "''")

        ' The product code picks three things: the per-site login table, the shared account table
        ' and the site list. "amr" selects SitesToLogin, accounts and sites; "bka" selects
        ' BookmarkSitesToLogin, bookmarkAccounts and sites_bka. Any other code leaves both table
        ' names empty.
        Select Case sProduct
            Case "amr"
                sDBTable = "SitesToLogin"
                sAccountTable = "accounts"
                sitesX = sites
            Case "bka"
                sDBTable = "BookmarkSitesToLogin"
                sAccountTable = "bookmarkAccounts"
                sitesX = sites_bka
        End Select

        ' get login details from the database if saved else get them from accounts table
        sSQL = "select username, password from " & sDBTable & " where email = '" & sEmail & "' and idno = " & idno
        ' GetRecord fills the shared rs recordset. If a row was saved earlier for this email and
        ' site number, its username and password win and the account table is not read.
        GetRecord(sSQL, "")
        If Not rs.EOF Then
            uname = rs.Fields("username").Value
            pword = rs.Fields("password").Value
            gotLoginDetails = True
        End If
        ' rs is closed here because the fallback queries below reuse the same shared recordset.
        CloseRS()
        If Not gotLoginDetails Then
            Dim I As Integer
            Dim site As String
            ' Every site is scanned without stopping. If several entries share the idno, the type
            ' of the last one is used.
            For I = 0 To UBound(sitesX)
                If sitesX(I).idno = idno Then
                    site = sitesX(I).type
                End If
            Next
            ' The site type's LOGINHOW step from loginSteps decides the login name. "FirstLast"
            ' takes the account's username column; anything else uses the account's email address
            ' as the user name.
            sTemplate = GetFromSteps(site, "LOGINHOW", loginSteps)
            If sTemplate = "FirstLast" Then
                sSQL = "select username, password from " & sAccountTable & " where email = '" & sEmail & "'"
                GetRecord(sSQL, "")
                uname = rs.Fields("username").Value
            Else
                sSQL = "select email, password from " & sAccountTable & " where email = '" & sEmail & "'"
                GetRecord(sSQL, "")
                uname = rs.Fields("email").Value
            End If
            pword = rs.Fields("password").Value
            ' When the serial length is neither 8 nor 15, the password handed back is the same
            ' value as the user name.
            If Not Len(appData.sSerial) = 8 And Not Len(appData.sSerial) = 15 Then pword = uname
            CloseRS()
        End If
    End Sub

    '------------------------------------------------------------------------------------

    Public Sub UpdateLoginDetails(ByVal sProduct As String, ByVal email As String, ByVal idno As Integer, ByRef uname As String, ByRef pword As String)

        Dim db As New cls_dbData
        Dim sSQL As String
        Dim sDBtable As String
        Dim sEmail As String = Replace(email, "'", "''")

        Select Case sProduct
            Case "amr"
                sDBtable = "SitesToLogin"
            Case "bka"
                sDBtable = "bookmarkSitesToLogin"
        End Select

        ' Saving is delete-then-insert. Removing any existing row for this email and site number
        ' first keeps this routine from leaving more than one row per pair.
        RunSQL("delete from " & sDBtable & " where email = '" & sEmail & "' and idno = " & idno, "")

        ' This select gives cls_dbData the table, the columns and the row filter. Only the SQL
        ' text uses the quote-doubled address; AddParam below receives the address exactly as
        ' passed in.
        sSQL = "select username, password, email, idno from " & sDBtable & " where email = '" & sEmail & "' and idno = " & idno
        With db
            .NewStruct(sSQL, "")
            .AddParam("email", email)
            .AddParam("idno", idno)
            .AddParam("username", uname)
            .AddParam("password", pword)
            .DoDB(False, True)
        End With
    End Sub

    '------------------------------------------------------------------------------------

    Public Function SpinIt2(ByVal sIn As String, Optional ByVal sWhere As String = "", Optional ByVal bPreview As Boolean = False) As String

        Dim s_spintext() As String
        Dim I As Long
        Dim a() As String
        Dim c As Integer
        Dim sWord As String
        Dim l As Integer
        Dim carry_over As String
        Dim sRest As String

        Dim t, r, passes As Integer
        Dim done, bOkay, bParaNotThere As Boolean
        Dim temp As String

        ' Message shown when the counts of "{" and "}" differ. sWhere names the place being spun
        ' so the user can find it.
        Dim sError As String = "{ | | } - Syntax error in " & sWhere

        SpinIt2 = sIn

        ' start with check the number of open and closed braces match

        bParaNotThere = True

        sIn = SpinIt2
        ' Blank or whitespace-only input returns an empty string, not the original text.
        If Trim(sIn) = "" Then Return ""
        ' Braces are counted by splitting on each one. For example, "{a|b} {c|d}" gives UBound 2
        ' for both "}" and "{", so the counts match.
        a = Split(sIn, "}")
        c = UBound(a)
        a = Split(sIn, "{")
        l = UBound(a)
        ' On a mismatch, preview mode asks the user, and answering Yes spins the text anyway.
        ' Outside preview, "-error" is returned and a message is shown unless sWhere is "pen".
        If c <> l Then
            If bPreview Then
                If MsgBox(sError & vbCrLf & "Continue?", MsgBoxStyle.YesNo, "Syntax Error") <> MsgBoxResult.Yes Then Return "-error"
            Else
                If sWhere <> "pen" Then
                    MsgBox(sError)
                End If
                Return "-error"
            End If
        End If

        ' Text with no braces at all skips spinning and the a/an step, and comes back unchanged.
        If InStr(sIn, "{") = 0 And InStr(sIn, "}") = 0 Then bParaNotThere = False
        bOkay = False

        If bParaNotThere Then

            done = False

            ' while there still human readable text in braces which need to be spun

            Do
                passes = passes + 1

                ' this gets rid of the carry over to make parsing easier
                s_spintext = Regex.Split(sIn, "([{])")
                sIn = ""
                Dim buff As New System.Text.StringBuilder

                I = 0
                While I <= UBound(s_spintext)
                    ' check if item in array is opening brace
                    If Trim(s_spintext(I)) = "{" Then
                        ' items in array have to use brace as part of it otherwise split up the above names and addresses try etc won't be captured in the regex
                        carry_over = "{" & s_spintext(I + 1)
                        ' check if closing brace is in the item 
                        t = InStr(carry_over, "}")
                        ' The following piece is blanked because it has just been merged into
                        ' carry_over and must not be appended a second time.
                        s_spintext(I + 1) = ""

                        ' With nesting, only the innermost group resolves in one pass. For "{a
                        ' {b|c}|d}", the piece "{a " has no "}" and is copied as it is, while
                        ' "{b|c}|d}" becomes "b|d}". The next pass then resolves "{a b|d}", which
                        ' is why the loop repeats.
                        If t > 0 Then
                            temp = Mid(carry_over, 1, t - 1)
                            sRest = Mid(carry_over, t + 1, Len(carry_over))

                            carry_over = Replace(temp, "{", "")
                            Dim bits() As String
                            bits = Regex.Split(carry_over, "\|")
                            ' RandomNumber, bounded by the last alternative's index, chooses which
                            ' option is kept. An empty option such as the middle of "{x||y}" can
                            ' be chosen and yields nothing.
                            r = RandomNumber(UBound(bits), 0)
                            sWord = bits(r)
                            buff.Append(sWord & sRest)
                        Else
                            buff.Append(carry_over)
                        End If
                    Else
                        buff.Append(s_spintext(I))
                    End If
                    I = I + 1
                End While

                sIn = buff.ToString()

                ' if there is no more braces do a great replace and exit

                If InStr(sIn, "{") = 0 Then
                    done = True
                End If

                ' This is a hard stop after 100000 passes. The last split pieces are joined back
                ' together and every brace is wrapped in ===== so the user can spot the unresolved
                ' syntax in the output.
                If passes = 100000 Then
                    MsgBox("There appears to be an error in your spin text. Review the output and find the error and try again.")
                    sIn = ""
                    For I = 0 To UBound(s_spintext)
                        sIn = sIn & s_spintext(I)
                    Next
                    sIn = Replace(sIn, "}", "=====}=====")
                    sIn = Replace(sIn, "{", "====={=====")
                    done = True
                End If

            Loop Until done

            ' After spinning, the article is fixed before each vowel. For example, " a apple"
            ' becomes " an apple" and " A Owl" becomes " An Owl".
            sIn = DoReplace("a", sIn)
            sIn = DoReplace("e", sIn)
            sIn = DoReplace("i", sIn)
            sIn = DoReplace("o", sIn)
            sIn = DoReplace("u", sIn)

            ' convert any new line feeds to <br> for display
            If bPreview Then
                ' Preview output is shown as HTML, so line feeds become <br>.
                sIn = Replace(sIn, vbLf, "<br>")
            End If

            If sIn Is Nothing Then sIn = "-error"

        End If

        Return sIn

    End Function

    '--------------------------------------------------------------------------------------------------
    ' CLIDIT
    '--------------------------------------------------------------------------------------------------

    Public Function ClidIt(ByVal sIn As String, ByVal sWhere As String, ByVal inClids As CL_Struct) As String

        Dim I As Integer
        Dim a() As String
        Dim sWord As String
        Dim carry_over As String = ""

        Dim h, x, r As Integer
        Dim bOkay As Boolean
        Dim sNewText As String
        Dim bLastCharBoundary, bNextCharBoundary As Boolean
        Dim sChar As String
        Dim a2() As String
        Dim i1, clidcount As Integer
        Dim sCandidates As String
        Dim x2 As Integer
        Dim ff() As String
        Dim t10, t11 As String
        Dim sSplit As String = ""
        Dim num() As String
        Dim cnt As Integer
        Dim ii, iii As Integer
        Dim iiii As Integer
        Dim linksX() As String

        If sIn.Trim = "" Then Return ""

        Dim sBank As New System.Text.StringBuilder
        sNewText = sIn

        ' With no keyword/URL list, the input comes back untouched, including any << >> markers.
        If inClids.sKWURL Is Nothing Then Return sIn

        ' quick hack
        ReDim linksX(UBound(inClids.sKWURL))
        For I = 0 To UBound(inClids.sKWURL)
            linksX(I) = inClids.sKWURL(I)
        Next
        ' At least two entries are needed to link anything. With fewer, the markers are only
        ' stripped.
        If UBound(linksX) > 0 Then
            i1 = 0
            sCandidates = ""
            bOkay = False
            iii = 0
            clidcount = 0
            t10 = ""
            t11 = ""
            x = 1
            ' Phase one links text the writer marked as <<keyword>>. Every list entry containing
            ' "keyword[amr]" is collected, joined with [amrcr], and one is picked at random.
            If inClids.occurs > 0 Then
                Do
                    x = InStr(x, sNewText, "<<")
                    If x > 0 Then
                        x = x + 2
                        x2 = InStr(x, sNewText, ">>")
                        If x2 > 0 Then

                            t11 = Mid(sNewText, x, x2 - x)
                            If UBound(linksX) > 0 Then

                                a2 = linksX

                                t10 = ""
                                For h = 0 To UBound(a2)
                                    If InStr(LCase(a2(h)), LCase(t11) & "[amr]") > 0 Then
                                        t10 = t10 & a2(h) & "[amrcr]"
                                    End If
                                Next
                                a2 = Split(t10, "[amrcr]")
                                r = RandomNumber(UBound(a2) - 1, 0)
                                ff = Split(a2(r), "[amr]")

                                If t10 <> "" Then
                                    ' VB Replace with a start position returns only the text from
                                    ' x onward, so the part before x is put back in front. Only
                                    ' the first occurrence at or after the marker is wrapped in
                                    ' the link.
                                    sNewText = Mid(sNewText, 1, x - 1) & Replace(sNewText, t11, "<a href=" & Chr(34) & ff(1) & Chr(34) & ">" & t11 & "</a>", x, 1)
                                    ' Linked keywords are stored lower-cased between pipes so
                                    ' phase two can tell they are already used.
                                    sBank.Append("|" & LCase(t11) & "|")
                                    clidcount = clidcount + 1
                                End If
                            End If
                        End If
                        ' The search resumes at the closing marker. If no ">>" was found, x2 is 0
                        ' and the loop ends.
                        x = x2
                    End If
                Loop Until x = 0
            End If

            sNewText = Replace(sNewText, "<<", "")
            sNewText = Replace(sNewText, ">>", "")

            ' now add extra clids to make number up to random instance MIN-MAX

            If clidcount < inClids.occurs Then
                Do
                    If UBound(linksX) > 0 Then
                        a2 = linksX
                        r = RandomNumber(UBound(a2) - 1, 0)

                        If InStr(a2(r), "[amrsplit]") > 0 Then
                            sSplit = "[amrsplit]"
                        Else
                            sSplit = "[amr]"
                        End If

                        ff = Split(a2(r), sSplit)

                        ' If the keyword was already used, every entry for it is marked "-1" and
                        ' linksX is rebuilt from the rest. ReDim linksX(iiii) leaves one extra
                        ' slot at the end as Nothing, which is why the Nothing checks are needed.
                        If InStr(LCase(sBank.ToString), "|" & LCase(ff(0)) & "|") > 0 Then
                            For I = 0 To UBound(a2)
                                If InStr(LCase(a2(I)), LCase(ff(0)) & sSplit) > 0 Then a2(I) = "-1"
                            Next
                            iiii = 0
                            For iii = 0 To UBound(a2)
                                If Not a2(iii) Is Nothing Then
                                    If Not a2(iii) = "-1" And Not a2(iii).Trim = "" Then
                                        iiii = iiii + 1
                                    End If
                                End If
                            Next
                            ReDim linksX(iiii)
                            iiii = 0
                            For iii = 0 To UBound(a2)
                                If Not a2(iii) Is Nothing Then
                                    If Not a2(iii) = "-1" And Not a2(iii).Trim = "" Then
                                        linksX(iiii) = a2(iii)
                                        iiii = iiii + 1
                                    End If
                                End If
                            Next
                        End If
                        a = Regex.Split(sNewText, "(" & Regex.Escape(ff(0)) & ")", RegexOptions.IgnoreCase)

                        ' A keyword that never appears is banked so it is recorded as handled.
                        If UBound(a) = 0 Then
                            sBank.Append("|" & ff(0) & "|")
                        End If

                        sCandidates = ""
                        cnt = 0

                        For ii = 0 To UBound(a)
                            bLastCharBoundary = False
                            bNextCharBoundary = False
                            If Not ff(0) = "" Then
                                If LCase(a(ii)) = LCase(ff(0)) Then

                                    ' check the previous char is a boundary char (actually check if previous character is not a wordchar)

                                    If InStr(a(ii + 1), "</a>") <> 1 Then

                                        If Len(a(ii - 1)) = 0 Then
                                            bLastCharBoundary = True
                                        Else
                                            sChar = Mid(a(ii - 1), Len(a(ii - 1)), 1)

                                            Select Case sChar
                                                Case " ", ".", "!", "?", ",", ":", "$", "&", "-", ";", vbLf, vbCr, vbCrLf
                                                    bLastCharBoundary = True
                                            End Select
                                        End If

                                        ' check the next char is a boundary char 
                                        If Len(a(ii + 1)) = 0 Then
                                            bNextCharBoundary = True
                                        Else
                                            sChar = Mid(a(ii + 1), 1, 1)
                                            Select Case sChar
                                                Case " ", ".", "!", "?", ",", ":", "$", "&", "-", ";", vbLf, vbCr, vbCrLf
                                                    bNextCharBoundary = True
                                            End Select
                                        End If

                                        ' A match counts only if the characters on both sides are
                                        ' in the listed set, or the neighbouring piece is empty.
                                        ' Their indices are collected, for example "1,3,".
                                        If bLastCharBoundary And bNextCharBoundary Then
                                            cnt = cnt + 1
                                            sCandidates = sCandidates & ii & ","
                                        End If
                                    Else
                                        sBank.Append("|" & ff(0) & "|")
                                    End If
                                End If
                            End If
                        Next

                        ' time to just make a clid here before any replacement gets done

                        If UBound(ff) = 1 Then

                            ' With "1,3," the split gives "1", "3" and an empty entry. The random
                            ' index stays within the first cnt entries, so one of the real matches
                            ' is wrapped in the anchor.
                            If cnt > 0 Then
                                r = RandomNumber(cnt - 1, 0)
                                num = Split(sCandidates, ",")
                                a(CInt(num(r))) = "<a href=" & Chr(34) & ff(1) & Chr(34) & ">" & a(CInt(num(r))) & "</a>"
                                clidcount = clidcount + 1
                            End If
                        End If

                        ' The keyword is banked after every attempt, so picking it again later
                        ' removes all of its entries from the list.
                        sBank.Append("|" & ff(0) & "|")
                        sNewText = ""

                        For I = 0 To UBound(a)
                            sNewText = sNewText & a(I)
                        Next

                        If clidcount = inClids.occurs Then bOkay = True
                    Else
                        ' Once at most one entry is left, the loop stops even if fewer links than
                        ' occurs were made.
                        bOkay = True
                    End If

                    ' DoEvents lets the form keep responding while this loop runs, possibly for
                    ' many rounds.
                    Application.DoEvents()
                Loop Until bOkay
            End If

            sIn = sNewText

        Else
            sIn = Replace(sIn, "<<", "")
            sIn = Replace(sIn, ">>", "")
        End If

        Return sIn

    End Function

    '------------------------------------------------------------------------------------------------------------------

    Public Function CalcUnique(ByVal sIn As String, ByRef wordcount As Integer) As String

        Dim i As Integer
        Dim c, e, startpos, y2, spincount As Integer
        Dim bStartBrace As Boolean
        Dim sChar As String

        Dim s_spintext() As String
        Dim words() As String

        ' Blank input returns "0%" and leaves wordcount unchanged.
        If Trim(sIn) = "" Then Return "0%"

        ' start with check the number of open and closed braces match

        s_spintext = Split(sIn, "}")
        c = UBound(s_spintext)
        s_spintext = Split(sIn, "{")
        e = UBound(s_spintext)
        ' Unequal brace counts also give "0%", and wordcount is not set in that case.
        If c <> e Then Return "0%"

        c = 0
        e = 0
        spincount = 0
        y2 = 1

        ' The scan walks 1-based character positions. c and e count opening and closing braces
        ' from the first "{" of an outer group, so nested groups stay inside it until the counts
        ' balance.
        Do
            sChar = Mid(sIn, y2, 1)

            If sChar = "{" Then
                If Not bStartBrace Then
                    startpos = y2
                End If
                c = c + 1
                bStartBrace = True
            End If

            If sChar = "}" Then
                e = e + 1
            End If

            If bStartBrace Then
                If c = e Then
                    bStartBrace = False
                    spincount = spincount + 1
                    c = 0
                    e = 0
                    sIn = Replace(sIn, Mid(sIn, startpos, y2 - startpos) & "}", "amrspincount", 1, 1)
                    y2 = startpos
                End If
            End If
            y2 = y2 + 1

        Loop Until y2 > Len(sIn)

        ' Words are the non-blank pieces between spaces, and each token counts as one word. In the
        ' example, that gives 3 words.
        words = Split(sIn, " ")
        wordcount = 0

        For i = 0 To UBound(words)
            If Not Trim(words(i)) = "" Then wordcount = wordcount + 1
        Next

        ' The result is spin groups per word as a percentage with one decimal place. In the
        ' example, 2 / 3 * 100 gives "66.7%". wordcount is returned to the caller by reference.
        Return Math.Round(spincount / wordcount * 100, 1) & "%"

    End Function

    '------------------------------------------------------------------------------------

    Private Function DoReplace(ByVal l As String, ByVal sIn As String) As String

        ' A leading space is required, so an article at the very start of the text is left alone.
        ' Only the lowercase and uppercase forms of the given letter are handled, for example " a
        ' u" to " an u".
        sIn = Replace(sIn, " a " & l, " an " & l)
        sIn = Replace(sIn, " A " & l, " An " & l)
        sIn = Replace(sIn, " a " & UCase(l), " an " & UCase(l))
        sIn = Replace(sIn, " A " & UCase(l), " An " & UCase(l))
        Return sIn

    End Function

    '------------------------------------------------------------------------------------

    Public Function ReplaceUTF8(ByVal sIn As String, Optional ByVal bOverride As Boolean = False) As String

        ' Conversion runs only when bOverride is True or appData.bConvertToAscii is set. Otherwise
        ' the text is returned as it is.
        If Not bOverride Then
            If Not appData.bConvertToAscii Then
                Return sIn
            End If
        End If

        Try
            sIn = Replace(sIn, ChrW(34), """")
            Dim asciiBytes As Byte()
            Dim utf8Bytes As Byte()

            utf8Bytes = System.Text.Encoding.UTF8.GetBytes(sIn)

            ' Characters outside ISO-8859-1 are replaced during the conversion, so only
            ' single-byte Latin-1 values remain.
            asciiBytes = System.Text.Encoding.Convert(System.Text.Encoding.UTF8, System.Text.Encoding.GetEncoding("iso-8859-1"), utf8Bytes)

            ' Decoding Latin-1 bytes as ASCII turns every byte above 127 into "?". For example,
            ' "café" comes back as "caf?".
            Return System.Text.Encoding.ASCII.GetString(asciiBytes)
        Catch
            If sIn Is Nothing Then sIn = ""
            Return sIn
        End Try

    End Function

    ''' <summary>
    ''' The numeric dash and quote entities are replaced before "&amp;amp;". So "&amp;amp;#8211;"
    ''' only becomes "&amp;#8211;" in one call and is not turned into a dash.
    ''' </summary>
    Public Function ConvertHTMLSpecialChar(ByVal sIn As String) As String

        sIn = Replace(sIn, "&#8211;", "-")
        sIn = Replace(sIn, "&#8217;", "'")
        sIn = Replace(sIn, "&#8220;", """")
        sIn = Replace(sIn, "&#8221;", """")
        sIn = Replace(sIn, "&#8217;", "'")
        sIn = Replace(sIn, "&amp;", "&")
        sIn = Replace(sIn, "&quot;", """")

        Return sIn

    End Function

End Module
End Namespace
