using System;
using System.Data;
using System.Data.SqlClient;
using WeltaTro;
using Xunit;

namespace Erp.Tests
{
    // BzSQL against the SQL Server stand-in (stubs/SqlServer) that .ci/test starts on port 14330.
    public class BzSqlTests
    {
        public const string Main = "Data Source=127.0.0.1,14330;Initial Catalog=BzMain;User ID=sa;Password=sa";

        public BzSqlTests() { BzSQL.connectionString = Main; }

        static int Count(string where) => Convert.ToInt32(BzSQL.GetSingle("SELECT count(*) FROM Option_Text WHERE " + where));

        static SqlCommand LossCheckInsert(decimal taxSum)
        {
            var comm = new SqlCommand("LossCheck_Form_Insert ") { CommandType = CommandType.StoredProcedure };
            comm.Parameters.Add("@FormTypeID", SqlDbType.Int).Value = 111;
            comm.Parameters.Add("@StoreID", SqlDbType.Int).Value = 1;
            comm.Parameters.Add("@SystemDate", SqlDbType.DateTime).Value = "2026-12-15";
            comm.Parameters.Add("@TaxSum", SqlDbType.Money).Value = taxSum;
            comm.Parameters.Add("@FID", SqlDbType.Int).Direction = ParameterDirection.Output;
            comm.Parameters.Add("@FormNumber", SqlDbType.BigInt).Direction = ParameterDirection.Output;
            return comm;
        }

        [Fact]
        public void PlainBatchFillsTableAndScalar()
        {
            BzSQL.ExecuteSql("DELETE FROM Option_Text WHERE OpTypeID = 9001; INSERT INTO Option_Text (OpTypeID, OpValue, OpName) VALUES (9001, 7, '七')");
            DataTable t = BzSQL.GetDataTable("SELECT OpValue, OpName FROM Option_Text WHERE OpTypeID = 9001");
            Assert.Equal(1, t.Rows.Count);
            Assert.Equal("七", t.Rows[0]["OpName"]);
            Assert.Equal(7, Convert.ToInt32(BzSQL.GetSingle("SELECT OpValue FROM Option_Text WHERE OpTypeID = 9001")));
            Assert.Null(BzSQL.GetSingle("SELECT OpValue FROM Option_Text WHERE OpTypeID = -1"));
        }

        [Fact]
        public void ExecuteSqlReturnsRowsAffected()
        {
            BzSQL.ExecuteSql("DELETE FROM Option_Text WHERE OpTypeID = 9003");
            Assert.Equal(2, BzSQL.ExecuteSql("INSERT INTO Option_Text (OpTypeID, OpValue, OpName) VALUES (9003, 1, 'a'), (9003, 2, 'b')"));
            Assert.Equal(2, BzSQL.ExecuteSql("UPDATE Option_Text SET OpName = 'c' WHERE OpTypeID = 9003"));
            Assert.Equal(0, BzSQL.ExecuteSql("UPDATE Option_Text SET OpName = 'c' WHERE OpTypeID = -1"));
        }

        [Fact]
        public void TypedParametersGoBothWays()
        {
            var when = new DateTime(2026, 12, 15, 9, 30, 0);
            Func<SqlParameter[]> ps = () => new[]
            {
                BzSQL.GetParameter("@PID", 4711, SqlDbType.Int), BzSQL.GetParameter("@Things", "盘点 it's", SqlDbType.NVarChar, 4000),
                BzSQL.GetParameter("@NoteDate", when, SqlDbType.DateTime), BzSQL.GetParameter("@Tax", 12.34m, SqlDbType.Money),
                BzSQL.GetParameter("@IsWarn", true, SqlDbType.Bit),
            };
            BzSQL.ExecuteSql("DELETE FROM Product_Thing WHERE PID = 4711");
            BzSQL.ExecuteSql("INSERT INTO Product_Thing (PID, Things, NoteDate, LastTaxTotal, IsWarn) VALUES (@PID, @Things, @NoteDate, @Tax, @IsWarn)", ps());
            DataTable t = BzSQL.GetDataTableBystrSQL("SELECT ID, Things, NoteDate, LastTaxTotal, IsWarn FROM Product_Thing "
                + "WHERE PID = @PID AND Things = @Things AND NoteDate = @NoteDate AND LastTaxTotal = @Tax AND IsWarn = @IsWarn", ps());
            Assert.Equal(1, t.Rows.Count);
            Assert.Equal(when, t.Rows[0]["NoteDate"]);
            Assert.Equal(12.34m, t.Rows[0]["LastTaxTotal"]);
            Assert.Equal(true, t.Rows[0]["IsWarn"]);
            Assert.Equal("盘点 it's", t.Rows[0]["Things"]);
        }

        [Fact]
        public void DataSetGetsTwoResultSetsWithTypes()
        {
            DataSet ds = BzSQL.GetDataSet("SELECT StoreID FROM Stores; SELECT FID, TaxSum, PayDate, FormNumber FROM LossCheck_Form WHERE 1 = 0");
            Assert.Equal(2, ds.Tables.Count);
            Assert.True(ds.Tables[0].Rows.Count > 0);
            DataTable empty = ds.Tables[1];
            Assert.Equal(0, empty.Rows.Count);
            Assert.Equal(typeof(decimal), empty.Columns["TaxSum"].DataType);
            Assert.Equal(typeof(DateTime), empty.Columns["PayDate"].DataType);
            Assert.Equal(typeof(long), empty.Columns["FormNumber"].DataType);
        }

        [Fact]
        public void ProcedureReturnsOutputParameters()
        {
            SqlCommand comm = LossCheckInsert(-150.5m);
            BzSQL.RunProcedure(comm, Main);
            int fid = (int)comm.Parameters["@FID"].Value;
            long number = (long)comm.Parameters["@FormNumber"].Value;
            Assert.True(fid > 0);
            Assert.Equal(-150.5m, BzSQL.GetSingle("SELECT TaxSum FROM LossCheck_Form WHERE FID = " + fid));
            Assert.Equal(number, BzSQL.GetSingle("SELECT FormNumber FROM LossCheck_Form WHERE FID = " + fid));
            Assert.Null(BzSQL.GetSingle("SELECT PayDate FROM LossCheck_Form WHERE FID = " + fid));
        }

        [Fact]
        public void TransactionCommitsOrRollsBack()
        {
            BzSQL.ExecuteSql("DELETE FROM Option_Text WHERE OpTypeID = 9002");
            int fid;
            using (SqlConnection conn = BzSQL.GetSqlConnection())
            {
                conn.Open();
                SqlTransaction tx = conn.BeginTransaction();
                new SqlCommand("INSERT INTO Option_Text (OpTypeID, OpValue, OpName) VALUES (9002, 1, 'x')", conn, tx).ExecuteNonQuery();
                Assert.Equal(1, Convert.ToInt32(new SqlCommand("SELECT count(*) FROM Option_Text WHERE OpTypeID = 9002", conn, tx).ExecuteScalar()));
                tx.Rollback();
                tx = conn.BeginTransaction();
                SqlCommand comm = LossCheckInsert(9.5m);
                comm.Transaction = tx;
                BzSQL.RunProcedure(comm, conn);
                fid = (int)comm.Parameters["@FID"].Value;
                tx.Commit();
            }
            Assert.Equal(0, Count("OpTypeID = 9002"));
            Assert.Equal(9.5m, BzSQL.GetSingle("SELECT TaxSum FROM LossCheck_Form WHERE FID = " + fid));
        }

        [Fact]
        public void SqlErrorReachesCaller()
        {
            var e = Assert.ThrowsAny<Exception>(() => BzSQL.GetDataTable("SELECT * FROM NoSuchTable"));
            Assert.Contains("NoSuchTable", e.Message);
            var p = Assert.Throws<SqlException>(() => BzSQL.RunProcedure("No_Such_Procedure", new SqlParameter[0]));
            Assert.Contains("No_Such_Procedure", p.Message);
        }
    }
}
