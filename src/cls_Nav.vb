Namespace ArticleMarketingRobot
''' <summary>
''' The program's web class: fetches pages and posts forms through the Chilkat Http object.
''' </summary>
Public Class cls_Nav

    ''' <summary>Fetches url with a GET and returns the body, or "" when nothing came back.</summary>
    Public Function QuickGetStr(ByVal url As String) As String
        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Return If(http.QuickGetStr(url), "")
    End Function

    ''' <summary>
    ''' Posts req's parameters to url through http and returns the reply body as text, or "" when
    ''' every one of iTries attempts failed. iTimeout is the read timeout in seconds (-1 keeps
    ''' http's own); bUseProxy and sProxy name a proxy, and every caller passes none.
    ''' </summary>
    Public Function ChilkatSubmit(ByVal url As String, ByVal req As Chilkat.HttpRequest, ByVal http As Chilkat.Http, _
                                  ByVal bUseProxy As Boolean, ByVal sProxy As String, _
                                  ByVal iTries As Integer, ByVal iTimeout As Integer) As String
        If iTimeout > 0 Then http.ReadTimeout = iTimeout
        For i As Integer = 1 To Math.Max(iTries, 1)
            Dim resp As Chilkat.HttpResponse = http.PostUrlEncoded(url, req)
            If resp IsNot Nothing Then Return resp.BodyStr
        Next
        Return ""
    End Function

    ''' <summary>Posts req to url once, as the hosted-database calls do, and returns the reply text.</summary>
    Public Function ChilkatSubmitRS(ByVal url As String, ByVal req As Chilkat.HttpRequest, ByVal http As Chilkat.Http) As String
        Return ChilkatSubmit(url, req, http, False, "", 1, -1)
    End Function

    ''' <summary>Fetches url with a GET through the given http and returns the body, or "".</summary>
    Public Function ckQuick(ByVal url As String, ByVal http As Chilkat.Http) As String
        Return If(http.QuickGetStr(url), "")
    End Function

    ''' <summary>Fetches url with a GET and returns the body's bytes, or Nothing when nothing came back.</summary>
    Public Function ckQuickNoHTTPBytes(ByVal url As String) As Byte()
        Dim http As New Chilkat.Http
        http.UnlockComponent(appData.unlockChilkatHTTP)
        Return http.QuickGet(url)
    End Function

End Class
End Namespace
