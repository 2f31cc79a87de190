/*
 * Generic repository over an Entity Framework 6 context (BzDbContext) that mixes change-tracked
 * entity operations with raw SQL run through extension methods on the context. Add, Remove and
 * Update only set entity states, and SaveChanges or SaveChangesAsync writes them. Each raw SQL
 * helper checks the context's IsBeginTransaction flag: when it is set, the helper reuses the
 * shared DbContext.command bound to the open transaction; otherwise it opens the context's
 * connection, runs a fresh command and closes the connection. The Save overloads set that flag and
 * command, run the caller's action, then commit or roll back, so raw SQL and SaveChanges inside
 * the action join one transaction. Paging and LIKE helpers build SQL text by concatenation and
 * pick a dialect through DatabaseExtension, whose checks as shown report SQLite.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.Infrastructure.DependencyResolution;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Threading.Tasks;

namespace Pin.Repository
{
    /// <summary>
    /// Repository bound to one context; TEntity is the default entity type, while the generic
    /// overloads reach any other set on the same context.
    /// </summary>
    public class BaseRepository<TEntity> where TEntity : class, new()
    {
        /// <summary>
        /// 获取或设置当前使用的EF上下文
        /// </summary>
        public BzDbContext DbContext { get; set; }
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="_DbContext"></param>
        public BaseRepository(BzDbContext _DbContext)
        {
            this.DbContext = _DbContext;
            // DbContextTable<TEntity>.IsInit is static per closed generic type, so the table check
            // or creation runs once per entity type for the whole process, not once per
            // repository; it is passed the property assigned just above.
            DbContextTable<TEntity>.Create(DbContext);
        }

        /// <summary>
        /// 添加实体，实体状态为Added
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Add(TEntity entity)
        {
            // Only marks the entity Added in the change tracker; no row is written until
            // SaveChanges is called.
            DbSet().Add(entity);
        }
        /// <summary>
        /// 添加实体，实体状态为Added
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Add<T>(T entity) where T : class
        {
            // Same as Add, but for any entity type mapped in the context rather than TEntity.
            Entity<T>().Add(entity);
        }

        /// <summary>
        /// 删除实体，实体状态为Deleted
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Remove(TEntity entity)
        {
            // Attaching first lets a detached instance, such as one built with only its key set,
            // be deleted without loading it; the DELETE is issued at SaveChanges.
            DbContext.Set<TEntity>().Attach(entity);
            DbContext.Entry(entity).State = System.Data.Entity.EntityState.Deleted;
        }
        /// <summary>
        /// 删除实体，实体状态为Deleted
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Remove<T>(T entity) where T : class
        {
            // Generic counterpart of Remove for any mapped entity type.
            DbContext.Set<T>().Attach(entity);
            DbContext.Entry(entity).State = System.Data.Entity.EntityState.Deleted;
        }

        /// <summary>
        /// 在给实体实例修改某些属性后，修改数据库中的相应数据，实体状态自动变为Modified
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Update(TEntity entity, Func<TEntity, object> fields)
        {
            // fields returns an anonymous object, e.g. e => new { e.Name, e.Age }; only its
            // property names are used, and each name must be a property of the entity.
            object anonymousObj = fields(entity);
            if (anonymousObj == null)
            {
                // A null projection leaves the entity untouched and unattached, so SaveChanges
                // writes nothing for it.
                return;
            }
            PropertyInfo[] props = anonymousObj.GetType().GetProperties();
            // An anonymous object with no properties also returns before Attach.
            if (props.Length == 0)
            {
                return;
            }
            // Attach puts the entity in Unchanged; setting IsModified on a property then moves it
            // to Modified, so the UPDATE covers only the named columns.
            DbContext.Set<TEntity>().Attach(entity);
            foreach (PropertyInfo item in props)
            {
                // The entity's current values are written, not the anonymous object's: with e =>
                // new { Name = "x" }, the column Name gets entity.Name, and "x" is ignored.
                DbContext.Entry(entity).Property(item.Name).IsModified = true;
            }
        }

        /// <summary>
        /// 在给实体实例修改某些属性后，修改数据库中的相应数据，实体状态自动变为Modified
        /// </summary>
        /// <param name="entity">实体对象</param>
        public virtual void Update<T>(T entity, Func<T, object> fields) where T : class
        {
            // Generic counterpart of Update: same projection rules, same early returns on null or
            // empty projection.
            object anonymousObj = fields(entity);
            if (anonymousObj == null)
            {
                return;
            }
            PropertyInfo[] props = anonymousObj.GetType().GetProperties();
            if (props.Length == 0)
            {
                return;
            }
            DbContext.Set<T>().Attach(entity);
            foreach (PropertyInfo item in props)
            {
                DbContext.Entry(entity).Property(item.Name).IsModified = true;
            }
        }

        /// <summary>
        /// 获取数据集 IQueryable，用于对数据库中的对象进行操作
        /// </summary>
        /// <returns>数据集 IQueryable</returns>
        private DbSet<TEntity> DbSet()
        {
            // Shortcut for the TEntity set used by the non-generic overloads.
            return DbContext.Set<TEntity>();
        }
        /// <summary>
        /// 获取数据集 IQueryable，用于对数据库中的对象进行操作
        /// </summary>
        /// <returns>数据集 IQueryable</returns>
        public virtual DbSet<T> Entity<T>() where T : class
        {
            // Public and virtual so callers and subclasses can query or add to other sets of the
            // same context.
            return DbContext.Set<T>();
        }

        /// <summary>
        /// 使用指定的查询条件，查询数据库中的符合条件的记录，并返回结果集，不会加载关联实体
        /// </summary>
        /// <param name="predicate">查询条件</param>
        /// <returns>IQueryable接口</returns>
        public virtual IQueryable<TEntity> Query(Expression<Func<TEntity, bool>> predicate)
        {
            // AsNoTracking means returned entities are not in the change tracker; changing them
            // and calling SaveChanges writes nothing unless they are passed to Update or Remove.
            // The query runs only when enumerated.
            return DbSet().AsNoTracking().Where(predicate);
        }
        /// <summary>
        /// 使用指定的查询条件，查询数据库中的符合条件的记录，并返回结果集，不会加载关联实体
        /// </summary>
        /// <param name="predicate">查询条件</param>
        /// <returns>IQueryable接口</returns>
        public virtual IQueryable<T> Query<T>(Expression<Func<T, bool>> predicate) where T : class
        {
            // Same as Query(predicate) for any mapped entity type.
            return Entity<T>().AsNoTracking().Where(predicate);
        }
        /// <summary>
        /// 查询所有的记录，用于对数据库中的对象进行操作，不会加载关联实体
        /// </summary>
        /// <returns>IQueryable接口</returns>
        public virtual IQueryable<T> Query<T>() where T : class
        {
            // Untracked query over the whole set of type T; filters added later still run in the
            // database.
            return Entity<T>().AsNoTracking();
        }
        /// <summary>
        /// 查询所有的记录，用于对数据库中的对象进行操作，不会加载关联实体
        /// </summary>
        /// <returns>IQueryable接口</returns>
        public virtual IQueryable<TEntity> Query()
        {
            // Untracked query over the whole TEntity set.
            return DbSet().AsNoTracking();
        }


        #region 分页
        /// <summary>
        /// Total comes from a separate untracked COUNT over whereLambda. orderbyLambda is a Func,
        /// not an Expression, so OrderBy binds to the LINQ-to-Objects version: the filtered rows
        /// are read from the database, then sorted, skipped and taken in memory, and AsQueryable
        /// wraps that in-memory page.
        /// </summary>
        public virtual IQueryable<TEntity> GetPage<Tkey>(int PageNo, int PageSize, out int Total, Expression<Func<TEntity, bool>> whereLambda, Func<TEntity, Tkey> orderbyLambda, bool isAsc)
        {
            // The count runs in the database because whereLambda is an expression tree.
            Total = DbSet().AsNoTracking().Where(whereLambda).Count();
            if (isAsc)
            {
                // Skip is PageSize * (PageNo - 1): PageNo 3 with PageSize 10 skips 20 and takes
                // rows 21 to 30. The page's entities come from the tracked set, unlike Query.
                return DbSet().Where(whereLambda).OrderBy<TEntity, Tkey>(orderbyLambda).Skip(PageSize * (PageNo - 1)).Take(PageSize).AsQueryable();
            }
            else
            {
                // Same paging with a descending sort on orderbyLambda.
                return DbSet().Where(whereLambda).OrderByDescending<TEntity, Tkey>(orderbyLambda).Skip(PageSize * (PageNo - 1)).Take(PageSize).AsQueryable();
            }
        }
        #endregion

        #region 保存更改

        /// <summary>
        /// 保存上下文中的更改,返回受影响行数
        /// </summary>
        /// <returns></returns>
        public virtual int SaveChanges()
        {
            // Writes every Added, Modified and Deleted entry tracked by the context; inside Save
            // the write joins the open transaction.
            return DbContext.SaveChanges();
        }
        /// <summary>
        /// 异步保存上下文中的更改,返回受影响行数
        /// </summary>
        /// <returns></returns>
        public virtual async Task<int> SaveChangesAsync()
        {
            // Asynchronous form of SaveChanges on the same context.
            return await DbContext.SaveChangesAsync();
        }
        #endregion

        #region 元数据库访问  ExecuteSql
        /// <summary>
        /// 用于Insert,Update,Delete操作,返回受影响行数
        /// </summary>
        /// <param name="sql">sql语句</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public int ExecuteSql(string sql, params DBCoreParameter[] parameters)
        {
            // Uses the shared transaction command when IsBeginTransaction is set, otherwise a
            // short-lived command on the context's connection.
            return DbContext.ExecuteSql(sql, parameters);

        }

        /// <summary>
        /// 用于Insert,Update,Delete操作,返回受影响行数
        /// </summary>
        /// <param name="sql">sql语句</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public async Task<int> ExecuteSqlAsync(string sql, params DBCoreParameter[] parameters)
        {
            // Async form of ExecuteSql with the same transaction switch.
            return await DbContext.ExecuteSqlAsync(sql, parameters);

        }
        /// <summary>
        /// 获取第一行第一列的值
        /// </summary>
        /// <param name="sql">sql语句</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public object ExecuteScalar(string sql, params DBCoreParameter[] parameters)
        {
            // ADO.NET ExecuteScalar returns null when the query yields no rows, so callers must
            // handle null as well as DBNull.
            return DbContext.ExecuteScalar(sql, parameters);
        }
        #endregion

        #region 访问  获取查询结果 返回DataTable 
        /// <summary>
        /// 获取查询集合
        /// </summary>
        /// <param name="sql"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public List<T> GetList<T>(string sql, params DBCoreParameter[] parameters) where T : new()
        {
            // Runs the query into a DataTable, then converts its rows to T with ModelConvetor.
            return ModelConvetor.ConvertToModel<T>(GetDataTable(sql, parameters));
        }



        /// <summary>
        /// 用于Select性操作,返回DataTable对象
        /// </summary>
        /// <param name="sql">sql语句</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public DataTable GetDataTable(string sql, params DBCoreParameter[] parameters)
        {
            // Fill reads only the first result set into the table.
            return DbContext.GetDataTable(sql, parameters);
        }
        /// <summary>
        /// 用于Select性操作,返回DataSet对象
        /// </summary>
        /// <param name="sql">sql语句</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public DataSet GetDataSet(string sql, params DBCoreParameter[] parameters)
        {
            // Fill on a DataSet adds one table per result set, which the paging methods rely on:
            // Tables[0] is the page, Tables[1] the totals.
            return DbContext.GetDataSet(sql, parameters);
        }
        #endregion

        #region 访问  获取查询分页结果 返回DataTable 

        /// <summary>
        /// 返回分页语句
        /// </summary>
        /// <param name="PageNo"></param>
        /// <param name="pageSize"></param>
        /// <param name="SelectSQL"></param>
        /// <param name="OrderBy"></param>
        /// <param name="TotalSQL"></param>
        /// <returns></returns>
        private string GetPage(int PageNo, int pageSize, string SelectSQL, string OrderBy, string TotalSQL = "")
        {
            // DatabaseExtension.IsSqlServer as shown returns false, so LimitPage builds the text
            // here.
            if (DatabaseExtension.IsSqlServer(this.DbContext.Database))
            {
                return RowPage(PageNo, pageSize, SelectSQL, OrderBy, TotalSQL);
            }
            else
            {
                return LimitPage(PageNo, pageSize, SelectSQL, OrderBy, TotalSQL);
            }
        }
        /// <summary>
        /// Like GetPage but with TotalSQL used as a complete second statement; on the SQL Server
        /// branch it goes to RowPage, the same builder GetPage uses.
        /// </summary>
        private string GetPageTotal(int PageNo, int pageSize, string SelectSQL, string OrderBy, string TotalSQL)
        {
            if (DatabaseExtension.IsSqlServer(DbContext.Database))
            {
                return RowPage(PageNo, pageSize, SelectSQL, OrderBy, TotalSQL);
            }
            else
            {
                return LimitPageTotal(PageNo, pageSize, SelectSQL, OrderBy, TotalSQL);
            }
        }

        /// <summary>
        /// 获取分页列表
        /// </summary>
        /// <param name="PageNo">页数</param>
        /// <param name="pageSize">每页行数</param>
        /// <param name="SelectSQL">查询的列名 如果为*那么就是select *...</param>
        /// <param name="OrderBy">排序</param>
        /// <param name="parameters">参数</param>
        /// <returns></returns>
        public List<T> GetPage<T>(int PageNo, int pageSize, string SelectSQL, string OrderBy, params DBCoreParameter[] parameters) where T : new()
        {
            // pageSize 0 means no paging. SelectSQL follows "Select " directly and precedes "
            // Order by ", so it must hold the column list and the FROM and WHERE clauses, e.g.
            // "Id, Name from Users where Age > @age".
            if (pageSize == 0)
            {
                return GetList<T>("Select " + SelectSQL + " Order by " + OrderBy, parameters);
            }
            // TotalSQL is empty here, so the text ends with an empty statement after ";" and
            // GetList reads only the page from the first result set.
            string strSQL = GetPageTotal(PageNo, pageSize, SelectSQL, OrderBy, "");
            // Array.Resize allocates a longer array and assigns it to the local parameters,
            // leaving a caller-supplied array unchanged; the two new slots are filled just below.
            Array.Resize(ref parameters, parameters.Length + 2);
            // The LIMIT text for SQLite already has the numbers inlined; the named page parameters
            // are what the RowPage text refers to as @PageNo and @PageSize.
            parameters[parameters.Length - 2] = BzDBCore.GetParameter("pageNo", PageNo, DBCoreDataType.Int);
            parameters[parameters.Length - 1] = BzDBCore.GetParameter("pageSize", pageSize, DBCoreDataType.Int);
            // Returns only the page rows; no total is read.
            return GetList<T>(strSQL, parameters);
        }
        /// <summary>
        /// 分页获取
        /// 返回带统计信息的list pageModel.Total总统计 pageModel.Mode当前页集合
        /// </summary>
        /// <typeparam name="M"></typeparam>
        /// <typeparam name="T"></typeparam>
        /// <param name="PageNo"></param>
        /// <param name="PageSize"></param>
        /// <param name="SelectSQL"></param>
        /// <param name="OrderBy"></param>
        /// <param name="TotalSQL"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public PageModel<M, T> GetPage<M, T>(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL, params DBCoreParameter[] parameters) where M : new() where T : new()
        {
            // Models receives the page rows as M; Total receives the first row of the totals
            // result as T.
            PageModel<M, T> pageModel = new PageModel<M, T>();
            if (PageSize == 0)
            {
                // Unpaged branch: Total keeps its default value because no count query runs.
                pageModel.Models = GetList<M>("Select " + SelectSQL + " Order by " + OrderBy, parameters);
                return pageModel;
            }
            // With LimitPage the second statement is "Select COUNT(*) AS Total" + TotalSQL + "
            // from (Select SelectSQL)A", so TotalSQL sits in the select list and must begin with a
            // comma, e.g. ", SUM(Amount) AS Amount", or be empty.
            string strSql = GetPage(PageNo, PageSize, SelectSQL, OrderBy, TotalSQL);
            Array.Resize(ref parameters, parameters.Length + 2);
            parameters[parameters.Length - 2] = BzDBCore.GetParameter("PageNo", PageNo, DBCoreDataType.Int);
            parameters[parameters.Length - 1] = BzDBCore.GetParameter("PageSize", PageSize, DBCoreDataType.Int);
            // One round trip returns both result sets: the page, then the totals.
            DataSet ds = GetDataSet(strSql, parameters);

            // Tables[0] is the page of rows.
            pageModel.Models = ModelConvetor.ConvertToModel<M>(ds.Tables[0]);
            // COUNT(*) always yields one row, so [0] on the converted totals list exists when
            // LimitPage builds the text.
            pageModel.Total = ModelConvetor.ConvertToModel<T>(ds.Tables[1])[0];

            return pageModel;
        }
        /// <summary>
        /// 分页获取
        /// 返回带统计信息的list pageModel.Total总统计 pageModel.Mode当前页集合
        /// </summary>
        /// <typeparam name="M"></typeparam>
        /// <typeparam name="T"></typeparam>
        /// <param name="PageNo"></param>
        /// <param name="PageSize"></param>
        /// <param name="SelectSQL"></param>
        /// <param name="OrderBy"></param>
        /// <param name="TotalSQL"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public PageModel<M, T> GetPageTotal<M, T>(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL, params DBCoreParameter[] parameters) where M : new() where T : new()
        {
            // Unlike GetPage<M, T>, TotalSQL here is a complete query of its own, e.g. "Select
            // COUNT(*) AS Total from Orders", run after the page query.
            PageModel<M, T> pageModel = new PageModel<M, T>();
            if (PageSize == 0)
            {
                pageModel.Models = GetList<M>("Select " + SelectSQL + " Order by " + OrderBy, parameters);
                return pageModel;
            }
            // TotalSQL must be non-empty and return at least one row: Tables[1] and then [0] are
            // read below.
            string strSql = GetPageTotal(PageNo, PageSize, SelectSQL, OrderBy, TotalSQL);
            Array.Resize(ref parameters, parameters.Length + 2);
            parameters[parameters.Length - 2] = BzDBCore.GetParameter("PageNo", PageNo, DBCoreDataType.Int);
            parameters[parameters.Length - 1] = BzDBCore.GetParameter("PageSize", PageSize, DBCoreDataType.Int);
            DataSet ds = GetDataSet(strSql, parameters);

            pageModel.Models = ModelConvetor.ConvertToModel<M>(ds.Tables[0]);
            // The totals row must have columns that ModelConvetor can map to T.
            pageModel.Total = ModelConvetor.ConvertToModel<T>(ds.Tables[1])[0];

            return pageModel;
        }
        /// <summary>
        /// 分页获取
        /// 返回带统计信息的DataSet结果集,第0为当前页,第一个为统计信息
        /// </summary>
        /// <param name="PageNo"></param>
        /// <param name="PageSize"></param>
        /// <param name="SelectSQL"></param>
        /// <param name="OrderBy"></param>
        /// <param name="TotalSQL"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public DataSet GetPage(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL, params DBCoreParameter[] parameters)
        {
            // No PageSize 0 check here: PageSize 0 builds "limit 0,0", so Tables[0] is empty while
            // Tables[1] still holds the count.
            string strSql = GetPage(PageNo, PageSize, SelectSQL, OrderBy, TotalSQL);
            Array.Resize(ref parameters, parameters.Length + 2);
            parameters[parameters.Length - 2] = BzDBCore.GetParameter("PageNo", PageNo, DBCoreDataType.Int);
            parameters[parameters.Length - 1] = BzDBCore.GetParameter("PageSize", PageSize, DBCoreDataType.Int);
            return GetDataSet(strSql, parameters);
        }
        /// <summary>
        /// 分页获取
        /// 返回带统计信息的DataSet结果集,第0为当前页,第一个为统计信息
        /// </summary>
        /// <param name="PageNo"></param>
        /// <param name="PageSize"></param>
        /// <param name="SelectSQL"></param>
        /// <param name="OrderBy"></param>
        /// <param name="TotalSQL"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public DataSet GetPageTotal(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL, params DBCoreParameter[] parameters)
        {
            // DataSet form of GetPageTotal; Tables[1] exists only when TotalSQL is a non-empty
            // query.
            string strSql = GetPageTotal(PageNo, PageSize, SelectSQL, OrderBy, TotalSQL);
            Array.Resize(ref parameters, parameters.Length + 2);
            parameters[parameters.Length - 2] = BzDBCore.GetParameter("PageNo", PageNo, DBCoreDataType.Int);
            parameters[parameters.Length - 1] = BzDBCore.GetParameter("PageSize", PageSize, DBCoreDataType.Int);
            return GetDataSet(strSql, parameters);
        }


        #region MySql处理过程

        private static string LimitPage(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL = "")
        {
            // Offset of the first row on the page: PageNo 3, PageSize 10 gives 20, so "limit
            // 20,10" returns rows 21 to 30; PageNo 1 gives offset 0.
            string rowIndex = (PageSize * (PageNo - 1)).ToString();
            // The count statement wraps the unpaged select in a derived table A, so WHERE filters
            // in SelectSQL apply to the count, while ORDER BY and LIMIT do not.
            return "Select " + SelectSQL + " Order by " + OrderBy + " limit " + rowIndex + "," + PageSize.ToString() + ";Select COUNT(*) AS Total " + TotalSQL + " from (Select " + SelectSQL + ")A";
        }
        private string LimitPageTotal(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL)
        {
            string rowIndex = (PageSize * (PageNo - 1)).ToString();
            // Same page statement, followed by the caller's TotalSQL as-is instead of a generated
            // count.
            return "Select " + SelectSQL + " Order by " + OrderBy + " limit " + rowIndex + "," + PageSize.ToString() + ";" + TotalSQL;
        }
        #endregion

        #region SqlServerDb处理过程
        /// <summary>
        /// Sqlserver分页语句
        /// </summary>
        /// <param name="PageNo">选择页数</param>
        /// <param name="PageSize">页大小</param>
        /// <param name="SelectSQL">筛选的数据集</param>
        /// <param name="OrderBy">排序关键字</param>
        /// <param name="TotalSQL">统计字段</param>
        /// <returns>返回SQL语句 PageNo为当前页数/PageSize为当前页面记录条数</returns>
        private string RowPage(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL = "")
        {
            // ROW_NUMBER numbers every row in OrderBy order; the outer query keeps RowNumber >
            // @PageSize * (@PageNo - 1) and takes TOP (@PageSize), so page 3 of size 10 returns
            // rows 21 to 30 with the extra RowNumber column. SelectSQL follows "RowNumber," and so
            // must start with its column list.
            return "Select Top (@PageSize)  * FROM (Select ROW_NUMBER() Over ( Order By " + OrderBy + ") As RowNumber," + SelectSQL + ")A WHERE   RowNumber > @PageSize * ( @PageNo - 1 );Select COUNT(*)  AS Total " + TotalSQL + "  from (Select " + SelectSQL + ")A ";
        }
        private string RowPageTotal(int PageNo, int PageSize, string SelectSQL, string OrderBy, string TotalSQL)
        {
            // Same page query, followed by TotalSQL as a separate statement.
            return "Select Top (@PageSize)  * FROM (Select ROW_NUMBER() Over ( Order By " + OrderBy + ") As RowNumber," + SelectSQL + ")A WHERE   RowNumber > @PageSize * ( @PageNo - 1 ); " + TotalSQL;
        }
        #endregion
        #endregion

        #region Like 查询
        /// <summary>
        /// like包含关键字查询（Contain）
        /// 这里参数和值是一样的请使用Like(key)
        /// </summary>
        /// <param name="KeyName"></param>
        /// <returns></returns>
        public string Like(string KeyName)
        {
            // Column and parameter share one name: Like("Name") gives "Name like '%'||@Name||'%'",
            // and the caller must supply a parameter named Name.
            return Like(KeyName, KeyName, LikeType.Contain);
        }

        /// <summary>
        /// like关键字查询.
        /// </summary>
        /// <param name="KeyName">字段名称</param>
        /// <param name="ValueName">参数名字</param>
        /// <param name="liketype">类型</param>
        /// <returns></returns>
        public string Like(string KeyName, string ValueName, LikeType liketype = LikeType.Contain)
        {
            // MySQL form uses ?name placeholders and concat(); IsMySql as shown returns false, so
            // the form below is the one produced.
            if (DatabaseExtension.IsMySql(DbContext.Database))
            {
                switch (liketype)
                {
                    case LikeType.Contain:
                        return KeyName + "  like concat('%',?" + ValueName + ",'%')";
                    case LikeType.StartWith:
                        return KeyName + "  like concat(?" + ValueName + ",'%')";
                    case LikeType.EndWith:
                        return KeyName + "  like concat('%',?" + ValueName + ")";
                }
            }
            // Also reached if the MySQL switch matched no case.
            switch (liketype)
            {
                case LikeType.Contain:
                    // SQLite concatenates strings with ||; + would be numeric addition.
                    return KeyName + " like '%'||@" + ValueName + "||'%'";
                // Like("Title", "kw", LikeType.StartWith) gives "Title like @kw||'%'".
                case LikeType.StartWith:
                    return KeyName + " like @" + ValueName + "||'%'";
                // EndWith puts the wildcard only in front of the value.
                case LikeType.EndWith:
                    return KeyName + " like '%'||@" + ValueName + "";
            }
            // Reached only for a LikeType value outside the three handled cases, such as an
            // integer cast to the enum.
            throw new HtmlException("like查询参数错误");
        }
        #endregion

        /// <summary>
        /// Copies every result set of an already executed reader into its own DataTable; the
        /// do/while handles the current result before NextResult moves on.
        /// </summary>
        private DataSet ConvertDataReaderToDataSet(DbDataReader reader)
        {
            DataSet dataSet = new DataSet();
            do
            {
                // Create new data table
                DataTable schemaTable = reader.GetSchemaTable();
                DataTable dataTable = new DataTable();
                // GetSchemaTable returns null for a statement that produced no rows, such as an
                // UPDATE, and that case gets the else branch.
                if (schemaTable != null)
                {
                    // A query returning records was executed
                    for (int i = 0; i < schemaTable.Rows.Count; i++)
                    {
                        // Each schema row describes one result column; its ColumnName and DataType
                        // fields define the DataColumn.
                        DataRow dataRow = schemaTable.Rows[i];
                        // Create a column name that is unique in the data table
                        string columnName = (string)dataRow["ColumnName"];
                        // Add the column definition to the data table
                        DataColumn column = new DataColumn(columnName, (Type)dataRow["DataType"]);
                        dataTable.Columns.Add(column);
                    }
                    dataSet.Tables.Add(dataTable);
                    // Fill the data table we just created
                    while (reader.Read())
                    {
                        DataRow dataRow = dataTable.NewRow();
                        // Values are copied by ordinal, matching the column order built from the
                        // schema; DBNull values stay DBNull.
                        for (int i = 0; i < reader.FieldCount; i++)
                        {
                            dataRow[i] = reader.GetValue(i);
                        }
                        dataTable.Rows.Add(dataRow);
                    }
                }
                else
                {
                    // No records were returned
                    DataColumn column = new DataColumn("RowsAffected");
                    // Non-query results become a one-row table with the single column
                    // RowsAffected.
                    dataTable.Columns.Add(column);
                    dataSet.Tables.Add(dataTable);
                    DataRow dataRow = dataTable.NewRow();
                    // ADO.NET reports -1 here for statements that do not modify rows.
                    dataRow[0] = reader.RecordsAffected;
                    dataTable.Rows.Add(dataRow);
                }
            } while (reader.NextResult());
            return dataSet;
        }

        #region 实用型的事务
        /// <summary>
        /// 如果DbContext中没有开启事务实用此事务
        /// </summary>
        /// <param name="act"></param>
        /// <returns></returns>
        public bool Save(Action act)
        {
            // When a transaction is already open, as in a Save nested inside another Save's
            // action, act just runs inside it and the outer Save commits or rolls back.
            if (!DbContext.IsBeginTransaction)
            {
                // Database.BeginTransaction opens the connection if needed and makes EF's
                // SaveChanges inside act use this transaction, so entity changes and raw SQL
                // commit together.
                using (DbContextTransaction transaction = DbContext.Database.BeginTransaction())
                {
                    try
                    {
                        // The flag and the transaction's command are set before act so that
                        // repository calls made inside act see the transaction already open.
                        DbContext.IsBeginTransaction = true;
                        // Raw SQL helpers reuse this command while the flag is set; binding it to
                        // UnderlyingTransaction lets ADO.NET run it on the connection that holds
                        // the open transaction.
                        DbContext.command = DbContext.Database.Connection.CreateCommand();
                        DbContext.command.Transaction = transaction.UnderlyingTransaction;
                        act();
                        // Commit comes only after act finishes; resetting the flag afterwards
                        // sends later raw SQL back to per-call connections.
                        transaction.Commit();
                        DbContext.IsBeginTransaction = false;
                    }
                    catch (Exception ex)
                    {
                        // Any exception from act or Commit rolls back everything done in act,
                        // including SaveChanges calls made there.
                        transaction.Rollback();
                        DbContext.IsBeginTransaction = false;
                        // The rethrown HtmlException carries only the original message.
                        throw new HtmlException(ex.Message);
                    }
                }
            }
            else
            {
                act();
            }
            // Failures throw, so this method only returns true.
            return true;
        }
        /// <summary>
        /// 获取事务
        /// </summary>
        private DbContextThing BeginTransaction()
        {
            // Opens the context's connection if closed, starts an ADO.NET transaction and hands it
            // to EF through UseTransaction, so SaveChanges joins it; the returned DbContextThing
            // commits on Dispose if neither Commit nor Rollback ran, then disposes the command and
            // transaction and closes the connection.
            DbContextThing transaction = new DbContextThing();
            transaction.connection = DbContext.Database.Connection;
            if (transaction.connection.State != ConnectionState.Open)
            {
                transaction.connection.Open();
            }
            transaction.dbtransaction = transaction.connection.BeginTransaction();
            DbContext.Database.UseTransaction(transaction.dbtransaction);
            transaction.command = transaction.connection.CreateCommand();
            // The command is bound to both the transaction and its connection, so statements run
            // through it join the transaction.
            transaction.command.Transaction = transaction.dbtransaction;
            transaction.command.Connection = transaction.connection;
            return transaction;
        }

        /// <summary>
        /// 显示使用事务commit后回滚突出。Entity的 一些数据该保存还是保存了
        /// 如果DbContext中没有开启事务实用此事务
        /// </summary>
        /// <param name="act"></param>
        /// <returns></returns>
        public bool Save(Action<DbCommand> act)
        {
            // Same flow as Save(Action), but act receives the transaction command directly; a
            // nested call gets the command already stored on the context.
            if (!DbContext.IsBeginTransaction)
            {
                using (DbContextThing transaction = BeginTransaction())
                {
                    try
                    {
                        DbContext.IsBeginTransaction = true;
                        DbContext.command = transaction.command;
                        act(transaction.command);
                        transaction.Commit();
                        // Detaching EF from the finished transaction keeps later SaveChanges calls
                        // from using a committed transaction; the using block then closes the
                        // connection.
                        DbContext.Database.UseTransaction(null);
                        DbContext.IsBeginTransaction = false;
                    }
                    catch (Exception ex)
                    {
                        transaction.Rollback();
                        // Detached on the failure path too, before the flag is cleared and the
                        // error rethrown.
                        DbContext.Database.UseTransaction(null);
                        DbContext.IsBeginTransaction = false;
                        throw new HtmlException(ex.Message);
                    }
                }
            }
            else
            {
                // Nested call: act gets the outer transaction's command, and nothing is committed
                // here.
                act(DbContext.command);
            }
            return true;
        }
        #endregion
    }


    /// <summary>
    /// EF6 reads its provider configuration for this context type from the type named in this
    /// attribute.
    /// </summary>
    [DbConfigurationType(typeof(SQLiteDbConfiguration))]
    public class BzDbContext : DbContext
    {
        /// <summary>
        /// With contextOwnsConnection true, disposing the context also disposes the connection; the
        /// flag starts false, so raw SQL uses per-call commands until a Save opens a transaction.
        /// </summary>
        public BzDbContext(DbConnection existingConnection, bool contextOwnsConnection) : base(existingConnection, contextOwnsConnection)
        {
            IsBeginTransaction = false;
        }
        /// <summary>
        /// 是否开启事务
        /// </summary>
        public bool IsBeginTransaction { get; set; }

        /// <summary>
        /// 事务DbCommand
        /// </summary>
        public DbCommand command { get; set; }
    }

    /// <summary>
    /// Raw SQL extensions that switch between the shared transaction command and a per-call command
    /// on the context's connection.
    /// </summary>
    public static class BzDbContextExtension
    {
        public static DataBaseType GetDbType(this BzDbContext db)
        {
            // Returns SQLite for every context.
            return DataBaseType.SQLite;
        }
        public static int ExecuteSql(this BzDbContext db, string sql, params DBCoreParameter[] parameters)
        {
            // The transactional path leaves the connection open, because the owning Save closes
            // it.
            if (db.IsBeginTransaction)
            {
                db.command.CommandText = sql;
                db.command.CommandType = System.Data.CommandType.Text;
                // The shared command keeps parameters from its previous statement, so they are
                // cleared before new ones are added.
                db.command.Parameters.Clear();
                if (parameters.Length > 0)
                {
                    db.command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                }
                return db.command.ExecuteNonQuery();
            }
            else
            {
                // Without a transaction the connection is opened if closed and closed in finally,
                // even if it was open on entry or the command throws.
                int affectedRows = 0;
                DbConnection connection = db.Database.Connection;
                if (connection.State != System.Data.ConnectionState.Open)
                {
                    connection.Open();
                }
                try
                {
                    using (DbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = sql;
                        command.CommandType = System.Data.CommandType.Text;
                        if (parameters.Length > 0)
                        {
                            command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                        }
                        affectedRows = command.ExecuteNonQuery();
                    }
                }
                finally
                {
                    connection.Close();
                }
                return affectedRows;
            }
        }
        /// <summary>
        /// Async form of ExecuteSql with the same transactional and per-call paths.
        /// </summary>
        public static async Task<int> ExecuteSqlAsync(this BzDbContext db, string sql, params DBCoreParameter[] parameters)
        {
            if (db.IsBeginTransaction)
            {
                db.command.CommandText = sql;
                db.command.CommandType = System.Data.CommandType.Text;
                db.command.Parameters.Clear();
                if (parameters.Length > 0)
                {
                    db.command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                }
                return await db.command.ExecuteNonQueryAsync();
            }
            else
            {
                // The query is awaited inside the using block, before the command is disposed and
                // the connection closed.
                int affectedRows;
                // The same open, run and close sequence as ExecuteSql, with the command executed
                // asynchronously.
                DbConnection connection = db.Database.Connection;
                if (connection.State != System.Data.ConnectionState.Open)
                {
                    connection.Open();
                }
                try
                {
                    using (DbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = sql;
                        command.CommandType = System.Data.CommandType.Text;
                        if (parameters.Length > 0)
                        {
                            command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                        }
                        affectedRows = await command.ExecuteNonQueryAsync();
                    }
                }
                finally
                {
                    connection.Close();
                }
                return affectedRows;
            }
        }
        public static object ExecuteScalar(this BzDbContext db, string sql, params DBCoreParameter[] parameters)
        {
            if (db.IsBeginTransaction)
            {
                db.command.CommandText = sql;
                db.command.CommandType = System.Data.CommandType.Text;
                db.command.Parameters.Clear();
                if (parameters.Length > 0)
                {
                    db.command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                }
                return db.command.ExecuteScalar();
            }
            else
            {
                // The initial 0 is replaced by ExecuteScalar's result, which is null when the
                // query returns no rows.
                object result = 0;
                DbConnection connection = db.Database.Connection;
                if (connection.State != System.Data.ConnectionState.Open)
                {
                    connection.Open();
                }
                try
                {
                    using (DbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = sql;
                        command.CommandType = System.Data.CommandType.Text;
                        if (parameters.Length > 0)
                        {
                            command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                        }
                        result = command.ExecuteScalar();
                    }
                }
                finally
                {
                    connection.Close();
                }
                return result;
            }
        }
        /// <summary>
        /// The provider factory is resolved from the connection through EF's dependency resolver to
        /// obtain a provider-specific DbDataAdapter, which fills the table from the command.
        /// </summary>
        public static DataTable GetDataTable(this BzDbContext db, string sql, params DBCoreParameter[] parameters)
        {
            DataTable dt = new DataTable();
            if (db.IsBeginTransaction)
            {
                // In a transaction the adapter uses the shared command, so the SELECT sees
                // uncommitted changes made earlier in the same Save.
                DbProviderFactory factory = DbConfiguration.DependencyResolver.GetService<IDbProviderFactoryResolver>().ResolveProviderFactory(db.command.Connection);
                db.command.CommandText = sql;
                db.command.CommandType = System.Data.CommandType.Text;
                db.command.Parameters.Clear();
                if (parameters.Length > 0)
                {
                    db.command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                }
                DbDataAdapter adapter = factory.CreateDataAdapter();
                adapter.SelectCommand = db.command;
                adapter.Fill(dt);
                adapter.Dispose();
                return dt;
            }
            else
            {
                DbConnection connection = db.Database.Connection;
                // The factory is resolved before the connection is opened; only the connection's
                // type is needed.
                DbProviderFactory factory = DbConfiguration.DependencyResolver.GetService<IDbProviderFactoryResolver>().ResolveProviderFactory(connection);
                if (connection.State != System.Data.ConnectionState.Open)
                {
                    connection.Open();
                }
                try
                {
                    using (DbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = sql;
                        command.CommandType = System.Data.CommandType.Text;
                        if (parameters.Length > 0)
                        {
                            command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                        }
                        DbDataAdapter adapter = factory.CreateDataAdapter();
                        adapter.SelectCommand = command;
                        // Fill reads only the first result set into the DataTable.
                        adapter.Fill(dt);
                        adapter.Dispose();
                    }
                }
                finally
                {
                    connection.Close();
                }
                return dt;
            }
        }
        /// <summary>
        /// Same two paths as GetDataTable, but Fill on a DataSet creates one table per result set.
        /// </summary>
        public static DataSet GetDataSet(this BzDbContext db, string sql, params DBCoreParameter[] parameters)
        {

            DataSet ds = new DataSet();
            if (db.IsBeginTransaction)
            {
                DbProviderFactory factory = DbConfiguration.DependencyResolver.GetService<IDbProviderFactoryResolver>().ResolveProviderFactory(db.command.Connection);
                db.command.CommandText = sql;
                db.command.CommandType = System.Data.CommandType.Text;
                db.command.Parameters.Clear();
                if (parameters.Length > 0)
                {
                    db.command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                }
                DbDataAdapter adapter = factory.CreateDataAdapter();
                adapter.SelectCommand = db.command;
                // For the paging SQL this yields Tables[0] with the page rows and Tables[1] with
                // the totals.
                adapter.Fill(ds);
                adapter.Dispose();
                return ds;
            }
            else
            {
                DbConnection connection = db.Database.Connection;
                DbProviderFactory factory = DbConfiguration.DependencyResolver.GetService<IDbProviderFactoryResolver>().ResolveProviderFactory(connection);
                if (connection.State != System.Data.ConnectionState.Open)
                {
                    connection.Open();
                }
                try
                {
                    using (DbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = sql;
                        command.CommandType = System.Data.CommandType.Text;
                        if (parameters.Length > 0)
                        {
                            command.Parameters.AddRange(ChangeParameter(db, parameters).ToArray());
                        }
                        DbDataAdapter adapter = factory.CreateDataAdapter();
                        adapter.SelectCommand = command;
                        adapter.Fill(ds);
                        adapter.Dispose();

                    }
                }
                finally
                {
                    connection.Close();
                }
                return ds;
            }
        }


        /// <summary>
        /// Every context gets the same conversion through BzDBCore.GetSqliteParameter.
        /// </summary>
        public static List<DbParameter> ChangeParameter(this BzDbContext db, params DBCoreParameter[] parameters)
        {
            return BzDBCore.GetSqliteParameter(parameters);
        }


        /// <summary>
        /// 分离所有跟踪器所实体对象，避免跟踪过多的对象而引起内存溢出
        /// </summary>
        /// <param name="dbContext">数据库上下文</param>
        public static void DetachAll(this BzDbContext dbContext)
        {
            // Entries() is read again on each pass and only its first entry is detached, so the
            // loop never changes the tracker while enumerating it; it ends when nothing is
            // tracked. Added entries are discarded, not saved.
            while (true)
            {
                System.Data.Entity.Infrastructure.DbEntityEntry entry = dbContext.ChangeTracker.Entries().FirstOrDefault();
                if (entry == null)
                    break;
                entry.State = System.Data.Entity.EntityState.Detached;
            }
        }


        /// <summary>
        /// 获取当前数据库名
        /// </summary>
        /// <returns></returns>
        public static string GetDataBaseName(this BzDbContext db)
        {
            // Case-insensitive match of "database=" with optional spaces around "=", capturing
            // letters, digits and underscores: "Database = shop_01;" yields "shop_01".
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(@"database(\s+)?=(\s+)?(?<DataBaseName>([a-zA-Z0-9_]+))", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            System.Text.RegularExpressions.Match match = r.Match(db.Database.Connection.ConnectionString);
            if (match.Success)
            {
                return match.Groups["DataBaseName"].Value;
            }
            // A connection string without a database key, such as a SQLite "Data Source=" string,
            // gives an empty name.
            return string.Empty;
        }
    }
}
