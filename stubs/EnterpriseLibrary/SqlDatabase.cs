// Stand-in for Enterprise Library's SQL Server database (Microsoft.Practices.EnterpriseLibrary.Data.Sql.SqlDatabase),
// which no registry serves. Its commands are SqlClient commands; SQL Server can't be had here, so they run on the
// in-process replacement of SqlServerReplacement.cs.
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using SqlServerReplacement;

namespace Microsoft.Practices.EnterpriseLibrary.Data.Sql
{
    public class SqlDatabase : Database
    {
        public SqlDatabase(string connectionString)
            : base(connectionString)
        {
        }

        protected override DbCommand CreateCommand()
        {
            return new SqlCommand();
        }

        protected override DbCommand OpenCommand(DbCommand command)
        {
            return ProcedureDatabase.Command(ConnectionString, command);
        }

        /// <summary>
        /// A whole-number result comes back as SQL Server's int.
        /// </summary>
        public override object ExecuteScalar(DbCommand command)
        {
            object value = base.ExecuteScalar(command);
            return value is long ? (object)Convert.ToInt32(value) : value;
        }

        /// <summary>
        /// A procedure with an output parameter hands its value back there.
        /// </summary>
        public override int ExecuteNonQuery(DbCommand command)
        {
            foreach (DbParameter parameter in command.Parameters)
            {
                if (parameter.Direction == ParameterDirection.Output)
                {
                    parameter.Value = ExecuteScalar(command) ?? DBNull.Value;
                    return -1;
                }
            }
            return base.ExecuteNonQuery(command);
        }
    }
}
