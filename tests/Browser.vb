Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What a browser does with the page, as the tests need it: it keeps the session cookie, posts
''' the form back with the fields that a browser would send, and calls the page's methods.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' The tests talk to a site already listening here; nothing in this class starts it.
    ''' </summary>
    Public Const Site As String = "http://127.0.0.1:8080"
    Public Const PageUrl As String = Site & "/CRM/CRMNewTicket.aspx"
    ''' <summary>
    ''' Each Browser has its own cookie container and so its own session. HttpClientHandler follows
    ''' redirects by default, which is how sign-in ends on the ticket page.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public Property Html As String
    Public Property Url As Uri

    Public Shared Function SignedIn(Optional ByVal userCode As String = "U1", Optional ByVal userName As String = "Asha Nair") As Browser
        Dim b As New Browser
        ' The stub sign-in stores these values in the session and redirects, so afterwards Html is
        ' the ticket page. userCode is not escaped and must be URL-safe; the hospital is always
        ' H1.
        b.Open(Site & "/CRMLogin.aspx?UserCode=" & userCode & "&UserName=" & Uri.EscapeDataString(userName) & "&HoCode=H1")
        Return b
    End Function

    Public Sub Open(ByVal address As String)
        Dim response As HttpResponseMessage = client.GetAsync(address).Result
        ' RequestMessage is the last request sent, so Url is the address reached after any
        ' redirects.
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
    End Sub

    ''' <summary>The hidden and text inputs that are not disabled, each list's selected value and the editor's text.</summary>
    Public Function Fields() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        ' Only double-quoted attributes are read, and only hidden and text inputs count.
        ' "disabled=" anywhere in the tag drops the field, as a browser does not post disabled
        ' controls.
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = Attr(tag.Value, "type")
            If (type = "hidden" OrElse type = "text") AndAlso Not tag.Value.Contains("disabled=") Then result(Attr(tag.Value, "name")) = Attr(tag.Value, "value")
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(list.Groups(2).Value, "<option\b[^>]*>").Cast(Of Match)()
            ' With no option marked selected, the first is used, as a browser posts for a
            ' single-select list; an empty list adds nothing.
            Dim chosen = If(options.FirstOrDefault(Function(o) o.Value.Contains("selected=")), options.FirstOrDefault())
            If chosen IsNot Nothing Then result(list.Groups(1).Value) = Attr(chosen.Value, "value")
        Next
        Dim editor As Match = Regex.Match(Html, "<textarea name=""txtDescription""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
        ' The textarea holds the text HTML-encoded, which is the form the editor's submit script
        ' posts. With no editor the value is "".
        result("txtDescription") = editor.Groups(1).Value
        Return result
    End Function

    ''' <summary>A full postback raised by target, with the given fields changed.</summary>
    Public Sub PostBack(ByVal target As String, ByVal ParamArray changes() As String)
        Html = Post(target, changes, False)
    End Sub

    ''' <summary>A partial (UpdatePanel) postback; returns the delta that the page answers.</summary>
    Public Function AsyncPostBack(ByVal target As String, ByVal ParamArray changes() As String) As String
        Return Post(target, changes, True)
    End Function

    Private Function Post(ByVal target As String, ByVal changes() As String, ByVal isPartial As Boolean) As String
        Dim form As Dictionary(Of String, String) = Fields()
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = ""
        ' changes are name/value pairs: ("txtA", "1", "ddlB", "2") sets two fields. An odd count
        ' makes changes(i + 1) throw.
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        If isPartial Then
            ' "panel|target" together with __ASYNCPOST and the X-MicrosoftAjax header makes the
            ' page answer with a delta instead of a full page.
            form("ScriptManager1") = "UpdatePanle1|" & target
            form("__ASYNCPOST") = "true"
        End If
        Dim request As New HttpRequestMessage(HttpMethod.Post, PageUrl) With {.Content = New FormUrlEncodedContent(form)}
        If isPartial Then request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        ' PostBack stores this answer in Html, but AsyncPostBack does not, so Fields still reads
        ' the page as it was before the partial postback.
        Return client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Calls one of the page's methods as its script does, with a JSON body.</summary>
    Public Function CallMethod(ByVal name As String, ByVal json As String) As String
        Dim content As New StringContent(json, Encoding.UTF8, "application/json")
        ' The method's URL is the page's URL plus "/" and the method name; the raw JSON answer is
        ' returned.
        Return client.PostAsync(PageUrl & "/" & name, content).Result.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Uploads a file through UploadImage as the attach panel does; returns the value it answers.</summary>
    Public Function Upload(ByVal fileName As String, ByVal ptNo As String, ByVal ptName As String) As String
        Dim data As String = Convert.ToBase64String(Encoding.UTF8.GetBytes("content of " & fileName))
        ' The file's body is "content of " plus its name, in base64. ext drops the dot, and
        ' filereal copies the fakepath a browser reports, with backslashes doubled for JSON:
        ' "scan.pdf" is sent with ext "pdf".
        Dim answer As String = CallMethod("UploadImage", "{""data"":""" & data & """,""ext"":""" & Path.GetExtension(fileName).TrimStart("."c) &
                                          """,""filereal"":""C:\\fakepath\\" & fileName.Replace("\", "\\") & """,""ptno"":""" & ptNo & """,""ptname"":""" & ptName & """}")
        ' Takes the first "value":"…" in the answer, or "" when there is none.
        Return Regex.Match(answer, """value"":""([^""]*)""").Groups(1).Value
    End Function

    Public Function Tag(ByVal id As String) As String
        ' Returns the first tag whose id equals id, or "" when none does. id goes into the pattern
        ' unescaped, so characters such as . or $ keep their regex meaning.
        Return Regex.Match(Html, "<\w+\b[^>]*\bid=""" & id & """[^>]*>").Value
    End Function

    Public Function Value(ByVal id As String) As String
        Return Attr(Tag(id), "value")
    End Function

    Public Function Options(ByVal id As String) As String()
        Dim list As String = Regex.Match(Html, "<select name=""" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        ' Option texts are HTML-decoded; an option whose text contains a tag is not matched.
        Return (From o As Match In Regex.Matches(list, "<option\b[^>]*>([^<]*)</option>") Select WebUtility.HtmlDecode(o.Groups(1).Value)).ToArray()
    End Function

    Public Function Selected(ByVal id As String) As String
        ' Throws KeyNotFoundException when Fields has no such list or input.
        Return Fields()(id)
    End Function

    Public Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' Reads the first double-quoted attribute of that name; a missing attribute gives "".
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value)
    End Function
End Class

''' <summary>The program's database and FTP folder, as the start command leaves them.</summary>
Public Class Store
    Public Shared ReadOnly Root As String = FindRoot()

    Private Shared Function FindRoot() As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test binaries to the folder holding site.sh. Without one, Parent
        ' becomes Nothing and the next FullName throws.
        Do Until File.Exists(Path.Combine(folder.FullName, "site.sh"))
            folder = folder.Parent
        Loop
        Return folder.FullName
    End Function

    Public Shared Function FtpFile(ByVal ptNo As String, ByVal fileName As String) As String
        ' For example, ("P1", "a.pdf") gives Root/.run/ftp/PatientDocs/P1/CRMTickets/a.pdf.
        Return Path.Combine(Root, ".run", "ftp", "PatientDocs", ptNo, "CRMTickets", fileName)
    End Function

    ''' <summary>
    ''' Takes the first &lt;add&gt; under connectionStrings in src/web.config, whatever its name.
    ''' </summary>
    Private Shared ReadOnly Connection As String = XDocument.Load(Path.Combine(Root, "src", "web.config"))...<connectionStrings>.<add>.First().@connectionString

    Public Shared Function Rows(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using conn As New NpgsqlConnection(Connection)
            conn.Open()
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                ' Values go in as given; unlike DbHelper.Command, Nothing is not replaced with
                ' DBNull.Value.
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Dim table As New DataTable
            table.Load(cmd.ExecuteReader())
            Return table
        End Using
    End Function
End Class
