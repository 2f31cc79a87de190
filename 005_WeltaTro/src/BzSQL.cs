/*
 * Runs SQL Server commands through System.Data.SqlClient and returns affected-row counts, single
 * scalar values, or filled DataTable and DataSet objects. Most executing methods create, open and
 * dispose their own SqlConnection, built either from the static connectionString (read through
 * GetconnectionString) or from a connection string argument. The overloads that take a
 * SqlConnection only open it when it is Closed and leave it open for the caller. Three builders
 * copy the non-null SqlParameter entries onto a command and turn C# null input values into DBNull;
 * nearly every parameterized method goes through one of them. The static connectionString must be
 * assigned before any overload without a connection argument is called.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;


namespace WeltaTro
{
    /// <summary>
    /// 公共数据库操作类
    /// </summary>
    public static class BzSQL
    {
        /// <summary>
        /// Shared by every overload that has no connection argument, through GetconnectionString
        /// and GetSqlConnection; it stays null until assigned, and opening a SqlConnection built
        /// from null fails.
        /// </summary>
        public static string connectionString;

        public static string connectionString2;

        public static string connectionString3;

        /// <summary>
        /// Builds a stored-procedure command bound to the connection but does not open it, so the
        /// caller opens the connection before executing. A null array gives a command with no
        /// parameters, and null entries are skipped. The same SqlParameter instances are added, not
        /// copies, so one parameter object cannot be passed to a second command while the first
        /// still holds it (SqlParameterCollection rejects it).
        /// </summary>
        public static SqlCommand BuildQueryCommand(SqlConnection connection, string storedProcName, SqlParameter[] parameters)
        {
            SqlCommand command = new SqlCommand(storedProcName, connection)
            {
                CommandType = CommandType.StoredProcedure
            };
            if (parameters != null)
            {
                foreach (SqlParameter sp in parameters)
                {
                    if (!(sp == null))
                    {
                        // A C# null Value on an input parameter is treated by SqlClient as not
                        // supplied, so a procedure would report the parameter as missing; DBNull
                        // sends SQL NULL instead. Output and ReturnValue parameters are left as
                        // they are because the server fills them. The caller's SqlParameter object
                        // is changed in place.
                        if ((sp.Direction == ParameterDirection.InputOutput || sp.Direction == ParameterDirection.Input) && sp.Value == null)
                        {
                            sp.Value = DBNull.Value;
                        }
                        command.Parameters.Add(sp);
                    }
                }
            }
            return command;
        }

        public static SqlCommand BuildstrSQLCommand(SqlConnection connection, string strSQL, SqlParameter[] parameters)
        {
            SqlCommand command = new SqlCommand(strSQL, connection)
            {
                CommandType = CommandType.Text
            };
            if (parameters != null)
            {
                foreach (SqlParameter sp in parameters)
                {
                    if (!(sp == null))
                    {
                        if ((sp.Direction == ParameterDirection.InputOutput || sp.Direction == ParameterDirection.Input) && sp.Value == null)
                        {
                            sp.Value = DBNull.Value;
                        }
                        command.Parameters.Add(sp);
                    }
                }
            }
            return command;
        }

        /// <summary>
        /// Fills an existing command: only CommandText is set, so the caller must already have set
        /// CommandType to StoredProcedure and assigns the connection later, as the
        /// RunProcedure(SqlCommand, ...) overloads do. Parameters already on the command are kept
        /// and the new ones are appended after them.
        /// </summary>
        public static void BuildQueryCommand(ref SqlCommand comm, string storedProcName, SqlParameter[] parameters)
        {
            comm.CommandText = storedProcName;
            if (parameters != null)
            {
                foreach (SqlParameter sp in parameters)
                {
                    if (!(sp == null))
                    {
                        if ((sp.Direction == ParameterDirection.InputOutput || sp.Direction == ParameterDirection.Input) && sp.Value == null)
                        {
                            sp.Value = DBNull.Value;
                        }
                        comm.Parameters.Add(sp);
                    }
                }
            }
        }

        /// <summary>
        /// Returns ExecuteNonQuery's count: the rows touched by INSERT, UPDATE or DELETE, or -1 for
        /// statements that affect no rows. Example: an UPDATE whose WHERE matches two rows returns
        /// 2.
        /// </summary>
        public static int ExecuteSql(string SQLString)
        {
            int result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                SqlCommand cmd = new SqlCommand(SQLString, connection);
                try
                {
                    connection.Open();
                    result = cmd.ExecuteNonQuery();
                }
                catch (SqlException ex)
                {
                    // Only SqlException is caught here; other exceptions pass through unchanged,
                    // and the using block closes the connection in every case.
                    connection.Close();
                    throw ex;
                }
                finally
                {
                    // Disposes the command whether execution succeeded or threw.
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Parameterized form of the text overload, so values reach the server as parameters
        /// through BuildstrSQLCommand rather than being placed in the SQL text.
        /// </summary>
        public static int ExecuteSql(string SQLString, SqlParameter[] parameters)
        {
            int result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                SqlCommand cmd = BzSQL.BuildstrSQLCommand(connection, SQLString, parameters);
                try
                {
                    connection.Open();
                    result = cmd.ExecuteNonQuery();
                }
                catch (SqlException ex)
                {
                    connection.Close();
                    throw ex;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Same as the parameterized overload but against the given connection string instead of
        /// the static one.
        /// </summary>
        public static int ExecuteSql(string SQLString, SqlParameter[] parameters, string Strconnection)
        {
            int result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                SqlCommand cmd = BzSQL.BuildstrSQLCommand(connection, SQLString, parameters);
                try
                {
                    connection.Open();
                    result = cmd.ExecuteNonQuery();
                }
                catch (SqlException ex)
                {
                    connection.Close();
                    throw ex;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Works on a connection the caller owns: it is opened only when Closed and is never closed
        /// here, so several calls can share one open connection and the caller must close it
        /// afterwards. No transaction is assigned to the command, so this cannot run on a
        /// connection that has an open SqlTransaction.
        /// </summary>
        public static int ExecuteSql(string SQLString, SqlConnection _connection)
        {
            SqlCommand cmd = new SqlCommand(SQLString, _connection);
            int result;
            try
            {
                if (_connection.State == ConnectionState.Closed)
                {
                    _connection.Open();
                }
                result = cmd.ExecuteNonQuery();
            }
            catch (SqlException ex)
            {
                throw ex;
            }
            finally
            {
                if (cmd != null)
                {
                    cmd.Dispose();
                }
            }
            return result;
        }

        /// <summary>
        /// With two string arguments, overload resolution picks this method, so the second string
        /// is a connection string, not a parameter value.
        /// </summary>
        public static int ExecuteSql(string SQLString, string Strconnection)
        {
            int result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                SqlCommand cmd = new SqlCommand(SQLString, connection);
                try
                {
                    connection.Open();
                    result = cmd.ExecuteNonQuery();
                }
                catch (SqlException ex)
                {
                    connection.Close();
                    throw ex;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// ExecuteScalar returns the first column of the first row; it returns null when no row
        /// comes back and DBNull when that value is SQL NULL, and both become null here so callers
        /// test null only. Example: SELECT COUNT(*) on an empty table still returns a row, so the
        /// result is a boxed 0, not null.
        /// </summary>
        public static object GetSingle(string SQLString)
        {
            object result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                SqlCommand cmd = new SqlCommand(SQLString, connection);
                try
                {
                    connection.Open();
                    object value = cmd.ExecuteScalar();
                    if (object.Equals(value, null) || object.Equals(value, DBNull.Value))
                    {
                        result = null;
                    }
                    else
                    {
                        result = value;
                    }
                }
                catch (SqlException exp)
                {
                    connection.Close();
                    throw exp;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Parameterized text form of GetSingle, with the same null mapping for missing rows and
        /// SQL NULL.
        /// </summary>
        public static object GetSingleBystrSQL(string strSQL, SqlParameter[] parameters)
        {
            object result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                SqlCommand cmd = BzSQL.BuildstrSQLCommand(connection, strSQL, parameters);
                try
                {
                    connection.Open();
                    object value = cmd.ExecuteScalar();
                    if (object.Equals(value, null) || object.Equals(value, DBNull.Value))
                    {
                        result = null;
                    }
                    else
                    {
                        result = value;
                    }
                }
                catch (SqlException exp)
                {
                    connection.Close();
                    throw exp;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Stored-procedure form of GetSingle, using the static connection string; the first column
        /// of the procedure's first result row is returned.
        /// </summary>
        public static object GetSingleByProcedure(string storedProcName, SqlParameter[] parameters)
        {
            object result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                SqlCommand cmd = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                try
                {
                    connection.Open();
                    object value = cmd.ExecuteScalar();
                    if (object.Equals(value, null) || object.Equals(value, DBNull.Value))
                    {
                        result = null;
                    }
                    else
                    {
                        result = value;
                    }
                }
                catch (SqlException exp)
                {
                    connection.Close();
                    throw exp;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// The connection is opened explicitly, so Fill leaves it open and the using block closes
        /// it. Fill(DataTable) loads only the first result set of the batch.
        /// </summary>
        public static DataTable GetDataTable(string SQLString)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                DataTable dt = new DataTable();
                try
                {
                    connection.Open();
                    SqlDataAdapter adapter = new SqlDataAdapter(SQLString, connection);
                    adapter.Fill(dt);
                }
                catch (SqlException ex)
                {
                    // Callers get a plain Exception that carries only the message text, so they
                    // cannot catch SqlException or read its error number from these DataTable and
                    // DataSet text-query methods.
                    throw new Exception(ex.Message);
                }
                result = dt;
            }
            return result;
        }

        public static DataSet GetDataSet(string SQLString)
        {
            DataSet result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                DataSet ds = new DataSet();
                try
                {
                    connection.Open();
                    SqlDataAdapter adapter = new SqlDataAdapter(SQLString, connection);
                    // Tables are named from "ds": a batch with two SELECTs gives tables "ds" and
                    // "ds1" in the DataSet.
                    adapter.Fill(ds, "ds");
                }
                catch (SqlException ex)
                {
                    throw new Exception(ex.Message);
                }
                result = ds;
            }
            return result;
        }

        /// <summary>
        /// The connectionString parameter hides the static field of the same name, so inside this
        /// method the argument is used, not BzSQL.connectionString.
        /// </summary>
        public static DataSet GetDataSet(string SQLString, string connectionString)
        {
            DataSet result;
            using (SqlConnection connection = new SqlConnection(connectionString))
            {
                DataSet ds = new DataSet();
                try
                {
                    connection.Open();
                    SqlDataAdapter adapter = new SqlDataAdapter(SQLString, connection);
                    adapter.Fill(ds, "ds");
                }
                catch (SqlException ex)
                {
                    throw new Exception(ex.Message);
                }
                result = ds;
            }
            return result;
        }

        /// <summary>
        /// Has no catch, so a SqlException reaches the caller unwrapped, unlike
        /// GetDataTable(string); the using block still disposes the connection if Fill throws.
        /// </summary>
        public static DataTable GetDataTableByProcedure(string storedProcName, SqlParameter[] parameters)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                DataTable dt = new DataTable();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildQueryCommand(connection, storedProcName, parameters)
                };
                // Only the procedure's first result set is loaded into the table; further SELECTs
                // in the procedure are not kept.
                sda.Fill(dt);
                connection.Close();
                result = dt;
            }
            return result;
        }

        /// <summary>
        /// Here too the connectionString parameter hides the static field, so the argument decides
        /// which database is used.
        /// </summary>
        public static DataTable GetDataTableByProcedure(string storedProcName, SqlParameter[] parameters, string connectionString)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(connectionString))
            {
                DataTable dt = new DataTable();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildQueryCommand(connection, storedProcName, parameters)
                };
                sda.Fill(dt);
                connection.Close();
                result = dt;
            }
            return result;
        }

        /// <summary>
        /// Parameterized text query into a DataTable using the static connection string; exceptions
        /// propagate unwrapped.
        /// </summary>
        public static DataTable GetDataTableBystrSQL(string strSQL, SqlParameter[] parameters)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                DataTable dt = new DataTable();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildstrSQLCommand(connection, strSQL, parameters)
                };
                sda.Fill(dt);
                connection.Close();
                result = dt;
            }
            return result;
        }

        /// <summary>
        /// Same as the previous method against the given connection string.
        /// </summary>
        public static DataTable GetDataTableBystrSQL(string strSQL, SqlParameter[] parameters, string Strconnection)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                DataTable dt = new DataTable();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildstrSQLCommand(connection, strSQL, parameters)
                };
                sda.Fill(dt);
                connection.Close();
                result = dt;
            }
            return result;
        }

        /// <summary>
        /// Runs a stored procedure and returns ExecuteNonQuery's count, which sums the rows
        /// affected inside the procedure, or -1 when the procedure sets NOCOUNT ON. Output and
        /// return-value parameters are written back to the caller's SqlParameter objects, because
        /// the builder adds those same instances. The finally block disposes the connection on
        /// failure, and exceptions reach the caller unchanged.
        /// </summary>
        public static int RunProcedure(string storedProcName, SqlParameter[] parameters)
        {
            int ret;
            SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString());
            try
            {
                connection.Open();
                SqlCommand command = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                ret = command.ExecuteNonQuery();
                connection.Close();
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
            return ret;
        }

        public static SqlParameter[] GetParameter(Hashtable args)
        {
            SqlParameter[] result;
            if (args == null || args.Count == 0)
            {
                result = new SqlParameter[0];
            }
            else
            {
                SqlParameter[] parameters = new SqlParameter[args.Count];
                int i = 0;
                foreach (DictionaryEntry entry in args)
                {
                    object value = entry.Value;
                    // Any non-null value whose ToString() is empty is replaced by the empty
                    // string. DBNull.Value.ToString() is empty, so DBNull in the table is sent as
                    // '' and not as NULL, while a C# null is kept as NULL.
                    if (value != null && string.IsNullOrEmpty(value.ToString()))
                    {
                        value = "";
                    }
                    // value is typed object, so the (string, object) constructor is chosen and the
                    // type is inferred from the value. A boxed 0 stays the value 0 and is not read
                    // as a SqlDbType. Example: key "Id" with value 5 gives @Id = 5.
                    parameters[i] = new SqlParameter("@" + entry.Key.ToString(), value);
                    i++;
                }
                result = parameters;
            }
            return result;
        }

        /// <summary>
        /// Builds an input parameter with an explicit type and size; for variable-length types the
        /// size limits the length sent. A null value is left as is here and turned into DBNull only
        /// when a builder adds it to a command.
        /// </summary>
        public static SqlParameter GetParameter(string name, object value, SqlDbType type, int size)
        {
            return new SqlParameter(name, type, size)
            {
                Value = value
            };
        }

        /// <summary>
        /// Same as the sized overload but lets SqlClient derive the size from the value.
        /// </summary>
        public static SqlParameter GetParameter(string name, object value, SqlDbType type)
        {
            return new SqlParameter(name, type)
            {
                Value = value
            };
        }

        /// <summary>
        /// Returns a new, unopened connection on the static string; the caller opens and disposes
        /// it, for example when passing it to ExecuteSql or RunProcedure overloads that take a
        /// SqlConnection.
        /// </summary>
        public static SqlConnection GetSqlConnection()
        {
            return new SqlConnection(BzSQL.GetconnectionString());
        }

        /// <summary>
        /// Returns the static field as it is, with no check, so a null here surfaces only when a
        /// connection built from it is opened.
        /// </summary>
        public static string GetconnectionString()
        {
            return BzSQL.connectionString;
        }

        /// <summary>
        /// Same as RunProcedure(string, SqlParameter[]) against the given connection string.
        /// </summary>
        public static int RunProcedure(string storedProcName, SqlParameter[] parameters, string Strconnection)
        {
            int ret;
            SqlConnection connection = new SqlConnection(Strconnection);
            try
            {
                connection.Open();
                SqlCommand command = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                ret = command.ExecuteNonQuery();
                connection.Close();
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
            return ret;
        }

        /// <summary>
        /// Replaces the command's connection with a new one that is disposed before returning, so
        /// the command keeps a closed connection afterwards. The command itself is not disposed and
        /// its CommandType must already be set, for instance before calling the ref
        /// BuildQueryCommand.
        /// </summary>
        public static int RunProcedure(SqlCommand comm, string Strconnection)
        {
            int ret;
            SqlConnection connection = new SqlConnection(Strconnection);
            try
            {
                comm.Connection = connection;
                connection.Open();
                ret = comm.ExecuteNonQuery();
                connection.Close();
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
            return ret;
        }

        /// <summary>
        /// Uses the caller's connection, opening it only when Closed and never closing it. There is
        /// no try block, so any exception leaves the connection's state as it was.
        /// </summary>
        public static int RunProcedure(SqlCommand comm, SqlConnection connection)
        {
            comm.Connection = connection;
            if (connection.State == ConnectionState.Closed)
            {
                connection.Open();
            }
            return comm.ExecuteNonQuery();
        }

        /// <summary>
        /// Parameters are built fresh from the Hashtable on each call, so they are never held by an
        /// earlier command's collection.
        /// </summary>
        public static int RunProcedure(string storedProcName, Hashtable args, string Strconnection)
        {
            SqlParameter[] parameters = GetParameter(args);
            int ret;
            SqlConnection connection = new SqlConnection(Strconnection);
            try
            {
                connection.Open();
                SqlCommand command = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                ret = command.ExecuteNonQuery();
                connection.Close();
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
            return ret;
        }

        /// <summary>
        /// Hashtable form using the static connection string; it keeps the same naming and
        /// empty-value rules as GetParameter(Hashtable).
        /// </summary>
        public static int RunProcedure(string storedProcName, Hashtable args)
        {
            SqlParameter[] parameters = GetParameter(args);
            int ret;
            SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString());
            try
            {
                connection.Open();
                SqlCommand command = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                ret = command.ExecuteNonQuery();
                connection.Close();
            }
            finally
            {
                if (connection != null) connection.Dispose();
            }
            return ret;
        }

        /// <summary>
        /// Loads the procedure's first result set into a DataTable from the given connection
        /// string; exceptions are not wrapped.
        /// </summary>
        public static DataTable GetDateTableByProcedure(string storedProcName, SqlParameter[] parameters, string Strconnection)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                DataTable dt = new DataTable();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildQueryCommand(connection, storedProcName, parameters)
                };
                sda.Fill(dt);
                connection.Close();
                result = dt;
            }
            return result;
        }

        /// <summary>
        /// Stored-procedure scalar against the given connection string; a missing row or SQL NULL
        /// gives null.
        /// </summary>
        public static object GetSingleByProcedure(string storedProcName, SqlParameter[] parameters, string Strconnection)
        {
            object result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                SqlCommand cmd = BzSQL.BuildQueryCommand(connection, storedProcName, parameters);
                try
                {
                    connection.Open();
                    object value = cmd.ExecuteScalar();
                    if (object.Equals(value, null) || object.Equals(value, DBNull.Value))
                    {
                        result = null;
                    }
                    else
                    {
                        result = value;
                    }
                }
                catch (SqlException exp)
                {
                    connection.Close();
                    throw exp;
                }
                finally
                {
                    if (cmd != null)
                    {
                        cmd.Dispose();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Fill without a table name names the tables "Table", "Table1" and so on, one for each
        /// result set the procedure returns.
        /// </summary>
        public static DataSet GetDataSetByProcedure(string storedProcName, SqlParameter[] parameters, string Strconnection)
        {
            DataSet result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                DataSet ds = new DataSet();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildQueryCommand(connection, storedProcName, parameters)
                };
                sda.Fill(ds);
                connection.Close();
                result = ds;
            }
            return result;
        }

        /// <summary>
        /// Same as the previous method using the static connection string.
        /// </summary>
        public static DataSet GetDataSetByProcedure(string storedProcName, SqlParameter[] parameters)
        {
            DataSet result;
            using (SqlConnection connection = new SqlConnection(BzSQL.GetconnectionString()))
            {
                DataSet ds = new DataSet();
                connection.Open();
                SqlDataAdapter sda = new SqlDataAdapter
                {
                    SelectCommand = BzSQL.BuildQueryCommand(connection, storedProcName, parameters)
                };
                sda.Fill(ds);
                connection.Close();
                result = ds;
            }
            return result;
        }

        /// <summary>
        /// Copies every row of dt into TableName inside one transaction. BatchSize 2000 sends rows
        /// in chunks, but all chunks commit or roll back together: 5000 rows go as 2000, 2000 and
        /// 1000, and a failure in the third chunk undoes the first two. BulkCopyTimeout is in
        /// seconds, and 0 means no limit. With SqlBulkCopyOptions.Default, destination triggers do
        /// not fire, check constraints are not checked, and identity values are generated by the
        /// destination.
        /// </summary>
        public static void InsertBySqlBulkCopy(DataTable dt, string TableName, string Strconnection, int BulkCopyTimeout = 60)
        {
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                connection.Open();
                using (SqlTransaction tx = connection.BeginTransaction())
                {
                    using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection, SqlBulkCopyOptions.Default, tx))
                    {
                        bulkCopy.BatchSize = 2000;
                        bulkCopy.BulkCopyTimeout = BulkCopyTimeout;
                        bulkCopy.DestinationTableName = TableName;
                        try
                        {
                            // Maps each source column to the destination column of the same name,
                            // so column order does not matter but every dt column name must exist
                            // in the destination table; destination columns absent from dt get
                            // their default or NULL.
                            foreach (DataColumn dataColumn in dt.Columns)
                            {
                                bulkCopy.ColumnMappings.Add(dataColumn.ColumnName, dataColumn.ColumnName);
                            }
                            bulkCopy.WriteToServer(dt);
                            tx.Commit();
                        }
                        catch (Exception ex)
                        {
                            // Undoes every batch already written, then rethrows so the caller sees
                            // the failure.
                            tx.Rollback();
                            throw ex;
                        }
                        finally
                        {
                            // Closes the connection before the transaction and the bulk copy are
                            // disposed by their using blocks.
                            connection.Close();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// DataTable text query against the given connection string; as in GetDataTable(string), a
        /// SqlException reaches the caller only as a plain Exception with its message.
        /// </summary>
        public static DataTable GetDataTable(string SQLString, string Strconnection)
        {
            DataTable result;
            using (SqlConnection connection = new SqlConnection(Strconnection))
            {
                DataTable dt = new DataTable();
                try
                {
                    connection.Open();
                    SqlDataAdapter adapter = new SqlDataAdapter(SQLString, connection);
                    adapter.Fill(dt);
                }
                catch (SqlException ex)
                {
                    throw new Exception(ex.Message);
                }
                result = dt;
            }
            return result;
        }
    }
}
