Namespace ArticleMarketingRobot
Module mod_Find
    ''' <summary>
    ''' Selects the next case-insensitive occurrence of appData.originalkeyword that is not inside a
    ''' {a|b} group. The search runs from the caret of the box given by appData.articleTxtEdit and,
    ''' for a normal search, moves on through the other boxes. Returns True when a match was
    ''' selected; appData.articleTxtEdit is then set to the box holding it.
    ''' </summary>
    Public Function DoFindNext(ByVal bMassReplacer As Boolean, ByRef iMR As Integer, ByVal iWidth As Integer) As Boolean
        Dim sTemp As String = ""

        Dim bDone As Boolean = False
        Dim bFoundOne As Boolean = False
        Dim bClickOnWord As Boolean = False
        Dim bFoundNonreplace As Boolean = False
        Dim bNoActualWord As Boolean = False
        Dim iTemp As Integer
        Dim iSaveTemp As Integer
        Dim iCurrentPos As Integer
        Dim iTxtEdit As Integer
        Dim tbTextBox As New RichTextBox
        Dim aTemp() As String
        Dim text As String
        Dim sText As String
        Dim sKeyword As String

        ' For mass replacing, the keyword with double spaces collapsed must split into iWidth + 1
        ' words, or nothing is searched. Example: "blue car" has upper bound 1, so iWidth must be
        ' 1.
        If bMassReplacer Then
            sKeyword = appData.originalkeyword
            sKeyword = Replace(sKeyword, "  ", " ")
            aTemp = Split(sKeyword, " ")
            If UBound(aTemp) <> iWidth Then
                Return False
            End If
        End If

        iTxtEdit = appData.articleTxtEdit

        bFoundOne = False
        bFoundNonreplace = False
        bClickOnWord = False

        Do

            ' Numbers 1 to 4 map to the four editor boxes, and the outer loop walks them in that
            ' order, wrapping from 4 back to 1.
            Select Case iTxtEdit
                Case 1
                    tbTextBox = frmMain.tbTitle
                Case 2
                    tbTextBox = frmMain.tbSummary
                Case 3
                    tbTextBox = frmMain.tbBody
                Case 4
                    tbTextBox = frmMain.tbRes
            End Select

            ''Carry selction over to the next space
            text = tbTextBox.SelectedText
            ' A selection containing a brace or bar splits into two or more parts. The caret then
            ' moves past the selection and one character is selected, and DoEvents lets the
            ' control apply this before its text and selection are read.
            aTemp = text.Split(New String() {"{", "|", "}"}, StringSplitOptions.None)
            If aTemp.Length >= 2 Then
                tbTextBox.SelectionStart = tbTextBox.SelectionStart + tbTextBox.SelectionLength
                tbTextBox.SelectionLength = 1
                Application.DoEvents()
            End If


            sText = tbTextBox.Text


            bNoActualWord = False

            ' Only the starting box resumes from a position; every other box is searched from its
            ' first character.
            If iTxtEdit = appData.articleTxtEdit Then

                ' bClickOnWord means every box has been tried, so the starting box is searched
                ' again from its top.
                If bClickOnWord Then
                    iCurrentPos = 1
                ElseIf iMR > -1 Then
                    ' A position passed in through iMR is used once and reset to -1, so the next
                    ' call falls back to the caret.
                    iCurrentPos = iMR
                    iSaveTemp = iMR
                    iMR = -1
                Else
                    Application.DoEvents()
                    iCurrentPos = tbTextBox.SelectionStart + tbTextBox.SelectionLength

                    ' With the caret past the start and a nonzero iWidth, the search restarts
                    ' after the first word of the selection, so the selected match is not found
                    ' again in the same place. Like the loop below, this InStr ignores case. When
                    ' there is no further match, the selection stays and the search goes on as
                    ' below, on to the other boxes.
                    If iCurrentPos > 0 AndAlso iWidth <> 0 Then
                        aTemp = Split(tbTextBox.SelectedText, " ")
                        iCurrentPos = tbTextBox.SelectionStart + Len(aTemp(0))

                        'get next occurance of keyword away from the current selection
                        iTemp = InStr(iCurrentPos + 1, LCase(sText), LCase(appData.originalkeyword)) - 1
                        If iTemp > -1 Then
                            ' iTemp is already 0-based, because 1 was taken off InStr's 1-based
                            ' result.
                            tbTextBox.SelectionLength = Len(appData.originalkeyword)
                            tbTextBox.SelectionStart = iTemp
                            Application.DoEvents()
                        End If
                    End If

                    iSaveTemp = iCurrentPos
                    ' InStr is 1-based, so the 0-based position after the selection (or the
                    ' first word) moves up by one; a caret at the very start becomes 1.
                    iCurrentPos = iCurrentPos + 1
                End If
            Else
                iCurrentPos = 1
            End If

            Do
                ' iTemp keeps the match position, while iCurrentPos is reused to walk backwards
                ' from it and look for a brace or bar.
                iCurrentPos = InStr(iCurrentPos, LCase(sText), LCase(appData.originalkeyword))
                iTemp = iCurrentPos

                If iCurrentPos = 0 Then
                    bDone = True
                Else
                    sTemp = ""
                    Do

                        ' The walk reached the start of the text without meeting a brace or bar,
                        ' so the match is outside any group and is selected. The 1-based iTemp
                        ' becomes the 0-based SelectionStart; for example, a match at position 5
                        ' selects from index 4.
                        If (iCurrentPos = 0) Then
                            ''Not found
                            bDone = True
                            If iTemp > 0 Then
                                tbTextBox.SelectionStart = iTemp - 1
                            Else
                                tbTextBox.SelectionStart = 0
                            End If
                            tbTextBox.SelectionLength = Len(appData.originalkeyword)
                            bDone = True
                            bFoundNonreplace = True
                            bFoundOne = True
                            appData.articleTxtEdit = iTxtEdit
                        Else
                            ' Reads the character just before iCurrentPos; at position 1 it reads
                            ' that first character itself.
                            If iCurrentPos - 1 > 0 Then
                                sTemp = Mid(sText, iCurrentPos - 1, 1)
                            Else
                                sTemp = Mid(sText, iCurrentPos, 1)
                            End If
                        End If

                        'only remove selection if we did not find anoyther occurance of the word already replaced
                        If bFoundNonreplace = False Then tbTextBox.SelectionLength = 0

                        ' An opening brace or a bar met first means the match sits inside a group.
                        ' It is skipped and the search resumes past it, and when there is no later
                        ' match the loop ends with nothing selected.
                        If sTemp = "{" Or sTemp = "|" Then

                            ''Move to end of word
                            iCurrentPos = iTemp + Len(appData.originalkeyword)
                            iCurrentPos = InStr(iCurrentPos, LCase(sText), LCase(appData.originalkeyword))
                            If iCurrentPos = 0 Then
                                bDone = True
                            Else
                                iTemp = iCurrentPos
                            End If
                        ElseIf sTemp = "}" Then
                            If iCurrentPos > 0 Then
                                For iPos As Integer = iCurrentPos To Len(sText)
                                    sTemp = Mid(sText, iPos, 1)
                                    If sTemp = "}" Or sTemp = "|" Then
                                        appData.articleTxtEdit = iTxtEdit
                                        iCurrentPos = iTemp + Len(appData.originalkeyword)
                                        iCurrentPos = InStr(iCurrentPos, LCase(sText), LCase(appData.originalkeyword))
                                        iTemp = iCurrentPos
                                        If iCurrentPos = 0 Then bDone = True
                                        appData.articleTxtEdit = iTxtEdit
                                        Exit For
                                    ElseIf sTemp = "{" Then
                                        tbTextBox.SelectionStart = iTemp - 1
                                        tbTextBox.SelectionLength = Len(appData.originalkeyword)

                                        bFoundNonreplace = True
                                        bFoundOne = True
                                        appData.articleTxtEdit = iTxtEdit
                                        bDone = True

                                        Exit For
                                    ElseIf iPos = Len(sText) Then
                                        'did not find any optional words so we have right to replace this one
                                        tbTextBox.SelectionStart = iTemp - 1
                                        tbTextBox.SelectionLength = Len(appData.originalkeyword)

                                        bFoundNonreplace = True
                                        bFoundOne = True
                                        appData.articleTxtEdit = iTxtEdit
                                        bDone = True

                                        Exit For
                                    End If
                                Next
                            Else
                                bDone = True
                                bFoundNonreplace = False
                            End If
                        Else
                            ' Any other character moves the walk one step back towards the start
                            ' of the text.
                            iCurrentPos = iCurrentPos - 1
                        End If

                    Loop Until bDone
                End If

            Loop Until bDone

            If bMassReplacer Then
                'this is a mass replacer so we are concererned with next occurance of
                bClickOnWord = True
            End If

            ' Without a match the search moves to the next box with its selection cleared. Once it
            ' comes back to the starting box, bClickOnWord gives that box one more pass from the
            ' top, and then the search ends. Mass replacing sets bClickOnWord above, so it never
            ' leaves the starting box.
            If bClickOnWord = False Then
                If bFoundNonreplace = False Then
                    bDone = False
                    Select Case iTxtEdit
                        Case 1
                            iTxtEdit = 2
                        Case 2
                            iTxtEdit = 3
                        Case 3
                            iTxtEdit = 4
                        Case 4
                            iTxtEdit = 1
                    End Select

                    tbTextBox.SelectionLength = 0
                    If iTxtEdit = appData.articleTxtEdit Then
                        bClickOnWord = True
                    End If
                End If
            Else
                bDone = True
            End If
        Loop Until bDone

        Return bFoundOne

    End Function
End Module
End Namespace
