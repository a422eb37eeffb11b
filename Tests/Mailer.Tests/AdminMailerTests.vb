Imports System.Text.RegularExpressions

''' <summary>The VELVIRA admin pages, driven through the started site.</summary>
Public Class AdminMailerTests
    ''' <summary>
    ''' Joined onto SiteClient.Root for every admin page request, so each test passes only the page
    ''' name and query.
    ''' </summary>
    Private Const Pages As String = "Admin/VELVIRA/"

    ''' <summary>The full name of the button in the grid row that follows the marker.</summary>
    Private Shared Function RowButton(site As SiteClient, marker As String, button As String) As String
        ' Lazily matches from the first place the marker appears to the nearest later name
        ' attribute whose last segment is "$" plus the button, and Singleline lets the gap span
        ' line breaks. If nothing matches, the result is an empty string. Markers end with a
        ' closing quote, so the marker for ID 4 cannot match inside the marker for ID 42.
        Return Regex.Match(site.Html, Regex.Escape(marker) & ".*?name=""([^""]+\$" & button & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>
    ''' Returns the scalar as text so it can be joined into URLs, markers and SQL. An aggregate over
    ''' no rows returns DBNull, which becomes an empty string.
    ''' </summary>
    Private Shared Function Id(statement As String, value As String) As String
        Return SiteClient.Sql(statement, value).ToString()
    End Function

    <Fact>
    Public Sub ContactUsHistory_ListsNewestFirst_ShowsDetail_Deletes()
        ' This test never deletes its rows, so a unique address keeps its counts apart from rows
        ' left by earlier runs.
        Dim email = SiteClient.Unique("hist") & "@visitors.example"
        SiteClient.Sql("INSERT INTO VELVIRA_ContactsHistory (FirstName, Email, Comment, CreatedDate) VALUES ('First', @Value, 'First note', GETDATE())", email)
        SiteClient.Sql("INSERT INTO VELVIRA_ContactsHistory (FirstName, Email, Comment, CreatedDate) VALUES ('Second', @Value, 'Second note', GETDATE())", email)
        ' Both rows share one address, so MIN and MAX of the ID tell the first and second inserts
        ' apart.
        Dim older = Id("SELECT MIN(ContactHistoryID) FROM VELVIRA_ContactsHistory WHERE Email = @Value", email)
        Dim newer = Id("SELECT MAX(ContactHistoryID) FROM VELVIRA_ContactsHistory WHERE Email = @Value", email)
        Dim site = New SiteClient().Get(Pages & "ContactUsHistory.aspx")
        ' Passes only if the newer row appears and comes before the older one. If the newer row is
        ' missing, IndexOf gives -1 and fails the lower bound. For example, newer at 500 and older
        ' at 800 gives the range 0..799, which passes.
        Assert.InRange(site.Html.IndexOf("ContactHistoryId=" & newer & """"), 0, site.Html.IndexOf("ContactHistoryId=" & older & """") - 1)

        ' A separate client is used so that site keeps the list page's markup and hidden fields,
        ' which the delete post below needs.
        Dim detail = New SiteClient().Get(Pages & "ContactHistoryDetail.aspx?ContactHistoryId=" & older).Text
        Assert.Contains(email, detail)
        Assert.Contains("First note", detail)

        ' Posting the button's full name with a value makes the server treat the post as a click
        ' on that row's delete button.
        site.Post(RowButton(site, "ContactHistoryId=" & older & """", "Button2"), "Delete")
        Assert.DoesNotContain("ContactHistoryId=" & older & """", site.Html)
        Assert.Contains("ContactHistoryId=" & newer & """", site.Html)
        ' Only the older row goes, so exactly one row with this address stays in the database.
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_ContactsHistory WHERE Email = @Value", email)))
    End Sub

    <Fact>
    Public Sub ContactDetails_ShowsAndSavesContact()
        Dim email = SiteClient.Unique("contact") & "@visitors.example"
        SiteClient.Sql("INSERT INTO VELVIRA_Contacts (Title, FirstName, Lastname, Email, City, Country, IPAddress, CreatedDate) VALUES ('Mr', 'Sam', 'Lee', @Value, 'Amman', 'Jordan', '10.0.0.9', GETDATE())", email)
        Dim contactId = Id("SELECT ContactID FROM VELVIRA_Contacts WHERE Email = @Value", email)
        Dim site = New SiteClient().Get(Pages & "ContactDetails.aspx?ContactId=" & contactId)
        Assert.Contains("value=""" & email & """", site.Html)
        ' Shows that the drop-down selected the stored country rather than its default.
        Assert.Contains("<option selected=""selected"" value=""Jordan"">", site.Html)
        Assert.Contains("10.0.0.9", site.Text)

        ' Post sends only the page's hidden fields plus these three pairs, and each short name is
        ' resolved to its full name through SiteClient.Name.
        Assert.Contains("Contact Information has been Updated", site.Post("txtCity", "Irbid", "ddlCountries", "Egypt", "btnUpdate", "Update").Text)
        Assert.Equal("Irbid", SiteClient.Sql("SELECT City FROM VELVIRA_Contacts WHERE Email = @Value", email))
        Assert.Equal("Egypt", SiteClient.Sql("SELECT Country FROM VELVIRA_Contacts WHERE Email = @Value", email))
    End Sub

    <Fact>
    Public Sub NewsHistory_ListsDeletes_AndNewsDetailsShowsOne()
        Dim subject = SiteClient.Unique("News ")
        ' One row has a body and no attachment, and the next has an attachment and no body, so the
        ' details page shows each of its two fallback texts.
        SiteClient.Sql("INSERT INTO VELVIRA_NewsHistory (NewsFrom, NewsTo, NewsSubject, NewsBody, NewsAttach) VALUES ('desk@site.example', 'all@list.example', @Value, '<p>Spring offers</p>', NULL)", subject)
        SiteClient.Sql("INSERT INTO VELVIRA_NewsHistory (NewsFrom, NewsTo, NewsSubject, NewsBody, NewsAttach) VALUES ('desk@site.example', 'all@list.example', @Value, NULL, 'prices.pdf')", subject & " files")
        Dim plain = Id("SELECT NewsID FROM VELVIRA_NewsHistory WHERE NewsSubject = @Value", subject)
        Dim withFiles = Id("SELECT NewsID FROM VELVIRA_NewsHistory WHERE NewsSubject = @Value", subject & " files")

        Dim details = New SiteClient().Get(Pages & "NewsDetails.aspx?NewsID=" & plain)
        Assert.Contains("<p>Spring offers</p>", details.Html)
        Assert.Contains("No Attached Files", details.Text)
        details = New SiteClient().Get(Pages & "NewsDetails.aspx?NewsID=" & withFiles)
        Assert.Contains("prices.pdf", details.Text)
        Assert.Contains("No Body for this NewsLetter", details.Text)

        Dim site = New SiteClient().Get(Pages & "newshistory.aspx")
        Assert.Contains(subject & " files", site.Text)
        ' Delete is Button1 in this grid, whereas the contact history grid uses Button2.
        site.Post(RowButton(site, "NewsID=" & plain & """", "Button1"), "Delete")
        Assert.DoesNotContain("NewsID=" & plain & """", site.Html)
        Assert.Contains("NewsID=" & withFiles & """", site.Html)
        ' The row with attachments has its own subject, so a count of 0 shows that only the plain
        ' row was removed.
        Assert.Equal(0, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_NewsHistory WHERE NewsSubject = @Value", subject)))
    End Sub

    <Fact>
    Public Sub ManageCategories_ListsPagesSwitchesDeletes_AndAddCategoryAdds()
        Dim name = SiteClient.Unique("Cat")
        ' Six rows in language 1 are expected to push the last one past the first grid page, which
        ' the assertion below checks.
        For i = 1 To 6
            SiteClient.Sql("INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES (@Value, 1, 'Yes')", name & "-" & i)
        Next
        SiteClient.Sql("INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES (@Value, 2, 'Yes')", name & "-ar")
        ' A language listed after a deleted one: its ID is not its place in the list.
        SiteClient.Sql("INSERT INTO Language (Name) VALUES (@Value)", name & "-gone")
        SiteClient.Sql("INSERT INTO Language (Name) VALUES (@Value)", name)
        SiteClient.Sql("DELETE FROM Language WHERE Name = @Value", name & "-gone")
        ' The surviving language's ID is now higher than its position in the list, which tests
        ' that the drop-down posts IDs.
        Dim lang = Id("SELECT ID FROM Language WHERE Name = @Value", name)
        SiteClient.Sql("INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES (@Value, " & lang & ", 'Yes')", name & "-x")
        Dim last = Id("SELECT CategoryID FROM VELVIRA_Categories WHERE CategoryName = @Value", name & "-6")

        Dim site = New SiteClient().Get(Pages & "manageCategories.aspx")
        Assert.DoesNotContain(name & "-6", site.Text)
        ' PostBack finds the __doPostBack link whose target ends in DgCategories with argument
        ' Page$Last. Site then holds the last page, where the row button below is searched.
        Assert.Contains(name & "-6", site.PostBack("DgCategories", "Page$Last").Text)
        ' The ID cell, written as "<td>id</td>", marks the row because this grid's markup is
        ' matched by its ID column.
        site.Post(RowButton(site, "<td>" & last & "</td>", "Button1"), "Delete")
        Assert.Equal(0, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_Categories WHERE CategoryName = @Value", name & "-6")))

        ' Setting __EVENTTARGET to the list's full name mimics its auto-postback, and "2" selects
        ' language ID 2.
        site.Post("__EVENTTARGET", site.Name("cmbLanguages"), "cmbLanguages", "2")
        Assert.Contains(name & "-ar", site.Text)
        Assert.DoesNotContain(name & "-1", site.Text)
        site.Post("__EVENTTARGET", site.Name("cmbLanguages"), "cmbLanguages", lang)
        Assert.Contains(name & "-x", site.Text)
        ' Url is the address after redirects, so this checks that Add carried the selected
        ' language ID to the add page.
        Assert.EndsWith("/Admin/VELVIRA/addCategory.aspx?languageID=" & lang, site.Post("btnAddCategory", "Add").Url.ToString())
        site.Post("CategoryName", name & "-new", "Active", "No", "btnInsert", "Add")
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT COUNT(*) FROM VELVIRA_Categories WHERE CategoryName = @Value AND Language_ID = " & lang & " AND Active = 'No'", name & "-new")))
        ' The LIKE pattern removes every row made here (-1 to -5, -ar, -x and -new); -6 is already
        ' deleted.
        SiteClient.Sql("DELETE FROM VELVIRA_Categories WHERE CategoryName LIKE @Value", name & "-%")
        SiteClient.Sql("DELETE FROM Language WHERE Name = @Value", name)
    End Sub

    <Fact>
    Public Sub CreateTemplate_StoresOne_AndEditTemplateSavesIt()
        Dim name = SiteClient.Unique("Tpl")
        Dim site = New SiteClient().Get(Pages & "createTemplate.aspx")
        ' An empty name returns the validation message and the page stays the same.
        Assert.Contains("Please, enter Template name", site.Post("Templatetxt", "", "CuteEditor1", "<p>x</p>", "Createbtn", "Create").Text)
        site.Post("Templatetxt", name, "CuteEditor1", "<p>Dear reader</p>", "Createbtn", "Create")
        Assert.EndsWith("/Admin/VELVIRA/manageTemplates.aspx", site.Url.ToString())
        ' ErrorLog is shared across runs, so any row ever logged under this source fails the test.
        Assert.Equal(0, CInt(SiteClient.Sql("SELECT COUNT(*) FROM ErrorLog WHERE Source = @Value", "VELVIRA:CreateTemplate.aspx:Createbtn_Click")))
        Dim templateId = Id("SELECT TemplateID FROM VELVIRA_Templates WHERE TemplateName = @Value", name)
        Assert.Contains("EditTemplate.aspx?TemplateID=" & templateId & """", site.Html)
        ' Uses a fresh client on a new page, so the duplicate check runs against the stored name.
        Assert.Contains("The Template Name Already Exists", New SiteClient().Get(Pages & "createTemplate.aspx").Post("Templatetxt", name, "Createbtn", "Create").Text)

        Dim edit = New SiteClient().Get(Pages & "EditTemplate.aspx?TemplateID=" & templateId)
        Assert.Contains("value=""" & name & """", edit.Html)
        ' The editor's stored body appears HTML-encoded inside the page markup.
        Assert.Contains("&lt;p&gt;Dear reader&lt;/p&gt;", edit.Html)
        ' The rename is saved too, which is why the body is read back under the new name.
        Assert.EndsWith("/manageTemplates.aspx", edit.Post("Templatetxt", name & "b", "CuteEditor1", "<p>Dear friend</p>", "Editbtn", "Save").Url.ToString())
        Assert.Equal("<p>Dear friend</p>", SiteClient.Sql("SELECT TemplateBody FROM VELVIRA_Templates WHERE TemplateName = @Value", name & "b"))
    End Sub
End Class
