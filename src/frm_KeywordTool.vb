Namespace ArticleMarketingRobot
Public Class frm_KeywordTool

    ''' <summary>
    ''' Cleared when Start is clicked and set by Stop; the search loop checks it before each phrase
    ''' and before each query, which works only because the DoEvents calls let the Stop click run
    ''' while the loop is busy.
    ''' </summary>
    Private bStop As Boolean

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the whole search on the UI thread; every non-blank trimmed phrase is queried once per
    ''' character of sChars, and after each query new keywords are merged into sKeywords and the
    ''' results box is rewritten.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim sKey As String
        Dim i As Integer
        Dim objWebRequest As cls_Nav
        Dim sChar As String
        Dim sChars As String
        Dim sTok As String
        Dim sToken() As String
        Dim iCount As Integer
        Dim iTok As Integer
        Dim iQuery As Integer
        Dim iTotal As Integer
        Dim sPhrases As String
        Dim sDoc As String
        Dim oResults() As String
        Dim oKeywords() As String
        Dim sRes As String
        Dim idx As Integer
        Dim idx2 As Integer

        bStop = False
        cmdStart.Enabled = False
        sChars = ""
        sPhrases = txtPhrases.Text
        sToken = Split(sPhrases, "")
        ' Holds one more slot than iCount; the last slot is always the next free one, filled and
        ' then grown with ReDim Preserve.
        Dim sKeywords(0) As String
        iCount = 0
        ' With 3 phrase tokens and 4 characters, iTotal is 12; blank tokens are still counted.
        iTotal = sChars.Length * sToken.Count()

        iQuery = 1
        For idx = 0 To UBound(sToken)
            If bStop Then Exit For

            If Trim(sToken(idx)) <> "" Then
                sTok = Trim(sToken(idx))
                sKey = sTok

                objWebRequest = New cls_Nav()
                For iTok = 0 To sChars.Length - 1
                    ' iQuery is not reset per phrase, so the counter runs across all phrases
                    ' toward iTotal.
                    Label3.Text = "" & iQuery & "" & iTotal & "" & (iCount + 1)
                    iQuery += 1
                    Application.DoEvents()
                    If bStop Then Exit For

                    sChar = CStr(sChars.Chars(iTok))
                    ' A whitespace character leaves sKey as it was on the previous pass.
                    If Trim(sChar) <> "" Then
                        sKey = sTok & "" & sChar
                    End If

                    sDoc = objWebRequest.QuickGetStr("" & sKey)
                    sDoc = Replace(sDoc, "", "")
                    sDoc = Replace(sDoc, "", "")
                    sDoc = Replace(sDoc, "", "")
                    sDoc = Replace(sDoc, "", "")
                    oResults = Split(sDoc, "")

                    ' Entries before index 3 are skipped; the second field of each remaining entry
                    ' is kept only if not yet collected and at least as long as the trimmed
                    ' phrase. An entry without a second field is skipped.
                    For idx2 = 3 To UBound(oResults)
                        oKeywords = Split(oResults(idx2), "")
                        If UBound(oKeywords) > 0 AndAlso Array.IndexOf(sKeywords, oKeywords(1)) = -1 AndAlso oKeywords(1).Length >= Len(sTok) Then
                            sKeywords(iCount) = oKeywords(1)
                            iCount += 1
                            ReDim Preserve sKeywords(iCount)
                            Application.DoEvents()
                        End If
                    Next

                    ' Rebuilt from the whole array, so the box shows keywords from every phrase so
                    ' far.
                    sRes = ""
                    For i = 0 To UBound(sKeywords)
                        sRes = sRes & sKeywords(i) & ""
                    Next
                    txtResults.Text = sRes
                    Application.DoEvents()
                Next
                Application.DoEvents()
            End If
            Application.DoEvents()
        Next
        cmdStart.Enabled = True
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frm_KeywordTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' A query already running still finishes before the loop sees the flag.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        bStop = True
    End Sub
End Class
End Namespace
