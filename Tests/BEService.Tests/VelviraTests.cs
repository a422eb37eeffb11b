/*
 * Checks the VELVIRA data class against the database's seed rows: countries, categories in
 * languages 1 and 2, and auto responses. It then runs create, update and read cycles for
 * subscribers with their categories, and for contacts with their history. Each test makes its
 * e-mail address unique. Later steps find rows by the IDs or addresses of earlier ones.
 */
using System;
using System.Data;
using System.Linq;
using BEService;
using Xunit;

public class VelviraTests : Db
{
    /// <summary>
    /// Gives the CategoryID of the active category with this name in the given language.
    /// </summary>
    static int Category(int language, string name) => RowId(new VELVIRA().GetCategoriesByActiveOnlyAndLanguage(language), "CategoryName", name, "CategoryID");

    [Fact]
    public void Countries_Categories_AutoRespond_FromSeed()
    {
        var mailer = new VELVIRA();
        var countries = Column(mailer.GetAllCountries(), "Name").Cast<string>().ToArray();
        // Where keeps the list's order, so the four seeded countries must appear in this relative
        // order.
        Assert.Equal(new[] { "Egypt", "Jordan", "United Kingdom", "United States" }, countries.Where(new[] { "Egypt", "Jordan", "United Kingdom", "United States" }.Contains));
        // The whole list must already be in ordinal order.
        Assert.Equal(countries.OrderBy(c => c, StringComparer.Ordinal), countries);

        Assert.Subset(Column(mailer.GetCategoriesByActiveOnlyAndLanguage(1), "CategoryName").ToHashSet(), new object[] { "News", "Offers" }.ToHashSet());
        Assert.DoesNotContain("News", Column(mailer.GetCategoriesByActiveOnlyAndLanguage(2), "CategoryName"));
        // The active flag is passed as the text "Yes" or "No". Language 2 holds the Arabic
        // category name, while News belongs to language 1 only.
        Assert.Contains("أخبار", Column(mailer.GetCategoriesByActiveAndLanguage("Yes", 2), "CategoryName"));
        Assert.Contains("أخبار", Column(mailer.GetCategoriesByActive(), "CategoryName"));
        // News is absent from the inactive list of language 1, so it is active.
        Assert.DoesNotContain("News", Column(mailer.GetCategoriesByActiveAndLanguage("No", 1), "CategoryName"));

        Assert.Subset(Column(mailer.GetAutoRespond(), "Type").ToHashSet(), new object[] { "En", "EnThanks", "Ar", "ArThanks" }.ToHashSet());
        var arabic = mailer.GetAutoRespondByType("Ar").Rows.Cast<DataRow>().Single();
        // The Arabic reply is personalized and has an empty fullAttach.
        Assert.Equal(new object[] { "مرحبا بك في نشرتنا", "Yes", "" }, new[] { arabic["RespondSubject"], arabic["RespondPersonalize"], arabic["fullAttach"] });
    }

    [Fact]
    public void Subscribers_AndTheirCategories()
    {
        var mailer = new VELVIRA();
        // The second address is the one the subscriber is moved to by the update by ID.
        string email = Unique("sub") + "@mail.example", email2 = Unique("sub") + "@mail.example";
        Assert.True(mailer.InsertSubsciber("Mr", "Sam", "Co", "111", email, "hi", 0, "Lee", "a1", "a2", "Cairo", "st", "123", "fax", "10.0.0.1", "Egypt"));
        var row = mailer.GetSubscribersByemailAddress(email).Rows.Cast<DataRow>().Single();
        int id = Id(row["SubscriberID"]);
        // A new subscriber starts unconfirmed and is dated on insert; only the date part is
        // compared with today.
        Assert.Equal(new object[] { "Sam", "Lee", false, DateTime.Today }, new[] { row["FirstName"], row["Lastname"], row["Confirmed"], ((DateTime)row["CreatedDate"]).Date });
        Assert.True(mailer.GetMaxSubscriberID() >= id);
        Assert.Contains(id, Column(mailer.GetAllSubscribers(), "SubscriberID"));

        // This update keys on the address, so the row read by ID shows the new title, company,
        // phone, city and country.
        Assert.True(mailer.UpdateSubsciberByemailAddress("Dr", "Sam", "Co2", "222", "bye", email, "Lee", "a1", "a2", "Giza", "st", "123", "fax", "10.0.0.2", "Jordan"));
        Assert.Equal(new object[] { "Dr", "Co2", "222", "Giza", "Jordan" }, new[] { "Title", "Company", "Telephone", "City", "Country" }.Select(c => mailer.GetSubscribersBySubscriberID(id).Rows[0][c]));
        Assert.True(mailer.UpdateSubsciberBySubscriberID("Ms", "Sara", "Co3", "333", "c", id, "Lee", "a1", "a2", "Amman", "st", "123", "fax", "10.0.0.3", "Jordan", email2));
        Assert.Equal(id, Id(mailer.GetSubscribersByemailAddress(email2).Rows[0]["SubscriberID"]));
        // The update by ID also replaced the address, so the old one finds nothing.
        Assert.Empty(mailer.GetSubscribersByemailAddress(email).Rows);

        int news = Category(1, "News"), offers = Category(1, "Offers");
        Assert.True(mailer.InsertSubscriberCategory(id, offers));
        Assert.True(mailer.InsertSubscriberCategory(id, news));
        // Offers was linked first, yet the test expects News before Offers.
        Assert.Equal(new object[] { news, offers }, Column(mailer.GetSubscriberCategoryBySubscriber_ID(id), "Category_ID"));
        Assert.Equal(2, mailer.GetAllSubscriberCategory().Select("Subscriber_ID = " + id).Length);
        Assert.True(mailer.DeleteSubscriberCategoryBySubscriber_ID(id));
        // Nothing is left to delete on the second call, so it returns false.
        Assert.False(mailer.DeleteSubscriberCategoryBySubscriber_ID(id));
    }

    [Fact]
    public void Contacts_AndContactHistory()
    {
        var mailer = new VELVIRA();
        string email = Unique("contact") + "@mail.example";
        Assert.True(mailer.InsertContacts("Ms", "Ann", "111", "Co", email, "Roe", "a1", "a2", "Cairo", "st", "123", "fax", "10.0.0.1", "Egypt"));
        int id = RowId(mailer.GetContactsByEmail(email), "Email", email, "ContactID");
        Assert.True(mailer.MaxContactID() >= id);
        Assert.Contains(id, Column(mailer.GetAllContacts(), "ContactID"));
        string[] columns = { "Title", "FirstName", "Company", "Telephone", "Country", "IPAddress" };
        // Re-reads the contact on every call, so each check sees the row as last saved.
        object[] Contact() => columns.Select(c => mailer.GetContactsByContactID(id).Rows[0][c]).ToArray();

        Assert.True(mailer.UpdateContactByContactID("Dr", "Ann", "Co2", "222", id, "Roe", "a1", "a2", "Giza", "st", "123", "fax", "Jordan", email));
        Assert.Equal(new object[] { "Dr", "Ann", "Co2", "222", "Jordan", "10.0.0.1" }, Contact());
        Assert.True(mailer.UpdateContactByEmail("Prof", "Ann", "Co3", "333", email, "Roe", "a1", "a2", "Giza", "st", "123", "fax", "Egypt"));
        Assert.Equal(new object[] { "Prof", "Ann", "Co3", "333", "Egypt", "10.0.0.1" }, Contact());
        // UpdateContacts takes phone before company, as the insert does.
        Assert.True(mailer.UpdateContacts("Mrs", "Anna", "444", "Co4", email, id, "Roe", "a1", "a2", "Giza", "st", "123", "fax", "Jordan"));
        Assert.Equal(new object[] { "Mrs", "Anna", "Co4", "444", "Jordan", "10.0.0.1" }, Contact());

        Assert.True(mailer.InsertContactsHistory("Ann", "Co", email, "hello", "111", "Roe", "a1", "a2", "Cairo", "st", "123", "fax", "Egypt", "10.0.0.9"));
        int history = RowId(mailer.GetContactsHistory(), "Email", email, "ContactHistoryID");
        Assert.True(mailer.UpdateContactsHistory("Ann", "Co5", email, "bye", history, "555", "Roe", "a1", "a2", "Giza", "st", "123", "fax", "Jordan"));
        var row = mailer.GetContactsHistoryByContactHistoryID(history).Rows[0];
        Assert.Equal(new object[] { "bye", "Co5", "555", "10.0.0.9", DateTime.Today }, new[] { row["Comment"], row["Company"], row["Telephone"], row["IPAddress"], ((DateTime)row["CreatedDate"]).Date });
    }
}
