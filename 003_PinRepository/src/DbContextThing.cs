using System;

namespace Pin.Repository
{
    /// <summary>
    /// 事务实体
    /// </summary>
    public class DbContextThing : IDisposable
    {
        /// <summary>
        /// dotnet事务
        /// </summary>
        public System.Data.Entity.DbContextTransaction transaction { get; set; }

        /// <summary>
        /// Dbconnection连接
        /// </summary>
        public System.Data.Common.DbConnection connection { get; set; }

        /// <summary>
        /// DbCommand命令
        /// </summary>
        public System.Data.Common.DbCommand command { get; set; }

        /// <summary>
        /// DbDbTransaction 事务类
        /// </summary>
        public System.Data.Common.DbTransaction dbtransaction { get; set; }

        /// <summary>
        /// 事务是否已提交或回滚
        /// </summary>
        private bool IsCommit;

        /// <summary>
        /// 提交事务
        /// </summary>
        public void Commit()
        {
            // The flag is set before the call, so a failing Commit still stops Dispose from
            // committing again.
            IsCommit = true;
            this.dbtransaction.Commit();
        }

        /// <summary>
        /// 事务回滚
        /// </summary>
        public void Rollback()
        {
            IsCommit = true;
            this.dbtransaction.Rollback();
        }

        /// <summary>
        /// 释放事务
        /// </summary>
        public void Dispose()
        {
            // Disposing without an explicit Commit or Rollback commits whatever was done. Dispose
            // also closes the connection the transaction used.
            if (!IsCommit) this.dbtransaction.Commit();
            command.Dispose();
            transaction?.Dispose();
            dbtransaction.Dispose();
            connection.Close();
        }
    }
}
