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
}
