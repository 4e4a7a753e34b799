Imports System.IO
Imports System.IO.IsolatedStorage
Namespace ArticleMarketingRobot
Partial Module mod_Functions
    ''' <summary>
    ''' Reads a page's title, meta description and meta keywords into the ByRef arguments and keeps
    ''' the caller's values for any that stay Nothing. It returns True, or Nothing (seen as False)
    ''' when the page is reported as a 404 error. The fetched tags are cut to 40 characters or
    ''' fewer; a spintext URL's placeholder prompts are kept whole.
    ''' </summary>
    Public Function BKAFetch(ByVal sUrl As String, ByRef sTitle As String, ByRef sTags As String, ByRef sDesc As String) As Boolean
        Dim oNav As New cls_Nav
        ' Saved so that a field the page never supplied can be set back to the text the caller
        ' passed in.
        Dim sOrgTitle As String = sTitle
        Dim sOrgDesc As String = sDesc
        Dim sOrgTags As String = sTags

        ' A URL containing "{" is spintext, so no single page can be fetched; fixed placeholder
        ' prompts are written into all three fields instead.
        If InStr(sUrl, "{", CompareMethod.Binary) > 0 Then
            sTitle = "[Fetch from site and if fail ->|***ENTER {SPINTEXT} TITLE HERE***]"
            sTags = "[Fetch from site and if fail ->|***ENTER {SPINTEXT} TAGS HERE***]"
            sDesc = "[Fetch from site and if fail ->|***ENTER {SPINTEXT} DESCRIPTION HERE***]"
        Else
            Dim sHtml As String = oNav.QuickGetStr(sUrl.Trim)
            Dim sReason As String = mod_Functions.GetQuickReason(sHtml)
            Select Case sReason
                Case "404 error"
                    Return Nothing
            End Select
            Dim sTag As String
            Dim iStart As Integer
            Dim iStop As Integer
            ' InStr and Mid are 1-based here. For "<title>Home</title>" at position 1, iStart
            ' becomes 8 and iStop is 12, so Mid takes 4 characters, "Home".
            iStart = InStr(LCase(sHtml), "<title>", CompareMethod.Binary)
            If iStart > 0 Then
                iStart = iStart + Len("<title>")
                iStop = InStr(LCase(sHtml), "</title>", CompareMethod.Binary)
                If iStop > iStart Then sTitle = Mid(sHtml, iStart, iStop - iStart)
            End If
            Dim aryMetas() As String
            ' Splitting on "<" leaves each tag's body in its own element, so every element can be
            ' tested as one candidate meta tag.
            aryMetas = Split(sHtml, "<", , CompareMethod.Binary)
            Dim i As Integer
            For i = 0 To UBound(aryMetas)
                ' The lowered copy has quotes, spaces and tabs removed so that name="description",
                ' name='description' and name = description all match the same test.
                sTag = LCase(aryMetas(i))
                sTag = Replace(sTag, """", "")
                sTag = Replace(sTag, " ", "")
                sTag = Replace(sTag, vbTab, "")
                If InStr(sTag, "name=description", CompareMethod.Binary) > 0 Then
                    'found description//
                    sTag = aryMetas(i)
                    ' The content value is cut from the original element, from just after
                    ' "content=" up to the first ">", so its case survives; its quotes are then
                    ' removed.
                    iStart = InStr(LCase(sTag), "content=", CompareMethod.Binary)
                    If iStart > 0 Then
                        iStart = iStart + Len("content=")
                        iStop = InStr(LCase(sTag), ">", CompareMethod.Binary)
                        sDesc = Mid(sTag, iStart, iStop - iStart)
                        sDesc = Replace(sDesc, """", "")
                        sDesc = Replace(sDesc, "'", "")
                    End If
                End If
                If InStr(sTag, "name=keywords", CompareMethod.Binary) > 0 Then
                    'found keywords//
                    sTag = aryMetas(i)
                    iStart = InStr(LCase(sTag), "content=", CompareMethod.Binary)
                    If iStart > 0 Then
                        iStart = iStart + Len("content=")
                        iStop = InStr(LCase(sTag), ">", CompareMethod.Binary)
                        sTags = Mid(sTag, iStart, iStop - iStart)
                        sTags = Replace(sTags, """", "")
                        sTags = Replace(sTags, "'", "")
                    End If
                End If
            Next i
        End If
        'purge bad charactors
        sTitle = Replace(sTitle, "/", "")
        sTags = Replace(sTags, "/", "")
        sDesc = Replace(sDesc, "/", "")
        'display
        If sTitle IsNot Nothing Then
            sTitle = sTitle.Trim
        Else
            sTitle = sOrgTitle    'if nothing fetched, then use default text//
        End If
        sTitle = Replace(sTitle, "&raquo;", "»")
        If sTags IsNot Nothing Then
            sTags = sTags.Trim
        Else
            sTags = sOrgTags    'if nothing fetched, then use default text//
        End If
        ' Whole comma-separated tags are kept while they still fit in 40 characters. A tag that
        ' would overflow is skipped, but a later, shorter tag can still get in. For "seo,
        ' marketing, web design, search engines, tools", the 14-character "search engines" is
        ' skipped at length 26, then "tools" fits and gives "seo, marketing, web design, tools".
        If Len(sTags) > 40 And InStr(sUrl, "{", CompareMethod.Binary) = 0 Then
            'tags are too long, find valid tags and piece back together
            Dim aryTags() As String
            aryTags = Split(sTags, ",")
            Dim sNewTags As String = ""
            Dim iT As Integer
            For iT = 0 To UBound(aryTags)
                If Len(sNewTags.Trim) + Len(aryTags(iT).Trim) + 2 <= 40 Then
                    sNewTags = sNewTags & aryTags(iT).Trim & ", "
                End If
            Next iT
            sNewTags = sNewTags.Trim
            If Len(sNewTags) > 0 Then
                ' After the Trim the list ends in a comma, and this drops it.
                sNewTags = Mid(sNewTags, 1, Len(sNewTags) - 1)
            End If
            sTags = sNewTags
        End If
        If sDesc IsNot Nothing Then
            sDesc = sDesc.Trim
        Else
            sDesc = sOrgDesc    'if nothing fetched, then use default text//
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the response body as a string. Any exception is turned into text that starts with
    ''' "ERROR! " followed by the message, so callers always get a string back and never a thrown
    ''' error.
    ''' </summary>
    Public Function HttpQuickNav(ByVal sUrl As String) As String
        Dim sHtml As String = "NULL"
        Dim oReq As System.Net.HttpWebRequest
        Try
            oReq = System.Net.HttpWebRequest.Create(sUrl)
            ' The request sends a desktop Firefox user-agent string instead of the default one.
            oReq.UserAgent = "Mozilla/5.0 (Windows NT 6.1; rv:12.0) Gecko/20100101 Firefox/12.0"
            Dim oResp As System.Net.HttpWebResponse = oReq.GetResponse()
            Dim oSR As System.IO.StreamReader = New StreamReader(oResp.GetResponseStream)
            sHtml = oSR.ReadToEnd
            oResp.Close()
        Catch ex As Exception
            sHtml = "ERROR! " + ex.Message.ToString
        End Try
        Return sHtml
    End Function

    Public Enum StartupCheckCriteria As Integer
        Either = 0
        PathOnly = 1
        NameOnly = 2
        Both = 3
    End Enum
End Module
End Namespace
