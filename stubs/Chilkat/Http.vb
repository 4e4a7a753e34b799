' Stand-in for Chilkat.Http, Chilkat.HttpRequest and Chilkat.HttpResponse: only the members the
' program calls, doing real HTTP through System.Net. A host listed in the appSettings key
' "Chilkat.HostMap" of the program's config file ("host=address:port;...") is sent to that
' address over plain HTTP instead, so a local stand-in server can answer for it.
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Net
Imports System.Text

Namespace Chilkat

    Public Class HttpRequest
        Friend ReadOnly Params As New List(Of KeyValuePair(Of String, String))
        Friend Verb As String = "GET"

        Public Property Path As String = "/"

        Public Sub AddParam(ByVal name As String, ByVal value As String)
            Params.Add(New KeyValuePair(Of String, String)(name, value))
        End Sub

        Public Sub UsePost()
            Verb = "POST"
        End Sub

        Friend Function EncodedParams() As String
            Dim sb As New StringBuilder
            For Each p In Params
                If sb.Length > 0 Then sb.Append("&")
                sb.Append(Uri.EscapeDataString(p.Key)).Append("=").Append(Uri.EscapeDataString(If(p.Value, "")))
            Next
            Return sb.ToString()
        End Function
    End Class

    Public Class HttpResponse
        Public Property BodyStr As String
        Friend Property Body As Byte()
    End Class

    Public Class Http
        ''' <summary>Seconds; 0 leaves the framework's default.</summary>
        Public Property ConnectTimeout As Integer
        Public Property ReadTimeout As Integer
        Public Property LastErrorText As String = ""

        ''' <summary>The library needs no licence here; the code is accepted and kept by no one.</summary>
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return True
        End Function

        ''' <summary>The host part of a URL, with or without its scheme: "http://a.b/c" gives "a.b".</summary>
        Public Function GetDomain(ByVal url As String) As String
            If InStr(url, "://") = 0 Then url = "http://" & url
            Return New Uri(url).Host
        End Function

        Public Function QuickGetStr(ByVal url As String) As String
            Dim resp = Send("GET", url, Nothing)
            If resp Is Nothing Then Return Nothing
            Return resp.BodyStr
        End Function

        Public Function QuickGet(ByVal url As String) As Byte()
            Dim resp = Send("GET", url, Nothing)
            If resp Is Nothing Then Return Nothing
            Return resp.Body
        End Function

        ''' <summary>Posts the request's parameters as an urlencoded form to url.</summary>
        Public Function PostUrlEncoded(ByVal url As String, ByVal req As HttpRequest) As HttpResponse
            Return Send("POST", url, req.EncodedParams())
        End Function

        ''' <summary>Sends req to domain:port at req.Path, as a form post after UsePost, else as a plain GET.</summary>
        Public Function SynchronousRequest(ByVal domain As String, ByVal port As Integer, ByVal ssl As Boolean, ByVal req As HttpRequest) As HttpResponse
            If InStr(domain, "://") > 0 Then domain = GetDomain(domain)
            Dim url = If(ssl, "https://", "http://") & domain & ":" & port & "/" & req.Path.TrimStart("/"c)
            Return Send(req.Verb, url, If(req.Verb = "POST", req.EncodedParams(), Nothing))
        End Function

        Private Function Send(ByVal verb As String, ByVal url As String, ByVal form As String) As HttpResponse
            Try
                Dim web = DirectCast(WebRequest.Create(MapHost(url)), HttpWebRequest)
                web.Method = verb
                If ConnectTimeout > 0 Then web.Timeout = ConnectTimeout * 1000
                If ReadTimeout > 0 Then web.ReadWriteTimeout = ReadTimeout * 1000
                If form IsNot Nothing Then
                    Dim data = Encoding.UTF8.GetBytes(form)
                    web.ContentType = "application/x-www-form-urlencoded"
                    web.ContentLength = data.Length
                    Using s = web.GetRequestStream()
                        s.Write(data, 0, data.Length)
                    End Using
                End If
                Dim answer As HttpWebResponse
                Try
                    answer = DirectCast(web.GetResponse(), HttpWebResponse)
                Catch ex As WebException When ex.Response IsNot Nothing
                    answer = DirectCast(ex.Response, HttpWebResponse)
                End Try
                Using answer
                    Dim ms As New IO.MemoryStream
                    answer.GetResponseStream().CopyTo(ms)
                    Dim resp As New HttpResponse With {.Body = ms.ToArray()}
                    resp.BodyStr = Encoding.UTF8.GetString(resp.Body)
                    Return resp
                End Using
            Catch ex As Exception
                LastErrorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>Rewrites a URL whose host the config file maps to a local address.</summary>
        Private Shared Function MapHost(ByVal url As String) As String
            Dim u As New Uri(url)
            For Each entry In Split(If(ConfigurationManager.AppSettings("Chilkat.HostMap"), ""), ";")
                Dim pair = Split(entry, "=")
                If pair.Length = 2 AndAlso String.Equals(pair(0).Trim(), u.Host, StringComparison.OrdinalIgnoreCase) Then
                    Return "http://" & pair(1).Trim() & u.PathAndQuery
                End If
            Next
            Return url
        End Function
    End Class

End Namespace
