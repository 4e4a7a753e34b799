<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the writing-service stand-in with its sample data, once for the run, on the port that the
''' setting Chilkat.HostMap names, and talks to it through the program's own cls_Nav, as the screens do.
''' </summary>
Public Module Server
    Sub New()
        Dim port = Split(Configuration.ConfigurationManager.AppSettings("Chilkat.HostMap"), ":").Last()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Dim stub = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(IO.Path.Combine(dir, "iWriterServer.exe"), port & " """ & IO.Path.Combine(dir, "sample-data.xml") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() stub.Kill()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() stub.Kill()
        stub.StandardOutput.ReadLine() 'the stand-in's "listening on ..." once it takes requests
    End Sub

    Public Sub SignIn(Optional ByVal user As String = "demo", Optional ByVal key As String = "demo-key")
        appData.sIWriterUsername = user
        appData.sIWriterAPIKey = key
    End Sub

    ''' <summary>Posts one request and returns the reply document.</summary>
    Public Function Ask(ByVal func As String, Optional ByVal extra As String = "") As XElement
        Dim req As New Chilkat.HttpRequest
        req.AddParam("xml", "<request><user_id>demo</user_id><api_key>demo-key</api_key><func_name>" & func & "</func_name>" & extra & "</request>")
        Return XElement.Parse(New cls_Nav().ChilkatSubmit("https://www.iwriter.com/api/", req, New Chilkat.Http, False, "", 1, -1))
    End Function

    Public Function PendingArticleIds() As List(Of String)
        Return Ask("get_pending_articles").Elements("article").Select(Function(a) a.Element("article_id").Value).ToList()
    End Function
End Module
