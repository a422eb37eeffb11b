/*
 * Runs the library against a seeded database: it lists languages and countries, signs in the
 * seeded admin, and shows that user's roles and one permission check. It then inserts three photos
 * and reads the first page of two.
 */
using System;
using System.Data;
using System.Linq;
using BEService;

static class Program
{
    static string List(DataTable table, string column) => string.Join(", ", table.Rows.Cast<DataRow>().Select(r => r[column]));

    static void Main()
    {
        Console.WriteLine("Languages: " + List(new Languages().GetAllLanguages(), "Name"));
        Console.WriteLine("Countries: " + List(new VELVIRA().GetAllCountries(), "Name"));

        var users = new Users_cls();
        var admin = users.GetLoginID("admin", "admin");
        // Rows[0] assumes the seeded admin/admin user exists; an empty table would throw here.
        int id = (int)admin.Rows[0]["ID"];
        Console.WriteLine("admin/admin signs in as user {0}; admin/wrong finds {1} user(s)", id, users.GetLoginID("admin", "wrong").Rows.Count);
        Console.WriteLine("Groups: {0}; may use control 1 (Security): {1}", List(new UserRoles().GetAllUsersByRoleID(id), "Name"), new SecValidationBLL().IsPermited(id, 1));

        var photos = new Photos();
        foreach (string title in new[] { "Sunrise", "Harbour", "Market" })
            photos.Insert(title, title + ".jpg", title + "_thumb.jpg", 1, "");
        int total;
        var page = photos.GetPage(0, 2, out total);
        Console.WriteLine("Photos, first page of 2: {0} ({1} photos in all)", List(page, "Title"), total);
    }
}
