Imports System.Text.RegularExpressions
Imports System.IO
Imports Chilkat

Namespace ArticleMarketingRobot
Partial Module mod_Functions

    '---------------------------------------
    '     Variable type defs
    '---------------------------------------

    ''' <summary>
    ''' Looks up synonyms for kw in the thesaurus file thes1.txt in the run folder. The file is
    ''' loaded once into appData.offlineThes, one line per slot. A lookup string of the form
    ''' "==headword---lineIndex," maps each head word to its line. That string is rebuilt and saved
    ''' as thes1.index.txt when missing, and read back from that file when present. Any exception
    ''' returns an empty string.
    ''' </summary>
    Private Function GetThesOffline1(ByVal kw As String) As String
        Dim synArray() As String
        Dim html3 As String
        Dim swExport As StreamWriter
        Dim srImportThes As StreamReader
        Dim tmp As String = ""
        Dim l2 As Integer
        Dim l3 As Integer
        Dim idxExists As Boolean

        html3 = ""
        Dim ix As Integer = 0

        Try
            ' The load runs only while appData.offlineThes is still Nothing, so later calls go
            ' straight to the lookup.
            If appData.offlineThes Is Nothing Then
                StatusBar.Panels(1).Text = "Loading Local Thesaurus for First Use"
                '-- See if index file exists --
                If FileExists(appData.runPath & "thes1.index.txt") Then
                    idxExists = True
                End If
                ReDim appData.offlineThes(0)
                srImportThes = New StreamReader(appData.runPath & "thes1.txt")
                ix = 0
                ' Presized to 30243 slots (0 to 30242); longer files grow the array one slot per
                ' extra line below.
                ReDim appData.offlineThes(30242)
                '-- Load syns array --
                Do While srImportThes.EndOfStream = False
                    html3 = srImportThes.ReadLine
                    ' Double quotes are stripped before storing, so stored lines and index keys
                    ' hold bare comma-separated words.
                    html3 = Replace(html3, """", "")
                    appData.offlineThes(ix) = html3
                    If idxExists = False Then
                        synArray = Regex.Split(html3, ",")
                        appData.offlineThesString &= "==" & synArray(0) & "---" & ix & ","
                    End If
                    ix += 1
                    If ix > 30242 Then
                        ReDim Preserve appData.offlineThes(ix)
                    End If
                    ' Keeps the form responsive while a large file loads line by line.
                    Application.DoEvents()
                Loop
                srImportThes.Close()
                If idxExists = True Then
                    '-- Load index file --
                    srImportThes = New StreamReader(appData.runPath & "thes1.index.txt")
                    ' When the index file exists, its text replaces the index string, so it must
                    ' list the same line numbers as thes1.txt.
                    appData.offlineThesString = srImportThes.ReadToEnd
                    srImportThes.Close()
                Else
                    '-- Save Index File --
                    swExport = New StreamWriter(appData.runPath & "thes1.index.txt")
                    swExport.Write(appData.offlineThesString)
                    swExport.Close()
                End If
                StatusBar.Panels(1).Text = "Done"

            End If

            ' The search is case-insensitive because both the index and the keyword are
            ' lowercased; it finds the first entry for that head word.
            l2 = InStr(1, LCase(appData.offlineThesString), "==" & LCase(kw) & "---")
            If l2 > 0 Then
                ' Moves past the marker text to the first digit of the line index. The original kw
                ' has the same length as its lowercase form.
                l2 += Len("==" & kw & "---")
                l3 = InStr(l2, appData.offlineThesString, ",")
                ' tmp holds the digits between "---" and the next comma; for "==happy---5," that
                ' is "5". The next line converts it to an array index.
                tmp = Mid(appData.offlineThesString, l2, l3 - l2)
                synArray = Split(appData.offlineThes(tmp), ",")
            Else
                synArray = New String() {}
            End If

            tmp = ""
            ' Starts at 1, so the head word in element 0 is never returned as its own synonym. An
            ' unknown keyword leaves an empty array and the loop does not run.
            For ix = 1 To UBound(synArray)
                If Trim(synArray(ix)) <> "" Then
                    Application.DoEvents()
                    ' Each synonym becomes "kw|kw||kw|synonym"; for kw "happy" and the line above,
                    ' the result is "happy|happy||happy|glad--eol--happy|happy||happy|joyful".
                    tmp &= kw & "|" & kw & "||" & kw & "|" & synArray(ix)
                    If ix < UBound(synArray) Then
                        tmp &= "--eol--"
                    End If
                End If
            Next
            GetThesOffline1 = tmp
        Catch ex As Exception
            GetThesOffline1 = ""
        End Try
    End Function

    ''' <summary>
    ''' Form-style encoding: a space becomes "+", ASCII letters and digits pass through, and any
    ''' other character becomes "%" plus two hex digits. For example, "a b&amp;" gives "a+b%26".
    ''' </summary>
    Public Function URLEncode(ByVal Txt As String) As String
        Dim ch As String, i As Integer
        Dim buf As String, asciCode As Integer
        Dim tmp As String

        SetSafeChars()

        buf = ""
        For i = 1 To Len(Txt)
            ch = Mid(Txt, i, 1)

            ' Asc returns a code from 0 to 255 for the character, which is then used as the index
            ' into m_SafeChar.
            asciCode = Asc(ch)

            If asciCode = 32 Then
                buf &= "+"
            ElseIf m_SafeChar(asciCode) = True Then
                buf &= ch
            Else
                ' The leading "0" pads short codes: 9 gives "09", and 200 gives "0C8", which Right
                ' trims to "C8".
                tmp = "0" & Hex(asciCode)
                tmp = Right(tmp, 2)
                buf = buf & "%" & tmp
            End If
        Next

        URLEncode = buf

    End Function

    Private Sub SetSafeChars()
        ' The Static flag persists across calls, so the table is built only once per run.
        Static bDone As Boolean
        Dim i As Integer

        If bDone Then Exit Sub

        bDone = True

        ' The ranges alternate so that only 48 to 57 (digits), 65 to 90 (upper case) and 97 to 122
        ' (lower case) are True.
        For i = 0 To 47
            m_SafeChar(i) = False
        Next

        For i = 48 To 57
            m_SafeChar(i) = True
        Next

        For i = 58 To 64
            m_SafeChar(i) = False
        Next

        For i = 65 To 90
            m_SafeChar(i) = True
        Next

        For i = 91 To 96
            m_SafeChar(i) = False
        Next

        For i = 97 To 122
            m_SafeChar(i) = True
        Next

        For i = 123 To 255
            m_SafeChar(i) = False
        Next
    End Sub

    ''' <summary>
    ''' Capitalises the first character, the character after every space and the first character
    ''' after every CRLF. Mid used as a statement overwrites that character in place. All other
    ''' characters keep their case, so "hello world" gives "Hello World". An empty string returns
    ''' "".
    ''' </summary>
    Function CapIt(ByVal word As String) As String

        Dim wrd As String
        Dim x As Integer

        wrd = word

        CapIt = ""

        If wrd <> "" Then
            ' Cap first letter
            Mid(wrd, 1, 1) = UCase(Mid(wrd, 1, 1))

            ' Cap first letters after punctuation or spaces
            For x = 1 To Len(wrd) - 1
                ' Capitalize first letter of each line
                If Mid(wrd, x, 2) = vbCrLf AndAlso x + 2 <= Len(wrd) Then
                    Mid(wrd, x + 2, 1) = UCase(Mid(wrd, x + 2, 1))
                End If
                ' Capitalize first letter of each word
                If Mid(wrd, x, 1) = " " Then
                    Mid(wrd, x + 1, 1) = UCase(Mid(wrd, x + 1, 1))
                End If
            Next
            CapIt = wrd
        End If
    End Function

    ''' <summary>
    ''' Removes , : ; . { and } and trims spaces, so that "{hello," becomes "hello". CapIt uses the
    ''' result to find the bare word inside punctuated text.
    ''' </summary>
    Function ReplaceAndTrim(ByVal sTmp As String) As String
        sTmp = sTmp.Replace(",", "")
        sTmp = sTmp.Replace(":", "")
        sTmp = sTmp.Replace(";", "")
        sTmp = sTmp.Replace(".", "")
        sTmp = sTmp.Replace("{", "")
        sTmp = sTmp.Replace("}", "")
        sTmp = sTmp.Trim
        ReplaceAndTrim = sTmp
    End Function

    ''' <summary>
    ''' Lowercases the whole text and then works on each "|"-separated segment. For any field other
    ''' than "tbTitle", only the first word of each segment is capitalised, so "HELLO, world|foo
    ''' bar" gives "Hello, world|Foo bar". For the title, the one-argument CapIt runs on each whole
    ''' segment, capitalising every word, so "the big dog" gives "The Big Dog".
    ''' </summary>
    Function CapIt(ByVal word As String, ByVal tbName As String) As String
        Dim tmp As String
        Dim x, y As Integer

        ' Change every word to lower-case
        word = LCase(word)
        Dim words() As String = Split(word, "|")
        Dim line As String
        Dim wordsOnLine() As String
        If tbName <> "tbTitle" Then

            For x = 0 To UBound(words)
                line = words(x)
                wordsOnLine = Split(words(x), " ")
                ' The punctuation-stripped first word is capitalised and then swapped back into
                ' the original token. This way "{hello," becomes "{Hello," with its punctuation
                ' kept.
                tmp = ReplaceAndTrim(wordsOnLine(0))

                wordsOnLine(0) = Replace(wordsOnLine(0), tmp, CapIt(tmp))

                tmp = ""
                For y = 0 To UBound(wordsOnLine)
                    tmp &= wordsOnLine(y) & " "
                Next
                tmp = tmp.Trim
                ' Rebuilds the segment from its space-separated words, so runs of spaces collapse
                ' through the Trim.
                words(x) = Replace(words(x), line, tmp)
            Next
        Else   'Deal with title
            Dim s As String
            For x = 0 To UBound(words)
                tmp = ReplaceAndTrim(words(x))
                If x = 0 Then
                    words(0) = Replace(words(0), tmp, CapIt(tmp))
                Else
                    s = LCase(tmp)
                    Select Case s
                        Case "the"
                        Case "a"
                        Case Else
                            CapIt(tmp)
                    End Select
                    words(x) = Replace(words(x), tmp, CapIt(tmp))
                End If
            Next

        End If

        tmp = ""
        ' Rejoins the segments with "|" and no trailing separator, keeping the same segment count
        ' as the input.
        For x = 0 To UBound(words)
            If x <> UBound(words) Then
                tmp &= words(x) & "|"
            Else
                tmp &= words(x)
            End If
        Next
        tmp.Trim()

        CapIt = tmp

    End Function

    ''' <summary>
    ''' Returns a whole number from Lower to Upper inclusive. For example, Upper 10 and Lower 1
    ''' gives Int(10 * Rnd + 1), which is 1 to 10. Randomize reseeds from the system timer on every
    ''' call. Any runtime error returns 1.
    ''' </summary>
    Public Function RandomNumber(ByVal Upper As Integer, ByVal Lower As Integer) As Integer
        On Error GoTo RandomNumber_err
        Randomize()
        RandomNumber = CInt(Int((Upper - Lower + 1) * Rnd() + Lower))
RandomNumber_Exit:
        On Error Resume Next
        Exit Function
RandomNumber_err:
        RandomNumber = 1
        Resume RandomNumber_Exit
    End Function



    ''' <summary>
    ''' Draws HowMany values from Lower to Upper out of a Collection. With Unique set, each drawn
    ''' value is removed so it cannot be picked again. The function returns the first value drawn,
    ''' or -1 on a runtime error.
    ''' </summary>
    Public Function RandomNumbers(ByVal Upper As Integer, Optional ByVal Lower As Integer = 1, _
                                  Optional ByVal HowMany As Integer = 1, Optional ByVal Unique As Boolean = True) As Object
        On Error GoTo err_routine
        ' When more values are requested than the range can supply, the function exits at once and
        ' returns Nothing.
        If HowMany > ((Upper + 1) - Lower) Then Exit Function

        Dim i As Integer
        Dim x As Integer
        'list to hold the numbers to choose from
        Dim lst As New Collection
        Dim a(HowMany - 1) As Object

        With lst
            ' The Collection is 1-based: for Lower 1 and Upper 5 it holds 1 to 5 at positions 1 to
            ' 5.
            For x = Lower To Upper
                .Add(x)
            Next

            For i = 0 To (HowMany - 1)
                x = RandomNumber(0, lst.Count + 1)
                a(i) = lst.Item(x)
                If Unique = True Then
                    lst.Remove(x)        'if they must be unique you take it out
                    'of the list of possibilities
                End If
            Next
        End With
        lst = Nothing
        Return a(0)

err_routine:
        Return -1
    End Function

    ''' <summary>
    ''' Shows an open-file dialog starting in sFolder and returns the chosen full path, or "" when
    ''' the user cancels.
    ''' </summary>
    Function BrowseForFile(ByVal sFilter As String, ByVal sFolder As String) As String
        Dim myStream As Stream = Nothing
        Dim openFile1 As New OpenFileDialog()
        Dim filePath As String

        openFile1.InitialDirectory = sFolder
        openFile1.Filter = sFilter
        ' FilterIndex is 1-based, so sFilter needs at least two description|pattern pairs for the
        ' second one to be preselected.
        openFile1.FilterIndex = 2
        openFile1.RestoreDirectory = True

        filePath = ""
        If openFile1.ShowDialog() = DialogResult.OK Then

            Try
                filePath = openFile1.FileName
            Catch ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & ex.Message)
            Finally
                ' Check this again, since we need to make sure we didn't throw an exception on open.
                If (Not (myStream Is Nothing)) Then
                    myStream.Close()
                End If
            End Try

        End If
        Return filePath
    End Function


    ''' <summary>
    ''' Shows a folder picker rooted at the desktop with sLoc preselected. On OK it returns the
    ''' chosen path; on cancel execution falls off the end and the result is Nothing.
    ''' </summary>
    Function BrowseFolder(ByVal sLoc As String, ByVal sDesc As String) As String
        Dim fbd As New FolderBrowserDialog
        With fbd
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = sLoc
            .Description = sDesc

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return .SelectedPath
            End If
        End With
    End Function

    ''' <summary>
    ''' Builds one multipart/form-data part: the disposition header, a blank line, the value, and
    ''' then the fixed boundary line. Because each part ends with that boundary, callers must write
    ''' the opening boundary before the first part.
    ''' </summary>
    Function appendPost(ByVal sName As String, ByVal sVal As String) As String
        Dim html As String

        html = "Content-Disposition: form-data; name=" & Chr(34) & sName & Chr(34) & vbCrLf & vbCrLf
        html &= sVal & vbCrLf
        html &= "-----------------------------7d432c37100238" & vbCrLf

        appendPost = html
    End Function

    Function InsertSite(ByVal URL As String, ByVal sType As String, ByVal pr As String) As String
        Dim http As Chilkat.Http = New Chilkat.Http()
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim req As HttpRequest
        Dim nav As cls_Nav
        Dim html As String
        Dim hwaddy As String = appData.hwaddy
        ' Spaces and line breaks are stripped so the id is sent as one unbroken token. JudgeSite,
        ' UpdateSite and DeleteSite clean it the same way.
        hwaddy = Replace(hwaddy, " ", "")
        hwaddy = Replace(hwaddy, vbLf, "")
        hwaddy = Replace(hwaddy, vbCr, "")

        URL = Replace(URL, "http://", "")

        req = New HttpRequest
        nav = New cls_Nav

        req.AddParam("mac", hwaddy)
        req.AddParam("url", URL)
        req.AddParam("type", sType)
        req.AddParam("pr", pr)
        req.AddParam("cb", appData.sSerial)

        html = nav.ChilkatSubmit("http://www.sitelist.example/insertSite3.php", req, http, False, "", 1, -1)
        InsertSite = html
    End Function

    ''' <summary>
    ''' Posts sJudge with the serial and machine id to judge.php on the host in appData.sURL. The
    ''' response is received but not used.
    ''' </summary>
    Sub JudgeSite(ByVal sJudge As String)
        Dim http As Chilkat.Http
        Dim nav As New cls_Nav
        Dim html As String
        Dim hwaddy As String = appData.hwaddy
        hwaddy = Replace(hwaddy, " ", "")
        hwaddy = Replace(hwaddy, vbLf, "")
        hwaddy = Replace(hwaddy, vbCr, "")
        http = New Chilkat.Http()

        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim req As New Chilkat.HttpRequest()
        req.AddParam("judge", sJudge)
        req.AddParam("cbreceipt", appData.sSerial)
        req.AddParam("mac", hwaddy)

        html = nav.ChilkatSubmit("http://www." & appData.sURL & "/judge.php", req, http, False, "", 1, -1)

    End Sub

    ''' <summary>
    ''' Sends a single change for site idno to updateSite.php. what is a field assignment, as
    ''' DeleteSite shows with "active=0" and "suspended=1".
    ''' </summary>
    Sub UpdateSite(ByVal idno As Integer, ByVal what As String)
        Dim http As Chilkat.Http
        Dim nav As New cls_Nav
        http = New Chilkat.Http()
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim req As Chilkat.HttpRequest
        Dim html As String
        Dim hwaddy As String = appData.hwaddy
        hwaddy = Replace(hwaddy, " ", "")
        hwaddy = Replace(hwaddy, vbLf, "")
        hwaddy = Replace(hwaddy, vbCr, "")

        req = New Chilkat.HttpRequest()
        req.AddParam("cbreceipt", appData.sSerial)
        req.AddParam("mac", hwaddy)
        req.AddParam("what", what)
        req.AddParam("idno", CStr(idno))

        html = nav.ChilkatSubmit("http://www." & appData.sURL & "/updateSite.php", req, http, False, "", 1, -1)

    End Sub

    ''' <summary>
    ''' Clears appData.bStopSubmitting. Only when the serial is exactly "DEVADMIN" does it then send
    ''' two updates that mark the site inactive and suspended. Nothing is removed from the list.
    ''' </summary>
    Sub DeleteSite(ByVal idno As Integer)
        Dim http As Chilkat.Http
        Dim nav As New cls_Nav
        http = New Chilkat.Http()
        http.UnlockComponent(appData.unlockChilkatHTTP)

        Dim hwaddy As String = appData.hwaddy
        hwaddy = Replace(hwaddy, " ", "")
        hwaddy = Replace(hwaddy, vbLf, "")
        hwaddy = Replace(hwaddy, vbCr, "")
        appData.bStopSubmitting = False
        If appData.sSerial = "DEVADMIN" Then
            UpdateSite(idno, "active=0")
            UpdateSite(idno, "suspended=1")
        End If

    End Sub

    ''' <summary>
    ''' Fills cb and appData.country from an embedded list of "&lt;option value=code&gt;Name"
    ''' entries, in the same order. Combo index n therefore matches appData.country(n), so code 170
    ''' ("United States of America") sits at index 0.
    ''' </summary>
    Sub PopulateCountry(ByVal cb As ComboBox)
        Dim done As Boolean
        Dim ix As Long
        Dim pointer, pointer2 As Integer
        Dim txt As String
        ' The closing "<" ends the last name; the parser reads each name up to the next "<".
        Dim x As String = "<option value=170>United States of America<option value=169>United Kingdom<option value=36>" & _
                "Canada<option value=1>Afghanistan<option value=2>Albania<option value=3>Algeria<option value=4>American Samoa<option value=5>" & _
                "Andorra<option value=6>Angola<option value=7>Anguilla<option value=8>Antarctica<option value=9>Antigua & Barbuda" & _
                "<option value=10>Argentina<option value=11>Armenia<option value=12>Aruba<option value=13>Australia<option value=14>" & _
                "Austria<option value=15>Azerbaijan<option value=16>Bahamas<option value=17>Bahrain<option value=18>Bangladesh<option value=19>" & _
                "Barbados<option value=20>Belarus<option value=21>Belgium<option value=22>Belize<option value=23>Benin<option value=24>Bermuda<option value=25>" & _
                "Bhutan<option value=26>Bolivia<option value=27>Bosnia-Herzegovina<option value=28>Botswana<option value=29>Brazil<option value=30>Brunei<option value=31>" & _
                "Bulgaria<option value=32>Burkina Faso<option value=33>Burundi<option value=34>Cambodia<option value=35>Cameroon<option value=37>Cape Verde<option value=38>Cayman Islands<option value=39>" & _
                "Central Africa<option value=40>Chile<option value=41>China<option value=42>Colombia<option value=43>Comoros<option value=44>" & _
                "Congo<option value=45>Congo (Dem. Rep.)<option value=46>Cook Islands<option value=47>Costa Rica<option value=48>Croatia" & _
                "<option value=49>Cuba<option value=50>Cyprus<option value=51>Czech Republic<option value=52>Denmark<option value=53>" & _
                "Djibouti<option value=54>Dominica<option value=55>Dominican Republic<option value=56>Ecuador<option value=57>Egypt<option value=58>" & _
                "Equatorial Guinea<option value=59>Eritrea<option value=60>Estonia<option value=61>Ethiopia<option value=62>Falkland Islands and dependencies<option value=63>" & _
                "Faroe Islands<option value=64>Fiji<option value=65>Finland<option value=66>France<option value=67>French Guiana<option value=68>French Polynesia<option value=69>" & _
                "Gabon<option value=70>Gambia<option value=71>Georgia<option value=72>Germany<option value=73>Ghana<option value=74>Gibraltar<option value=75>Greece<option value=76>" & _
                "Greenland<option value=77>Grenada<option value=78>Guadeloupe<option value=79>Guam<option value=80>Guatemala<option value=81>Guinea<option value=82>Guinea Bissau<option value=83>" & _
                "Guyana<option value=84>Haiti<option value=85>Honduras<option value=171>Hong Kong<option value=86>Hungary<option value=87>Iceland<option value=88>India<option value=89>" & _
                "Indonesia<option value=90>Iran<option value=91>Iraq<option value=92>Ireland<option value=175>Israel<option value=93>Italy<option value=94>Ivory Coast<option value=95>" & _
                "Jamaica<option value=96>Japan<option value=97>Jordan<option value=98>Kazakhstan<option value=99>Kenya<option value=100>Kiribati<option value=101>Korea (North)<option value=102>" & _
                "Korea (South)<option value=103>Kuwait<option value=104>Kyrgyzstan<option value=105>Laos<option value=106>Latvia<option value=107>Lebanon<option value=108>Lesotho<option value=109>" & _
                "Liberia<option value=110>Libya<option value=111>Liechtenstein<option value=112>Lithuania<option value=113>Luxembourg<option value=114>Macedonia<option value=115>Madagascar<option value=116>" & _
                "Malawi<option value=117>Malaysia<option value=118>Maldives<option value=119>Mali<option value=120>Malta<option value=121>Marshall Islands<option value=122>Martinique<option value=123>" & _
                "Mauritania<option value=124>Mauritius<option value=125>Mexico<option value=126>Micronesia<option value=127>Moldova<option value=128>Monaco<option value=129>Mongolia<option value=130>" & _
                "Morocco<option value=131>Mozambique<option value=132>Myanmar<option value=133>Namibia<option value=134>Nauru<option value=135>Nepal<option value=136>Netherlands<option value=137>" & _
                "Netherlands Antilles<option value=138>New Caledonia<option value=139>New Zealand<option value=140>Nicaragua<option value=141>Niger<option value=142>Nigeria<option value=143>Niue<option value=144>" & _
                "Norfolk<option value=145>Northern Mariana Islands<option value=173>Norway<option value=146>Oman<option value=147>Pakistan<option value=148>Palau<option value=149>" & _
                "Palestine<option value=150>Panama<option value=151>Papua New Guinea<option value=152>Paraguay<option value=153>Peru<option value=154>Philippines<option value=155>Poland<option value=156>" & _
                "Portugal<option value=157>Puerto Rico<option value=158>Qatar<option value=159>Réunion<option value=160>Romania<option value=161>Sahara<option value=162>" & _
                "Saint Kitts and Nevis<option value=163>Saint Lucia<option value=164>Saint Pierre & Miquelon<option value=172>Singapore<option value=178>South Africa<option value=165>" & _
                "Spain<option value=166>Sri Lanka<option value=176>St Vincent & The Grenadines<option value=177>St Vincent & The Grenadines<option value=174>Sweden<option value=167>Switzerland<option value=168>" & _
                "United Arab Emirates<"


        ' Resets the array to a single slot that the first parsed entry overwrites, since ix
        ' starts at 0.
        ReDim appData.country(0)

        cb.Items.Clear()

        done = False
        pointer = 1
        Do Until done = True
            pointer = InStr(pointer, x, "<option value=")
            If pointer > 0 Then
                pointer += Len("<option value=")
                ' pointer2 is the ">" after the code, so for "<option value=170>" txt becomes
                ' "170".
                pointer2 = InStr(pointer, x, ">")
                txt = Mid(x, pointer, pointer2 - pointer)
                ReDim Preserve appData.country(ix)
                appData.country(ix).country_code = txt
                pointer = InStr(pointer, x, "<")
                ' The name runs from just after ">" to the next "<", which is what makes the final
                ' "<" in the list necessary.
                txt = Mid(x, pointer2 + 1, pointer - pointer2 - 1)
                appData.country(ix).country_desc = txt
                cb.Items.Add(txt)
                ' The next search resumes at the ">" after this entry's code, which is before the
                ' next "<option value=".
                pointer = pointer2
                ix = ix + 1
            Else
                done = True
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Enables or disables the sign-up and confirm controls on both tabs together. The two Stop
    ''' buttons always get the opposite state, so Stop is usable only while the others are locked.
    ''' </summary>
    Public Sub ToggleButtons(ByVal bToggle As Boolean)

        frmMain.cmdSignUp.Enabled = bToggle
        frmMain.cmdConfirm.Enabled = bToggle
        frmMain.chkConfirmAfterSU.Enabled = bToggle
        frmMain.cmd_bka_signup.Enabled = bToggle
        frmMain.cmd_bka_Confirm.Enabled = bToggle
        frmMain.chk_bka_ConfirmAfterSU.Enabled = bToggle

        Select Case bToggle
            Case True
                frmMain.cmdStop.Enabled = False
                frmMain.cmd_bka_stop.Enabled = False
            Case False
                frmMain.cmdStop.Enabled = True
                frmMain.cmd_bka_stop.Enabled = True
        End Select

    End Sub

    ''' <summary>
    ''' Colours each row by the status in column 5: "OK" is green, "Email" is yellow, and any other
    ''' value, including an empty cell, is red. It also renumbers the RowID column from 1. Drawing
    ''' is suspended and the grid disabled during the pass, then both are restored.
    ''' </summary>
    Public Sub ColorGrid(ByVal gridSites As DataGridView)
        Dim combat As DataGridViewTextBoxCell
        Dim c As Color
        Dim ix As Integer
        Dim ix2 As Integer
        Application.DoEvents()
        gridSites.Enabled = False
        SuspendDrawing(gridSites)
        For Each dgvr As System.Windows.Forms.DataGridViewRow In gridSites.Rows
            c = Color.Red
            If dgvr.Cells(5).Value = "OK" Then
                c = Color.Green
            ElseIf dgvr.Cells(5).Value = "Email" Then
                c = Color.Yellow
            End If
            dgvr.DefaultCellStyle.BackColor = c
            ' ix2 follows the For Each order, so RowID always matches the row's current display
            ' position.
            combat = gridSites.Rows(ix2).Cells("RowID")
            combat.Value = ix2 + 1
            ix2 += 1
            ix += 1
            ' Lets the UI process events once every 1000 rows so that large grids do not freeze
            ' the form.
            If ix >= 1000 Then
                Application.DoEvents()
                ix = 0
            End If
        Next
        gridSites.Enabled = True
        ResumeDrawing(gridSites)
        Application.DoEvents()
    End Sub

    '----------------------------------------------
    '     OUTPUT DEBUG INFO TO HTML FILE
    '----------------------------------------------
    Public Sub debugout(ByVal html As String)
        Dim sw As StreamWriter
        ' Writes and opens the preview only when the serial equals "devadmin", compared under the
        ' project's Option Compare setting. Otherwise the call does nothing.
        If appData.sSerial = "devadmin" Then
            sw = New StreamWriter(appData.runPath & "preview.html")
            sw.Write(html)
            sw.Close()
            OpenBrowser(appData.runPath & "preview.html", False)
        End If
    End Sub

    ''' <summary>
    ''' Always overwrites preview.html in the run folder with html and opens it, with no serial
    ''' check.
    ''' </summary>
    Public Sub browserout(ByVal html As String)
        Dim sw As StreamWriter
        sw = New StreamWriter(appData.runPath & "preview.html")
        sw.Write(html)
        sw.Close()
        OpenBrowser(appData.runPath & "preview.html", False)
    End Sub

    ''' <summary>
    ''' Returns the type of the first entry in errors whose code appears in html, compared
    ''' case-insensitively. Entries whose type is Nothing are passed over and the scan goes on. An
    ''' empty string means no entry matched.
    ''' </summary>
    Function GetResult(ByVal html As String, ByVal errors() As Errors_Struct) As String
        Dim ix As Integer
        Dim res As String = ""

        For ix = 0 To UBound(errors)
            If InStr(1, LCase(html), LCase(errors(ix).code)) > 0 Then
                If Not errors(ix).type Is Nothing Then
                    res = errors(ix).type
                    Exit For
                End If
            End If
        Next
        Return res
    End Function
End Module
End Namespace
