// Stand-in for the host's SQL Server (its stored procedures in the database Procedures and the table
// ObjectStore..map_CustCordPoints), which can't be had here: a small in-process replacement over SQLite
// (Mono.Data.Sqlite), in the file that the connection string's Data Source names. The map's own rows
// (saved maps with their layer, theme and layout settings, default map, user settings, custom coordinate
// files and points) live in tables made here, and each procedure does its work on them. The procedures
// that hand out the host's data read a table of that data, which a try or a test makes and fills: they
// return its rows whose columns named like their parameters hold those values (SQL text parameters such
// as @filter aren't run).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using Mono.Data.Sqlite;

namespace SqlServerReplacement
{
    public static class ProcedureDatabase
    {
        private const string Schema = @"CREATE TABLE IF NOT EXISTS map_SavedMaps (Id INTEGER PRIMARY KEY AUTOINCREMENT, ParentId INT, MapName TEXT COLLATE NOCASE, MapInfo TEXT, MapID TEXT, UserId INT, Type TEXT, IsTmpMap INT DEFAULT 0);
CREATE TABLE IF NOT EXISTS map_SavedMapSettings (SavedMapID INT, Kind TEXT, ""Key"" TEXT, Name TEXT, Value TEXT, PRIMARY KEY (SavedMapID, Kind, ""Key"", Name));
CREATE TRIGGER IF NOT EXISTS map_SavedMaps_delete AFTER DELETE ON map_SavedMaps BEGIN DELETE FROM map_SavedMapSettings WHERE SavedMapID = old.Id; END;
CREATE TABLE IF NOT EXISTS map_DefaultMap (UserID INT PRIMARY KEY, ItemValue TEXT);
CREATE TABLE IF NOT EXISTS map_UserSettings (Userid INT, ""Key"" TEXT, Name TEXT, Value TEXT, PRIMARY KEY (Userid, ""Key"", Name));
CREATE TABLE IF NOT EXISTS map_CustCordFiles (CustCordId TEXT PRIMARY KEY, Name TEXT, Style TEXT, CurrentLARDB TEXT);
CREATE TABLE IF NOT EXISTS map_CustCordPoints (CUSTCORDID TEXT, NAME TEXT, LAT FLOAT, LON FLOAT, STATE TEXT, MSA TEXT, COUNTY TEXT, CENSUSTRAC TEXT, TRCT_INCM_CATG TEXT);";

        private const string SettingsOfMap = @"SELECT Kind, ""Key"", Name, Value FROM map_SavedMapSettings WHERE SavedMapID = ";

        /// <summary>
        /// The procedures that do more than hand out the rows of a table, by name (without "wiz_map_").
        /// </summary>
        private static readonly Dictionary<string, string> Procedures = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "SavedMapList_get", "SELECT Id, ParentId, MapName, UserId, Type FROM map_SavedMaps WHERE ParentId = @parentID AND UserId = @userID AND IsTmpMap = 0 ORDER BY Type, MapName" },
            { "SavedMap_get_id", "SELECT Id FROM map_SavedMaps WHERE ParentId = @parentID AND MapName = @mapName AND Type = @type" },
            { "SavedMap_get", "SELECT MapInfo FROM map_SavedMaps WHERE Id = @ID" },
            { "SavedMap_insert", "INSERT INTO map_SavedMaps (ParentId, MapName, MapInfo, MapID, UserId, Type) VALUES (@parentID, @mapName, @mapInfo, @mapID, @userID, @type); SELECT last_insert_rowid()" },
            { "SavedMap_delete", "WITH RECURSIVE item(Id) AS (SELECT @ID UNION SELECT m.Id FROM map_SavedMaps m JOIN item ON m.ParentId = item.Id) DELETE FROM map_SavedMaps WHERE Id IN item" },
            { "DeleteMapByMapName", "DELETE FROM map_SavedMaps WHERE MapName = @SavedMapName AND Type <> '0'" },
            { "renameSavedMap", "UPDATE map_SavedMaps SET MapName = @mapName WHERE Id = @mapID" },
            { "MoveItem", "UPDATE map_SavedMaps SET ParentId = @parentID WHERE Id = @mapID" },
            { "SetMapAsTempMap", "UPDATE map_SavedMaps SET IsTmpMap = @IsTmpMap WHERE Id = @SavedMapID" },
            { "IsDuplicate", "SELECT Id FROM map_SavedMaps WHERE ParentId = @parentID AND MapName = @mapName AND Type = @type" },
            { "IsMapChanged", "SELECT CASE WHEN (SELECT MapInfo FROM map_SavedMaps WHERE Id = @tempSavedMapID) IS (SELECT MapInfo FROM map_SavedMaps WHERE Id = @lastSavedMapID)"
                + " AND NOT EXISTS (" + SettingsOfMap + "@tempSavedMapID EXCEPT " + SettingsOfMap + "@lastSavedMapID)"
                + " AND NOT EXISTS (" + SettingsOfMap + "@lastSavedMapID EXCEPT " + SettingsOfMap + "@tempSavedMapID) THEN 'False' ELSE 'True' END" },
            { "MapsLayers_insert", "INSERT OR REPLACE INTO map_SavedMapSettings VALUES (@savedMapID, 'Layers', @key, @name, @value)" },
            { "MapsLayers_get", @"SELECT Name, Value FROM map_SavedMapSettings WHERE SavedMapID = @savedMapID AND Kind = 'Layers' AND ""Key"" = @key AND (@name = '' OR Name = @name)" },
            { "MapsThemes_insert", "INSERT OR REPLACE INTO map_SavedMapSettings VALUES (@savedMapID, 'Themes', @key, @name, @value)" },
            { "MapsThemes_get", @"SELECT Name, Value FROM map_SavedMapSettings WHERE SavedMapID = @savedMapID AND Kind = 'Themes' AND ""Key"" = @key AND (@name = '' OR Name = @name)" },
            { "Layout_insert", "INSERT OR REPLACE INTO map_SavedMapSettings VALUES (@savedMapID, 'Layout', @key, '', @value)" },
            { "Layout_get", @"SELECT Value FROM map_SavedMapSettings WHERE SavedMapID = @savedMapID AND Kind = 'Layout' AND ""Key"" = @key" },
            { "DefaultMap_update", "INSERT OR REPLACE INTO map_DefaultMap VALUES (@userID, @itemValue)" },
            { "UserSettings_add", @"DELETE FROM map_UserSettings WHERE Userid = @Userid AND ""Key"" = @Key AND Name = COALESCE(@Name, '');
INSERT INTO map_UserSettings SELECT @Userid, @Key, COALESCE(@Name, ''), @Value WHERE @IsDelete = 0" },
            // With a key, the first column is the value; without one (all the user's settings), the key comes first.
            { "UserSettings_get", @"SELECT CASE WHEN @Key = '' THEN ""Key"" ELSE Value END AS Setting, CASE WHEN @Key = '' THEN Value ELSE Name END AS Detail, ""Key""
FROM map_UserSettings WHERE Userid = @Userid AND (@Key = '' OR ""Key"" = @Key) ORDER BY rowid" },
            { "CurrentFileNode_UpdateORdelete", @"UPDATE map_UserSettings SET Name = @NewName, Value = @Value WHERE @Mode = 1 AND Userid = @Userid AND ""Key"" = @key AND Name = @OldName;
DELETE FROM map_UserSettings WHERE @Mode = 0 AND Userid = @Userid AND ""Key"" = @key AND Name = @OldName" },
            { "CustomCoordinateFile_get", "SELECT Name AS NAME, CustCordId AS CUSTCORDID, Style AS STYLE FROM map_CustCordFiles WHERE CurrentLARDB = @CurrentLARDB ORDER BY Name" },
            { "CustomCoordinateFileByName_get", "SELECT Name AS NAME, CustCordId AS CUSTCORDID, Style AS STYLE FROM map_CustCordFiles WHERE Name = @CustomCoordinateFileName" },
            { "CustomCoordinateFile_update", "INSERT OR REPLACE INTO map_CustCordFiles VALUES (@CustCordId, @Name, @Style, @CurrentLARDB)" },
            { "CustomCoordinateFile_delete", "DELETE FROM map_CustCordPoints WHERE CUSTCORDID = @CustCordId; DELETE FROM map_CustCordFiles WHERE CustCordId = @CustCordId" },
            { "CustCoordPoint_get", "SELECT * FROM map_CustCordPoints WHERE @CustCordId = '' OR CUSTCORDID = @CustCordId" },
            // The host's data, where a parameter is more than a column's value.
            { "wiz_activity_getYears", "SELECT ActivityYear FROM ActivityYears WHERE CensusYear = @census_year AND UserName = @username ORDER BY ActivityYear" },
            { "wiz_reportfooter_censusyear", "SELECT Footer FROM CensusYearFooters WHERE CensusYear = @census_year AND ActivityYear = @activity_year" },
            { "DemogVars_get", "SELECT * FROM DemogVars WHERE ParentID = @ParentPath AND USCensusYear = @censusYear AND (BusLicense = 0 OR @isBusLicense = 1)"
                + " AND (ProjLicense = 0 OR @isProjLicense = 1) AND (TranLicense = 0 OR @isTranLicense = 1) ORDER BY DisplayOrder" },
            { "getCustomAreaTree_ListAllStates", "SELECT Code, Name, HasChild, DisplayName FROM CustomAreaStates ORDER BY Name" },
            { "getCustomAreaTree_LookupState", "SELECT Code, Name, HasChild, DisplayName FROM CustomAreaStates WHERE Code = @StateCode" },
            { "getCustomAreaTree_ListAllMSAs", "SELECT State, Code, Name, HasChild, DisplayName FROM CustomAreaMSAs WHERE State = @StateCode ORDER BY Name" },
            { "getCustomAreaTree_LookupMSA", "SELECT State, Code, Name, HasChild, DisplayName FROM CustomAreaMSAs WHERE State = @StateCode AND Code = @MSACode" },
            { "getCustomAreaTree_ListAllCounties", "SELECT State, msa, Code, Name, HasChild, DisplayName FROM CustomAreaCounties WHERE State = @StateCode AND msa = @MSACode ORDER BY Name" },
            { "getCustomAreaTree_LookupCounty", "SELECT State, msa, Code, Name, HasChild, DisplayName FROM CustomAreaCounties WHERE State = @StateCode AND msa = @MSACode AND Code = @CountyCode" },
        };

        /// <summary>
        /// Tables of the host's data that several procedures read; any other procedure reads the table of its own name.
        /// </summary>
        private static readonly Dictionary<string, string> SharedTables = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "DemogVars_get_by_var", "DemogVars" },
            { "DemogVars_Filter_get", "DemogVars" },
            { "TimeScaleLARDataByMonth_get", "TimeScaleLARData" },
            { "TimeScaleLARDataByQuarter_get", "TimeScaleLARData" },
        };

        /// <summary>
        /// Opens the database file that the connection string's Data Source names, with the map's tables.
        /// </summary>
        public static SqliteConnection Open(string connectionString)
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            SqliteConnection connection = new SqliteConnection("Data Source=" + builder["Data Source"]);
            connection.Open();
            using (SqliteCommand schema = new SqliteCommand(Schema, connection))
            {
                schema.ExecuteNonQuery();
            }
            return connection;
        }

        /// <summary>
        /// The command, on a newly opened connection, that runs the procedure that the given command calls
        /// (by a name such as Procedures.dbo.wiz_map_X or [Procedures]..[wiz_map_X]) with its input parameters.
        /// </summary>
        public static DbCommand Command(string connectionString, DbCommand call)
        {
            string name = call.CommandText.Substring(call.CommandText.LastIndexOf('.') + 1).Trim('[', ']');
            if (name.StartsWith("wiz_map_", StringComparison.OrdinalIgnoreCase))
                name = name.Substring("wiz_map_".Length);

            SqliteConnection connection = Open(connectionString);
            SqliteCommand command = connection.CreateCommand();
            foreach (DbParameter parameter in call.Parameters)
            {
                if (parameter.Direction == ParameterDirection.Input)
                    command.Parameters.Add(new SqliteParameter(parameter.ParameterName, parameter.Value ?? DBNull.Value));
            }

            string sql;
            if (!Procedures.TryGetValue(name, out sql))
                sql = SelectFromTable(connection, command, name);
            command.CommandText = sql;
            return command;
        }

        /// <summary>
        /// SELECT of the rows of the procedure's table whose columns named like its parameters hold their values.
        /// </summary>
        private static string SelectFromTable(SqliteConnection connection, SqliteCommand command, string procedure)
        {
            string table;
            if (!SharedTables.TryGetValue(procedure, out table))
                table = procedure.EndsWith("_get", StringComparison.OrdinalIgnoreCase) ? procedure.Substring(0, procedure.Length - 4) : procedure;

            string sql = "SELECT * FROM \"" + table + "\" WHERE 1 = 1";
            using (SqliteCommand columns = new SqliteCommand("PRAGMA table_info(\"" + table + "\")", connection))
            using (SqliteDataReader reader = columns.ExecuteReader())
            {
                while (reader.Read())
                {
                    string column = reader.GetString(1);
                    foreach (SqliteParameter parameter in command.Parameters)
                    {
                        if (string.Equals(parameter.ParameterName.TrimStart('@'), column, StringComparison.OrdinalIgnoreCase))
                            sql += " AND \"" + column + "\" = " + parameter.ParameterName;
                    }
                }
            }
            return sql;
        }
    }

    /// <summary>
    /// Stands for SqlClient's SqlBulkCopy: writes a table's rows into the replacement's table of the destination's name.
    /// </summary>
    public class SqlBulkCopy
    {
        private readonly string connectionString;

        public SqlBulkCopy(string connectionString, SqlBulkCopyOptions copyOptions)
        {
            this.connectionString = connectionString;
            ColumnMappings = new List<SqlBulkCopyColumnMapping>();
        }

        public string DestinationTableName { get; set; }

        public List<SqlBulkCopyColumnMapping> ColumnMappings { get; private set; }

        public int BulkCopyTimeout { get; set; }

        public void WriteToServer(DataTable table)
        {
            string name = DestinationTableName.Substring(DestinationTableName.LastIndexOf('.') + 1).Trim('[', ']');
            List<string> columns = new List<string>(), values = new List<string>();
            for (int i = 0; i < ColumnMappings.Count; i++)
            {
                columns.Add("\"" + ColumnMappings[i].DestinationColumn + "\"");
                values.Add("@p" + i);
            }

            using (SqliteConnection connection = ProcedureDatabase.Open(connectionString))
            using (SqliteTransaction transaction = connection.BeginTransaction())
            {
                foreach (DataRow row in table.Rows)
                {
                    using (SqliteCommand insert = connection.CreateCommand())
                    {
                        insert.CommandText = "INSERT INTO \"" + name + "\" (" + string.Join(", ", columns) + ") VALUES (" + string.Join(", ", values) + ")";
                        for (int i = 0; i < ColumnMappings.Count; i++)
                            insert.Parameters.Add(new SqliteParameter("@p" + i, row[ColumnMappings[i].SourceColumn]));
                        insert.ExecuteNonQuery();
                    }
                }
                transaction.Commit();
            }
        }
    }
}
