' Stand-in for the writing service's API (the program posts to https://www.iwriter.com/api/).
' Listens on 127.0.0.1 at the port it is given, keeps accounts, categories, projects, keywords and
' articles in memory from the data file it is started with, and answers each func_name of the
' form field "xml" from that state. Usage: iWriterServer.exe PORT DATAFILE
Imports System.Net
Imports System.Text
Imports System.Web

Module Program
    Private data As XElement

    Sub Main(ByVal args() As String)
        data = XElement.Load(args(1))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))
        Do
            Dim ctx = listener.GetContext()
            Dim reply As String
            Try
                Using reader As New IO.StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    reply = Answer(XElement.Parse(HttpUtility.ParseQueryString(reader.ReadToEnd())("xml")))
                End Using
            Catch ex As Exception
                reply = Fail("Bad request: " & ex.Message)
            End Try
            Dim bytes = Encoding.UTF8.GetBytes(reply)
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    ''' <summary>The reply to one request document.</summary>
    Function Answer(ByVal req As XElement) As String
        Dim account = data.Elements("account").FirstOrDefault(Function(a) a.@user_id = req.<user_id>.Value AndAlso a.@api_key = req.<api_key>.Value)
        If account Is Nothing Then Return "Bad API credentials."
        Dim projects = data.Elements("project").Where(Function(p) p.@user_id = account.@user_id)
        Dim project = projects.FirstOrDefault(Function(p) p.@id = req.<proj_id>.Value)

        Select Case req.<func_name>.Value
            Case "get_balance"
                Return Result(<balance><%= account.@balance %></balance>)
            Case "get_categories"
                Return Result(From c In data.Elements("category") Select <category><id><%= c.@id %></id><name><%= c.@name %></name></category>)
            Case "add_project"
                Return AddProject(req, account)
            Case "get_projects"
                Dim shown = projects.Where(Function(p) req.<show_archived>.Value = "1" OrElse p.@archived <> "1")
                Return Result(From p In shown Select ProjectNode(p))
            Case "download_articles"
                If project Is Nothing Then Return Fail("Unknown project.")
                Return Result(From a In project.Elements("article") Where a.@state = "approved"
                              Select <article><name><%= a.@name %></name><description><%= a.@description %></description></article>)
            Case "get_pending_articles"
                Return Result(From p In projects From a In p.Elements("article") Where a.@state = "pending"
                              Select <article><project_id><%= p.@id %></project_id><article_id><%= a.@id %></article_id><description><%= a.@description %></description></article>)
            Case "get_project_status"
                If project Is Nothing Then Return Fail("Unknown project.")
                Return Result(From k In project.Elements("keyword")
                              Select <keyword><keyword><%= k.@name %></keyword><description><%= k.@description %></description><state><%= k.@state %></state></keyword>)
            Case "review_article"
                Return Review(req, project)
        End Select
        Return Fail("Unknown function.")
    End Function

    ''' <summary>Children in the order the program reads them: id, status, name, content, write, review, words due.</summary>
    Function ProjectNode(ByVal p As XElement) As XElement
        Dim open = p.Elements("keyword").Where(Function(k) k.@state = "open").Count()
        Dim writing = p.Elements("keyword").Any(Function(k) k.@state = "writing")
        Dim pending = p.Elements("article").Any(Function(a) a.@state = "pending")
        Return <project>
                   <id><%= p.@id %></id>
                   <status><%= p.@status %></status>
                   <name><%= p.@name %></name>
                   <content><%= If(open > 0 OrElse writing OrElse pending, "1", "0") %></content>
                   <write><%= If(writing, "1", "0") %></write>
                   <review><%= If(pending, "1", "0") %></review>
                   <words_due><%= open * CInt(p.@art_len) %></words_due>
               </project>
    End Function

    Function AddProject(ByVal req As XElement, ByVal account As XElement) As String
        For Each field In {"title", "category", "art_len", "keywords", "art_purpose"}
            If req.Element(field) Is Nothing OrElse req.Element(field).Value.Trim() = "" Then Return Fail("Missing " & field & ".")
        Next
        If Not data.Elements("category").Any(Function(c) c.@id = req.<category>.Value) Then Return Fail("Unknown category.")
        Dim len As Integer
        If Not Integer.TryParse(req.<art_len>.Value, len) Then Return Fail("Bad article length.")
        Dim id = data.Elements("project").Select(Function(x) CInt(x.@id)).DefaultIfEmpty(0).Max() + 1
        Dim p As XElement = <project id=<%= id %> user_id=<%= account.@user_id %> name=<%= req.<title>.Value %>
                                status=<%= req.<art_purpose>.Value %> category=<%= req.<category>.Value %> art_len=<%= len %>
                                writing_style=<%= req.<writing_style>.Value %> instructions=<%= req.<special_instructions>.Value %> archived="0"/>
        For Each k In Split(req.<keywords>.Value, vbLf).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
            p.Add(<keyword name=<%= k %> description=<%= req.<title>.Value %> state="open"/>)
        Next
        data.Add(p)
        Return Result(<status>ok</status>, <project_id><%= id %></project_id>)
    End Function

    ''' <summary>Approve moves a pending article to the downloadable ones; reject sends its keyword back to open.</summary>
    Function Review(ByVal req As XElement, ByVal project As XElement) As String
        Dim article = If(project Is Nothing, Nothing, project.Elements("article").FirstOrDefault(Function(a) a.@id = req.<article_id>.Value AndAlso a.@state = "pending"))
        If article Is Nothing Then Return Fail("Unknown article.")
        Select Case req.<operation>.Value
            Case "approve"
                article.@state = "approved"
            Case "reject"
                Dim keyword = project.Elements("keyword").FirstOrDefault(Function(k) k.@name = article.@name)
                If keyword IsNot Nothing Then keyword.@state = "open"
                article.Remove()
            Case Else
                Return Fail("Unknown operation.")
        End Select
        article.@rate = req.<rate>.Value
        article.@comment = req.<comment>.Value
        Return Result(<status>ok</status>)
    End Function

    Function Result(ByVal ParamArray content() As Object) As String
        Return New XElement("result", content).ToString(SaveOptions.DisableFormatting)
    End Function

    Function Fail(ByVal message As String) As String
        Return Result(<status>error</status>, <error_message><%= message %></error_message>)
    End Function
End Module
