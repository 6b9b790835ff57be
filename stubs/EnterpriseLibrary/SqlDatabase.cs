// Stand-in for Enterprise Library's SQL Server database (Microsoft.Practices.EnterpriseLibrary.Data.Sql.SqlDatabase),
// which no registry serves: its commands are SqlClient commands and run on a SqlClient connection.
using System.Data.Common;
using System.Data.SqlClient;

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
            SqlConnection connection = new SqlConnection(ConnectionString);
            connection.Open();
            command.Connection = connection;
            return command;
        }
    }
}
