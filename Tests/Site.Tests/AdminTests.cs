/*
 * Drives the running site through SiteClient as a browser would: signing in, the redirects for
 * signed-out or settings-less requests, managing a user, and sending mass mail. CFG values are
 * URL-encoded settings: BE%3d1 is BE=1, and %3b is a semicolon. Names come from SiteClient.Unique
 * so that runs don't collide. Some checks go past the pages, to the database through
 * SiteClient.Sql or to the kept mails through SiteClient.Mails. Each request continues the same
 * session and form, so steps must stay in order.
 */
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

public class SignInTests
{
    [Fact]
    public void Admin_LandsOnWelcomePage_WithWorkingLinks()
    {
        var site = new SiteClient().SignIn("admin", "admin");
        // A good sign-in ends on the welcome page with the BE setting kept.
        Assert.EndsWith("/Admin/VELVIRA/WelcomePage.aspx?CFG=BE%3d1", site.Url.ToString());
        Assert.Contains("Welcome admin", site.Text);
        Assert.Contains("Content Management System - Contoso", site.Text);
        Assert.Contains("href=\"../Users.aspx?CFG=BE%3d1\"", site.Html);
        // &#39; is the HTML-encoded apostrophe around the mailer address that opens in a new
        // window.
        Assert.Contains("window.open(&#39;/VELVIRA/Admin/VELVIRA.aspx?CFG=BE%3d1&#39;)", site.Html);
        Assert.Contains("href=\"../Default.aspx?CFG=BE%3d1%3bL%3d1\"", site.Html);
        Assert.Contains("admin", site.Get("Admin/Users.aspx?CFG=BE%3d1").Text);
        Assert.Contains("Contact-us history", site.Get("Admin/VELVIRA.aspx?CFG=BE%3d1").Text);
        // Default.aspx with L=1 added is the logout link, so this request ends the session.
        Assert.Contains("Login", site.Get("Admin/Default.aspx?CFG=BE%3d1%3bL%3d1").Html);
        Assert.Contains("/Admin/Default.aspx", site.Get("Admin/Users.aspx?CFG=BE%3d1").Url.ToString()); // signed out
    }

    [Fact]
    public void WrongPassword_FailsAndClearsBoxes_AndUserWithoutRightsIsRefused()
    {
        var site = new SiteClient().SignIn("admin", "wrong");
        Assert.Contains("Login Failed", site.Text);
        // After a failed sign-in the user name box is rendered with no value.
        Assert.DoesNotMatch("txt_UserName\"[^>]*value=", site.Html);

        string name = SiteClient.Unique("norights");
        UsersPage.AddUser(new SiteClient().SignIn("admin", "admin"), name, "pw");
        site = new SiteClient().SignIn(name, "pw");
        Assert.EndsWith("/Admin/Default.aspx", site.Url.ToString());
        Assert.Contains("You don't have rights to access the backend system.", site.Text);
    }
}

public class GuardTests
{
    [Fact]
    public void SignedOutOrWithoutCfg_IsSentToSignIn()
    {
        var site = new SiteClient().Get("Admin/Users.aspx?CFG=BE%3d1");
        // Without a session the request lands on the sign-in page, with L=1 added to the settings.
        Assert.Contains("/Admin/Default.aspx?CFG=BE%3d1%3bL%3d1", site.Url.ToString());
        Assert.Contains("/Admin/Default.aspx", site.Get("Admin/VELVIRA/WelcomePage.aspx").Url.ToString());

        site.SignIn("admin", "admin");
        // Even when signed in, a page without the BE setting is sent back to Default.aspx.
        Assert.EndsWith("/Admin/Default.aspx", site.Get("Admin/Users.aspx").Url.ToString());
    }
}

public class UsersPage
{
    public static SiteClient AddUser(SiteClient site, string name, string password)
    {
        return site.Get("Admin/Users.aspx?CFG=BE%3d1").Post("btn_New", "New User")
            .Post("txt_AddUserName", name, "txt_Password", password, "txt_AddEmail", name + "@users.example", "btn_addNew", "Add");
    }

    [Fact]
    public void Admin_ManagesAUser()
    {
        var site = new SiteClient().SignIn("admin", "admin");
        string name = SiteClient.Unique("user"), renamed = name + "r";
        Assert.Contains("You must type user name ...", AddUser(site, "", "pw").Text);
        Assert.Contains(name, AddUser(site, name, "pw").Text);
        Assert.Contains("User Name Already Exist.", AddUser(site, name, "pw").Text);

        // Clicks the tree node with the user's name, which opens its details.
        site.PostBack(name);
        Assert.Contains("value=\"" + name + "@users.example\"", site.Html);
        site.Post("txt_UserName", renamed, "txt_Email", "new@users.example", "btn_Save", "Save");
        Assert.Contains(renamed, site.Text);

        site.PostBack(renamed).Post("Button2", "Change Password");
        Assert.Contains("Incorrect Password", site.Post("txt_OldPassword", "bad", "txt_NewPassword", "pw2", "Button7", "Change").Text);
        site.Post("txt_OldPassword", "pw", "txt_NewPassword", "pw2", "Button7", "Change");

        // Ticks only the second right, saves, and reopens the rights view to read what was stored.
        site.Post("btn_Rights", "Rights").Post("cbl_UserRights$1", "2", "Button5", "Save").Post("btn_Rights", "Rights");
        Assert.DoesNotMatch("cbl_UserRights\\$0\" checked", site.Html);
        Assert.Matches("cbl_UserRights\\$1\" checked", site.Html);

        // The groups' rights together replace the user's own; a non-admin sees no admin buttons.
        string readers = SiteClient.Unique("readers");
        // The group is created directly in the database, and SCOPE_IDENTITY returns its new ID.
        string readersId = SiteClient.Sql("INSERT INTO Roles (Name) VALUES (@Value); SELECT SCOPE_IDENTITY()", readers).ToString();
        site.Post("btn_AddtoRoles", "Groups");
        // Finds the checkbox index whose label is the new group, since its position depends on the
        // groups already present.
        string readersBox = "CBL_Groupes$" + Regex.Match(site.Html, "CBL_Groupes\\$(\\d+)\"[^>]*><label[^>]*>" + readers + "<").Groups[1].Value;
        // Box 0 with value 1 is expected to be Administrators, as the Member Of check shows.
        site.Post("CBL_Groupes$0", "1", readersBox, readersId, "Button1", "Save");
        Assert.Equal(2, SiteClient.Sql("SELECT COUNT(*) FROM UserRights r JOIN Users u ON u.ID = r.UserID WHERE u.UserName = @Value", renamed));
        Assert.Contains("Administrators", site.Post("btn_MemperOff", "Member Of").Text);
        var user = new SiteClient().SignIn(renamed, "pw2");
        Assert.Contains("Welcome " + renamed, user.Text);
        Assert.DoesNotContain("btn_New", user.Get("Admin/Users.aspx?CFG=BE%3d1").Html);
        Assert.DoesNotContain("btn_Delet", user.Html);

        // The admin user itself cannot be deleted.
        Assert.Contains("Can't delete this user.", site.PostBack("admin").Post("btn_Delet", "Delete").Text);
        Assert.DoesNotContain(renamed, site.PostBack(renamed).Post("btn_Delet", "Delete").Text);
    }
}

public class MassMailTests
{
    [Fact]
    public void SendsTheMessageToEverySubscriber_WithTheArchiveCopy()
    {
        string address = SiteClient.Unique("sub") + "@subscribers.example";
        // A confirmed subscriber is added straight to the table so that it is among the
        // recipients.
        SiteClient.Sql("INSERT INTO VELVIRA_Subscribers (EmailAddress, Confirmed) VALUES (@Value, 1)", address);
        string subject = SiteClient.Unique("News ");
        var site = new SiteClient().Get("internalmail.aspx")
            .Post("txtFrom", "news@mailer.example", "txtSubject", subject, "txtBody", "<b>Hello</b>", "btnSubmit", "Send");
        Assert.Contains("Your message was successfully sent to its recipients!", site.Text);
        // Exactly one kept mail must have both this subject and this recipient.
        string mail = SiteClient.Mails().Single(m => m.Contains(subject) && m.Contains("To: <" + address + ">"));
        // The envelope recipients pair each subscriber with the archive address.
        Assert.Contains("X-RcptTo: " + address + ", archive@mailer.example", mail);
        Assert.Contains("<b>Hello</b>", mail);
    }
}
