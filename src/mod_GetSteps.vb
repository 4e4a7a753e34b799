Namespace ArticleMarketingRobot
''' <summary>
''' Parses one settings text by locating fixed begin and end marker pairs and reading the text
''' between them into shared step, error and confirmation arrays and into appData fields.
''' GetSettings is the entry point. It first runs LoadAMRSettings and then LoadBKASettings, which
''' append into the same signupSteps, signupErrors, confirmAttribs and loginSteps arrays, so AMR
''' entries come before BKA entries. It then fills site lists, pen names, web error texts, quick
''' results, trial lengths and the public-import flag. Module-level flags make each loader parse its
''' sections once per run, so repeat calls to GetSettings do not append the same entries again.
''' </summary>
Module mod_GetSteps
 
    ''' <summary>
    ''' Set to True only when the AMR signup-steps marker is found; while it stays False, every call
    ''' to LoadAMRSettings re-runs all of its sections.
    ''' </summary>
    Dim b_AMR_Loaded As Boolean = False
    ''' <summary>
    ''' Same guard for LoadBKASettings, set only when the BKA signup-steps marker is found.
    ''' </summary>
    Dim b_BKA_Loaded As Boolean = False

    ''' <summary>
    ''' Reads the AMR sections from the settings text. Each section follows the same pattern: find
    ''' the begin marker, cut up to the matching end marker, remove line breaks, split into entries,
    ''' and store each non-empty entry as comma-separated fields.
    ''' </summary>
    Private Sub LoadAMRSettings(ByVal settings As String)
        ' Returns before anything else once the AMR steps are loaded, so on later calls the
        ' checkbox changes below are also skipped.
        If b_AMR_Loaded = True Then Exit Sub
        ' The unlock marker may appear anywhere in the text. When it is present, the label is
        ' hidden and the five extra site checkboxes are enabled and ticked.
        If InStr(1, settings, "---amr_additionalsites_true---") > 0 Then
            frmMain.lblMoreAMRSites.Visible = False
            frmMain.chkElgg.Enabled = True
            frmMain.chkPLD.Enabled = True
            frmMain.chkAS.Enabled = True
            frmMain.chkPHPFox.Enabled = True
            frmMain.chkYAD.Enabled = True
            frmMain.chkElgg.Checked = True
            frmMain.chkPLD.Checked = True
            frmMain.chkAS.Checked = True
            frmMain.chkPHPFox.Checked = True
            frmMain.chkYAD.Checked = True
        End If

        ' Both hold 1-based positions returned by InStr, where 0 means not found.
        Dim b_start, b_end As Integer

        Dim s_steps_str As String
        Dim steps() As String
        Dim step_settings() As String

        Dim pos As Integer
        ' Worked example: the marker is 26 characters long, so a match at position 10 moves
        ' b_start to 36, and an end marker at 50 makes Mid return the 14 characters at positions
        ' 36 to 49.
        b_start = InStr(1, settings, "---amr_signupstepsbegin---")
        If b_start > 0 Then
            ' The flag is set before parsing starts, so it stays True even if a later line in this
            ' section throws.
            b_AMR_Loaded = True
            b_start += Len("---amr_signupstepsbegin---")
            ' The end marker must follow the begin marker. Otherwise InStr returns 0, the length
            ' passed to Mid is negative, and Mid throws.
            b_end = InStr(b_start, settings, "---amr_signupstepsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            ' Removing LF and CR lets one entry span several lines. Entries are separated by
            ' appData.sValidationDelimiter, not by line breaks.
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            steps = Split(s_steps_str, appData.sValidationDelimiter)

            ' When BKA or an earlier call has already filled the array, it is grown with its old
            ' contents kept so both sets share one list; the new size adds the number of split
            ' pieces.
            If Not signupSteps Is Nothing Then
                pos = UBound(signupSteps) + 1
                ReDim Preserve signupSteps(UBound(signupSteps) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim signupSteps(UBound(steps))
            End If
            Dim i As Integer
            For i = 0 To UBound(steps)
                ' Empty pieces, such as the one after a trailing delimiter, are skipped, so slots
                ' reserved for them at the end keep their default values.
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    ' Clears the slot before its fields are filled.
                    signupSteps(pos) = Nothing

                    ' Signup steps read comma fields 1 to 4, and field 0 is not stored, while
                    ' submit and login steps read fields 0 to 3. Each entry therefore needs at
                    ' least five comma-separated fields, and values cannot contain commas.
                    signupSteps(pos).type = step_settings(1)
                    signupSteps(pos).command = step_settings(2)
                    signupSteps(pos).value = step_settings(3)
                    signupSteps(pos).dataIndex = step_settings(4)

                    pos += 1
                End If
            Next i
        End If

        ' Submit steps exist only in the AMR settings; LoadBKASettings has no such section.
        b_start = InStr(1, settings, "---amr_submitstepsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_submitstepsbegin---")
            b_end = InStr(b_start, settings, "---amr_submitstepsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            ' Entries are split on the validation delimiter, the same as signup steps.
            steps = Split(s_steps_str, appData.sValidationDelimiter)

            If Not submitSteps Is Nothing Then
                pos = UBound(submitSteps) + 1
                ReDim Preserve submitSteps(UBound(submitSteps) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim submitSteps(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    ' Each submit step needs at least four comma fields: type, command, value and
                    ' dataIndex.
                    step_settings = Split(steps(i), ",")
                    submitSteps(pos) = Nothing

                    submitSteps(pos).type = step_settings(0)
                    submitSteps(pos).command = step_settings(1)
                    submitSteps(pos).value = step_settings(2)
                    submitSteps(pos).dataIndex = step_settings(3)

                    pos += 1
                End If
            Next i
        End If

        ' Submit error patterns are stored as whole texts, without splitting them into fields.
        b_start = InStr(1, settings, "---amr_submiterrorsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_submiterrorsbegin---")
            b_end = InStr(b_start, settings, "---amr_submiterrorsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            ' Error sections use "===" as the entry separator instead of the validation delimiter.
            steps = Split(s_steps_str, "===")

            If Not submitErrors Is Nothing Then
                pos = UBound(submitErrors) + 1
                ReDim Preserve submitErrors(UBound(submitErrors) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim submitErrors(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    ' The full entry text is stored, so commas inside an error pattern are kept.
                    submitErrors(pos) = steps(i)
                    pos += 1
                End If
            Next i
        End If

        b_start = InStr(1, settings, "---amr_signuperrorsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_signuperrorsbegin---")
            b_end = InStr(b_start, settings, "---amr_signuperrorsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            ' Each signup error entry holds two comma fields, stored as type and code.
            steps = Split(s_steps_str, "===")

            If Not signupErrors Is Nothing Then
                pos = UBound(signupErrors) + 1
                ReDim Preserve signupErrors(UBound(signupErrors) + 1 + UBound(steps) - 1)
            Else
                pos = 0
                ReDim signupErrors(UBound(steps) - 1)
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    signupErrors(pos).type = step_settings(0)
                    signupErrors(pos).code = step_settings(1)
                    pos += 1
                End If
            Next i
        End If

        ' Confirmation attributes describe what to look for in a confirmation step, with five
        ' comma fields per entry.
        b_start = InStr(1, settings, "---amr_confirmattribsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_confirmattribsbegin---")
            b_end = InStr(b_start, settings, "---amr_confirmattribsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")

            steps = Split(s_steps_str, "===")

            If Not confirmAttribs Is Nothing Then
                pos = UBound(confirmAttribs) + 1
                ReDim Preserve confirmAttribs(UBound(confirmAttribs) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim confirmAttribs(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    ' Field order is type, lookFor, until, uname, pword, so every entry needs at
                    ' least five fields.
                    confirmAttribs(pos).type = step_settings(0)
                    confirmAttribs(pos).lookFor = step_settings(1)
                    confirmAttribs(pos).until = step_settings(2)
                    confirmAttribs(pos).uname = step_settings(3)
                    confirmAttribs(pos).pword = step_settings(4)
                    pos += 1
                End If
            Next i
        End If

        ' Confirmation error entries carry two comma fields, type and code, separated by "===".
        b_start = InStr(1, settings, "---amr_confirmerrorsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_confirmerrorsbegin---")
            b_end = InStr(b_start, settings, "---amr_confirmerrorsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            steps = Split(s_steps_str, "===")

            If Not confirmErrors Is Nothing Then
                pos = UBound(confirmErrors) + 1
                ReDim Preserve confirmErrors(UBound(confirmErrors) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim confirmErrors(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    confirmErrors(pos).type = step_settings(0)
                    confirmErrors(pos).code = step_settings(1)
                    pos += 1
                End If
            Next i
        End If

        ' Login steps use "===" between entries, unlike signup and submit steps, but take the same
        ' four fields as submit steps.
        b_start = InStr(1, settings, "---amr_loginstepsbegin---")
        If b_start > 0 Then
            b_start += Len("---amr_loginstepsbegin---")
            b_end = InStr(b_start, settings, "---amr_loginstepsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            steps = Split(s_steps_str, "===")

            If Not loginSteps Is Nothing Then
                pos = UBound(loginSteps) + 1
                ReDim Preserve loginSteps(UBound(loginSteps) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim loginSteps(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    ' Fields 0 to 3 map to type, command, value and dataIndex.
                    loginSteps(pos).type = step_settings(0)
                    loginSteps(pos).command = step_settings(1)
                    loginSteps(pos).value = step_settings(2)
                    loginSteps(pos).dataIndex = step_settings(3)
                    pos += 1
                End If
            Next i
        End If


    End Sub

    ''' <summary>
    ''' Reads the BKA sections the same way as LoadAMRSettings and appends to the same shared
    ''' arrays. It has no submit steps, submit errors, confirmation errors or checkbox changes.
    ''' </summary>
    Private Sub LoadBKASettings(ByVal settings As String)
        ' The guard stays False if the BKA signup-steps marker is missing, so the other BKA
        ' sections are parsed again on every call.
        If b_BKA_Loaded = True Then Exit Sub

        Dim b_start, b_end As Integer

        Dim s_steps_str As String
        Dim steps() As String
        Dim step_settings() As String

        Dim pos As Integer

        b_start = InStr(1, settings, "---bka_signupstepsbegin---")
        If b_start > 0 Then
            b_BKA_Loaded = True
            b_start += Len("---bka_signupstepsbegin---")
            b_end = InStr(b_start, settings, "---bka_signupstepsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            ' BKA signup steps also store comma fields 1 to 4 and need at least five fields per
            ' entry.
            steps = Split(s_steps_str, appData.sValidationDelimiter)

            If Not signupSteps Is Nothing Then
                pos = UBound(signupSteps) + 1
                ReDim Preserve signupSteps(UBound(signupSteps) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim signupSteps(UBound(steps))
            End If
            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    signupSteps(pos) = Nothing

                    signupSteps(pos).type = step_settings(1)
                    signupSteps(pos).command = step_settings(2)
                    signupSteps(pos).value = step_settings(3)
                    signupSteps(pos).dataIndex = step_settings(4)

                    pos += 1
                End If
            Next i
        End If

        b_start = InStr(1, settings, "---bka_signuperrorsbegin---")
        If b_start > 0 Then
            b_start += Len("---bka_signuperrorsbegin---")
            b_end = InStr(b_start, settings, "---bka_signuperrorsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            steps = Split(s_steps_str, "===")

            ' Appends BKA signup errors after the AMR ones already in the array.
            If Not signupErrors Is Nothing Then
                pos = UBound(signupErrors) + 1
                ReDim Preserve signupErrors(UBound(signupErrors) + 1 + UBound(steps) - 1)
            Else
                pos = 0
                ReDim signupErrors(UBound(steps) - 1)
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    signupErrors(pos).type = step_settings(0)
                    signupErrors(pos).code = step_settings(1)
                    pos += 1
                End If
            Next i
        End If

        b_start = InStr(1, settings, "---bka_confirmattribsbegin---")
        If b_start > 0 Then
            b_start += Len("---bka_confirmattribsbegin---")
            b_end = InStr(b_start, settings, "---bka_confirmattribsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")

            steps = Split(s_steps_str, "===")

            ' BKA confirmation attributes are added after the AMR ones in the same array.
            If Not confirmAttribs Is Nothing Then
                pos = UBound(confirmAttribs) + 1
                ReDim Preserve confirmAttribs(UBound(confirmAttribs) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim confirmAttribs(UBound(steps))
            End If

            Dim i As Integer

            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    confirmAttribs(pos).type = step_settings(0)
                    confirmAttribs(pos).lookFor = step_settings(1)
                    confirmAttribs(pos).until = step_settings(2)
                    confirmAttribs(pos).uname = step_settings(3)
                    confirmAttribs(pos).pword = step_settings(4)
                    pos += 1
                End If
            Next i
        End If

        b_start = InStr(1, settings, "---bka_loginstepsbegin---")
        If b_start > 0 Then
            b_start += Len("---bka_loginstepsbegin---")
            b_end = InStr(b_start, settings, "---bka_loginstepsend---")
            s_steps_str = Mid(settings, b_start, b_end - b_start)
            s_steps_str = Replace(s_steps_str, vbLf, "")
            s_steps_str = Replace(s_steps_str, vbCr, "")
            steps = Split(s_steps_str, "===")

            ' BKA login steps follow the AMR login steps in loginSteps.
            If Not loginSteps Is Nothing Then
                pos = UBound(loginSteps) + 1
                ReDim Preserve loginSteps(UBound(loginSteps) + 1 + UBound(steps))
            Else
                pos = 0
                ReDim loginSteps(UBound(steps))
            End If

            Dim i As Integer
            For i = 0 To UBound(steps)
                If steps(i) <> "" Then
                    step_settings = Split(steps(i), ",")
                    loginSteps(pos).type = step_settings(0)
                    loginSteps(pos).command = step_settings(1)
                    loginSteps(pos).value = step_settings(2)
                    loginSteps(pos).dataIndex = step_settings(3)
                    pos += 1
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Loads every section of the settings text into shared state and returns "true". Any marker or
    ''' field problem surfaces as an exception from the parsing calls, not through the return value.
    ''' </summary>
    Public Function GetSettings(ByVal settings As String) As String

        ' AMR must load before BKA so that AMR entries take the lower indexes in the shared
        ' arrays.
        LoadAMRSettings(settings)
        LoadBKASettings(settings)

        Dim b_start, b_end As Integer

        '''AMR
        b_start = InStr(1, settings, "---amr_sitesbegin---")
        Dim setting As String
        Dim amr_sRawSites As String
        If b_start > 0 Then
            b_start += Len("---amr_sitesbegin---")
            b_end = InStr(b_start, settings, "---amr_sitesend---")
            ' The site list is stored as raw text with its line breaks kept; it is not split here.
            setting = Mid(settings, b_start, b_end - b_start)
            amr_sRawSites = setting
            appData.AMR_sRawSites = amr_sRawSites
        End If

        'BKA
        b_start = InStr(1, settings, "---bka_sitesbegin---")
        Dim bka_sRawsites As String
        If b_start > 0 Then
            b_start += Len("---bka_sitesbegin---")
            b_end = InStr(b_start, settings, "---bka_sitesend---")
            ' BKA sites are stored raw in the same way, replacing any earlier value in appData.
            setting = Mid(settings, b_start, b_end - b_start)
            bka_sRawsites = setting
            appData.BKA_sRawSites = bka_sRawsites
        End If

        '4.0 v
        ReDim penNames(0)
        ' penNames is reset to a single empty entry first, so it is never Nothing when the
        ' pen-name section is missing.
        b_start = InStr(1, settings, "---pennamesbegin---")
        Dim setting_penNames As String = ""

        If b_start > 0 Then
            b_start += Len("---pennamesbegin---")
            b_end = InStr(b_start, settings, "---pennamesend---")
            setting_penNames = Mid(settings, b_start, b_end - b_start)
            ' Names are split on LF only. With CRLF text each name keeps a trailing CR, and a
            ' final line break adds an empty last name.
            penNames = Split(setting_penNames, vbLf)
        End If
        '4.0 ^

        'errors for when submission fails (reasons why..)
        Dim webErrors() As String
        b_start = InStr(1, settings, "---weberrorsbegin---")
        Dim settings_str As String
        If b_start > 0 Then
            b_start += Len("---weberrorsbegin---")
            b_end = InStr(b_start, settings, "---weberrorsend---")
            settings_str = Mid(settings, b_start, b_end - b_start)
            settings_str = Replace(settings_str, vbLf, "")
            settings_str = Replace(settings_str, vbCr, "")
            ' Unlike the step arrays, appData.webErrors is replaced on every call, not appended
            ' to, and empty pieces are copied as empty strings.
            webErrors = Split(settings_str, appData.sValidationDelimiter)
            ReDim appData.webErrors(UBound(webErrors))

            Dim i As Integer
            For i = 0 To UBound(webErrors)
                appData.webErrors(i) = webErrors(i)
            Next i
        End If

        b_start = InStr(1, settings, "---quickresultsbegin---")
        Dim step_settings() As String
        If b_start > 0 Then
            b_start += Len("---quickresultsbegin---")
            b_end = InStr(b_start, settings, "---quickresultsend---")
            settings_str = Mid(settings, b_start, b_end - b_start)
            settings_str = Replace(settings_str, vbLf, "")
            settings_str = Replace(settings_str, vbCr, "")
            ' Reuses the webErrors local for the quick-results pieces; appData.webErrors is not
            ' touched again.
            webErrors = Split(settings_str, appData.sValidationDelimiter)
            ReDim appData.quickReason(UBound(webErrors))

            Dim i As Integer
            For i = 0 To UBound(webErrors)
                If webErrors(i) <> "" Then
                    step_settings = Split(webErrors(i), ",")
                    ' Entries are written at index i, not at a running position, so an empty piece
                    ' leaves an unset entry at its own index. Each piece needs at least two comma
                    ' fields, and both are trimmed.
                    appData.quickReason(i).sLookfor = Trim(step_settings(0))
                    appData.quickReason(i).sResult = Trim(step_settings(1))
                End If
            Next i
        End If

        b_start = InStr(1, settings, "---amr_trialbegin---")
        Dim trialTime As String
        If b_start > 0 Then
            b_start += Len("---amr_trialbegin---")
            b_end = InStr(b_start, settings, "---amr_trialend---")
            setting = Mid(settings, b_start, b_end - b_start)
            trialTime = setting
            ' CLng throws if the text between the markers is not numeric. When the begin marker is
            ' missing, 600 is used instead.
            appData.AMR_trialTime = CLng(trialTime)
        Else : appData.AMR_trialTime = 600
        End If

        b_start = InStr(1, settings, "---bka_trialbegin---")
        If b_start > 0 Then
            b_start += Len("---bka_trialbegin---")
            b_end = InStr(b_start, settings, "---bka_trialend---")
            setting = Mid(settings, b_start, b_end - b_start)
            trialTime = setting
            ' The BKA trial value follows the same rule, also falling back to 600.
            appData.BKA_trialTime = CLng(trialTime)
        Else : appData.BKA_trialTime = 600
        End If

        ' The flag is a plain substring test over the whole text, with no markers, so the phrase
        ' counts wherever it appears.
        If InStr(settings, "allowpublicsiteimport=true") > 0 Then
            appData.bAllowPublicImport = True
        Else : appData.bAllowPublicImport = False
        End If

        ' The result is the constant "true" whenever the method finishes.
        Return "true"
    End Function

    ''' <summary>
    ''' The value of the first step of site type sType whose command is sCommand, or "" when there is
    ''' none; GetLoginDetails reads a site type's LOGINHOW this way.
    ''' </summary>
    Public Function GetFromSteps(ByVal sType As String, ByVal sCommand As String, ByVal steps() As steps_type) As String
        If steps Is Nothing Then Return ""
        For Each s In steps
            If s.type = sType AndAlso s.command = sCommand Then Return s.value
        Next
        Return ""
    End Function

End Module
End Namespace
