// Stand-in for Microsoft Enterprise Library's Data Access block (Microsoft.Practices.EnterpriseLibrary.Data),
// which no registry serves: only the members 004 calls. A Database makes ADO.NET commands of its
// provider and runs them on a connection that its subclass opens.
using System;
using System.Data;
using System.Data.Common;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public abstract class Database
    {
        protected Database(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public string ConnectionString { get; private set; }

        /// <summary>
        /// A new command of the database's provider.
        /// </summary>
        protected abstract DbCommand CreateCommand();

        /// <summary>
        /// Opens a connection and returns the command, on that connection, that does the given command's work.
        /// </summary>
        protected abstract DbCommand OpenCommand(DbCommand command);

        public DbCommand GetStoredProcCommand(string storedProcedureName)
        {
            DbCommand command = CreateCommand();
            command.CommandType = CommandType.StoredProcedure;
            command.CommandText = storedProcedureName;
            return command;
        }

        public DbCommand GetSqlStringCommand(string query)
        {
            DbCommand command = CreateCommand();
            command.CommandType = CommandType.Text;
            command.CommandText = query;
            return command;
        }

        public void AddInParameter(DbCommand command, string name, DbType dbType, object value)
        {
            DbParameter parameter = command.CreateParameter();
            parameter.ParameterName = name;
            parameter.DbType = dbType;
            parameter.Value = value ?? DBNull.Value;
            command.Parameters.Add(parameter);
        }

        /// <summary>
        /// The reader closes the connection when it is closed.
        /// </summary>
        public virtual IDataReader ExecuteReader(DbCommand command)
        {
            return OpenCommand(command).ExecuteReader(CommandBehavior.CloseConnection);
        }

        public DataSet ExecuteDataSet(DbCommand command)
        {
            DataSet dataSet = new DataSet();
            using (IDataReader reader = ExecuteReader(command))
            {
                dataSet.Load(reader, LoadOption.OverwriteChanges, "Table");
            }
            return dataSet;
        }

        public virtual object ExecuteScalar(DbCommand command)
        {
            DbCommand run = OpenCommand(command);
            using (run.Connection)
            using (run)
            {
                return run.ExecuteScalar();
            }
        }

        public virtual int ExecuteNonQuery(DbCommand command)
        {
            DbCommand run = OpenCommand(command);
            using (run.Connection)
            using (run)
            {
                return run.ExecuteNonQuery();
            }
        }
    }
}
