Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Web

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The site started with the README's start script on a free port, once for all tests.
''' </summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' BaseUrl has no trailing slash, and Browser joins it with paths that start with /.
    ''' </summary>
    Public ReadOnly BaseUrl As String
    ''' <summary>
    ''' The bash process running start-web.sh; Dispose signals it by its process id.
    ''' </summary>
    Private ReadOnly Script As Process

    Public Sub New()
        ' Listening on port 0 lets the system choose a free loopback port. The listener is stopped
        ' once the port is read so that the script can bind the same port.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        BaseUrl = "http://127.0.0.1:" & Port
        ' Root is five folders above the test binaries' folder, where start-web.sh is expected.
        Dim Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
        Script = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "start-web.sh") & " " & Port) With {.UseShellExecute = False})
        ' The sign-in page is polled every 500 ms. Exceptions while the site is still starting are
        ' swallowed until three minutes have passed; after that a TimeoutException wrapping the
        ' last error is thrown.
        Dim Deadline As Date = Now.AddMinutes(3)
        Do
            Try
                Using Client As New HttpClient()
                    If Client.GetAsync(BaseUrl & "/UI_login.aspx").Result.IsSuccessStatusCode Then Exit Do
                End Using
            Catch ex As Exception
                If Now > Deadline Then Throw New TimeoutException("The site did not start", ex)
            End Try
            Thread.Sleep(500)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' kill -TERM is sent to the script's process id, the test waits for kill itself to finish,
        ' and then waits up to 20 seconds for the script to exit.
        Process.Start("kill", "-TERM " & Script.Id).WaitForExit()
        Script.WaitForExit(20000)
    End Sub
End Class

''' <summary>
''' This ties the name "Site" used in the test classes' Collection attributes to one Site instance.
''' It is created before the first test of the collection and disposed after the last.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class

''' <summary>
''' Posts back as a browser would: session cookie, the form's fields (view state, event validation,
''' enabled inputs), the event target.
''' </summary>
Public Class Browser
    Private ReadOnly Site As Site
    Private ReadOnly Client As HttpClient
    ''' <summary>
    ''' Html holds the last response body, and Url the absolute address of that page, which serves
    ''' as the base for relative form actions.
    ''' </summary>
    Public Html As String
    Public Url As String
    ''' <summary>
    ''' These are the values the next Post sends. ReadFields rebuilds them from each new page, so
    ''' anything a test set is lost unless the page writes it back.
    ''' </summary>
    Public ReadOnly Fields As New Dictionary(Of String, String)

    Public Sub New(ByVal Site As Site, ByVal UsrId As String)
        Me.Site = Site
        ' The cookie container keeps the session cookie across requests, so the sign-in carries
        ' over to the screen.
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        If UsrId <> "" Then Open("/UI_login.aspx?usr=" & UsrId)
    End Sub

    ''' <summary>Signs in and opens the screen from the menu's link.</summary>
    Public Shared Function OpenScreen(ByVal Site As Site, ByVal UsrId As String, Optional ByVal Query As String = "") As Browser
        Dim b As New Browser(Site, UsrId)
        ' This takes the first link on the sign-in page that contains UL_OTSDetail_Add, decodes
        ' &amp; to &, and appends Query, for example "&CHILD=YES".
        b.Open(HttpUtility.HtmlDecode(Regex.Match(b.Html, "href=""([^""]*UL_OTSDetail_Add[^""]*)""").Groups(1).Value) & Query)
        Return b
    End Function

    Public Sub Open(ByVal Path As String)
        Url = If(Path.StartsWith("/"), Site.BaseUrl & Path, New Uri(New Uri(Url), Path).ToString())
        Html = Client.GetAsync(Url).Result.Content.ReadAsStringAsync().Result
        ReadFields()
    End Sub

    ''' <summary>Posts the form with the hidden button as event target.</summary>
    Public Sub Post(ByVal Target As String)
        ' Fields is copied so that the event target and argument never stay in Fields.
        Dim Data As New Dictionary(Of String, String)(Fields)
        Data("__EVENTTARGET") = Target
        Data("__EVENTARGUMENT") = ""
        Dim Action As String = HttpUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Url = New Uri(New Uri(Url), Action).ToString()
        Dim Response As HttpResponseMessage = Client.PostAsync(Url, New FormUrlEncodedContent(Data)).Result
        ' After the POST, Url becomes the final request address, which differs from the posted one
        ' when HttpClient followed a redirect.
        Url = Response.RequestMessage.RequestUri.ToString()
        Html = Response.Content.ReadAsStringAsync().Result
        ReadFields()
    End Sub

    ''' <summary>A toolbar click: the letter into ToolTxt, posted through the hidden button.</summary>
    Public Sub Toolbar(ByVal Letter As String)
        ' ToolTxt must already come from the page, or the dictionary indexer throws
        ' KeyNotFoundException. "GHU".Contains is also true for an empty letter, which therefore
        ' goes through btnGHUHidden.
        Fields("PrevToolTxt") = Fields("ToolTxt")
        Fields("ToolTxt") = Letter
        Post(If("GHU".Contains(Letter), "btnGHUHidden", "btnToolHidden"))
    End Sub

    ''' <summary>Answers the message box: Y, N, or empty for OK.</summary>
    Public Sub Answer(ByVal Value As String)
        ' Y or N answers a question; an empty value answers OK.
        Fields("HdnErrMsgvalue") = Value
        Post("btnHdnErrMsg")
    End Sub

    Public Sub SetKeys(ByVal Branch As String, ByVal Product As String, ByVal Account As String)
        Fields("TXTBrID") = Branch
        Fields("TXTPrdID") = Product
        Fields("TXTAcctID") = Account
    End Sub

    ''' <summary>Adds and confirms a record as the signed-in user; the saved message is answered.</summary>
    Public Sub AddRecord(ByVal Account As String, ByVal Waiver As String, Optional ByVal Remarks As String = "")
        ' The branch and product are always B001 and P01. The assert stops the test here when the
        ' add is not saved.
        SetKeys("B001", "P01", Account)
        Toolbar("N")
        Fields("TTDProposaldt_TEXT") = "01/12/2026"
        Fields("CBOOTSStatus") = "P"
        Fields("TTNWaiverAmt") = Waiver
        Fields("MULRemarks") = Remarks
        Toolbar("C")
        Assert.Equal("Record saved", Message)
        Answer("")
    End Sub

    ''' <summary>Cancel, then the keys and an action.</summary>
    Public Sub Fetch(ByVal Account As String, ByVal Letter As String)
        ' Z first brings the page back to its cancel state before new keys are set.
        Toolbar("Z")
        SetKeys("B001", "P01", Account)
        Toolbar(Letter)
    End Sub

    ''' <summary>The text of the message box the page opened, or "".</summary>
    Public ReadOnly Property Message As String
        Get
            ' This returns "" when no match is found, because a failed group's Value is empty.
            ' Without Singleline, the MSGVALUE must be on the same line as the FnDispMsg( call.
            Return HttpUtility.HtmlDecode(Regex.Match(Html, "FnDispMsg\('.*?<MSGVALUE>(.*?)</MSGVALUE>").Groups(1).Value)
        End Get
    End Property

    ''' <summary>The value of an input, textarea or table cell of that id, as the page shows it.</summary>
    Public Function Value(ByVal Id As String) As String
        ' Quoted attribute values are skipped as a whole, so a > inside a value does not end the
        ' tag. An id that nothing matches gives "".
        Dim m As Match = Regex.Match(Html, "<input(?:[^>""]|""[^""]*"")*?id=""" & Id & """(?:[^>""]|""[^""]*"")*>")
        If m.Success Then Return HttpUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
        m = Regex.Match(Html, "<(textarea|td|span)[^>]*id=""" & Id & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return HttpUtility.HtmlDecode(m.Groups(2).Value).Trim()
    End Function

    Public Function IsDisabled(ByVal Id As String) As Boolean
        ' This matches the id and disabled attributes in either order.
        Return Regex.IsMatch(Html, "<(input|select|textarea)[^>]*id=""" & Id & """[^>]*disabled=""disabled""|<(input|select|textarea)[^>]*disabled=""disabled""[^>]*id=""" & Id & """")
    End Function

    Private Sub ReadFields()
        Fields.Clear()
        ' Inputs without a name, disabled inputs, and button or submit types are skipped, since a
        ' browser does not post them unless they are clicked.
        For Each m As Match In Regex.Matches(Html, "<input(?:[^>""]|""[^""]*"")*>")
            Dim Name As String = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            If Name = "" OrElse m.Value.Contains("disabled=""disabled""") OrElse m.Value.Contains("type=""button""") OrElse m.Value.Contains("type=""submit""") Then Continue For
            Fields(Name) = HttpUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea([^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
            If m.Groups(1).Value.Contains("disabled=""disabled""") Then Continue For
            ' Leading line breaks are trimmed, as a browser drops the first newline after
            ' <textarea>.
            Fields(Regex.Match(m.Groups(1).Value, "name=""([^""]*)""").Groups(1).Value) = HttpUtility.HtmlDecode(m.Groups(2).Value).TrimStart(vbCr, vbLf)
        Next
        For Each m As Match In Regex.Matches(Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            ' When no option is selected, the first option is taken, as a browser would post it.
            ' Disabled selects and selects with no options are skipped.
            Dim Selected As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not Selected.Success Then Selected = Regex.Match(m.Groups(2).Value, "<option value=""([^""]*)""")
            If m.Groups(1).Value.Contains("disabled=""disabled""") Or Not Selected.Success Then Continue For
            Fields(Regex.Match(m.Groups(1).Value, "name=""([^""]*)""").Groups(1).Value) = HttpUtility.HtmlDecode(Selected.Groups(1).Value)
        Next
    End Sub
End Class
