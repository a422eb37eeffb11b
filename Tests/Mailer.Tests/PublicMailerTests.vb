''' <summary>
''' Drives the public contact, subscription, confirmation, unsubscribe and logout pages through
''' SiteClient, then checks the outcome in the database and in the mails kept on disk. Send posts
''' the shared contact form, and Subscribe first posts back the subscription checkbox so the
''' category list renders, then sends with the first category checked. The mail folder and tables
''' persist across runs, so each test filters by a unique address from SiteClient.Unique.
''' </summary>
Public Class PublicMailerTests
    ''' <summary>
    ''' Fields are name/value pairs. The two pages name their company box and submit button
    ''' differently, so those names are passed in, and extra pairs are appended after the defaults.
    ''' </summary>
    Private Shared Function Send(site As SiteClient, company As String, submit As String, email As String, ParamArray extra As String()) As SiteClient
        Dim fields = New String() {"txtTitle", "Mr", "txtFirstName", "Vic", "txtLastName", "Tor", company, "Co", "txtTelephone", "123",
            "txtEmail", email, "txtCity", "Amman", "ddlCountries", "Jordan", "txtComment", "Hello", submit, "Send"}
        Return site.Post(fields.Concat(extra).ToArray())
    End Function

    Private Shared Function Subscribe(page As String, company As String, submit As String, email As String) As SiteClient
        ' Post passes __ names through unchanged, so the raw "CheckBox1" is the event target. The
        ' postback runs the checkbox handler, which makes the category list visible.
        Dim site = New SiteClient().Get(page).Post("__EVENTTARGET", "CheckBox1", "CheckBox1", "on")
        ' Takes the first category's ID from the rendered list; it is empty if the list did not
        ' render.
        Dim category = Text.RegularExpressions.Regex.Match(site.Html, "name=""chkCategory\$0"" value=""(\d+)""").Groups(1).Value
        ' The checkbox must be posted as checked again, because the submit handler takes the
        ' subscription branch only when it is checked.
        Return Send(site, company, submit, email, "CheckBox1", "on", "chkCategory$0", category)
    End Function

    ''' <summary>
    ''' Only the value is a parameter; table and column are joined into the SQL text.
    ''' </summary>
    Private Shared Function Count(table As String, column As String, value As String) As Integer
        Return CInt(SiteClient.Sql("SELECT COUNT(*) FROM " & table & " WHERE " & column & " = @Value", value))
    End Function

    <Fact>
    Public Sub Register_StoresContactsAndSubscribers_AndMails()
        Dim email = SiteClient.Unique("en") & "@visitors.example"
        Assert.Contains("Thank you, your details have been received.", Send(New SiteClient().Get("Register.aspx"), "txtcompany", "btnRegister", email).Text)
        ' The second send finds the address already a contact, so the test expects one contact,
        ' two history rows and two staff mails.
        Send(New SiteClient().Get("Register.aspx"), "txtcompany", "btnRegister", email)
        Assert.Equal(1, Count("VELVIRA_Contacts", "Email", email))
        Assert.Equal(2, Count("VELVIRA_ContactsHistory", "Email", email))
        Assert.Equal(2, SiteClient.Mails().Where(Function(m) m.Contains("From: " & email) AndAlso m.Contains("Subject: Contact Details")).Count())

        Subscribe("Register.aspx", "txtcompany", "btnRegister", email)
        ' A new subscriber stays unconfirmed (Confirmed = 0) until the mailed link is followed.
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_SubscriberCategory c JOIN VELVIRA_Subscribers s ON s.SubscriberID = c.Subscriber_ID WHERE s.EmailAddress = @Value AND s.Confirmed = 0", email)))
        Assert.Single(SiteClient.Mails().Where(Function(m) m.Contains("From: " & email) AndAlso m.Contains("Subject: Subscriber Details")))
        Dim welcome = SiteClient.Mails().Single(Function(m) m.Contains("To: " & email) AndAlso m.Contains("Subject: Welcome to our newsletter"))
        ' The address travels URL-encoded in the link, so "@" appears as "%40".
        Assert.Contains("RegisterConfirm.aspx?SubscriberEmail=" & email.Replace("@", "%40"), welcome)

        Assert.Contains("The Email Already Exists", Subscribe("Register.aspx", "txtcompany", "btnRegister", email).Text)
        Assert.Equal(1, Count("VELVIRA_Subscribers", "EmailAddress", email))
        Assert.EndsWith("/ArRegister.aspx", New SiteClient().Get("Register.aspx").Post("btnArRegister", "x").Url.ToString())
    End Sub

    <Fact>
    Public Sub ArRegister_StoresContactsAndSubscribers_AndMails()
        Dim email = SiteClient.Unique("ar") & "@visitors.example"
        Send(New SiteClient().Get("ArRegister.aspx"), "txtCompany", "btnSubmit", email)
        Assert.Equal(1, Count("VELVIRA_Contacts", "Email", email))
        Subscribe("ArRegister.aspx", "txtCompany", "btnSubmit", email)
        ' Joining to categories with Language_ID = 2 shows that this page's category came from
        ' language 2.
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_SubscriberCategory c JOIN VELVIRA_Categories k ON k.CategoryID = c.Category_ID JOIN VELVIRA_Subscribers s ON s.SubscriberID = c.Subscriber_ID WHERE s.EmailAddress = @Value AND k.Language_ID = 2", email)))
        ' The subject is not plain ASCII, so the header holds a UTF-8 encoded word.
        Dim welcome = SiteClient.Mails().Single(Function(m) m.Contains("To: " & email) AndAlso m.Contains("Subject: =?utf-8?"))
        ' The body starts after the first blank line (two LFs) and is decoded from base64 as
        ' UTF-8.
        Dim body = Text.Encoding.UTF8.GetString(Convert.FromBase64String(welcome.Substring(welcome.IndexOf(vbLf & vbLf)).Trim()))
        Assert.Contains("RegisterConfirm.aspx?SubscriberEmail=" & email.Replace("@", "%40"), body)
        ' This page reports duplicates in another language, so only the unchanged count below
        ' shows the rejection.
        Assert.DoesNotContain("The Email", Subscribe("ArRegister.aspx", "txtCompany", "btnSubmit", email).Text)
        Assert.Equal(1, Count("VELVIRA_Subscribers", "EmailAddress", email))
        Assert.EndsWith("/Register.aspx", New SiteClient().Get("ArRegister.aspx").Post("btnArRegister", "x").Url.ToString())
    End Sub

    <Fact>
    Public Sub RegisterConfirm_ConfirmsTheSubscriber_FromTheMailedLinkOnly()
        Dim email = SiteClient.Unique("confirm") & "@visitors.example"
        Dim confirmed = "SELECT Confirmed FROM VELVIRA_Subscribers WHERE EmailAddress = @Value"
        Subscribe("Register.aspx", "txtcompany", "btnRegister", email)
        ' A link that carries only the address, without the Code the mailed link adds, must leave
        ' Confirmed false.
        Call New SiteClient().Get("RegisterConfirm.aspx?SubscriberEmail=" & Uri.EscapeDataString(email))
        Assert.False(CBool(SiteClient.Sql(confirmed, email)))

        Dim welcome = SiteClient.Mails().Single(Function(m) m.Contains("To: " & email) AndAlso m.Contains("Subject: Welcome to our newsletter"))
        ' Takes the first href in the mail and HTML-decodes it, because the link is HTML-encoded
        ' inside the body.
        Dim site = New SiteClient().Get(Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(welcome, "href=""([^""]+)""").Groups(1).Value))
        Assert.Equal("?msg=Thank You for your Confirmation", Uri.UnescapeDataString(site.Url.Query))
        Assert.Contains("Thank You for your Confirmation", site.Text)
        Assert.True(CBool(SiteClient.Sql(confirmed, email)))
    End Sub

    <Fact>
    Public Sub Unsubscribe_MovesTheSubscriberToContacts()
        Dim email = SiteClient.Unique("leave") & "@visitors.example"
        SiteClient.Sql("INSERT INTO VELVIRA_Subscribers (EmailAddress, FirstName, IPAddress, CreatedDate) VALUES (@Value, 'Lea', '127.0.0.1', GETDATE())", email)
        SiteClient.Sql("INSERT INTO VELVIRA_SubscriberCategory (Subscriber_ID, Category_ID) SELECT SubscriberID, 1 FROM VELVIRA_Subscribers WHERE EmailAddress = @Value", email)
        Dim site = New SiteClient().Get("Admin/VELVIRA/unsubscribe.aspx?Email=" & Uri.EscapeDataString(email))
        ' The page redirects with its message in the query, where spaces are encoded as "+".
        Assert.Contains("msg=You+are+unsubcribed+succecfully", site.Url.Query)
        Assert.Contains("You are unsubcribed succecfully", site.Text)
        Assert.Equal(1, Count("VELVIRA_Contacts", "Email", email))
        Assert.Equal(0, Count("VELVIRA_Subscribers", "EmailAddress", email))
        ' Checks the whole table, so any link row whose subscriber is gone fails the test.
        Assert.Equal(0, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_SubscriberCategory WHERE Subscriber_ID NOT IN (SELECT SubscriberID FROM VELVIRA_Subscribers)")))
        ' An unknown address yields the error text, in which quotes are rendered as &#39;.
        Assert.Contains("Error in unsubscribe, may be your E-Mail &#39;nobody@visitors.example&#39; not in our list of subscribers.",
                        site.Get("Admin/VELVIRA/unsubscribe.aspx?Email=nobody%40visitors.example").Html)
    End Sub

    <Fact>
    Public Sub Logout_EndsTheSession_AndGoesToTheSignInPage()
        Dim site = New SiteClient().Get("Admin/Default.aspx").Post("txt_UserName", "admin", "txt_password", "admin", "btn_login", "Login")
        Assert.Contains("Welcome admin", site.Text)
        site.Get("logout.aspx")
        ' Logging out redirects to the sign-in page, whose form shows the login button.
        Assert.EndsWith("/VELVIRA/admin/default.aspx", site.Url.ToString())
        Assert.Contains("btn_login", site.Html)
        ' After logout, a protected page redirects back to the sign-in page.
        Assert.Contains("/Admin/Default.aspx", site.Get("Admin/Users.aspx?CFG=BE%3d1").Url.ToString())
    End Sub
End Class
