/*
 * Integration tests for config, languages, pages, menus, part contents, HTML contents, news, FAQ
 * and photos, run against a live database that other tests share. Each test creates rows with
 * Unique names, finds their generated IDs by those names, and asserts on lookups, paging, ordering
 * and updates made through edited DataTables. Because other rows may exist, the assertions check
 * containment, or positions computed from the current table, rather than fixed counts.
 */
using System;
using System.Data;
using System.Linq;
using BEService;
using Xunit;

public class ContentTests : Db
{
    /// <summary>A new page (InsertPage stores LangID 0) and its ID.</summary>
    static int NewPage(string name, string style = "")
    {
        string key = Unique("key");
        Assert.Equal(1, new Pages().InsertPage(key, name, "Title", "keywords", "description", style, "", "image.png"));
        // Row throws unless exactly one row has this key, and the Unique prefix guarantees that.
        return Id(Row(new Pages().GetPathInfoByName(key, 0), "RelationKey", key)["ID"]);
    }

    /// <summary>
    /// Parts rows are inserted with raw SQL; SCOPE_IDENTITY returns the new ID as a decimal, hence
    /// the Id conversion.
    /// </summary>
    static int NewPart(int page) => Id(Scalar("INSERT INTO Parts (PageID, Name) VALUES (@p0, 'Main'); SELECT SCOPE_IDENTITY()", page));

    [Fact]
    public void Config_ByKeyAndLanguage()
    {
        var config = new Config();
        string name = Unique("setting");
        Assert.True(config.InsertConfigSetting(name, "v1", 1));
        Assert.Equal("v1", config.SelectConfigSettingByKey(name, 1));
        // A key that is missing for language 2 yields an empty string, not null or an exception.
        Assert.Equal("", config.SelectConfigSettingByKey(name, 2));
        byte id = (byte)RowId(config.SelectConfigSetting(), "Name", name);
        Assert.True(config.UpdateConfigSetting(name, "v2", id));
        Assert.Equal("v2", config.SelectConfigSettingByID(id).Rows[0]["Value"]);
        Assert.True(config.DeleteConfigSetting(id));
        // A second delete of the same ID finds nothing and returns false.
        Assert.False(config.DeleteConfigSetting(id));
    }

    [Fact]
    public void Languages_SeedAndCrud()
    {
        var languages = new Languages();
        Assert.Equal("En", languages.GetLanguagesByID(1).Rows[0]["Name"]);
        Assert.Equal(2, languages.GetLanguagesByName("Ar"));
        Assert.Equal(0, languages.GetLanguagesByName(Unique("none")));
        // Sorted by Name, 'Ar' comes before 'En', so the IDs come back as 2 then 1.
        Assert.Equal(new[] { 2, 1 }, Ids(languages.Search("Name IN ('En', 'Ar')", "Name")));

        string name = Unique("lang");
        Assert.True(languages.Insert(name));
        byte id = (byte)languages.GetLanguagesByName(name);
        Assert.True(languages.Update(name + "x", 0, id));
        var table = languages.GetLanguagesByID(id);
        table.Rows[0]["Name"] = name + "y";
        // The edited row in the table is written back through the adapter's batch update.
        Assert.True(languages.UpdateLanguages(table));
        Assert.Equal(name + "y", languages.GetLanguagesByID(id).Rows[0]["Name"]);
        Assert.True(languages.Delete(id));
        Assert.Empty(languages.GetLanguagesByID(id).Rows);
    }

    [Fact]
    public void Pages_RelatedPages_DeleteWithParts()
    {
        var pages = new Pages();
        string name = Unique("page");
        int id = NewPage(name);
        Assert.Equal(id, pages.GetPageIDByName(name));
        // An unknown page name gives 0 rather than throwing.
        Assert.Equal(0, pages.GetPageIDByName(Unique("none")));
        Assert.True(pages.UpdatePage("rel" + id, name, "T2", "D2", "K2", "", "<meta>", 1, id, "i2"));
        var page = pages.GetPageByID(id).Rows[0];
        Assert.Equal(new object[] { "T2", "D2", "K2", 1, "i2" }, new[] { page["Title"], page["Description"], page["Keywords"], page["LangID"], page["Image"] });
        // UpdatePage moved the page to language 1 under the key 'rel' plus its ID, so the path
        // lookup must use language 1.
        Assert.Equal(id, Id(pages.GetPathInfoByName("rel" + id, 1).Rows[0]["ID"]));

        Assert.DoesNotContain(id, Ids(pages.GetRelatedPages(1)));
        new MENU().Insert(id, 0, 1, true);
        // The page counts as related only once a MENU row refers to it.
        Assert.Contains(id, Ids(pages.GetRelatedPages(1)));

        int part = NewPart(id);
        new PartContent().Insert(part, 1, 1);
        int content = Ids(new PartContent().Search("PartID = " + part, ""))[0];
        new HTMLContents().Insert(content, "title", "body");
        // Deleting the page returns 1 and also removes its parts, their part contents and those
        // contents' HTML, as the next four checks confirm.
        Assert.Equal(1, pages.Delete(id));
        Assert.Empty(pages.GetPageByID(id).Rows);
        Assert.Equal(0, Id(Scalar("SELECT COUNT(*) FROM Parts WHERE PageID = @p0", id)));
        Assert.Empty(new PartContent().GetPartContentByID(content).Rows);
        Assert.Empty(new HTMLContents().GetHTMLContentsByPartContentID(content).Rows);
    }

    [Fact]
    public void Menu_Tree_Order_Delete()
    {
        var menu = new MENU();
        string style = Unique("style");
        // The style row is created directly so that the home page can point at it by ID and
        // GetMasterPageByID can return its MasterPage.
        int styleId = Id(Scalar("INSERT INTO Style (Name, MasterPage) VALUES (@p0, 'Site.master'); SELECT SCOPE_IDENTITY()", style));
        int home = NewPage("Root", styleId.ToString()), p1 = NewPage(Unique("m")), p2 = NewPage(Unique("m"));
        // Inserts a menu entry and returns its menu ID by finding the row in GetParentMenu whose
        // PageID is that page.
        int Add(int page, int parent, int order) { Assert.True(menu.Insert(page, parent, order, true)); return RowId(menu.GetParentMenu(), "PageID", page); }
        int root = Add(home, 0, 1), a = Add(p1, root, 1), b = Add(p2, root, 2);
        // The check is at least b rather than equal, because the shared table may gain menu rows
        // from other tests.
        Assert.True(Id(menu.GetLastMenuID().Rows[0]["ID"]) >= b);

        Assert.Equal(root, Id(Row(menu.GetHOMEID(), "ID", home)["MenuID"]));
        Assert.Equal("Site.master", menu.GetMasterPageByID(home));
        Assert.Equal("", menu.GetMasterPageByID(-1));
        Assert.Contains(style, Column(menu.GetStyles(), "Name"));
        Assert.Equal(new[] { "En", "Ar" }, Column(menu.GetLanguages(), "Name").Take(2));
        // With both trailing arguments 0, the root's children come back by IndexOrder: a (1) then
        // b (2).
        Assert.Equal(new[] { a, b }, Ids(menu.GetMenuByIDs(root, 0, 0)));
        // The swap changes two rows, so it returns 2, and it exchanges the orders of a and b.
        Assert.Equal(2, menu.SwapIndexOrder(a, b));
        Assert.Equal(new[] { b, a }, Ids(menu.GetMenuByIDs(root, 0, 0)));
        menu.ChangeIndexOrder(a, 1);
        Assert.Equal(new[] { a, b }, Ids(menu.GetMenuByIDs(root, 0, 0)));

        // With its boolean false, b drops out of the list read with a last argument of 0 but still
        // appears when that argument is 1.
        Assert.True(menu.updateMenu(p2, root, 2, false, b));
        Assert.Equal(new[] { a }, Ids(menu.GetMenuByIDs(root, 0, 0)));
        Assert.Equal(new[] { a, b }, Ids(menu.GetMenuByIDs(root, 0, 1)));
        Assert.Equal(p2, Id(menu.GetNode(b, 0).Rows[0]["PageID"]));
        Assert.True(menu.Update(b, p2, root, 7, b));
        Assert.Equal(7, menu.GetDataBYID(b).Rows[0]["IndexOrder"]);

        // With 0 as the last argument, b moves under a as its child; with 1 it goes back to the
        // root level, placed before a.
        menu.Reorder(b, a, 0);
        Assert.Equal(new[] { b }, Ids(menu.GetMenuByIDs(a, 0, 1)));
        menu.Reorder(b, a, 1);
        Assert.Equal(new[] { b, a }, Ids(menu.GetMenuByIDs(root, 0, 1)));
        menu.DecrementOrder(b);
        Assert.Equal(1, menu.GetDataBYID(a).Rows[0]["IndexOrder"]);

        // CutBYID_ removes only b; deleting root afterwards also removes its child a.
        Assert.True(menu.CutBYID_(b));
        Assert.Empty(menu.GetDataBYID(b).Rows);
        Assert.True(menu.DeleteBYID(root));
        Assert.Empty(menu.GetDataBYID(a).Rows);
    }

    [Fact]
    public void PartContent_ByPagePart_Paging_Update()
    {
        var contents = new PartContent();
        int page = NewPage(Unique("pc")), part = NewPart(page);
        Assert.True(contents.Insert(part, 1, 2));
        Assert.True(contents.Insert(part, 2, 1));
        int[] ids = Ids(contents.Search("PartID = " + part, "ID"));
        Assert.Equal(new[] { "WebMailer", "Security" }, Column(contents.GetPartContent(page, part), "ControlName"));
        // Rows 1 to 1 of the part's contents, sorted by IndexOrder, are the first insert.
        Assert.Equal(new[] { ids[0] }, Ids(contents.GetPartContentPage("PartID = " + part, "IndexOrder", 1, 1))); // by IndexOrder, then ID
        int total;
        // A page size of 100000 puts every row on page 0, while total counts all rows in the
        // table, not only this test's.
        Assert.Contains(ids[0], Ids(contents.GetPage(0, 100000, out total)));
        Assert.True(total >= 2);

        Assert.True(contents.Update(9, ids[0]));
        Assert.Equal(9, contents.GetPartContentByID(ids[0]).Rows[0]["IndexOrder"]);
        var table = contents.GetAllPartContent();
        Row(table, "ID", ids[0])["IndexOrder"] = 3;
        Row(table, "ID", ids[1]).Delete();
        // One call writes both the edited IndexOrder and the deletion back to the database.
        Assert.True(contents.UpdatePartContent(table));
        Assert.Equal(new[] { ids[0] }, Ids(contents.Search("PartID = " + part, "")));
        Assert.Equal(3, contents.GetPartContentByID(ids[0]).Rows[0]["IndexOrder"]);
        Assert.True(contents.Delete(ids[0]));
        Assert.False(contents.Delete(ids[0]));
    }

    [Fact]
    public void HTMLContents_ByPartContent()
    {
        var html = new HTMLContents();
        int part = NewPart(NewPage(Unique("html")));
        new PartContent().Insert(part, 1, 1);
        int content = Ids(new PartContent().Search("PartID = " + part, ""))[0];
        Assert.True(html.UpdateContents(content, "T1", "D1"));
        // Called twice for one part content, UpdateContents leaves a single row holding the second
        // values, as Single below requires.
        Assert.True(html.UpdateContents(content, "T2", "D2"));
        var row = html.GetHTMLContentsByPartContentID(content).Rows.Cast<DataRow>().Single();
        int id = Id(row["ID"]);
        Assert.Equal("T2", row["Title"]);
        Assert.True(html.Update(content, "T3", "D3", id));
        Assert.Equal("D3", html.GetHTMLContentsByID(id).Rows[0]["Description"]);
        Assert.True(html.Insert(content, "T4", "D4"));
        var found = html.Search("PartContentID = " + content, "Title DESC");
        // Insert adds a second row for the same part content, and sorted by Title descending the
        // list gives T4 before T3.
        Assert.Equal(new[] { "T4", "T3" }, Column(found, "Title"));
        var table = html.GetAllHTMLContents();
        Row(table, "ID", id)["Title"] = "T5";
        Assert.True(html.UpdateHTMLContents(table));
        Assert.Equal("T5", html.GetHTMLContentsByID(id).Rows[0]["Title"]);
        Assert.True(html.Delete(id));
        Assert.Single(html.GetHTMLContentsByPartContentID(content).Rows);
    }

    [Fact]
    public void News_ByLanguageVisibilityAndPage()
    {
        var news = new News();
        string shown = Unique("news"), hidden = Unique("news");
        DateTime now = DateTime.Now;
        Assert.True(news.Insert(shown, "0123456789", "full.jpg", "thumb.jpg", now.AddDays(-1), now.AddDays(1), true, 2));
        Assert.True(news.Insert(hidden, "hidden", "", "", now.AddDays(-1), now.AddDays(1), false, 2));
        int id = RowId(news.Search("Title = '" + shown + "'", ""), "Title", shown), hiddenId = RowId(news.GetNewsByVisable(false), "Title", hidden);
        // On this page the Description '0123456789' comes back as '01234'.
        Assert.Equal("01234", Row(news.GetNewsPageByLanguageAndTitle(100, 5, 2), "ID", id)["Description"]);
        // Hidden news is left out of this page even though it has the same language.
        Assert.DoesNotContain(hiddenId, Ids(news.GetNewsPageByLanguageAndTitle(100, 5, 2)));
        Assert.Contains(id, Ids(news.GetNewsByLanguage(2)));
        Assert.Contains(id, Ids(news.GetNewsByVisable(true)));
        Assert.Equal(shown, news.GetNewsByID(id).Rows[0]["Title"]);

        int Number(int[] ids, int of) => Array.IndexOf(ids, of) + 1; // page methods number the rows from 1, by ID
        int[] arabic = Ids(news.GetNewsByLanguage(2)), arabicHidden = Ids(news.GetNewsByVisable(false)).Where(arabic.Contains).ToArray();
        int n = Number(Ids(news.GetAllNews()), id), a = Number(arabic, id), h = Number(arabicHidden, hiddenId);
        // Asking for positions n to n selects exactly the row at position n; for n = 3 that is the
        // third ID in ascending order.
        Assert.Equal(new[] { id }, Ids(news.GetNewsPage(1, n, n)));
        Assert.Equal(new[] { id }, Ids(news.GetNewsPageByLanguage(1, a, a, 2)));
        // Position h is counted among rows that are both hidden and in language 2, which matches
        // the filter this page applies.
        Assert.Equal(new[] { hiddenId }, Ids(news.GetNewsPageByVisableLanguage(1, h, h, 2, false)));

        Assert.True(news.Update(shown, "changed", "", "", now, now, false, 1, id));
        var table = news.GetNewsByID(id);
        table.Rows[0]["Visable"] = true;
        Assert.True(news.UpdateNews(table));
        var row = news.GetNewsByID(id).Rows[0];
        // Update set the Description, the visibility and the language, and the table edit then
        // made the row visible again; LanguageID reads back as a byte.
        Assert.Equal(new object[] { "changed", true, (byte)1 }, new[] { row["Description"], row["Visable"], row["LanguageID"] });
        // The second delete runs only because the first returns true, since && would skip it
        // otherwise.
        Assert.True(news.Delete(id) && news.Delete(hiddenId));
        Assert.False(news.Delete(id));
    }

    [Fact]
    public void FAQ_ByLanguageAndPage()
    {
        var faq = new FAQ();
        string question = Unique("q");
        Assert.True(faq.Insert(3, question, "answer", DateTime.Today, "notes", 1));
        int id = RowId(faq.Search("Question = '" + question + "'", ""), "Question", question);
        Assert.Equal("answer", faq.GetFAQByID(id).Rows[0]["Answer"]);
        Assert.Contains(id, Ids(faq.GetFAQByLanguage(1)));
        // These are the 1-based positions of the new question among all rows and among language-1
        // rows, both in ID order.
        int n = Array.IndexOf(Ids(faq.GetAllFAQ()), id) + 1, e = Array.IndexOf(Ids(faq.GetFAQByLanguage(1)), id) + 1;
        Assert.Equal(new[] { id }, Ids(faq.GetFAQPage(1, n, n)));
        Assert.Equal(new[] { id }, Ids(faq.GetFAQPageByLanguage(1, e, e, 1)));

        Assert.True(faq.Update(4, question, "answer2", DateTime.Today, "", 2, id));
        var table = faq.GetFAQByID(id);
        table.Rows[0]["Notes"] = "edited";
        Assert.True(faq.UpdateFAQ(table));
        var row = faq.GetFAQByID(id).Rows[0];
        // SectionID and LanguageID come back as bytes, so the expected values are cast to make
        // object equality hold.
        Assert.Equal(new object[] { (byte)4, "answer2", "edited", (byte)2 }, new[] { row["SectionID"], row["Answer"], row["Notes"], row["LanguageID"] });
        Assert.True(faq.Delete(id));
        Assert.Empty(faq.GetFAQByID(id).Rows);
    }

    [Fact]
    public void Photos_ByCategory_Search_GetPageTotal()
    {
        var photos = new Photos();
        // A random category keeps this test's photos apart from those of other tests.
        int category = Math.Abs(Guid.NewGuid().GetHashCode());
        foreach (string title in new[] { "a", "b", "c" })
            Assert.True(photos.Insert(title, "full.jpg", "thumb.jpg", category, "description"));
        int[] ids = Ids(photos.GetPhotosByCategoryID(category));
        Assert.Equal(3, ids.Length);
        Assert.Equal(new[] { "c", "b", "a" }, Column(photos.Search("CategoryID = " + category, "Title DESC", 1), "Title"));

        int[] all = Ids(photos.GetAllPhotos());
        // The 0-based position divided by the page size gives the page: position 5 with size 2
        // falls on page 2, which holds positions 4 and 5.
        int pageIndex = Array.IndexOf(all, ids[0]) / 2, total;
        Assert.Equal(all.Skip(pageIndex * 2).Take(2), Ids(photos.GetPage(pageIndex, 2, out total)));
        // The total must lie between the earlier count and a fresh count, because other tests may
        // add photos in the meantime.
        Assert.InRange(total, all.Length, photos.GetAllPhotos().Rows.Count); // the total count, not the page's

        Assert.True(photos.Update("d", "f2.jpg", "t2.jpg", category, "d2", ids[0]));
        var table = photos.GetPhotoByID(ids[1]);
        table.Rows[0]["Title"] = "e";
        Assert.True(photos.UpdatePhotos(table));
        // Rows come back in ID order: a was renamed d by Update, and b was renamed e through the
        // table.
        Assert.Equal(new[] { "d", "e", "c" }, Column(photos.GetPhotosByCategoryID(category), "Title"));
        foreach (int id in ids) Assert.True(photos.Delete(id));
        Assert.Empty(photos.GetPhotosByCategoryID(category).Rows);
    }
}
