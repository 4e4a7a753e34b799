Imports System.Text.RegularExpressions

Namespace ArticleMarketingRobot
''' <summary>
''' This class holds only shared members; the private constructor stops it from being created.
''' </summary>
Friend NotInheritable Class cls_GetURLandAnchor

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each lazy &lt;a ...&gt;...&lt;/a&gt; match gives one LinkItem, so '&lt;a
    ''' href="x.html"&gt;&lt;b&gt;Go&lt;/b&gt;&lt;/a&gt;' yields Href "x.html" and Text "Go". An
    ''' input with no anchors returns an empty list.
    ''' </summary>
    Public Shared Function Find(ByVal file As String) As List(Of LinkItem)
        Dim list As New List(Of LinkItem)

        ' 1.) Find all matches of anchor pattern.
        Dim m1 As MatchCollection = Regex.Matches(file,
          "(<a\b.*?>.*?</a>)", RegexOptions.Singleline)

        ' 2.) Loop over each match.
        Dim m2 As Match
        For Each m2 In m1
            Dim value As String = m2.Groups(1).Value
            Dim i As New LinkItem()

            ' 3.) Get href attribute.
            Dim m3 As Match = Regex.Match(value,
              "href=\""(.*?)\""", RegexOptions.Singleline)
            ' Only a double-quoted href is read; if none is found, Href is left unset.
            If m3.Success Then
                i.Href = m3.Groups(1).Value
            End If

            ' 4.) Remove inner tags from text.
            Dim t As String = Regex.Replace(value,
              "\s*<.*?>\s*", "", RegexOptions.Singleline)
            i.Text = t

            list.Add(i)
        Next

        Return list
    End Function

End Class

End Namespace
