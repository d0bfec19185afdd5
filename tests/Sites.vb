Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Serves both demo sites with the project's own serve.sh on loopback ports while the page tests
''' run, and stops them after.
''' </summary>
Public Class Sites
    Implements IDisposable

    Public Const CS As String = "http://127.0.0.1:18080/"
    Public Const VB As String = "http://127.0.0.1:18090/"
    Public Const Browser As String = "Mozilla/5.0 (X11; Linux x86_64) Chrome/156.0"
    Private ReadOnly servers As New List(Of Process)

    Public Sub New()
        ' The search climbs from the test binary's folder until it finds serve.sh; if no folder
        ' has it, Parent becomes Nothing and reading FullName throws.
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(root.FullName, "serve.sh"))
            root = root.Parent
        Loop
        For Each site In {"KolorPicker_DemoCS 18080", "KolorPicker_DemoVB 18090"}
            ' exec makes bash replace itself with serve.sh, so the stored process Id is the
            ' server's own and Dispose can signal it directly.
            servers.Add(Process.Start(New ProcessStartInfo("bash", "-c ""exec ./serve.sh " & site & " >/dev/null 2>&1""") With {.WorkingDirectory = root.FullName, .UseShellExecute = False}))
        Next
        ' The first request to a site compiles its pages.
        For Each page In {CS & "kolorpicker_simple.aspx", VB & "WebForm1.aspx"}
            ' Each site gets its own five-minute window, counted from when its first fetch starts.
            Dim deadline = Date.Now.AddMinutes(5)
            Do
                Try
                    Fetch(page)
                    Exit Do
                Catch ex As WebException When Date.Now < deadline
                    Threading.Thread.Sleep(1000)
                End Try
            Loop
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each server In servers
            ' The external kill sends SIGTERM so the server can shut down by itself; after that,
            ' the code waits up to ten seconds for it to exit.
            Process.Start("kill", "-TERM " & server.Id).WaitForExit()
            server.WaitForExit(10000)
        Next
    End Sub

    Public Shared Function Fetch(url As String, Optional agent As String = Browser) As String
        Using web As New WebClient()
            web.Headers(HttpRequestHeader.UserAgent) = agent
            Return web.DownloadString(url)
        End Using
    End Function

    ''' <summary>
    ''' Posts the page's form as a browser does: its hidden fields, then the given name, value pairs.
    ''' </summary>
    Public Shared Function Post(url As String, page As String, ParamArray fields() As String) As String
        Dim form As New NameValueCollection
        ' The regex only matches hidden inputs whose type attribute comes before name; values are
        ' HTML-decoded because they are read from markup.
        For Each field As Match In Regex.Matches(page, "<input type=""hidden"" name=""([^""]+)""[^>]* value=""([^""]*)""")
            form(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
        Next
        ' Arguments are taken as name, value pairs, so an odd count throws; a given name
        ' overwrites any hidden field with the same name.
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Using web As New WebClient()
            web.Headers(HttpRequestHeader.UserAgent) = Browser
            Return Text.Encoding.UTF8.GetString(web.UploadValues(url, form))
        End Using
    End Function

End Class

''' <summary>
''' This ties the "sites" collection name to the Sites fixture, so every class marked with it shares
''' one instance, which is disposed after they finish.
''' </summary>
<CollectionDefinition("sites")>
Public Class SitesCollection
    Implements ICollectionFixture(Of Sites)
End Class
