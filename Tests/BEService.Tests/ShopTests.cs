/*
 * Runs the Products and Voting data classes against the database. Each test creates rows under a
 * unique name, finds them again through several queries, updates them and deletes them. Later
 * steps rely on IDs found earlier, so the steps must stay in order. A price updated in one step is
 * expected again in the package join.
 */
using System;
using System.Data;
using System.Linq;
using BEService;
using Xunit;

public class ShopTests : Db
{
    [Fact]
    public void Products_CategoriesProductsImagesPackages()
    {
        var shop = new Products();
        string name = Unique("cat");
        Assert.Equal(1, shop.InsertCategory(name, "desc", "cat.png", 2));
        // The lookup gets the name minus its first three characters, so the test expects
        // SelectCategoryByName to match on part of a name.
        int cat = RowId(shop.SelectCategoryByName(name.Substring(3)), "Name", name);
        Assert.Contains(cat, Ids(shop.SelectCategoriesByLangID(2)));
        Assert.Equal(1, shop.UpdateCategory(cat, name, "desc2", "cat2.png", 2));
        Assert.Equal("desc2", shop.SelectCategoryByID(cat).Rows[0]["Description"]);

        Assert.Equal(1, shop.InsertProduct(name + "p", cat, 9.5m, "p.png", false, "small", "desc", "features", "article"));
        Assert.Equal(1, shop.InsertProduct(name + "k", cat, 20m, "k.png", true, "", "", "", ""));
        // Two products share the category: a plain one, and one with IsPackage true and empty
        // texts that later serves as the package.
        int product = RowId(shop.SelectProductsByCatID(cat), "Name", name + "p"), package = RowId(shop.SelectProductsByCatID(cat), "Name", name + "k");
        // Subset takes the superset first, so both new products must be among the top products.
        Assert.Subset(Ids(shop.GetDataByTopProducts()).ToHashSet(), new[] { package, product }.ToHashSet());
        Assert.Contains(product, Ids(shop.SelectAllProducts(2)));
        Assert.Equal(1, shop.UpdateProduct(product, name + "p", cat, 12.25m, "p.png", false, "small", "desc", "features", "article2"));
        var row = shop.SelectProductByID(product).Rows[0];
        // The price was 9.5 at insert, so 12.25 and article2 show that the update was stored.
        Assert.Equal(new object[] { 12.25m, false, "article2" }, new[] { row["Price"], row["IsPackage"], row["Article"] });

        Assert.Equal(1, shop.InsertProductImage(product, "1.png"));
        int image = Ids(shop.SelectProductImagesByProductID(product)).Single();
        Assert.Equal(1, shop.UpdateProductImage(product, "2.png", image));
        Assert.Equal("2.png", shop.SelectProductImagesByID(image).Rows[0]["ImagePath"]);
        Assert.Contains(image, Ids(shop.SelectAllProductImages()));
        Assert.Equal(1, shop.DeleteProductImage(image));

        Assert.Equal(1, shop.InsertPackage(package, product));
        var link = shop.SelectPackageByID(package).Rows.Cast<DataRow>().Single();
        // The link row carries both products' names and prices; 12.25 is the updated price, not
        // the 9.5 of the insert.
        Assert.Equal(new object[] { name + "k", 20m, name + "p", 12.25m }, new[] { link["PackageName"], link["PackagePrice"], link["ProductName"], link["ProductPrice"] });
        Assert.Contains(Id(link["ID"]), Ids(shop.SelectPackages()));
        // Both ID arguments are the package, so the link now points the package at itself, as the
        // next check reads back.
        Assert.Equal(1, shop.UpdatePackage(Id(link["ID"]), package, package));
        Assert.Equal(package, Id(shop.SelectPackageByID(package).Rows[0]["ProductID"]));
        Assert.Equal(1, shop.DeletePackage(Id(link["ID"])));

        Assert.Equal(1, shop.DeleteProduct(product));
        Assert.Equal(1, shop.DeleteProduct(package));
        Assert.Equal(1, shop.DeleteCategory(cat));
        Assert.Empty(shop.SelectCategoryByID(cat).Rows);
    }

    [Fact]
    public void Voting_QuestionsAnswersResults()
    {
        var voting = new Voting();
        string question = Unique("vote");
        // A fixed start in 2030 keeps the date-range checks independent of today.
        DateTime start = new DateTime(2030, 1, 1);
        Assert.True(voting.Insert(question, "notes", start, start.AddDays(10), true));
        // Search takes a filter text with the question quoted, plus an empty second argument.
        int id = RowId(voting.Search("Question = '" + question + "'", ""), "Question", question);
        Assert.Equal(question, voting.GetQuestionByID(id).Rows[0]["Question"]);
        Assert.Contains(id, Ids(voting.GetQuestionByActive(true)));
        Assert.Contains(id, Ids(voting.GetQuestionByDate(start.AddDays(5), start.AddDays(20))));
        // The question runs from day 0 to day 10, so a range from day 5 overlaps it and one from
        // day 11 does not.
        Assert.DoesNotContain(id, Ids(voting.GetQuestionByDate(start.AddDays(11), start.AddDays(20))));
        int total;
        Assert.Contains(id, Ids(voting.GetPage(0, 100000, out total)));
        Assert.True(total >= 1);

        Assert.Null(voting.GetTotalResult(id));
        Assert.True(voting.InsertVoteAnswer(id, "yes"));
        Assert.True(voting.InsertVoteAnswer(id, "no"));
        int[] answers = Ids(voting.GetAllVoteAnswers(id));
        Assert.True(voting.UpdateVoteAnswer(answers[1]));
        Assert.True(voting.UpdateVoteAnswer(answers[1]));
        Assert.True(voting.UpdateVoteAnswer(answers[0]));
        // answers[1] has two votes and answers[0] one, so results come most-voted first, and the
        // total is 2 + 1 = 3.
        Assert.Equal(new[] { answers[1], answers[0] }, Ids(voting.GetAllVoteResult(id)));
        Assert.Equal(3, Id(voting.GetTotalResult(id)));
        Assert.True(voting.UpdateVoteAnswertxt(answers[0], "maybe"));
        Assert.Equal("maybe", voting.GetAllVoteAnswers(id).Rows[0]["Answer"]);
        Assert.True(voting.DeleteVoteAnswer(answers[0]));
        Assert.True(voting.DeleteVoteAnswerByQuestionID(id));
        // Only the "no" answer is left after the single delete, so the second bulk delete finds
        // nothing and returns false.
        Assert.False(voting.DeleteVoteAnswerByQuestionID(id));

        Assert.True(voting.Update(question, "n2", start, start, false, id));
        var table = voting.GetQuestionByID(id);
        // UpdateVoteQuestion saves an edited DataTable, so a column changed in memory is written
        // back.
        table.Rows[0]["Notes"] = "n3";
        Assert.True(voting.UpdateVoteQuestion(table));
        var row = voting.GetQuestionByID(id).Rows[0];
        // Notes comes from the table save, and Active false from the earlier Update.
        Assert.Equal(new object[] { "n3", false }, new[] { row["Notes"], row["Active"] });
        Assert.True(voting.Delete(id));
        Assert.Empty(voting.GetAllQuestions().Select("ID = " + id));
    }
}
