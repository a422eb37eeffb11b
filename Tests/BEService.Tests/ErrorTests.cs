/*
 * Checks that database errors from Users_cls and from the mailer reach the caller as
 * MyDALException and add an ErrorLog row, and that the log writers return the ID of the row they
 * store.
 */
using BEService;
using TalneTix;
using Xunit;

public class ErrorTests : Db
{
    [Fact]
    public void SqlError_ReachesCallerAsMyDALException_AndIsLogged()
    {
        var users = new Users_cls();
        string name = Unique("dup");
        users.Insert(name, "a", null);
        const string unique = "UNIQUE constraint failed: Users.UserName";
        // The count is taken before the failing call, so the check below needs only growth, not an
        // exact number.
        int logged = Logged(unique, "Users_cls", "Admin");
        // The second insert of the same user name fails, and only the start of the message is
        // compared.
        Assert.StartsWith(unique, Assert.Throws<MyDALException>(() => users.Insert(name, "b", null)).Message);
        Assert.True(Logged(unique, "Users_cls", "Admin") > logged);

        // The mailer logs through WriteToDataBaseNew: no class, the web services user.
        var mailer = new VELVIRA();
        mailer.InsertSubsciber("", "", "", "", name + "@mail.example", "", 0, "", "", "", "", "", "", "", "", "");
        int subscriber = Id(mailer.GetSubscribersByemailAddress(name + "@mail.example").Rows[0]["SubscriberID"]);
        mailer.InsertSubscriberCategory(subscriber, 1);
        const string key = "UNIQUE constraint failed: VELVIRA_SubscriberCategory";
        logged = Logged(key, "", "Web Services User");
        Assert.StartsWith(key, Assert.Throws<MyDALException>(() => mailer.InsertSubscriberCategory(subscriber, 1)).Message);
        Assert.True(Logged(key, "", "Web Services User") > logged);
    }

    [Fact]
    public void LogWriters_ReturnTheStoredRow()
    {
        string message = Unique("error");
        int id = LogError.WriteToDataBase(message, "source", "user", 547, "trace", "Class", "Area");
        Assert.Equal(new object[] { message, "source", "user", 547, "trace", "Class", "Area" },
            Values("SELECT Message, Source, UserName, ErrorNumber, StackTrace, ClassName, Area FROM ErrorLog WHERE ID = @p0", id));
        int next = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(message + "b", "page", "visitor");
        // The second writer's row must have a larger ID than the first writer's row.
        Assert.True(next > id);
        Assert.Equal(message + "b", Scalar("SELECT Message FROM ErrorLog WHERE ID = @p0 AND UserName = 'visitor' AND LogDate IS NOT NULL", next));
    }
}
