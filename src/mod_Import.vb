Namespace ArticleMarketingRobot
Module mod_Import
    ''' <summary>
    ''' Holds one domain's check outcome. bPersonal marks a result that is written to the in-memory
    ''' import array.
    ''' </summary>
    Public Structure struct_results
        Public bExists As Boolean
        Public bSuccess As Boolean
        Public domain As String
        Public sType As String
        Public bDBUpdated As Boolean
        Public bPersonal As Boolean
        Public pr As String
    End Structure
    ''' <summary>
    ''' When True, a new domain that passes is added to the product's site array with a new negative
    ''' idno. When False, it is only reported as public.
    ''' </summary>
    Private bPrivateImport As Boolean
    ''' <summary>
    ''' countY counts results that were added to a list; countN counts failures and domains already
    ''' in the Directories list.
    ''' </summary>
    Private countY As Integer
    Private countN As Integer
    Private WithEvents oImport As cls_Import
    Private sProduct As String
    ''' <summary>
    ''' Entries start at index 1, because the count is raised before each ReDim, so index 0 is never
    ''' filled.
    ''' </summary>
    Private sImported() As String
    Private iImportedArrCount As Integer

    Public Sub SetProduct(ByVal lsProduct As String)
        sProduct = lsProduct
    End Sub
    ''' <summary>
    ''' Turns one completed site check into a pass or fail result, updates the counters, the
    ''' product's site array and the import array, and then appends the outcome to that domain's
    ''' "Testing:" line in the report.
    ''' </summary>
    Private Sub oImport_SiteList_Complete(ByVal sDomain As String, ByVal bExists As Boolean, ByVal bInSiteList As Boolean, ByVal sType As String, ByVal pr As String, ByVal bFolder As Boolean) Handles oImport.SiteList_Complete
' Locks so that completions running at the same time update the counters, arrays and report one by
' one.
SyncLock oImport
            'core to record pass/fail result//
            Dim bSuccess As Boolean
            Dim iNewIdno As Integer
            Dim sIP As String
            Dim s_Report As String
            ' An empty detected type means the template check failed.
            If sType = "" Then
                bSuccess = False
            Else
                bSuccess = True
            End If

            'if the new domain is successfull, then we will add it to the global site type,,
            'otherwise do nothing

            Dim personalSiteType() As mod_AppData.sites_type
            ' A local copy of the product's site array is edited here and stored back at the end.
            Select Case sProduct
                Case "amr"
                    personalSiteType = mod_AppData.sites
                Case "bka"
                    personalSiteType = mod_AppData.sites_bka
            End Select

            If IsNumeric(pr) = False Then pr = 0
            Dim oResult As New struct_results
            oResult.domain = sDomain.Trim
            oResult.bExists = bExists
            oResult.bSuccess = bSuccess
            oResult.sType = sType
            oResult.pr = pr
            oResult.bDBUpdated = False

            If bSuccess = True Then
                'template validation was successful//
                If bExists = True Then
                    'already in data.db, did we update sType? yes or no//
                    If bInSiteList = True Then
                        s_Report = " - Complete - already exists in the Directories list"
                        countN = countN + 1
                    Else
                        s_Report = " - Complete - adding to personal site list - detected " + sType
                        oResult.bPersonal = True
                        countY = countY + 1
                    End If
                Else
                    If bPrivateImport = True Then
                        s_Report = " - Complete - is new, adding to personal site list - detected " + sType
                        oResult.bPersonal = True
                        'add into the global site type list, it is republished to 
                        'the database latter
                        Dim idno, x As Integer
                        Dim bDupIDNO As Boolean
                        idno = 0
                        bDupIDNO = False

                        ' The new idno is one below the lowest idno in the array. With entries -3,
                        ' -1 and 5 it is -4. If "|-4|" is already in sImportIDNOs, the next pass
                        ' starts from -4 and tries -5, until an unused value is found and
                        ' recorded.
                        Do
'' need to get the highest idno number that exists in the global site type, not in
'' the database
                            For x = 0 To UBound(personalSiteType)
                                If personalSiteType(x).idno < idno Then idno = personalSiteType(x).idno
                            Next
                            idno = idno - 1 						       'remember these are negitive numbers
                            If InStr(appData.sImportIDNOs, "|" + CStr(idno) + "|") = 0 Then
                                appData.sImportIDNOs = appData.sImportIDNOs + "|" + CStr(idno) + "|"
                                bDupIDNO = True
                            End If
                        Loop Until bDupIDNO = True  'until we found a newly generated unique host

                        iNewIdno = idno

                        sIP = mod_Functions.GetSiteIP(sDomain)

                        ' ReDim Preserve allocates a new, larger array. That is why the
                        ' module-level array is replaced with it further down.
                        ReDim Preserve personalSiteType(UBound(personalSiteType) + 1)	 'increment the global site type list by one
                        personalSiteType(UBound(personalSiteType)).url = sDomain		 'copy the details over to the last one
                        personalSiteType(UBound(personalSiteType)).type = sType
                        personalSiteType(UBound(personalSiteType)).pr = CInt(pr)
                        personalSiteType(UBound(personalSiteType)).idno = iNewIdno
                        personalSiteType(UBound(personalSiteType)).health = 100
                        personalSiteType(UBound(personalSiteType)).ip = sIP

                        countY = countY + 1
                    Else
                        s_Report = " - Complete - is new, adding to public site list - detected " + sType
                        countY = countY + 1
                    End If
                End If

            Else
                s_Report = " - Complete - failed the template check"
                countN = countN + 1
            End If

            Dim sb As New System.Text.StringBuilder
            Dim importAddError As Boolean = False


            'import success, and it is a personal import
            'add it to the localy memory import array 
            If oResult.bSuccess = True Then
                ' The entry is the idno made positive, domain, type, pr, "active" and IP, joined
                ' by "[amr]". For a domain that already exists, no idno or IP was made, so the
                ' entry starts with 0 and has an empty IP.
                If oResult.bPersonal = True Then
                    Try
                        iImportedArrCount = iImportedArrCount + 1
                        appData.iLocalSiteCount = appData.iLocalSiteCount + 1
                        ReDim Preserve sImported(iImportedArrCount)
                        sImported(iImportedArrCount) = CStr(iNewIdno * -1) & "[amr]" & oResult.domain & "[amr]" & oResult.sType & "[amr]" & oResult.pr & "[amr]active[amr]" & sIP
                    Catch
                    End Try
                    importAddError = True
                End If
            End If

            Dim iDomainIP As Integer = 0
            Dim bFoundWWW As Boolean = False
            If InStr(LCase(sDomain), "www.") > 0 Then
                bFoundWWW = True
                sDomain = Replace(sDomain, "www.", "")
            End If
            Dim oHTTP As New Chilkat.Http
            oHTTP.UnlockComponent(appData.unlockChilkatHTTP)
            sDomain = oHTTP.GetDomain(sDomain)
            If bFoundWWW = True Then
                sDomain = "www." + sDomain
            End If

            sDomain = "http://" + sDomain

            ' Only the first match is replaced. Because new lines are added at the top, that is
            ' the newest line for this domain.
            sReport = Replace(sReport, "Testing: " + sDomain, "Testing: " + sDomain + s_Report, 1, 1)

            throttle = throttle - 1
            ' When the report reaches 40000 characters it is cut to its first 35000. Since new
            ' lines go on top, the oldest text at the end is what gets dropped.
            If Len(sReport) >= 40000 Then
                sReport = Mid(sReport, 1, 35000)
            End If

            Select Case sProduct
                Case "amr"
                    mod_AppData.sites = personalSiteType
                Case "bka"
                    mod_AppData.sites_bka = personalSiteType
            End Select
        End SyncLock
    End Sub
    ''' <summary>
    ''' Adds this domain's "Testing:" line at the top of the report, where its result is later
    ''' appended.
    ''' </summary>
    Private Sub oImport_SiteList_ThreadStart(ByVal sDomain As String) Handles oImport.SiteList_ThreadStart
        SyncLock oImport
            sReport = "Testing: " + sDomain + vbCrLf + sReport
        End SyncLock
    End Sub
    ''' <summary>
    ''' Lowered by one each time a site check completes.
    ''' </summary>
    Private throttle As Integer
    Private sReport As String
    Private bFirstDone As Boolean

End Module
End Namespace
