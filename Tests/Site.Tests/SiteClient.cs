using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;

/// <summary>
/// A browser-like client of the started site (run.sh): keeps the session cookie, follows
/// redirects and posts a page's form back with its __VIEWSTATE and __EVENTVALIDATION.
/// </summary>
public class SiteClient
{
    public const string Root = "http://127.0.0.1:8080/VELVIRA/";
    private readonly HttpClient http = new HttpClient(new HttpClientHandler { CookieContainer = new CookieContainer() });

    public string Html { get; private set; }
    public Uri Url { get; private set; }
    public HttpStatusCode Status { get; private set; }

    public string Text
    {
        get { return WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(Html, "<input type=\"hidden\"[^>]*>", ""), @"<[^>]+>|\s+", " ")); }
    }

    public SiteClient Get(string url)
    {
        return this.Send(new HttpRequestMessage(HttpMethod.Get, new Uri(new Uri(Root), url)));
    }

    /// <summary>Posts the current form: its hidden fields, then the given fields by the end of their names.</summary>
    public SiteClient Post(params string[] fields)
    {
        var form = Regex.Matches(Html, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\"").Cast<Match>()
            .ToDictionary(m => m.Groups[1].Value, m => WebUtility.HtmlDecode(m.Groups[2].Value));
        for (int i = 0; i + 1 < fields.Length; i += 2)
            form[fields[i].StartsWith("__") ? fields[i] : this.Name(fields[i])] = fields[i + 1];
        return this.Send(new HttpRequestMessage(HttpMethod.Post, Url) { Content = new FormUrlEncodedContent(form) });
    }

    /// <summary>Clicks a link that posts back, such as a tree node, by its text.</summary>
    public SiteClient PostBack(string linkText)
    {
        Match m = Regex.Match(Html, "__doPostBack\\(&#39;([^&]+)&#39;,&#39;([^&]*)&#39;\\)\"[^>]*>" + Regex.Escape(linkText) + "<");
        return this.Post("__EVENTTARGET", m.Groups[1].Value, "__EVENTARGUMENT", m.Groups[2].Value);
    }

    public string Name(string idEnd)
    {
        Match m = Regex.Match(Html, "name=\"([^\"]*\\$" + Regex.Escape(idEnd) + ")\"");
        return m.Success ? m.Groups[1].Value : idEnd;
    }

    public SiteClient SignIn(string user, string password)
    {
        return this.Get("Admin/Default.aspx").Post("txt_UserName", user, "txt_password", password, "btn_login", "Login");
    }

    private SiteClient Send(HttpRequestMessage request)
    {
        HttpResponseMessage response = http.SendAsync(request).Result;
        Status = response.StatusCode;
        Url = response.RequestMessage.RequestUri;
        Html = response.Content.ReadAsStringAsync().Result;
        return this;
    }

    /// <summary>The mails the SMTP sink has kept (run/mail/new), as text.</summary>
    public static List<string> Mails()
    {
        string dir = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(dir, "run.sh"))) dir = Path.GetDirectoryName(dir);
        return Directory.GetFiles(Path.Combine(dir, "run", "mail", "new")).Select(File.ReadAllText).ToList();
    }

    /// <summary>Runs one statement on the stand-in's database, with @Value as its parameter.</summary>
    public static object Sql(string sql, string value)
    {
        using (var db = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1;Initial Catalog=Elvolia;User ID=velvira;Password=velvira"))
        {
            db.Open();
            var command = new System.Data.SqlClient.SqlCommand(sql, db);
            command.Parameters.AddWithValue("@Value", value);
            return command.ExecuteScalar();
        }
    }

    public static string Unique(string prefix)
    {
        return prefix + DateTime.Now.Ticks.ToString().Substring(8);
    }
}
