/*
 * Checks that TableCreateHelper builds a SQLite table from an entity and adds columns that an
 * older table lacks. It also checks how existing columns are read back. Each test uses its own new
 * temp database file, so no state carries between tests.
 */
using System;
using System.IO;
using System.Linq;
using Pin.WinForm.DB;
using Xunit;

namespace Erp.Tests
{
    public class Shelf
    {
        public int Id { get; set; }
        public string Name { get; set; }
    }

    public class TableCreateHelperTests
    {
        static string NewDb() => "Data Source=" + Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db");

        static string[] Columns(string cs) =>
            BzSQLite.GetDataTable("pragma table_info([Shelf])", cs).Rows.Cast<System.Data.DataRow>().Select(r => r["name"].ToString()).ToArray();

        [Fact]
        public void CreateMakesTheTableForAnEntity()
        {
            string cs = NewDb();
            TableCreateHelper<Shelf>.Create(DataBaseType.SQLite, cs);
            Assert.Equal(new[] { "Id", "Name" }, Columns(cs));
        }

        [Fact]
        public void CreateAddsTheColumnAGrownEntityLacks()
        {
            string cs = NewDb();
            BzSQLite.ExecuteSql("create table Shelf(Id INTEGER PRIMARY KEY AUTOINCREMENT)", cs);
            TableCreateHelper<Shelf>.Create(DataBaseType.SQLite, cs);
            Assert.Equal(new[] { "Id", "Name" }, Columns(cs));
        }

        [Fact]
        public void ExistingColumnsAreReadWithTheirTypeAndLengthInAnyCase()
        {
            string cs = NewDb();
            // The lowercase types must still map to Int and NVarChar. A length is taken from
            // text(20), and 0 is used when none is declared. Note is not a Shelf property, so this
            // also checks that Create keeps extra columns.
            BzSQLite.ExecuteSql("create table Shelf(Id integer, Name text(20), Note text)", cs);
            TableCreateHelper<Shelf>.Create(DataBaseType.SQLite, cs);
            var cols = TableCreateHelper<Shelf>.GetTableCols(DataBaseType.SQLite, cs);
            // The listing follows table order, with one "name type length" entry for each column.
            Assert.Equal("Id Int 0|Name NVarChar 20|Note NVarChar 0", string.Join("|", cols.Select(c => c.ColName + " " + c.ParameterType + " " + c.Length)));
        }
    }
}
