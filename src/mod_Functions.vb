Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO

Namespace ArticleMarketingRobot
Partial Module mod_Functions

    ''' <summary>
    ''' Declared here but not called by any code in this module, so a caller elsewhere supplies the
    ''' window handle and message.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" _
        Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Const WM_SETREDRAW = &HB


    Public Const strChecked = "þ"
    Public Const strUnChecked = "q"
    ''' <summary>
    ''' Shared status bar: the mail download handler and LoadGroups write progress text into its
    ''' second panel, Panels(1).
    ''' </summary>
    Public StatusBar As New ProgressStatus


    '****************************************
    'Desc: Stores whether a char is safe or not for use
    '****************************************
    Private m_SafeChar(0 To 255) As Boolean
    Public context As String

    Public Declare Function DeleteUrlCacheEntry Lib "wininet.dll" Alias "DeleteUrlCacheEntryA" (ByVal lpszUrlName As String) As Long

    Public Declare Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" (ByVal pCaller As Long, ByVal szURL As String, ByVal szFileName As String, ByVal dwReserved As Long, ByVal lpfnCB As Long) As Long

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" _
    (ByVal Hwnd As Long, ByVal lpOperation As String, _
    ByVal lpFile As String, ByVal lpParameters As String, _
    ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long

    Private Const ERROR_SUCCESS As Long = 0
    Private Const BINDF_GETNEWESTVERSION As Long = 16   '  0x00000010

    Public Declare Function InternetSetCookie Lib "wininet.dll" Alias "InternetSetCookieA" (ByVal lpszUrlName As String, ByVal lpszCookieName As String, ByVal lpszCookieData As String) As Boolean

    Public email As Chilkat.Email
    ''' <summary>
    ''' Declared WithEvents so that the handler below receives its OnReadPercentDone events.
    ''' </summary>
    Public WithEvents mailman As New Chilkat.MailMan

    ''' <summary>
    ''' Runs on each progress event of a mailman read and mirrors the percentage into the status
    ''' bar; setting args.Abort is how a user's stop request cancels the download.
    ''' </summary>
    Sub mailman_OnReadPercentDone(ByVal sender As Object, ByVal args As Chilkat.MailPercentDoneEventArgs) Handles mailman.OnReadPercentDone
        Try
            ' Any failure in setting the progress bar, such as a value outside its range, is
            ' swallowed so that the status text below is still updated.
            StatusBar.progressBar.Value = args.PercentDone
        Catch : End Try
        StatusBar.Panels(1).Text = "Downloading New Emails (" & args.PercentDone & "% Complete)"
        ' DoEvents lets the UI repaint and lets a stop action set appData.bStopSubmitting before
        ' the flag is checked.
        Application.DoEvents()
        If appData.bStopSubmitting Then
            args.Abort = True
            StatusBar.Panels(1).Text = "Email Download Aborted"
            Exit Sub
        End If
    End Sub


    Private Const CSIDL_DESKTOP As Integer = &H0
    Private Const CSIDL_PROGRAMS As Integer = &H2
    Private Const CSIDL_CONTROLS As Integer = &H3
    Private Const CSIDL_PRINTERS As Integer = &H4
    Private Const CSIDL_FAVORITES As Integer = &H6
    Private Const CSIDL_STARTUP As Integer = &H7
    Private Const CSIDL_RECENT As Integer = &H8
    Private Const CSIDL_SENDTO As Integer = &H9
    Private Const CSIDL_BITBUCKET As Integer = &HA
    Private Const CSIDL_STARTMENU As Integer = &HB
    Private Const CSIDL_DESKTOPDIRECTORY As Integer = &H10
    Private Const CSIDL_DRIVES As Integer = &H11
    Private Const CSIDL_NETWORK As Integer = &H12
    Private Const CSIDL_NETHOOD As Integer = &H13
    Private Const CSIDL_FONTS As Integer = &H14
    Private Const CSIDL_TEMPLATES As Integer = &H15

    ' Win API structure
    Private Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure
    Private Structure SHITEMID
        Dim cb As Integer
        Dim abID() As Byte
    End Structure
    ' get SHGetSpecialFolderLocation function from Win API

    Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal _
                            hwndOwner As Long, ByVal nFolder As Long, ByVal _
                            pidl As ITEMIDLIST) As Long

    ' get SHGetPathFromIDList function from the Win API
    Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl _
                            As Long, ByVal pszPath As String) As Long
    Private Const MAX_PATH As Integer = 260
    Public Const CSIDL_PERSONAL As Integer = 5

    ''' <summary>
    ''' Returns the per-user roaming application-data folder through the .NET Environment API,
    ''' without using the shell32 declarations above.
    ''' </summary>
    Function GetSpecialfolder() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    End Function
    ''' <summary>
    ''' With bBuiltInBrowser the URL opens in frmMain's own browser control, which is shown in place
    ''' of tbReport; otherwise the URL goes to the shell so the system's default handler opens it.
    ''' </summary>
    Public Sub OpenBrowser(ByVal url As String, Optional ByVal bBuiltInBrowser As Boolean = False)
        If bBuiltInBrowser Then
            frmMain.browser.Navigate(url)
            frmMain.browser.Visible = True
            frmMain.tbReport.Visible = False
        Else
            ' A failure to start the external handler is ignored, so the caller gets no sign that
            ' nothing opened.
            Try
                System.Diagnostics.Process.Start(url)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Splits a count of seconds into days, hours, minutes and seconds, joins them as "d:h:m:s" and
    ''' hands that string to TimeStringtoEnglish for the wording. Example: 90061 gives 1 day, 1
    ''' hour, 1 minute and 1 second, which becomes "1 day, 1 hour, 1 minute, and 1 second".
    ''' </summary>
    Public Function TimeToString(ByVal Seconds As Integer, Optional ByVal Verbose As Boolean = False) As String
        Dim Days As Integer
        Dim Hours As Integer
        Dim Minutes As Integer
        Dim sTime As String
        '--  seconds to days, hours, min and sec
        Dim pass As Integer
        pass = Seconds
        ' Dividing with / yields a Double, and Int floors it: 90061 / 86400 = 1.04, so Days is 1.
        Days = CInt(Int(pass / 86400))
        ' Subtracts the whole days from the total hours, so the result is the hour within the day:
        ' Int(25.02) - 24 = 1 for 90061.
        Hours = CInt(Int(pass / 3600) - (Days * 24))
        ' Subtracts the minutes already counted in hours and days: Int(1501.02) - 60 - 1440 = 1
        ' for 90061.
        Minutes = CInt(Int(pass / 60) - (Hours * 60) - (Days * 24 * 60))
        ' The leftover seconds within the minute: 90061 Mod 60 = 1.
        pass = Int(pass Mod 60)


        If pass = 60 Then
            Minutes = Minutes + 1
            pass = 0
        End If

        If Minutes = 60 Then
            Minutes = 0
            Hours = Hours + 1
        End If

        If Hours = 24 Then
            Days = Days + 1
            Hours = 0
        End If

        ' The colon-separated form is the only input format that TimeStringtoEnglish splits.
        sTime = Days & ":" & Hours & ":" & Minutes & ":" & pass

        sTime = TimeStringtoEnglish(sTime)
        TimeToString = sTime
    End Function

    ''' <summary>
    ''' Expects exactly four colon-separated integer fields, days:hours:minutes:seconds. Zero days
    ''' and zero hours are left out. The seconds are always written. Example: "0:0:1:5" gives "1
    ''' minute and 5 seconds", and "0:0:0:0" gives "0 seconds".
    ''' </summary>
    Private Function TimeStringtoEnglish(ByVal sTimeString As String) As String
        Dim iSeconds As Integer
        Dim sTemp As String 'Stores the left part of the time format
        Dim vDays As String
        Dim vHours As String
        Dim vMin As String
        Dim vSplit As String()
        vSplit = Split(sTimeString, ":")


        'Get the number of days.
        vDays = vSplit(0)

        'Days
        If CLng(vDays) <> 0 Then
            'Add day(s)
            sTemp = CLng(vDays) & " day"
            ' Adds the plural only above one, so the output reads "1 day" but "2 days".
            If CLng(vDays) > 1 Then sTemp = sTemp & "s"
            'Add the comma
            sTemp = sTemp & ", "
        End If

        'Hours
        vHours = vSplit(1)
        ' Same pattern as days: a zero hour count adds nothing to the text.
        If CLng(vHours) <> 0 Then
            sTemp = sTemp & CLng(vHours) & " hour"
            If CLng(vHours) > 1 Then sTemp = sTemp & "s"
            sTemp = sTemp & ", "
        End If

        'Minutes
        vMin = vSplit(2)
        ' iSeconds holds the minute count here and is reused for the seconds further down.
        iSeconds = CInt(vMin)
        ' With zero minutes, "0 minutes, and " is written only when a day or hour part came
        ' before; with nothing before it, the text starts straight at the seconds.
        If vMin = "0" Then
            'Don't add up mins if it's not needed
            sTemp = IIf(Len(sTemp) <> 0, sTemp & "0 minutes, and ", "")
        Else
            Dim sMinutes As String
            sMinutes = IIf(iSeconds = 1, " minute", " minutes")
            ' Joins the minutes to the seconds with ", and " after a day or hour part, and with a
            ' bare " and " otherwise, as in "1 minute and 5 seconds".
            sMinutes = IIf(Len(sTemp) <> 0, sMinutes & ", and ", sMinutes & " and ")
            sTemp = sTemp & Format(iSeconds, "##") & sMinutes
        End If

        'Add the sSeconds
        Dim sSeconds As String
        ' The field string is converted implicitly to an Integer, which Option Strict Off allows.
        iSeconds = vSplit(3)
        sSeconds = Format(iSeconds, "#0")
        sTemp = sTemp & sSeconds & " second"
        ' Every count except exactly 1 takes the plural, so 0 reads "0 seconds".
        If iSeconds <> 1 Then sTemp = sTemp & "s"

        'Return the string
        TimeStringtoEnglish = sTemp
    End Function

    ''' <summary>
    ''' Succeeds only when the stripped page body at the validation address is exactly the word
    ''' "validation"; any other text, an empty reply or Nothing gives False.
    ''' </summary>
    Function GetValidationFromServer() As Boolean
        Dim sUrl As String
        Dim sSource As String
        sUrl = "http://www." & appData.sURL & "/validation3.php"
        sSource = mshtmlDownload(sUrl, False)
        If sSource = "validation" Then
            GetValidationFromServer = True
        Else
            GetValidationFromServer = False
        End If
    End Function

    ''' <summary>
    ''' Fetches a URL through cls_Nav and flattens the body by removing the listed upper-case page
    ''' tags, tabs and line breaks and by decoding "&amp;amp;". Callers can then compare short
    ''' server replies as plain strings.
    ''' </summary>
    Public Function mshtmlDownload(ByVal sSourceUrl As String, Optional ByVal bAltDown As Boolean = False) As String
        Dim tmpInet As cls_Nav
        Dim sTemp As String
        tmpInet = New cls_Nav
        ' The fetch happens outside the Try block, so an exception raised by QuickGetStr reaches
        ' the caller.
        sTemp = tmpInet.QuickGetStr(sSourceUrl)
        Try
            'Remove some html tags that don't belong to the source
            sTemp = Replace(sTemp, "<HEAD>", "")
            ' Each Replace matches only the exact spelling given, so these tags are removed only
            ' in upper case.
            sTemp = Replace(sTemp, "<HTML>", "")
            sTemp = Replace(sTemp, "</HEAD>", "")
            sTemp = Replace(sTemp, "</HTML>", "")
            sTemp = Replace(sTemp, "</BODY>", "")
            sTemp = Replace(sTemp, "<BODY>", "")
            sTemp = Replace(sTemp, "<PRE>", "")
            sTemp = Replace(sTemp, "</PRE>", "")
            sTemp = Replace(sTemp, "&amp;", "&")
            ' Removing CR, LF and tabs joins a multi-line reply into a single line.
            sTemp = Replace(sTemp, vbTab, "")
            sTemp = Replace(sTemp, vbCr, "")
            sTemp = Replace(sTemp, vbLf, "")

            ' With bAltDown set, an empty result triggers one more identical fetch, which is
            ' cleaned the same way.
            If sTemp = "" And bAltDown Then
                sTemp = tmpInet.QuickGetStr(sSourceUrl)
                'Remove some html tags that don't belong to the source
                sTemp = Replace(sTemp, "<HEAD>", "")
                sTemp = Replace(sTemp, "<HTML>", "")
                sTemp = Replace(sTemp, "</HEAD>", "")
                sTemp = Replace(sTemp, "</HTML>", "")
                sTemp = Replace(sTemp, "</BODY>", "")
                sTemp = Replace(sTemp, "<BODY>", "")
                sTemp = Replace(sTemp, "<PRE>", "")
                sTemp = Replace(sTemp, "</PRE>", "")
                sTemp = Replace(sTemp, "&amp;", "&")
                sTemp = Replace(sTemp, vbTab, "")
                sTemp = Replace(sTemp, vbCr, "")
                sTemp = Replace(sTemp, vbLf, "")

            End If
            ' The result is assigned only after cleaning finishes without error; if cleaning
            ' throws, the function returns Nothing.
            mshtmlDownload = sTemp

        Catch : End Try
        tmpInet = Nothing
    End Function

    ''' <summary>
    ''' Reads a whole text file. On any error, such as a missing file or denied access, it returns
    ''' "" and puts the exception message in ErrInfo, so callers cannot tell an empty file from a
    ''' failed read by the return value alone.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strContents As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            GetFileContents = strContents
        Catch ex As Exception
            ErrInfo = ex.Message
            GetFileContents = ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the saved serial for "amr" or "bka" from the registration store and checks it online
    ''' through ValidateUnlock. A stored "!" means that no serial is present.
    ''' </summary>
    Public Function StartupValidateSerial(ByVal sProduct As String) As String
        Dim sSerial As String = ""
        Dim sResult As String = CType(False, String)
        Dim sSection As String
        Select Case sProduct
            Case "amr"
                sSection = "serial"
            Case "bka"
                sSection = "bka_serial"
        End Select
        sSerial = GetFromFile_new(1, sSection, appData.registration)
        ' The "!" marker is the value written below when no usable serial is stored.
        If sSerial = "!" Then
            Return "false_noserial"
        ElseIf Len(sSerial) <> 8 Then
            UpdateFile_new(1, sSection, "!", appData.registration)
            Return "false_noserial"
        Else
            sResult = ValidateUnlock(sSerial, sProduct, True)
            StartupValidateSerial = sResult
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Turns the string result of ValidateUnlock into a Boolean: every result except "false" and
    ''' "mac_limit" counts as success.
    ''' </summary>
    Public Function GetValidateUnlock(ByVal serial As String, ByVal sProduct As String, Optional ByVal bShow As Boolean = True) As Boolean
        Dim sResult As String
        sResult = ValidateUnlock(serial, sProduct, bShow)
        GetValidateUnlock = True
        Select Case sResult
            Case "false", "mac_limit"
                GetValidateUnlock = False
        End Select
    End Function

    ''' <summary>
    ''' Checks a serial with the product's server and returns "true" or "false". A blank serial, a
    ''' hosts-file match on the product marker, a "false" reply, an empty reply or a "mac_limit"
    ''' reply all give "false". Other replies pass through mod_GetSteps.GetSettings, and only a
    ''' result of "true" (in any case) stores the serial in appData.
    ''' </summary>
    Public Function ValidateUnlock(ByVal serial As String, ByVal sProduct As String, Optional ByVal bShow As Boolean = True) As String
        ' Blank or whitespace-only serials are rejected before any network or file work.
        If serial.Trim = "" Then Return "false"
        Dim http As Chilkat.Http = New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Dim shell As cls_Nav = New cls_Nav
        Dim req As Chilkat.HttpRequest = New Chilkat.HttpRequest()
        ' The hardware address is sent with its spaces removed as the "mac" parameter.
        Dim sTemp As String = appData.hwaddy
        sTemp = Replace(sTemp, " ", "")
        ' Clears the shared stop flag so that an earlier stop request does not end this
        ' submission.
        appData.bStopSubmitting = False
        Dim sStripped As String = ""
        Dim sBase As String = ""
        Dim sUrl As String = ""
        Dim sProductName As String = ""
        Dim sSection As String = ""
        ' Chooses the marker text, server base URL, script name, display name and registration
        ' section for the product code.
        Select Case sProduct
            Case "amr"
                sStripped = "mrproduc"
                sBase = "http://www.amrproduct.example"
                sUrl = "v_amr_1107.php"
                sProductName = "Article Marketing Robot"
                sSection = "serial"
            Case "bka"
                sStripped = "kaproduc"
                sBase = "http://www.bkaproduct.example"
                sUrl = "v_bka_1.php"
                sProductName = "Bookmarking Robot"
                sSection = "bka_serial"
        End Select

        'Check if the hosts file has been modified
        Dim sLoc As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & "\drivers\etc\hosts"
        ' A missing or unreadable hosts file reads as "", so the check below finds no match.
        Dim sContent As String = GetFileContents(sLoc)
        ' The hosts content is lower-cased before the search, so the marker matches in any case.
        ' On a match appData.sSerial is replaced with a random value and the check fails.
        If InStr(LCase(sContent), sStripped) > 0 Then
            appData.sSerial = RandomString(10)
            Return "false"

        End If



        ' The form fields sent to the server script: action, hardware address, serial, product
        ' code, database id and the delimiter setting from appData.
        req.AddParam("do", "init")
        req.AddParam("mac", sTemp)
        req.AddParam("cb", serial)
        req.AddParam("product", sProduct)
        req.AddParam("dbid", appData.sDBID)
        req.AddParam("del", appData.sValidationDelimiter)
        ' The reply is posted to <base>/validation/<script>; the trailing arguments 3 and 120 are
        ' passed through to cls_Nav.ChilkatSubmit as they stand.
        ValidateUnlock = shell.ChilkatSubmit(sBase & "/validation/" & sUrl, req, http, False, "", 3, 120)
        ' The reply is trimmed so that surrounding whitespace does not defeat the exact string
        ' comparisons below.
        ValidateUnlock = ValidateUnlock.Trim
        Dim sResult As String = "false"

        If ValidateUnlock = "false" Then
            Return "false"
        ElseIf ValidateUnlock = "" Then
            Return "false"
        ElseIf ValidateUnlock = "mac_limit" Then
            'remove this key, after advising the user on what happened
            If bShow Then
                ' Sets bHideSplash before the message box is shown, and only when bShow asks for
                ' user messages.
                appData.bHideSplash = True
                MsgBox("You are only allowed one unlock code per two computers." & vbCrLf & vbCrLf & sProductName & " has been detected on more than two PCs." & vbCrLf & vbCrLf & "Visit the following link to have your usage reset: " & vbCrLf & vbCrLf & sBase & "/resetunlock.php", , sProductName & " Security")
                OpenBrowser(sBase & "/resetunlock.php", False)
            End If
            ' On "mac_limit" the stored serial section is deleted whether or not the message was
            ' shown.
            DeleteFromFile_new(1, sSection, appData.registration)
            sResult = "false"
        Else
            ' Any other reply is handed to GetSettings, whose result decides success below.
            sResult = mod_GetSteps.GetSettings(ValidateUnlock)
        End If

        ' The comparison ignores case, so a GetSettings result of "True" also counts as success.
        If LCase(sResult) = "true" Then
            ValidateUnlock = "true"
            ' The accepted serial is kept in a product-specific field of appData.
            Select Case sProduct
                Case "amr"
                    appData.sSerial = serial
                Case "bka"
                    appData.bkaSerial = serial
            End Select
        Else
            ValidateUnlock = "false"
        End If


    End Function

    ''' <summary>
    ''' Reads the whole debug log at appData.debugLoc into the "error" parameter of a new Chilkat
    ''' request and prepares a cls_Nav instance and a URL.
    ''' </summary>
    Private Sub SendError()

        Dim http As Chilkat.Http = New Chilkat.Http
        http.UnlockComponent("CHILKAT_UNLOCK_CODE")
        Dim req As Chilkat.HttpRequest = New Chilkat.HttpRequest()
        Dim shell As cls_Nav

        Dim strDebug As String
        ' If the debug log file is missing, this StreamReader constructor throws, and nothing in
        ' this method catches it.
        Dim srRead As StreamReader = New StreamReader(appData.debugLoc)
        strDebug = srRead.ReadToEnd
        srRead.Close()
        req.AddParam("error", strDebug)

        shell = New cls_Nav
        Dim sUrl As String = "http://www.amrproduct.example/err.php"

    End Sub

    ''' <summary>
    ''' Checks a serial online through ValidateUnlock, showing messages, and on success saves it
    ''' under the product's section of the registration store, so that StartupValidateSerial finds
    ''' it on the next start.
    ''' </summary>
    Public Function CheckSerial(ByVal sSerial As String, ByVal sProduct As String) As Boolean
        Dim b As Boolean = False
        Dim sResult As String = ValidateUnlock(sSerial, sProduct, True)
        CheckSerial = True
        Select Case sResult
            ' Every result not listed here counts as valid.
            Case "amr_false", "amr_mac_limit", "false"
                CheckSerial = False
        End Select

        If CheckSerial Then
            Select Case sProduct
                Case "amr"
                    mod_FileIO.UpdateFile_new(1, "serial", sSerial, appData.registration)
                Case "bka"
                    mod_FileIO.UpdateFile_new(1, "bka_serial", sSerial, appData.registration)
            End Select
            b = True
        End If
        ' b is True only when the serial was accepted and saved.
        Return b
    End Function
    ''' <summary>
    ''' Fills frmMain.lstGroups with the synonym groups that contain appData.originalkeyword as a
    ''' whole entry. Each group is shown in brace form. Returns True only when at least one group
    ''' was listed.
    ''' </summary>
    Function LoadGroups() As Boolean
        Dim sSQL As String
        Dim i As Integer
        Dim sData As String
        LoadGroups = False
        Dim sChoices As String = ""
        With frmMain
            ' The synGroups array is filled from the database only once; later calls reuse the
            ' cached array, including any bDelete or bEditted flags set since.
            If synGroups Is Nothing Then
                'Do the loading first
                StatusBar.Panels(1).Text = "Loading Synonym Groups for First Use"
                sSQL = "select id, SynGroup from syngroups"
                GetRecord(sSQL, "")

                ' Sizes the array from the record count of the recordset that GetRecord leaves in
                ' rs.
                ReDim synGroups(rs.RecordCount - 1)
                i = 0
                Do Until rs.EOF
                    synGroups(i).idno = CInt(rs.Fields("id").Value)
                    synGroups(i).syngroup = CStr(rs.Fields("SynGroup").Value)
                    synGroups(i).bDelete = False
                    synGroups(i).bEditted = False
                    i = i + 1
                    rs.MoveNext()
                    Application.DoEvents()
                Loop
                CloseRS()
                StatusBar.Panels(1).Text = "Done Loading Synonym Groups"
            End If


            'Now load the groups and its contents to the listbox
            .lstGroups.Items.Clear()
            ' Holds a comma-separated list of group ids in the same order as the list items, such
            ' as "4,17,", so that each item maps back to its id.
            .lstGroups.Tag = "" 'Holds the ids of the groups to delete and edit
            'We do this so that we won't have to loop through the entire array again
            'Just to get the idno, when the time comes that we need to save the listbox contents to the array.
            For i = 0 To UBound(synGroups)
                ' Groups marked for deletion are skipped even though they stay in the array.
                If synGroups(i).bDelete = False Then
                    ' Groups are stored as "|word|word|" text, so searching for "|keyword|"
                    ' (case-insensitive) matches whole entries only: "cat" matches "|cat|kitten|"
                    ' but not "|cats|".
                    If InStr(1, LCase(synGroups(i).syngroup), "|" & LCase(appData.originalkeyword) & "|") > 0 Then
                        'Modify data as needed before displaying for the user
                        sData = synGroups(i).syngroup
                        ' Modify the | to the curly braces in the proper manner
                        sData = Replace(sData, "|", "{", 1, 1)
                        ' Replace with a start position of Len(sData) returns only the last
                        ' character, with "|" turned into "}". Example: "{cat|kitten|" becomes
                        ' "{cat|kitten" & "}" = "{cat|kitten}".
                        sData = Mid(sData, 1, Len(sData) - 1) & Replace(sData, "|", "}", Len(sData), 1)
                        ' A case-insensitive substring test against the text already shown drops
                        ' duplicate groups. A group whose text appears inside an earlier one is
                        ' dropped as well.
                        If InStr(1, LCase(sChoices), LCase(sData)) = 0 Then
                            .lstGroups.Items.Add(sData)
                            .lstGroups.Tag = .lstGroups.Tag & synGroups(i).idno & ","
                            sChoices = sChoices & sData
                        End If
                    End If

                End If
                Application.DoEvents()
            Next
            ' Selects the first item and returns True only when at least one group was added.
            If .lstGroups.Items.Count > 0 Then .lstGroups.SelectedIndex = 0 : LoadGroups = True
        End With
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' Trims the selection in a RichTextBox from the right: a trailing space, comma, period,
    ''' semicolon and double quote are each removed once, in that order. Example: a selection of
    ''' "word, " becomes "word".
    ''' </summary>
    Public Sub StripChars(ByVal tb As RichTextBox)

        ' Any error ends the trimming silently and leaves the selection as far as it got. This
        ' includes InStr receiving a start of 0 when the selection has shrunk to nothing.
        Try
            Dim lPos As Integer = 0
            Dim i As Integer
            Dim sTemp As String
            With tb
                sTemp = .SelectedText

                ' Blank or whitespace-only selections are left as they are.
                If Trim(sTemp) = "" Then Exit Sub

                ' Starting InStr at the last position tests only the final character.
                If InStr(Len(sTemp), sTemp, " ") Then
                    .SelectionLength = .SelectionLength - 1
                    sTemp = .SelectedText
                End If
                If InStr(Len(sTemp), sTemp, ",") Then
                    .SelectionLength = .SelectionLength - 1
                    sTemp = .SelectedText
                End If
                If InStr(Len(sTemp), sTemp, ".") Then
                    .SelectionLength = .SelectionLength - 1
                    sTemp = .SelectedText
                End If
                If InStr(Len(sTemp), sTemp, ";") Then
                    .SelectionLength = .SelectionLength - 1
                    sTemp = .SelectedText
                End If
                If InStr(Len(sTemp), sTemp, """") Then
                    .SelectionLength = .SelectionLength - 1
                    sTemp = .SelectedText
                End If
                ' When a double quote remains anywhere in the selection, the selection is set one
                ' longer and then one shorter than its old length, so it ends one character
                ' shorter than before.
                If InStr(1, sTemp, """") Then
                    i = .SelectionLength
                    .SelectionLength = .SelectionLength + 1
                    .SelectionLength = i - 1
                    sTemp = .SelectedText
                End If
            End With
        Catch
        End Try

    End Sub


End Module
End Namespace
