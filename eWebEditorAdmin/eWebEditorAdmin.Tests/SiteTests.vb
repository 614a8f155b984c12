Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Xunit

''' <summary>
''' Starts the site the README's way (serve.sh) on a free port, from a copy of the site folder, and
''' stops it after each test.
''' </summary>
Public Class RunningSite
    Implements IDisposable

    ''' <summary>
    ''' A fresh temp folder for each instance, so saves made by a test never touch the checked-in
    ''' site folder.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "ewebeditor-site-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Url As String
    Private ReadOnly Server As Process

    Public Sub New()
        ' Four levels up from the test output folder is taken to be the module folder that holds
        ' both "site" and serve.sh.
        Dim module_Dir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../"))
        Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Path.Combine(module_Dir, "site"), Root)
        ' Port 0 lets the OS pick a free port; the listener is stopped at once so serve.sh can
        ' bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Url = "http://127.0.0.1:" & port & "/admin/"
        Dim info As New ProcessStartInfo("bash", Path.Combine(module_Dir, "serve.sh"))
        info.UseShellExecute = False
        info.EnvironmentVariables("PORT") = CStr(port)
        info.EnvironmentVariables("SITE") = Root
        Server = Process.Start(info)
        ' Polls up to 100 times, 200 ms apart (about 20 s), until a TCP connect succeeds; if none
        ' does, the loop just ends and the first request of the test fails.
        For i As Integer = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Sends a form-encoded POST when form is given, otherwise a GET; the shared CookieContainer
    ''' carries the ASP.NET session cookie between calls.
    ''' </summary>
    Public Function Send(ByVal cookies As CookieContainer, ByVal page As String, Optional ByVal form As String = Nothing) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(Url & page), HttpWebRequest)
        request.CookieContainer = cookies
        request.Timeout = 60000
        If form IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using body As New StreamWriter(request.GetRequestStream())
                body.Write(form)
            End Using
        End If
        ' The pages declare gb2312, so the body is decoded with it for the Chinese text the tests
        ' look for.
        Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream(), Encoding.GetEncoding("gb2312"))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so every test gets its
    ''' own server and its own copy of the site.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' serve.sh runs on as nginx; the FastCGI server is its child.
        Dim kill As New ProcessStartInfo("bash", "-c ""pkill -TERM -P " & Server.Id & "; kill -TERM " & Server.Id & """")
        kill.UseShellExecute = False
        Process.Start(kill).WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' Inheriting RunningSite gives each test a running site of its own at Url and Root.
''' </summary>
Public Class SiteTests
    Inherits RunningSite

    Private Function SignIn() As CookieContainer
        Dim cookies As New CookieContainer()
        ' Signs in with the site's credentials; the session cookie ends up in the returned
        ' container.
        Send(cookies, "login.aspx?action=login", "usr=admin&pwd=admin")
        Return cookies
    End Function

    <Fact>
    Public Sub SignIn_GuardsThePagesAndChecksThePassword()
        Dim cookies As New CookieContainer()
        ' Without a session, InitAdmin(True) writes only the redirect script and ends the request.
        Assert.Contains("top.location.href='login.aspx'", Send(cookies, "config.aspx"))
        Assert.Contains("<input type=password name=pwd", Send(cookies, "login.aspx"))
        Assert.Contains("用户名或密码错误", Send(cookies, "login.aspx?action=login", "usr=admin&pwd=wrong"))
        ' "a%3Db" decodes to "a=b", and "=" is one of the characters IsSafeStr refuses.
        Assert.Contains("非法字符", Send(cookies, "login.aspx?action=login", "usr=admin&pwd=a%3Db"))
        ' A successful login redirects to config.aspx, and HttpWebRequest follows the redirect
        ' with the same cookies, so page is the config form.
        Dim page As String = Send(cookies, "login.aspx?action=login", "usr=admin&pwd=admin")
        Assert.Contains("当前位置：", page)
        Assert.Contains("name=style1 value=""standard""", page)
        Assert.Contains("name=style2 value=""mini""", page)
        Assert.Contains("name=tname3 value=""简单""", page)
    End Sub

    <Fact>
    Public Sub Save_RewritesTheConfigFile()
        Dim cookies As CookieContainer = SignIn()
        Dim rows As String = "&tstyle1=1&tname1=a&tbuttons1=Bold&torder1=5&tstyle2=1&tname2=b&tbuttons2=Image&torder2=2&tstyle3=2&tname3=c&tbuttons3=Link&torder3=1"
        ' A non-numeric order on a kept row is refused before anything is written.
        Assert.Contains("排序必须是数字", Send(cookies, "config.aspx?action=save", "usr=admin&pwd=admin&style1=std&style2=mini" & rows.Replace("torder1=5", "torder1=x")))
        ' Style 1 is emptied, so it is dropped along with its toolbar row 1; row 2 is deleted;
        ' style 2, "std%%>>", loses its "%>"; the new style "new\r\none" loses its line break; and
        ' a new toolbar with order 0 is added to style 2.
        Dim page As String = Send(cookies, "config.aspx?action=save",
            "usr=root&pwd=secret&style1=&style2=std%25%25%3E%3E&style0=new%0D%0Aone" & rows & "&tdel2=1&tstyle0=2&tname0=d&tbuttons0=Undo&torder0=0")
        ' After the drop, the old style 2 is renumbered to 1, and ConfigValue turned "std%%>>"
        ' into "std%%" in two passes.
        Assert.Contains("name=style1 value=""std%%""", page)
        Dim lines As String() = File.ReadAllText(Path.Combine(Root, "aspx/config.aspx")).Split(New String() {vbCrLf}, StringSplitOptions.None)
        ' The first two lines are the page directive and "<%". Both toolbars of the old style 2
        ' now carry style 1, and order 0 sorts before order 1. The file ends in "%>" with no line
        ' break.
        Assert.Equal(New String() {"'Username = ""root""", "'Password = ""secret""", "", "'Style = ""std%%""", "'Style = ""newone""", "",
                                   "'Toolbar = ""1|||d|||Undo|||0""", "'Toolbar = ""1|||c|||Link|||1""", "%>"}, lines.Skip(2).ToArray())
    End Sub
End Class
