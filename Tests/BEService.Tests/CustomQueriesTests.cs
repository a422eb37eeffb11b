/*
 * Tests that CustomQueries.GetPaging rejects a blank table name, and that a second call counts a
 * row added after the first call.
 */
using System.Threading;
using TalneTix;
using Xunit;

public class CustomQueriesTests
{
    [Fact]
    public void GetPaging_WithoutTableName_Throws()
    {
        int total;
        var error = Assert.Throws<MyDALException>(() => CustomQueries.GetPaging(" ", 0, 10, out total));
        Assert.Equal("Must Supply Valid Table Name", error.Message);
    }

    [Fact]
    public void GetPaging_CountsRowsAddedAfterAnEarlierCall()
    {
        string name = Db.Unique("right"), where = "Name = '" + name + "'";
        int before, after;
        CustomQueries.GetPaging("Rights", 0, 10, where, out before).Close();
        Db.Scalar("INSERT INTO Rights (Name) VALUES (@p0); SELECT SCOPE_IDENTITY()", name);
        // The second call comes six seconds after the first, and the test expects it to count the
        // new row.
        Thread.Sleep(6000);
        CustomQueries.GetPaging("Rights", 0, 10, where, out after).Close();
        Assert.Equal(new[] { 0, 1 }, new[] { before, after });
    }
}
