Imports System.Text.RegularExpressions

Namespace ArticleMarketingRobot
Module mod_ConfirmEmail
    ''' <summary>
    ''' One parsed record from the confirm file: email, username, password, idno, success flag, site
    ''' type and product; bDBUpdated is set on both the success and the catch path but is not read
    ''' in this module.
    ''' </summary>
    Public Structure struct_results
        Dim idno As String
        Dim bSuccess As Boolean
        Dim emailaddy As String
        Dim uname As String
        Dim pword As String
        Dim sType As String
        Dim bDBUpdated As Boolean
        Dim sProduct As String
    End Structure
    ''' <summary>
    ''' WithEvents lets oConfirm_Complete below handle this object's Complete event.
    ''' </summary>
    Private WithEvents oConfirm As cls_ConfirmEmail
    ''' <summary>
    ''' Decremented once per Complete event, including the "-1" signal.
    ''' </summary>
    Dim throttle As Integer
    ''' <summary>
    ''' Per-site report text, with the newest line put first.
    ''' </summary>
    Dim sReport As String
    Dim bFirstDone As Boolean

    ''' <summary>
    ''' Takes a snapshot of this database's confirm file, queues a row for each record in cdbData,
    ''' sends them with DoDB, then deletes the snapshot; bShowStatus controls status bar updates and
    ''' progress reporting.
    ''' </summary>
    Public Sub ConfirmUpdateDB(ByVal bShowStatus As Boolean)
        Dim counter As Integer
        Dim ccounter As Integer
        Dim squery As String
        Dim results() As String
        Dim result() As String
        Dim allresults As String
        Dim cdbData As cls_dbData
        Dim src_filename As String
        ' Guards against re-entry, which Application.DoEvents below could otherwise allow.
        If appData.bDBUpdateInProgress Then Exit Sub

        src_filename = appData.runPath & "\data\data.confirm." & appData.sDBID & ".txt"
        ' A .locked copy means a batch is still being processed, so nothing happens.
        If FileExists(src_filename & ".locked") Then Exit Sub
        If Not FileExists(src_filename) Then Exit Sub
        appData.bDBUpdateInProgress = True
        Try
            allresults = GetFileContents(src_filename, "")
            ' Any old .locked copy is deleted first because Rename raises an error when the target
            ' already exists.
            KillFile(src_filename & ".locked")
            Rename(src_filename, src_filename & ".locked")
        Catch ex As Exception
            ' The flag is cleared on a read or rename failure so that a later call can try again.
            appData.bDBUpdateInProgress = False
            Exit Sub
        End Try

        ' Records are separated by "[amrlf]", and the loop stops at UBound - 1, so the last piece
        ' is skipped. For example, "a[amrlf]b[amrlf]" splits into "a", "b" and "", and only "a"
        ' and "b" are processed.
        results = Split(allresults, "[amrlf]")
        Dim res As struct_results
        cdbData = New cls_dbData()
        squery = ""
        For x = 0 To UBound(results) - 1
            res = New struct_results()
            If bShowStatus Then
                ' counter starts at 0, so the first status refresh comes at x = 20 and then every
                ' 20 records after that.
                If counter = 20 Then
                    StatusBar.Panels(1).Text = "Preparing Database Update (" & x & " of " & UBound(results) - 1 & ")"
                    Application.DoEvents()
                    counter = 0
                End If
                counter = counter + 1
            End If
            ' The pattern matches the literal "[amr]", and fields arrive in the order email,
            ' username, password, idno, success, type, with an optional product.
            result = Regex.Split(results(x), "\[amr]")
            ' A record with fewer than six fields is skipped.
            If UBound(result) < 5 Then Continue For
            res.emailaddy = result(0)
            res.uname = result(1)
            res.pword = result(2)
            res.idno = result(3)
            res.bSuccess = result(4)
            res.sType = result(5)
            ' Records with only six fields are treated as product "amr".
            If UBound(result) >= 6 Then
                res.sProduct = result(6)
            Else
                res.sProduct = "amr"
            End If
            Select Case res.sProduct
                Case "amr"
                    squery = "accountstosites"
                Case "bka"
                    squery = "bookmarkaccountstosites"
            End Select
            Try
                If res.bSuccess Then
                    Select Case res.sType
                        Case "wp", "arb", "ad", "af"
                            If res.pword <> "" Then
                                ' For "arb" sites the email doubles as the username.
                                If res.sType = "arb" Then
                                    res.uname = res.emailaddy
                                End If
                                ' Login details are queued only when a password is present, keyed
                                ' on email and idno; quotes in the email are doubled.
                                cdbData.NewStruct("select * from SitesToLogin where email = '" & Replace(res.emailaddy, "'", "''") & "' and idno = " & CLng(res.idno), "")
                                ccounter = ccounter + 1
                                cdbData.AddParam("idno", res.idno)
                                ' A failure adding username or password is swallowed, so the row
                                ' is queued without that field.
                                Try
                                    cdbData.AddParam("username", res.uname)
                                Catch
                                End Try
                                Try
                                    cdbData.AddParam("password", res.pword)
                                Catch
                                End Try


                                cdbData.AddParam("email", res.emailaddy)

                            End If
                    End Select


                    ' Every successful record gets a confirmed row in the product's table,
                    ' whatever its site type.
                    cdbData.NewStruct("select * from " & squery & " where email = '" & Replace(res.emailaddy, "'", "''") & "' and idno = " & CLng(res.idno), "")

                    ccounter = ccounter + 1

                    cdbData.AddParam("email", res.emailaddy)
                    cdbData.AddParam("idno", res.idno)
                    cdbData.AddParam("type", res.sType)
                    cdbData.AddParam("confirmed", "1")
                    cdbData.AddParam("status", "success")
                    cdbData.AddParam("quickresult", "Confirmed")


                    ' sJudge collects "idno=CY;" for confirmed records and "idno=CN;" for failed
                    ' ones.
                    sJudge = sJudge & res.idno & "=CY;"
                Else
                    sJudge = sJudge & res.idno & "=CN;"
                End If
                res.bDBUpdated = True
            Catch
                res.bDBUpdated = True
            End Try
        Next
        ' This is checked once after the loop: with 100 or more queued rows they are written here
        ' and cdbData is replaced before the final DoDB.
        If ccounter >= 100 Then
            cdbData.DoDB(False, bShowStatus)
            ccounter = 0
            cdbData = New cls_dbData()
        End If
        res = Nothing
        cdbData.DoDB(False, bShowStatus)
        cdbData = Nothing
        counter = 0
        Application.DoEvents()
        ' The snapshot is removed only after the final write, and then the in-progress flag is
        ' released.
        KillFile(src_filename & ".locked")
        appData.bDBUpdateInProgress = False
        If bShowStatus Then StatusBar.Panels(1).Text = "Done Saving"
    End Sub

    Dim sJudge As String
    Private Sub oConfirm_Complete(ByVal sitesIndex As Integer, ByVal bSuccess As Boolean, ByVal emailAddy As String, ByVal uname As String, ByVal pword As String) Handles oConfirm.Complete
        If oConfirm Is Nothing Then Exit Sub
        SyncLock oConfirm
            ' An emailAddy of "-1" only frees a throttle slot and adds no report line.
            If emailAddy = "-1" Then
                throttle = throttle - 1
                Return
            End If
            ' sitesIndex is checked against sites, but the report text comes from sites_process at
            ' the same index.
            If sitesIndex > -1 AndAlso sitesIndex <= UBound(sites) Then
                If Trim(sites(sitesIndex).url) <> "" Then
                    If bSuccess Then
                        sReport = sites_process(sitesIndex).url & " - confirmed" & vbCrLf & sReport
                    Else
                        sReport = sites_process(sitesIndex).url & " - failed" & vbCrLf & sReport
                    End If
                End If
            End If
            throttle = throttle - 1
        End SyncLock
    End Sub

End Module
End Namespace
