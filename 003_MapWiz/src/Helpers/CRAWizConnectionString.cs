/*
 * Builds a SQL Server connection string from server, credentials and two year values, always
 * targeting the master catalog and tagging the session with the current Windows user name and
 * years.
 */
using System;

namespace MapWiz.Helpers
{
    internal class CRAWizConnectionString
    {
        private string _sqlServer;
        private string _sqlUser;
        private string _sqlPassword;
        private string _activityYear;
        private string _censusYear;

        /// <summary>
        /// Placeholders 3 to 5 are concatenated with no separator into Workstation ID, e.g. census
        /// "2010" and activity "2023" append "20102023" to the user name.
        /// </summary>
        private const string BaseConnectionString = "Data Source={0};User ID={1};Password={2};Initial Catalog=master;Workstation ID={3}{4}{5}";

        public CRAWizConnectionString(string sqlServer, string sqlUser, string sqlPassword, string censusYear, string activityYear)
        {
            _sqlServer = sqlServer;
            _sqlUser = sqlUser;
            _sqlPassword = sqlPassword;
            _activityYear = activityYear;
            _censusYear = censusYear;
        }


        public override string ToString()
        {
            // Arguments follow the placeholder order, so census year precedes activity year.
            return string.Format(BaseConnectionString, _sqlServer, _sqlUser, _sqlPassword, System.Environment.UserName, _censusYear, _activityYear);
        }
    }
}
