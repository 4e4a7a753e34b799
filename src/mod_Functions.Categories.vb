Namespace ArticleMarketingRobot
Partial Module mod_Functions

    ''' <summary>
    ''' Parses a site's category list into value/description pairs, choosing the parser by sType.
    ''' The "pld" branch downloads pages itself, while every other branch reads only the HTML passed
    ''' in stmp, starting at the first case-insensitive match of sCatName. Outside "pld", each
    ''' filled entry is followed by a ReDim Preserve, so the returned array always ends with one
    ''' empty element; a caller that finds nothing gets a single empty element.
    ''' </summary>
    Function GetCats(ByVal sType As String, ByVal index As Integer, ByVal stmp As String, ByVal sCatName As String) As cat_struct()
        Dim sReturn(0) As cat_struct
        Dim lCatsStartAtPos As Integer
        Dim ncID As String
        Dim itmp As Integer
        Dim nl As Integer
        Dim sFoundIt As Boolean
        Dim parentDesc As String
        Dim tmpPos As Integer
        Dim i As Integer
        Dim z As Integer
        ' Requests categ-tree.php?categID=1, then 2, and so on. sFoundIt is set True before each
        ' page and cleared when a category is parsed, so the outer loop stops at the first page
        ' that yields no category.
        If sType = "pld" Then
            Dim http As New Chilkat.Http
            http.UnlockComponent(appData.unlockChilkatHTTP)
            Dim nav As New cls_Nav
            sFoundIt = False
            Dim icount As Integer = 1
            Do
                ' icount is incremented after the request, so each pass asks for the next categID.
                Dim response As String = nav.ckQuick(sites(index).url & "/categ-tree.php?categID=" & CStr(icount), http)
                icount = icount + 1
                ' Categories are read only after the "Go one step back" marker. When the marker is
                ' missing, the inner loop ends at once and sFoundIt stays True, which ends the
                ' paging.
                lCatsStartAtPos = InStr(1, response, "Go one step back")
                sFoundIt = True
                Do
                    If lCatsStartAtPos > 0 Then
                        lCatsStartAtPos = InStr(lCatsStartAtPos, response, "categ-item")
                        If lCatsStartAtPos > 0 Then
                            ' The 6 skips "title=", and the description runs up to the next
                            ' "onclick" with double quotes removed.
                            lCatsStartAtPos = InStr(lCatsStartAtPos, response, "title=") + 6
                            itmp = InStr(lCatsStartAtPos, response, "onclick")
                            If itmp > 0 Then
                                stmp = Mid(response, lCatsStartAtPos, itmp - lCatsStartAtPos)
                                stmp = Replace(stmp, """", "")
                                sReturn(UBound(sReturn)).desc = stmp
                                ' The 23 skips "update_categ_selection(", so the value is that
                                ' call's first argument up to the comma. For example,
                                ' update_categ_selection(42, gives "42".
                                lCatsStartAtPos = InStr(lCatsStartAtPos, response, "update_categ_selection(") + 23
                                itmp = InStr(lCatsStartAtPos, response, ",")

                                stmp = Mid(response, lCatsStartAtPos, itmp - lCatsStartAtPos)
                                sReturn(UBound(sReturn)).value = stmp
                                sFoundIt = False
                            End If
                        End If
                        ' The array grows after each entry found, so the empty element that the next
                        ' entry fills follows only the last page's entries.
                        If lCatsStartAtPos > 0 Then ReDim Preserve sReturn(UBound(sReturn) + 1)
                    End If
                Loop While lCatsStartAtPos > 0
            Loop While sFoundIt = False
        ElseIf sType = "arb" Then
            ' itmp marks the first "/select" after the category name, so only options inside that
            ' one select element are read.
            lCatsStartAtPos = InStr(1, LCase(stmp), LCase(sCatName))
            If lCatsStartAtPos > 0 Then
                itmp = InStr(lCatsStartAtPos, LCase(stmp), "/select")
                Do
                    ' Each "value=" before itmp starts an option, and its value runs to the next
                    ' ">". For example, value='12'>Health<option gives value "12" and description
                    ' "Health".
                    lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(stmp), "value=")
                    If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                        lCatsStartAtPos = lCatsStartAtPos + Len("value=")
                        nl = InStr(lCatsStartAtPos, stmp, ">")
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).value = ncID
                        lCatsStartAtPos = nl + 1
                        ' The description ends at the next "<option", or at the end of the line
                        ' when no further option follows.
                        nl = InStr(lCatsStartAtPos, stmp, "<option")
                        If nl = 0 Then nl = InStr(lCatsStartAtPos, stmp, vbLf)
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Replace(ncID, "&nbsp;", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).desc = ncID
                        ReDim Preserve sReturn(UBound(sReturn) + 1)
                    End If
                Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
            End If

        ElseIf sType = "pligg" Then
            ' Every space and double quote is removed before matching. Descriptions therefore lose
            ' their inner spaces, and a sCatName containing spaces or double quotes never matches.
            stmp = Replace(stmp, " ", "")
            stmp = Replace(stmp, """", "")
            lCatsStartAtPos = InStr(1, LCase(stmp), LCase(sCatName))
            If lCatsStartAtPos > 0 Then
                itmp = InStr(lCatsStartAtPos, LCase(stmp), "/select")
                Do
                    lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(stmp), "value=")
                    If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                        lCatsStartAtPos = lCatsStartAtPos + Len("value=")
                        nl = InStr(lCatsStartAtPos, stmp, ">")
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).value = ncID.Trim
                        lCatsStartAtPos = nl + 1
                        ' This branch reads the site type from sites_bka, not sites. For "is"
                        ' sites the description ends at the next "<option", and for others at
                        ' "</option".
                        If sites_bka(index).type = "is" Then
                            nl = InStr(lCatsStartAtPos, stmp, "<option")
                        Else
                            nl = InStr(lCatsStartAtPos, stmp, "</option")
                        End If

                        If nl = 0 Then nl = InStr(lCatsStartAtPos, stmp, vbLf)
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Replace(ncID, "&nbsp;", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).desc = ncID.Trim
                        ReDim Preserve sReturn(UBound(sReturn) + 1)
                    End If
                Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
            End If
        ElseIf (sType = "phpdug") Then
            ' Works on a copy with double quotes removed and bounds the search by the next
            ' "/table". The value ends at the next space.
            Dim sNoQuotes As String = Replace(stmp, """", "")
            lCatsStartAtPos = InStr(1, LCase(sNoQuotes), LCase(sCatName))
            If lCatsStartAtPos > 0 Then
                itmp = InStr(lCatsStartAtPos, LCase(sNoQuotes), "/table")
                Do
                    lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(sNoQuotes), "value=")
                    If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                        lCatsStartAtPos = lCatsStartAtPos + Len("value=")
                        nl = InStr(lCatsStartAtPos, sNoQuotes, " ")
                        ncID = Mid(sNoQuotes, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).value = ncID.Trim
                        ' The description is cut from just after the next "<td>" up to the following
                        ' "</td>"; with no cell left the search ends.
                        lCatsStartAtPos = InStr(lCatsStartAtPos, sNoQuotes, "<td>")
                        If lCatsStartAtPos = 0 Then Exit Do
                        lCatsStartAtPos += Len("<td>")
                        nl = InStr(lCatsStartAtPos, sNoQuotes, "</td>")
                        ncID = Mid(sNoQuotes, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Replace(ncID, "&nbsp;", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).desc = ncID.Trim
                        ReDim Preserve sReturn(UBound(sReturn) + 1)
                    End If
                Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
            End If

        Else
            ' Default parser: same as the "arb" branch, but it uses the "is" rule from
            ' sites(index).type.
            lCatsStartAtPos = InStr(1, LCase(stmp), LCase(sCatName))
            If lCatsStartAtPos > 0 Then
                itmp = InStr(lCatsStartAtPos, LCase(stmp), "/select")
                Do
                    lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(stmp), "value=")
                    If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                        lCatsStartAtPos = lCatsStartAtPos + Len("value=")
                        nl = InStr(lCatsStartAtPos, stmp, ">")
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).value = ncID.Trim
                        lCatsStartAtPos = nl + 1
                        If sites(index).type = "is" Then
                            nl = InStr(lCatsStartAtPos, stmp, "<option")
                        Else
                            nl = InStr(lCatsStartAtPos, stmp, "</option")
                        End If

                        If nl = 0 Then nl = InStr(lCatsStartAtPos, stmp, vbLf)
                        ' When the closing tag lies 500 or more characters away, the description
                        ' is cut at the next line feed instead. For example, with 600 characters
                        ' before "</option", the text stops at the first vbLf.
                        If nl - lCatsStartAtPos >= 500 Then nl = InStr(lCatsStartAtPos, stmp, vbLf)
                        ncID = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                        ncID = Replace(ncID, """", "")
                        ncID = Replace(ncID, "&nbsp;", "")
                        ncID = Trim(Replace(ncID, "'", ""))
                        sReturn(UBound(sReturn)).desc = ncID.Trim
                        ReDim Preserve sReturn(UBound(sReturn) + 1)
                    End If
                Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
            End If
        End If

        ' For "ams", the default branch has left stmp unchanged, so each description is found
        ' again as ">desc<" in the original page.
        If sType = "ams" Then
            For i = 0 To UBound(sReturn)
                lCatsStartAtPos = InStr(1, stmp, ">" & sReturn(i).desc & "<")
                If lCatsStartAtPos > 0 Then
                    ' Steps the search start back one character at a time, up to 1000, until an
                    ' "=" turns up before the match, which gives the nearest preceding "=".
                    For z = 1 To 1000
                        tmpPos = z * (-1)
                        If lCatsStartAtPos + tmpPos > 0 Then
                            nl = InStr(lCatsStartAtPos + tmpPos, stmp, "=")
                        End If
                        If nl > 0 And nl < lCatsStartAtPos Then
                            lCatsStartAtPos = nl
                            Exit For
                        End If
                    Next
                    nl = InStr(lCatsStartAtPos, stmp, ">")
                    ' The parent is the text from that "=" up to the next ">" with quotes and "="
                    ' removed. For example, label="Sports">Golf< gives parentDesc "Sports" for the
                    ' entry "Golf".
                    parentDesc = Mid(stmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                    parentDesc = Replace(parentDesc, """", "")
                    parentDesc = Replace(parentDesc, "=", "")
                    sReturn(i).parentDesc = parentDesc
                End If
            Next
        End If

        Return sReturn
    End Function
    ''' <summary>
    ''' Reads WordPress-style category checkboxes: it looks for "categorychecklist" in quotes, falls
    ''' back to "submitboxx-cat", and reads only up to the next "/div". Like GetCats, the result
    ''' always ends with an empty element.
    ''' </summary>
    Function WPGetCats(ByVal sTmp As String) As cat_struct()
        Dim lCatsStartAtPos As Integer
        Dim ncID As String
        Dim itmp As Integer
        Dim nl As Integer
        Dim sReturn(0) As cat_struct

        lCatsStartAtPos = InStr(1, LCase(sTmp), """categorychecklist""")
        If lCatsStartAtPos = 0 Then
            lCatsStartAtPos = InStr(1, LCase(sTmp), """submitboxx-cat""")
        End If

        If lCatsStartAtPos > 0 Then
            itmp = InStr(lCatsStartAtPos, LCase(sTmp), "/div")
            Do
                lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(sTmp), "value=")
                If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                    ' The extra 1 skips the opening quote after "value=", so the value runs to the
                    ' closing quote. The description is the text between the next ">" and "<". For
                    ' example, value="5" ...>News< gives "5" and "News".
                    lCatsStartAtPos = lCatsStartAtPos + Len("value=") + 1
                    nl = InStr(lCatsStartAtPos, sTmp, """")
                    ncID = Mid(sTmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                    ncID = Replace(ncID, """", "")
                    ncID = Trim(Replace(ncID, "'", ""))
                    sReturn(UBound(sReturn)).value = ncID
                    lCatsStartAtPos = InStr(lCatsStartAtPos, sTmp, ">") + 1
                    nl = InStr(lCatsStartAtPos, sTmp, "<")
                    ncID = Mid(sTmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                    ncID = Replace(ncID, """", "")
                    ncID = Trim(Replace(ncID, "'", ""))
                    sReturn(UBound(sReturn)).desc = ncID
                    ReDim Preserve sReturn(UBound(sReturn) + 1)
                End If
            Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
        End If

        Return sReturn
    End Function
    ''' <summary>
    ''' Same select parsing as the "arb" branch of GetCats, except the description always ends at
    ''' "&lt;/option" and falls back to the end of the line.
    ''' </summary>
    Function WPGetCats2(ByVal sTmp As String, ByVal sCatName As String) As cat_struct()
        Dim lCatsStartAtPos As Integer
        Dim ncID As String
        Dim itmp As Integer
        Dim nl As Integer
        Dim sReturn(0) As cat_struct

        lCatsStartAtPos = InStr(1, LCase(sTmp), LCase(sCatName))
        If lCatsStartAtPos > 0 Then
            itmp = InStr(lCatsStartAtPos, LCase(sTmp), "/select")
            Do
                lCatsStartAtPos = InStr(lCatsStartAtPos, LCase(sTmp), "value=")
                If lCatsStartAtPos > 0 And lCatsStartAtPos < itmp Then
                    lCatsStartAtPos = lCatsStartAtPos + Len("value=")
                    nl = InStr(lCatsStartAtPos, sTmp, ">")
                    ncID = Mid(sTmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                    ncID = Replace(ncID, """", "")
                    ncID = Trim(Replace(ncID, "'", ""))
                    sReturn(UBound(sReturn)).value = ncID
                    lCatsStartAtPos = nl + 1
                    nl = InStr(lCatsStartAtPos, sTmp, "</option")
                    If nl = 0 Then nl = InStr(lCatsStartAtPos, sTmp, vbLf)
                    ncID = Mid(sTmp, lCatsStartAtPos, nl - lCatsStartAtPos)
                    ncID = Replace(ncID, """", "")
                    ncID = Replace(ncID, "&nbsp;", "")
                    ncID = Trim(Replace(ncID, "'", ""))
                    sReturn(UBound(sReturn)).desc = ncID
                    ReDim Preserve sReturn(UBound(sReturn) + 1)
                End If
            Loop While lCatsStartAtPos > 0 And lCatsStartAtPos < itmp
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Linear scan of sites by idno. The first match wins when ids repeat, and an empty string
    ''' means no site has that id.
    ''' </summary>
    Function GetURLFromID(ByVal idno As Integer) As String
        For i As Integer = 0 To UBound(sites)
            If sites(i).idno = idno Then
                Return sites(i).url
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Counts only the files directly in strPath, not in subfolders. Any failure, such as a missing
    ''' folder or denied access, is rethrown with the original exception as the inner one and its
    ''' message appended right after the prefix.
    ''' </summary>
    Function GetFileCount(ByVal strPath As String) As Integer
        Try
            Return IO.Directory.GetFiles(strPath).Length
        Catch srcEx As Exception
            Throw New Exception("Error From GetFileCount Function" & srcEx.Message, srcEx)
        End Try
    End Function
    ''' <summary>
    ''' Returns the position in sites of the first entry with this idno, or -1 when none matches, so
    ''' callers must check before indexing sites.
    ''' </summary>
    Public Function GetSiteIndexFromIdNO(ByVal idno As Integer) As Integer
        For i As Integer = 0 To UBound(sites)
            If sites(i).idno = idno Then
                Return i
            End If
        Next
        Return -1

    End Function
    ''' <summary>
    ''' sFileType is used as the extension, so ".txt" builds the filter ".txt files (*.txt)|*.txt".
    ''' Returns the chosen path. On cancel, or after an error, the function reaches its end without
    ''' a Return and gives Nothing.
    ''' </summary>
    Function SaveFile(ByVal sWhat As String, ByVal sFileType As String) As String
        Try
            Dim myStream As IO.Stream
            Dim saveFileDialog1 As New SaveFileDialog()
            Dim sTmp As String = "false"
            saveFileDialog1.Filter = sFileType & " files (*" & sFileType & ")|*" & sFileType
            saveFileDialog1.FilterIndex = 2
            saveFileDialog1.RestoreDirectory = True
            saveFileDialog1.InitialDirectory = appData.MyDocs


            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                myStream = saveFileDialog1.OpenFile()
                ' Disposing the writer at End Using also closes myStream, and the later Close call
                ' runs on that stream again.
                Using sw As New IO.StreamWriter(myStream)
                    sw.Write(sWhat)
                    sw.Close()
                End Using
                sTmp = saveFileDialog1.FileName
                If myStream IsNot Nothing Then
                    myStream.Close()
                End If
                Return sTmp
            End If
        Catch Ex As Exception
            ' Err.Description carries the caught exception's message, and the user sees it instead
            ' of the caller.
            MsgBox(Err.Description)
        End Try
    End Function

    Function GetSiteIP(ByVal surl As String)
        Dim http As New Chilkat.Http
        Dim downip As String
        http.UnlockComponent(appData.unlockChilkatHTTP)
        surl = http.GetDomain(surl)
        http = Nothing
        downip = ""
        surl = Replace(surl, "http://", "")
        Try
            Dim HostEntry As Net.IPHostEntry = Net.Dns.Resolve(surl)
            Dim aIP As Net.IPAddress
            Dim aIPList As Net.IPAddress()
            aIPList = HostEntry.AddressList
            ' Each address overwrites the previous one, so the last entry in AddressList is
            ' returned.
            For Each aIP In aIPList
                downip = aIP.ToString
            Next
        Catch ex As Exception
            ' A failed lookup gives an empty string rather than an exception, so callers must test
            ' for "".
            downip = ""
        End Try
        Return downip

    End Function

End Module
End Namespace
