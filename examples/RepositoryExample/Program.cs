// Example: Pin.Repository's BaseRepository over EF6 on a SQLite file, and Pin.WinForm's TableCreateHelper.
using System;
using System.Data.Entity;
using System.Data.SQLite;
using System.IO;
using Pin.Repository;
using WinDB = Pin.WinForm.DB;

public class Product
{
    public int Id { get; set; }
    public string Name { get; set; }
    public decimal Price { get; set; }
}

public class ShopContext : BzDbContext
{
    public ShopContext(string file) : base(new SQLiteConnection("Data Source=" + file), true) { }
    public DbSet<Product> Products { get; set; }
}

public class PageTotal
{
    public int Total { get; set; }
}

public static class Program
{
    public static void Main()
    {
        string file = Path.Combine(Path.GetTempPath(), "RepositoryExample.db");
        // Deleting first gives a fresh database on every run; File.Delete does nothing if the file
        // is missing.
        File.Delete(file);
        using (var db = new ShopContext(file))
        {
            var repo = new BaseRepository<Product>(db);   // creates table Products
            foreach (var n in new[] { "tea", "green tea", "coffee", "milk", "juice" })
                repo.Add(new Product { Name = n, Price = n.Length });
            repo.SaveChanges();
            PageModel<Product, PageTotal> page = repo.GetPage<Product, PageTotal>(2, 2, "* from Products", "Id", "");
            Console.WriteLine("Page 2 of " + page.Total.Total + " products:");
            foreach (var p in page.Models) Console.WriteLine("  " + p.Id + " " + p.Name + " " + p.Price);
            // The search value is passed as a parameter built by BzDBCore rather than pasted into
            // the SQL text.
            foreach (var p in repo.GetList<Product>("select * from Products where " + repo.Like("Name"), BzDBCore.GetParameter("Name", "tea", DBCoreDataType.NVarChar)))
                Console.WriteLine("  like 'tea': " + p.Name);
        }
        string cs = "Data Source=" + file;
        // This is a separate path: Pin.WinForm builds table Shelf from the Shelf class on the same
        // file, after the EF context has been disposed.
        WinDB.TableCreateHelper<Shelf>.Create(WinDB.DataBaseType.SQLite, cs);
        Console.Write("Pin.WinForm TableCreateHelper made Shelf:");
        foreach (System.Data.DataRow r in WinDB.BzSQLite.GetDataTable("pragma table_info([Shelf])", cs).Rows) Console.Write(" " + r["name"] + " " + r["type"]);
        Console.WriteLine();
    }
}

public class Shelf
{
    public int Id { get; set; }
    public string Code { get; set; }
}
