Namespace ArticleMarketingRobot
''' <summary>
''' Looks up a page's PageRank with the toolbar query service, whose reply holds "Rank_1:1:N".
''' </summary>
Public Class cls_PageRank

    ''' <summary>The rank 0 to 10 as text, "0" when the service gives none.</summary>
    Public Function ReturnPageRank(ByVal sURL As String) As String
        Dim sReply As String = New cls_Nav().QuickGetStr("http://toolbarqueries.google.com/tbr?client=navclient-auto&features=Rank&q=info:" & Uri.EscapeDataString(sURL))
        Dim m = System.Text.RegularExpressions.Regex.Match(sReply, "Rank_\d+:\d+:(\d+)")
        Return If(m.Success, m.Groups(1).Value, "0")
    End Function

End Class
End Namespace
