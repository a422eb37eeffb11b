/*
 * Tests sign-in, deleting a user along with the user's rights and roles, permission checks through
 * direct rights and through roles, and create, update and delete for roles and rights. They rely
 * on the seeded admin user, role 1 and controls 1 and 2.
 */
using System.Data;
using System.Linq;
using BEService;
using BEService.DAL;
using Xunit;

public class SecurityTests : Db
{
    [Fact]
    public void Users_SignIn_Update_Delete()
    {
        var users = new Users_cls();
        // The seeded admin/admin user must exist for this lookup to find exactly one row.
        Assert.Single(users.GetLoginID("admin", "admin").Rows);
        string name = Unique("user");
        Assert.True(users.Insert(name, "secret", name + "@mail.example"));
        int id = RowId(users.GetAllUsers(), "UserName", name);
        Assert.Equal(name, users.GetLoginID(name, "secret").Rows[0]["UserName"]);
        Assert.Empty(users.GetLoginID(name, "wrong").Rows);

        Assert.True(users.Update(name, "changed", "new@mail.example", id));
        Assert.Equal("new@mail.example", users.GetAllUsersByID(id).Rows[0]["Email"]);
        // Update encrypted the new password, so signing in with it now works.
        Assert.Single(users.GetLoginID(name, "changed").Rows);

        new UserRights().Insert(id, 1);
        new UserRoles().Insert(1, id);
        // DeleteUsers removes the right and role just added before deleting the user, so all three
        // lookups below come back empty.
        Assert.True(new UsersBLL().DeleteUsers(id));
        Assert.Empty(users.GetAllUsersByID(id).Rows);
        Assert.Empty(new UserRights().GetAllUserRightsByUserID(id).Rows);
        Assert.Empty(new UserRoles().GetAllUsersByRoleID(id).Rows);
    }

    [Fact]
    public void Permissions_ByUserRights_AndByRoles()
    {
        string name = Unique("perm");
        new Users_cls().Insert(name, "p", null);
        int user = RowId(new Users_cls().GetAllUsers(), "UserName", name);
        var rights = new UserRights();
        var check = new SecValidationBLL();
        Assert.False(check.IsPermited(user, 1));
        Assert.True(rights.Insert(user, 1));
        Assert.True(check.IsPermited(user, 1));
        // The right covers control 1 only, so control 2 stays denied.
        Assert.False(check.IsPermited(user, 2));
        Assert.Equal("Security", rights.GetRightsControlNameByUserID(user).Rows[0]["Name"]);
        Assert.Single(rights.GetAllRightsByUserID(user).Rows);
        Assert.Contains(user, Ids(rights.GetAllUserRightsByControlID(1), "UserID"));
        Assert.Contains(user, Ids(rights.GetAllUserRight(), "UserID"));

        var roles = new UserRoles();
        Assert.True(roles.Insert(1, user));
        Assert.Equal("Administrators", roles.GetAllUsersByRoleID(user).Rows[0]["Name"]);
        // Role 1 grants controls 1 and 2, and they appear by name through the user's roles.
        Assert.Equal(new[] { "Security", "WebMailer" }, Column(rights.GetUsersRightsByRoles(user), "Name"));
        Assert.Equal(new[] { 1, 2 }, Ids(new RolesRights().GetRoleRightsByRoleID(1), "ControlID").OrderBy(c => c));
        Assert.True(roles.DeleteUserRolesByUserIDAndRoleID(1, user));
        // A second removal finds no membership and returns false.
        Assert.False(roles.DeleteUserRolesByUserIDAndRoleID(1, user));
        Assert.True(rights.DeleteByUserRight(user));
        Assert.False(check.IsPermited(user, 1));
        Assert.Subset(Column(new Controls().GetAll(), "Name").ToHashSet(), new object[] { "Security", "WebMailer" }.ToHashSet());
    }

    [Fact]
    public void Roles_Crud()
    {
        var roles = new Roles();
        string name = Unique("role");
        Assert.True(roles.Insert(name));
        int id = RowId(roles.GetAllRoles(), "Name", name);
        Assert.True(roles.Update(name + "x", id));
        Assert.Equal(name + "x", roles.GetAllRolesByID(id).Rows[0]["Name"]);
        Assert.True(roles.Delete(id));
        Assert.Empty(roles.GetAllRolesByID(id).Rows);
        Assert.False(roles.Delete(id));
    }

    [Fact]
    public void Rights_Crud_Search_UpdateTable()
    {
        var rights = new Rights();
        string name = Unique("right");
        Assert.True(rights.Insert(name, "d1"));
        int id = RowId(rights.GetAllRights(), "Name", name);
        Assert.True(rights.Update(name, "d2", id));
        Assert.Equal("d2", rights.GetRightsByID(id).Rows[0]["Description"]);

        var table = rights.GetAllRights();
        Row(table, "ID", id)["Description"] = "d3";
        // The new row's ID is left null for the database to assign.
        table.Rows.Add(null, name + "b", "added");
        Assert.True(rights.UpdateRights(table));
        // The first call accepted the table's changes, so nothing is left to write and it returns
        // false.
        Assert.False(rights.UpdateRights(table));
        var found = rights.Search("Name LIKE '" + name + "%'", "Name DESC");
        Assert.Equal(new[] { name + "b", name }, Column(found, "Name"));
        Assert.Equal("d3", found.Rows[1]["Description"]);

        table = rights.Search("Name LIKE '" + name + "%'", "");
        // AcceptChanges makes every row Unchanged, so Delete marks each row Deleted and the update
        // sends deletes rather than quietly dropping the rows.
        table.AcceptChanges();
        foreach (DataRow row in table.Rows) row.Delete();
        Assert.True(rights.UpdateRights(table));
        Assert.Empty(rights.Search("Name LIKE '" + name + "%'", "").Rows);
        // The row was already deleted through the table, so a direct delete finds nothing.
        Assert.False(rights.Delete(id));
    }
}
