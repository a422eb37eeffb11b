Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' A browser-like client of the started site (run.sh): keeps the session cookie, follows
''' redirects and posts a page's form back with its __VIEWSTATE and __EVENTVALIDATION.
''' </summary>
Public Class SiteClient
    Public Const Root As String = "http://127.0.0.1:8080/VELVIRA/"
    Private ReadOnly http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})

    Public Property Html As String
    Public Property Url As Uri

    Public ReadOnly Property Text As String
        Get
            Return WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(Html, "<input type=""hidden""[^>]*>", ""), "<[^>]+>|\s+", " "))
        End Get
    End Property

    Public Function [Get](relativeUrl As String) As SiteClient
        Return Send(New HttpRequestMessage(HttpMethod.Get, New Uri(New Uri(Root), relativeUrl)))
    End Function

    ''' <summary>Posts the current form: its hidden fields, then the given fields by the end of their names.</summary>
    Public Function Post(ParamArray fields As String()) As SiteClient
        Dim form = Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""").Cast(Of Match)() _
            .ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        For i = 0 To fields.Length - 2 Step 2
            form(If(fields(i).StartsWith("__"), fields(i), Name(fields(i)))) = fields(i + 1)
        Next
        Return Send(New HttpRequestMessage(HttpMethod.Post, Url) With {.Content = New FormUrlEncodedContent(form)})
    End Function

    ''' <summary>Clicks a control that posts back through __doPostBack (a grid's command link), by its target's end and argument.</summary>
    Public Function PostBack(targetEnd As String, argument As String) As SiteClient
        Dim m = Regex.Match(Html, "__doPostBack\(&#39;([^&]*" & Regex.Escape(targetEnd) & ")&#39;,&#39;" & Regex.Escape(argument) & "&#39;\)")
        Return Post("__EVENTTARGET", m.Groups(1).Value, "__EVENTARGUMENT", argument)
    End Function

    Public Function Name(idEnd As String) As String
        Dim m = Regex.Match(Html, "name=""([^""]*\$" & Regex.Escape(idEnd) & ")""")
        Return If(m.Success, m.Groups(1).Value, idEnd)
    End Function

    Private Function Send(request As HttpRequestMessage) As SiteClient
        Dim response = http.SendAsync(request).Result
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Me
    End Function

    ''' <summary>The mails the SMTP sink has kept (run/mail/new), as text.</summary>
    Public Shared Function Mails() As List(Of String)
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "run.sh"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return Directory.GetFiles(Path.Combine(dir, "run", "mail", "new")).Select(Function(f) File.ReadAllText(f)).ToList()
    End Function

    ''' <summary>Runs one statement on the stand-in's database, with @Value as its parameter.</summary>
    Public Shared Function Sql(statement As String, Optional value As Object = Nothing) As Object
        Using db As New SqlClient.SqlConnection("Data Source=127.0.0.1;Initial Catalog=Elvolia;User ID=velvira;Password=velvira")
            db.Open()
            Dim command As New SqlClient.SqlCommand(statement, db)
            command.Parameters.AddWithValue("@Value", If(value, DBNull.Value))
            Return command.ExecuteScalar()
        End Using
    End Function

    Public Shared Function Unique(prefix As String) As String
        Return prefix & DateTime.Now.Ticks.ToString().Substring(8)
    End Function
End Class
