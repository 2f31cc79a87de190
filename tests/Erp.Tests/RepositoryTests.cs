/*
 * Exercises BaseRepository over EF6 and SQLite: entity tracking through Add, Update, Remove and
 * Query, raw SQL with parameters, paging, LIKE building and transactional Save. xUnit builds a new
 * instance for each test, so each test gets a fresh RepoContext and repository. All of those
 * instances share the one static database file, so rows pile up across tests. Tests keep apart by
 * tagging their rows with GUID-based names or prefixes and only ever looking up those rows.
 */
using System;
using System.Data;
using System.Data.Entity;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Pin.Repository;
using Xunit;

namespace Erp.Tests
{
    public class RepoItem
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public int Qty { get; set; }
    }

    public class RepoGrown
    {
        public int Id { get; set; }
        public string Name { get; set; }
    }

    public class RepoTotal
    {
        public int Total { get; set; }
        public int Sum { get; set; }
    }

    public class RepoContext : BzDbContext
    {
        public RepoContext(string file) : base(new SQLiteConnection("Data Source=" + file), true) { }
        public DbSet<RepoItem> RepoItems { get; set; }
        public DbSet<RepoGrown> RepoGrowns { get; set; }
    }

    // One database file for the class: BaseRepository creates or checks a type's table once per process.
    public class RepositoryTests : IDisposable
    {
        /// <summary>
        /// Static, so it is set once per process and every test instance opens the same file.
        /// </summary>
        static readonly string DbFile = Path.Combine(Path.GetTempPath(), "repo-" + Guid.NewGuid().ToString("N") + ".db");
        readonly RepoContext db;
        readonly BaseRepository<RepoItem> repo;

        public RepositoryTests()
        {
            Skip.IfNot(RuntimeInformation.IsOSPlatform(OSPlatform.Linux) && RuntimeInformation.ProcessArchitecture == Architecture.X64,
                "EF6 on SQLite needs SQLite.Interop.dll, which Stub.System.Data.SQLite.Core.NetStandard ships for linux-x64 only");
            db = new RepoContext(DbFile);
            repo = new BaseRepository<RepoItem>(db);
        }

        public void Dispose() => db?.Dispose();

        /// <summary>
        /// Shorthand for building a named parameter, with NVarChar as the default type when none is
        /// given.
        /// </summary>
        static DBCoreParameter P(string name, object value, DBCoreDataType type = DBCoreDataType.NVarChar) => BzDBCore.GetParameter(name, value, type);

        string[] Columns(string table) => repo.GetDataTable("pragma table_info([" + table + "])").Rows.Cast<DataRow>().Select(r => r["name"].ToString()).ToArray();

        // Adds rows named prefix+i with Qty i and returns the prefix.
        string Seed(int n)
        {
            // Eight hex characters from a new GUID keep this call's rows apart from every other
            // test's rows, so a "like prefix%" filter sees only them.
            string prefix = Guid.NewGuid().ToString("N").Substring(0, 8);
            for (int i = 1; i <= n; i++) repo.Add(new RepoItem { Name = prefix + i, Qty = i });
            repo.SaveChanges();
            return prefix;
        }

        [SkippableFact]
        public void ConstructionCreatesTheTableAndAddsTheColumnAGrownEntityLacks()
        {
            // The constructor's BaseRepository<RepoItem> already created this table from the
            // entity's three properties.
            Assert.Equal(new[] { "Id", "Name", "Qty" }, Columns("RepoItems"));
            // The table has to exist with only Id before the first BaseRepository<RepoGrown>,
            // because the check runs once per type and process.
            repo.ExecuteSql("create table RepoGrowns(Id INTEGER PRIMARY KEY AUTOINCREMENT)");
            var grown = new BaseRepository<RepoGrown>(db);
            Assert.Equal(new[] { "Id", "Name" }, Columns("RepoGrowns"));
            grown.Add(new RepoGrown { Name = "g" });
            grown.SaveChanges();
            Assert.Equal("g", grown.Query().Single().Name);
        }

        [SkippableFact]
        public void AddUpdateSelectedFieldsRemoveAndQuery()
        {
            var item = new RepoItem { Name = "first", Qty = 1 };
            repo.Add(item);
            // SaveChanges reports one written entry, and EF fills item.Id with the generated key
            // that the code below relies on.
            Assert.Equal(1, repo.SaveChanges());
            // A second context on the same file means Update and Remove work on entities this
            // context has never tracked.
            using (var other = new RepoContext(DbFile))
            {
                var r = new BaseRepository<RepoItem>(other);
                var changed = new RepoItem { Id = item.Id, Name = "not saved", Qty = 7 };
                // The anonymous-type selector limits the update to Qty, so the "not saved" Name
                // never reaches the row, as the next assertion shows.
                r.Update(changed, e => new { e.Qty });
                r.SaveChanges();
                var read = r.Query(x => x.Id == item.Id).Single();
                Assert.Equal(("first", 7), (read.Name, read.Qty));
                // A detached instance that carries only the right Id is enough for the delete.
                r.Remove(changed);
                r.SaveChanges();
                Assert.False(r.Query(x => x.Id == item.Id).Any());
            }
        }

        [SkippableFact]
        public void RawSqlTakesParameters()
        {
            string name = Guid.NewGuid().ToString("N");
            // ExecuteSql returns the affected row count, here 1 for the single insert.
            Assert.Equal(1, repo.ExecuteSql("insert into RepoItems(Name, Qty) values(@Name, @Qty)", P("Name", name), P("Qty", 42, DBCoreDataType.Int)));
            // SQLite hands integers back as Int64, hence 42L here and in the DataTable check.
            Assert.Equal(42L, repo.ExecuteScalar("select Qty from RepoItems where Name = @n", P("n", name)));
            Assert.Equal(42L, repo.GetDataTable("select Qty from RepoItems where Name = @n", P("n", name)).Rows[0]["Qty"]);
            // The two statements in one command come back as two tables in the DataSet.
            DataSet ds = repo.GetDataSet("select * from RepoItems where Name = @n; select count(*) as c from RepoItems where Name = @n", P("n", name));
            Assert.Equal((1, 1L), (ds.Tables[0].Rows.Count, (long)ds.Tables[1].Rows[0]["c"]));
            Assert.Equal(42, repo.GetList<RepoItem>("select * from RepoItems where Name = @n", P("n", name)).Single().Qty);
        }

        [SkippableFact]
        public void GetPageReturnsThePageAndTheCount()
        {
            string prefix = Seed(5);
            // The statement starts after "select", so GetPage supplies that keyword itself.
            string select = "Name, Qty from RepoItems where Name like @p";
            var p = P("p", prefix + "%");
            // Page numbers start at 1. Page 2 of size 2, ordered by Qty over rows 1..5, skips 1
            // and 2 and yields 3 and 4.
            Assert.Equal(new[] { 3, 4 }, repo.GetPage<RepoItem>(2, 2, select, "Qty", p).Select(x => x.Qty));
            // The extra text is appended to the count query. Page 3 holds only Qty 5, while Total
            // is 5 and Sum is 1+2+3+4+5=15.
            var page = repo.GetPage<RepoItem, RepoTotal>(3, 2, select, "Qty", ", SUM(Qty) AS Sum", p);
            Assert.Equal((5, 15, 5), (page.Total.Total, page.Total.Sum, page.Models.Single().Qty));
            // In the DataSet form, table 0 holds the page (5 and 4 under "Qty desc") and table 1
            // holds the Total row.
            DataSet ds = repo.GetPage(1, 2, select, "Qty desc", "", p);
            Assert.Equal((2, 5L, 5L), (ds.Tables[0].Rows.Count, (long)ds.Tables[0].Rows[0]["Qty"], (long)ds.Tables[1].Rows[0]["Total"]));
            // The LINQ overload filters, sorts by the key and sets total to the full match count.
            // Passing false gives descending order, as 5, 4 shows.
            Assert.Equal(new[] { 5, 4 }, repo.GetPage(1, 2, out int total, x => x.Name.StartsWith(prefix), x => x.Qty, false).Select(x => x.Qty));
            Assert.Equal(5, total);
        }

        [SkippableFact]
        public void GetPageTotalTakesItsOwnTotalStatement()
        {
            string prefix = Seed(3);
            string select = "Name, Qty from RepoItems where Name like @p";
            // Here the caller writes the whole total statement instead of appending to a generated
            // count.
            string totalSql = "select count(*) as Total, sum(Qty) as Sum from RepoItems where Name like @p";
            var p = P("p", prefix + "%");
            var page = repo.GetPageTotal<RepoItem, RepoTotal>(1, 2, select, "Qty", totalSql, p);
            Assert.Equal((3, 6), (page.Total.Total, page.Total.Sum));
            Assert.Equal(new[] { 1, 2 }, page.Models.Select(x => x.Qty));
            // Page 2 of size 2 over Qty 1..3 begins with Qty 3, while table 1 still holds the Sum
            // of all three rows, 6.
            DataSet ds = repo.GetPageTotal(2, 2, select, "Qty", totalSql, p);
            Assert.Equal((3L, 6L), ((long)ds.Tables[0].Rows[0]["Qty"], (long)ds.Tables[1].Rows[0]["Sum"]));
        }

        [SkippableFact]
        public void LikeFindsAValueInsideAText()
        {
            string key = Guid.NewGuid().ToString("N");
            repo.Add(new RepoItem { Name = "before " + key + " after" });
            repo.SaveChanges();
            // With no parameter name given, Like uses the column name as the parameter and matches
            // the value anywhere in the text.
            Assert.Single(repo.GetList<RepoItem>("select * from RepoItems where " + repo.Like("Name"), P("Name", key)));
            Assert.Single(repo.GetList<RepoItem>("select * from RepoItems where " + repo.Like("Name", "k", LikeType.EndWith), P("k", key + " after")));
            // StartWith fails because the stored text begins with "before ".
            Assert.Empty(repo.GetList<RepoItem>("select * from RepoItems where " + repo.Like("Name", "k", LikeType.StartWith), P("k", key)));
        }

        [SkippableFact]
        public void SaveCommitsAndRollsBackWhenTheActionThrows()
        {
            string name = Guid.NewGuid().ToString("N");
            string insert = "insert into RepoItems(Name) values(@n)";
            // The EF insert and the raw insert share one transaction, and Save returns true once
            // it commits.
            Assert.True(repo.Save(() => { repo.Add(new RepoItem { Name = name }); repo.SaveChanges(); repo.ExecuteSql(insert, P("n", name + "s")); }));
            // The action's exception surfaces as HtmlException. Because the "x" and "y" names also
            // start with name, the next assertion proves that both inserts were rolled back.
            Assert.Throws<HtmlException>(() => repo.Save(() => { repo.Add(new RepoItem { Name = name + "x" }); repo.SaveChanges(); repo.ExecuteSql(insert, P("n", name + "y")); throw new InvalidOperationException("stop"); }));
            Assert.Equal(new[] { name, name + "s" }, repo.Query(x => x.Name.StartsWith(name)).Select(x => x.Name).OrderBy(x => x).ToArray());
        }

        [SkippableFact]
        public void SaveWithACommandCommitsRollsBackAndRunsAgain()
        {
            string name = Guid.NewGuid().ToString("N");
            string insert = "insert into RepoItems(Name) values(@n)";
            Assert.True(repo.Save(cmd => repo.ExecuteSql(insert, P("n", name))));
            var ex = Assert.Throws<HtmlException>(() => repo.Save(cmd => { repo.ExecuteSql(insert, P("n", name + "x")); throw new InvalidOperationException("stop"); }));
            // The wrapper keeps the inner exception's message.
            Assert.Equal("stop", ex.Message);
            // A Save after a rollback still commits, so the repository remains usable once a
            // transaction fails.
            Assert.True(repo.Save(cmd => repo.ExecuteSql(insert, P("n", name + "y"))));
            Assert.Equal(new[] { name, name + "y" }, repo.Query(x => x.Name.StartsWith(name)).Select(x => x.Name).OrderBy(x => x).ToArray());
        }
    }
}
