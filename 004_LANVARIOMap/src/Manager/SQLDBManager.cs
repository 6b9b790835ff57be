/*
 * Wraps SQL Server stored procedures for the mapping application: custom-area and assessment-area
 * trees, current-file and LMI area data, loan and demographic filters, saved maps with their
 * layouts, themes and layers, user settings, custom coordinate points, branch mapping and
 * time-scale data. Each public method builds a new Enterprise Library SqlDatabase from
 * ConnectionString, binds named parameters, runs one procedure and turns the reader, scalar or
 * first result table into entities, strings, flags or a DataTable. ConnectionString must be set
 * before any call. Methods that bind through AddInParameter rethrow after the "ExceptionPolicy"
 * handler; the rest swallow failures and return a default.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Text;
using MapInfo.Mapping;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Microsoft.Practices.EnterpriseLibrary.Data.Sql;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using SqlBulkCopy = SqlServerReplacement.SqlBulkCopy;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// One shared object is reachable through Instance, but the constructor is public, so callers
    /// can also make their own instances, each with its own ConnectionString, CensusYear and
    /// ActivityYear. No connection, command or reader is kept between calls; every method opens
    /// what it needs from ConnectionString and the static LARMapInfo and MapState state it reads at
    /// that moment.
    /// </summary>
    public class SQLDBManager : IDisposable
    {
        #region Fields  
        private bool disposed = false;        
        /// <summary>
        /// Lock object for the double-checked creation in Instance; it is static so every thread
        /// that races to create the shared instance contends on the same monitor.
        /// </summary>
        private static object syncRoot = new Object();
        /// <summary>
        /// Marked volatile so a thread that tests it outside the lock in Instance sees a fully
        /// constructed object once another thread has stored it, rather than a reference published
        /// before construction finished.
        /// </summary>
        private static volatile SQLDBManager instance;
        #endregion
        #region Properties
        /// <summary>
        /// Read by every data method to build a new SqlDatabase for that call, so it must be set
        /// before the first query. Only GetUserSettings and GetDemogVarInfo test it for null or
        /// empty and skip the query; the other methods pass it straight to SqlDatabase, and a bad
        /// value surfaces through their exception handling.
        /// </summary>
        public string ConnectionString { get; set; }
        public int CensusYear { get; set; }
        /// <summary>
        /// Read only by GetMapDataTree through the viewability check; the methods that take an
        /// activity year as an argument use that argument and ignore this property.
        /// </summary>
        public int ActivityYear { get; set; }
        #endregion        
        #region Constructor        
        /// <summary>
        /// Leaves every property at its default: ConnectionString null and both years 0, so the
        /// caller has to assign the connection string before any data method is useful.
        /// </summary>
        public SQLDBManager()
        { }
        #endregion

        #region Singleton Instacne property
        /// <summary>
        /// Singleton Instance property
        /// </summary>
        public static SQLDBManager Instance
        {
            // Double-checked locking: the first null test avoids taking the lock once the instance
            // exists, and the second test inside the lock stops two threads that both saw null
            // from each creating an object, so only one instance is ever stored in the static
            // field.
            get
            {
                if (instance == null)
                {
                    lock (syncRoot)
                    {
                        if (instance == null)
                            instance = new SQLDBManager();
                    }
                }
                return instance;
            }
        }
        #endregion    

        #region Custom Areas

        #region Welcome Screen

        /// <summary>
        /// Returns dataset of State list of Custom Areas.
        /// </summary>
        /// <returns></returns>            
        public List<CustomArea> GetCustomAreasStateList()
        {
            // Writes the reflected type and the method's signature through Enterprise Library
            // Logging at the start of the call; the same line opens most methods here, which gives
            // a trace of every procedure call made through this class.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Created before the try so it is returned even when the query fails; a failure
            // therefore looks the same to the caller as a procedure that yields no rows, or as a
            // list cut short at the row where conversion failed.
            List<CustomArea> customAreaList = new List<CustomArea>();

            try
            {
                // A new SqlDatabase per call: nothing is cached on the instance, so calls share
                // nothing but ConnectionString and can run from different threads without sharing
                // a connection object.
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                // string.Format with no arguments returns the name unchanged. The two dots resolve
                // the procedure in the caller's default schema of the Procedures database; the
                // name is built as a text command and switched to StoredProcedure on the next
                // line, which has the same effect as GetStoredProcCommand used elsewhere.
                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_ListAllStates]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // The using block closes the reader, and with it the read, even when a row
                // conversion below throws and control jumps to the catch.
                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        // Each row becomes a State-level node. Convert.ToString turns a database
                        // null into an empty string, so a missing HasChild or DisplayName reaches
                        // the caller as "" rather than null, and HasChild stays text rather than a
                        // bool.
                        CustomArea customArea = new CustomArea();
                        customArea.Type = AreaType.State;
                        customArea.StateCode = Convert.ToString(dataReader["Code"]);
                        customArea.StateName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                        customAreaList.Add(customArea);
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception goes to the Enterprise Library policy named "ExceptionPolicy"; its
                // return value is not used and the method carries on to return what was collected
                // before the failure, which may be a partial list.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customAreaList;
        }

        /// <summary>
        /// Returns dataset of State list of Custom Areas.
        /// </summary>
        /// <param name="stateCode"></param>
        /// <returns></returns>            
        public CustomArea GetCustomAreaState(string stateCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Starts as a blank CustomArea, so when the lookup finds no row, or the call fails,
            // the caller receives this object rather than null, with none of the fields below
            // assigned.
            CustomArea customArea = new CustomArea();

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_LookupState]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // @StateCode picks the single state to look up; the same code field that the state
                // list fills from the "Code" column.
                SqlParameter paramStateCode = new SqlParameter("@StateCode", stateCode);
                dbCommand.Parameters.Add(paramStateCode);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    // Only the first row is read; if the lookup returns more than one row the rest
                    // are ignored.
                    if (dataReader.Read())
                    {
                        customArea.Type = AreaType.State;
                        customArea.StateCode = Convert.ToString(dataReader["Code"]);
                        customArea.StateName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customArea;
        }

        /// <summary>
        /// Returns dataset of MSA for a state. 
        /// </summary>
        /// <param name="stateCode"></param>
        /// <returns></returns>
        public List<CustomArea> GetCustomAreasMSAList(string stateCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Empty unless the procedure returns rows; a failure returns whatever rows were added
            // before it.
            List<CustomArea> customAreaList = new List<CustomArea>();

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_ListAllMSAs]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // @StateCode limits the list to the MSAs of one state, the value a caller takes
                // from a node returned by GetCustomAreasStateList.
                SqlParameter paramStateCode = new SqlParameter("@StateCode", stateCode);
                dbCommand.Parameters.Add(paramStateCode);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        // Column meanings shift by level: here "State" fills StateCode while
                        // "Code" and "Name" describe the MSA itself, whereas the state list reads
                        // "Code" and "Name" as the state. Keep this mapping in step with the
                        // procedure's column names, since a renamed column throws on the indexer
                        // and ends the list early.
                        CustomArea customArea = new CustomArea();
                        customArea.Type = AreaType.MSA;
                        customArea.StateCode = Convert.ToString(dataReader["State"]);
                        customArea.MSACode = Convert.ToString(dataReader["Code"]);
                        customArea.MSAName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                        customAreaList.Add(customArea);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customAreaList;
        }

        /// <summary>
        /// Returns dataset of MSA for a state. 
        /// </summary>
        /// <param name="stateCode"></param>
        /// <param name="msaCode"></param>
        /// <returns></returns>
        public CustomArea GetCustomAreaMSA(string stateCode, string msaCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Same blank-object rule as GetCustomAreaState: when no row matches the state and MSA
            // pair, Type and all codes stay unassigned.
            CustomArea customArea = new CustomArea();

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_LookupMSA]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // Both codes are needed to look up one MSA, matching the keys carried by the rows
                // of GetCustomAreasMSAList.
                SqlParameter paramStateCode = new SqlParameter("@StateCode", stateCode);
                dbCommand.Parameters.Add(paramStateCode);
                SqlParameter paramMSACode = new SqlParameter("@MSACode", msaCode);
                dbCommand.Parameters.Add(paramMSACode);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    if (dataReader.Read())
                    {
                        customArea.Type = AreaType.MSA;
                        // Uses the same column mapping as the MSA list, so a node looked up here
                        // is filled identically to one returned by the list.
                        customArea.StateCode = Convert.ToString(dataReader["State"]);
                        customArea.MSACode = Convert.ToString(dataReader["Code"]);
                        customArea.MSAName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customArea;
        }

        /// <summary>
        /// Returns dataset of County list for a state and msa.
        /// </summary>
        /// <param name="stateCode"></param>
        /// <param name="msaCode"></param>
        /// <returns></returns>
        public List<CustomArea> GetCustomAreasCountyList(string stateCode, string msaCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Collected row by row; if a conversion fails partway, the counties read so far are
            // still returned.
            List<CustomArea> customAreaList = new List<CustomArea>();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_ListAllCounties]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // The county list is scoped by both state and MSA, so a caller passes the two
                // codes of the MSA node being expanded.
                SqlParameter paramStateCode = new SqlParameter("@StateCode", stateCode);
                SqlParameter paramMSACode = new SqlParameter("@MSACode", msaCode);
                dbCommand.Parameters.Add(paramStateCode);
                dbCommand.Parameters.Add(paramMSACode);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        // County rows carry their parents: "State" and lower-case "msa" give the
                        // state and MSA codes, and "Code" and "Name" describe the county, so a
                        // county node can be placed back under its MSA.
                        CustomArea customArea = new CustomArea();
                        customArea.Type = AreaType.County;
                        customArea.StateCode = Convert.ToString(dataReader["State"]);
                        customArea.MSACode = Convert.ToString(dataReader["msa"]);
                        customArea.CountyCode = Convert.ToString(dataReader["Code"]);
                        customArea.CountyName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                        customAreaList.Add(customArea);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customAreaList;
        }

        /// <summary>
        /// Returns dataset of County list for a state and msa.
        /// </summary>
        /// <param name="stateCode"></param>
        /// <param name="msaCode"></param>
        /// <param name="countyCode"></param>
        /// <returns></returns>
        public CustomArea GetCustomAreaCounty(string stateCode, string msaCode, string countyCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // Blank object again when nothing matches, not null.
            CustomArea customArea = new CustomArea();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_getCustomAreaTree_LookupCounty]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // The three codes together identify one county, matching the keys that
                // GetCustomAreasCountyList fills in.
                SqlParameter paramStateCode = new SqlParameter("@StateCode", stateCode);
                dbCommand.Parameters.Add(paramStateCode);
                SqlParameter paramMSACode = new SqlParameter("@MSACode", msaCode);
                dbCommand.Parameters.Add(paramMSACode);
                SqlParameter paramCountyCode = new SqlParameter("@CountyCode", countyCode);
                dbCommand.Parameters.Add(paramCountyCode);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    if (dataReader.Read())
                    {
                        // Only the first matching row is used, with the same column mapping as the
                        // county list.
                        customArea.Type = AreaType.County;
                        customArea.StateCode = Convert.ToString(dataReader["State"]);
                        customArea.MSACode = Convert.ToString(dataReader["msa"]);
                        customArea.CountyCode = Convert.ToString(dataReader["Code"]);
                        customArea.CountyName = Convert.ToString(dataReader["Name"]);
                        customArea.HasChild = Convert.ToString(dataReader["HasChild"]);
                        customArea.DisplayName = Convert.ToString(dataReader["DisplayName"]);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return customArea;
        }

        /// <summary>
        /// Returns dataset of files(tracts) for a area (state,msa,county, etc.) ,filter, theme type and color.
        /// </summary>
        /// <returns></returns>
        public DataTable GetCustomAreasFilesInformation(string searchWhere, AreaType areaType, string filter,
                                                        string tableName, ThemeType themeType, string colValue, string currentFileOption, string nonmsa)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            // Normalises the measure to the flag the procedures expect: "Amount" in any letter
            // case becomes "1"; "Count", null or any other text becomes "0". For example "amount"
            // gives "1" and "Sum" gives "0".
            if (colValue != null && colValue.ToUpper() == "AMOUNT")
                colValue = "1";
            else if (colValue != null && colValue.ToUpper() == "COUNT")
                colValue = "0";
            else colValue = "0";

            // Stays an empty DataSet when the call fails, so the table check at the end returns
            // null instead of indexing a missing table.
            DataSet tractInfoSet = new DataSet();
            string procName = string.Empty;
            var filters = LARMapInfo.Filters;            

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                // Picks the procedure by level: State, MSA and County each have their own; Tract
                // and any other AreaType value fall through to the tract procedure.
                if (areaType == AreaType.State)
                    procName = "[Procedures]..[wiz_map_CustomAreaState_get]";
                else if (areaType == AreaType.MSA)
                    procName = "[Procedures]..[wiz_map_CustomAreaMSA_get]";
                else if (areaType == AreaType.County)
                    procName = "[Procedures]..[wiz_map_CustomAreaCounty_get]";
                else
                    procName = "[Procedures]..[wiz_map_CustomAreaTract_get]";

                // Pie themes send "P"; every other ThemeType sends "R".
                string type = themeType == ThemeType.Pie ? "P" : "R";

                string currentLARDB = string.Empty;

                // @CurrentLARDB is the database of the loaded LAR file, or an empty string when
                // LARMapInfo.LARInfo is null.
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }
                // Unlike the tree lookups above, this builds the command directly as a
                // stored-procedure command.
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramcurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter paramWhere = new SqlParameter("@SearchWhere", searchWhere);
                // The quoted LMI labels in the filter are turned into numeric codes before
                // binding; ReplaceFilerLMI decides when that happens.
                filter = ReplaceFilerLMI(filter);
                SqlParameter paramFilter = new SqlParameter("@filter", filter);
                // tableName is lower-cased before sending. A null tableName throws here, inside
                // the try, so the handler runs and the method returns null.
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName.ToLower());
                SqlParameter paramThemeType = new SqlParameter("@themeType", type);
                SqlParameter paramColValue = new SqlParameter("@colValue", colValue);
                SqlParameter paramCurrenFileType = new SqlParameter("@currentFileOpt", currentFileOption);

                dbCommand.Parameters.Add(paramcurrentLARDB);
                dbCommand.Parameters.Add(paramWhere);
                dbCommand.Parameters.Add(paramFilter);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramThemeType);
                dbCommand.Parameters.Add(paramColValue);
                dbCommand.Parameters.Add(paramCurrenFileType);

                // Only the MSA procedure is given @nonmsa; for the other levels the argument is
                // ignored.
                if (areaType == AreaType.MSA)
                {
                    SqlParameter paramnonmsa = new SqlParameter("@nonmsa", nonmsa);
                    dbCommand.Parameters.Add(paramnonmsa);
                }

                // ExecuteDataSet loads every result set the procedure produces into the DataSet.
                tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            // No result table, whether from a failure or a procedure that returns nothing, gives
            // null; otherwise only the first table is returned and any further ones are dropped.
            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        /// <summary>
        /// Asks whether the custom-area map changed between two activity years, answering false
        /// whenever the procedure cannot say.
        /// </summary>
        public bool IsCustomAreaMSAMapChanged(int LastActivityYear, int activityYear)
        {
            bool mapChange = false;

            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustomTreeMapChangedByActivityYear_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                // Both years are cut to their last two digits before binding, e.g. 2011 becomes 11
                // and 2012 becomes 12; a value already two digits passes unchanged, since 12 % 100
                // is 12.
                int LastActiveyear = LastActivityYear % 100;
                int Activeyear = activityYear % 100;
                SqlParameter paramLastActivityYear = new SqlParameter("@LastActivityYear", LastActiveyear);
                SqlParameter paramCurrentActivityYear = new SqlParameter("@CurrentActivityYear", Activeyear);

                dbCommand.Parameters.Add(paramLastActivityYear);
                dbCommand.Parameters.Add(paramCurrentActivityYear);
                // ExecuteScalar returns the first column of the first row, or null when no row
                // comes back.
                object stored = sqlDatabase.ExecuteScalar(dbCommand);

                // True only when the scalar converts to 1. A null scalar leaves false, any other
                // number gives false, and a database null makes Convert.ToInt32 throw, which the
                // handler below catches, so the result is again false.
                if (stored != null)
                {
                    if (Convert.ToInt32(stored) == 1)
                    {
                        mapChange = true;
                    }
                    else
                    {
                        mapChange = false;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return mapChange;
        }
        #endregion

        #region User Defined

        /// <summary>
        /// Returns the user-defined assessment-area nodes the procedure lists for parentPath, every
        /// field copied as text, so numeric-looking values such as CensusYear and flags such as
        /// HasChild stay strings.
        /// </summary>
        public List<UserDefinedSettings> GetUserDefinedAssessmentAreasList(string parentPath)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            List<UserDefinedSettings> userDefinedAssessmentAreaList = new List<UserDefinedSettings>();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = "[Procedures]..[wiz_map_getUserDefinedAssessmentAreas]";
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                // parentPath is sent as given, without trimming, unlike
                // GetAssessmentAreasFilesInformation, which trims it.
                SqlParameter param = new SqlParameter("@parentpath", parentPath);
                dbCommand.Parameters.Add(param);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        UserDefinedSettings userDefinedAssessmentInfo = new UserDefinedSettings();
                        // Each row keeps its own ParentPath and HasChild, so a node read here
                        // carries what is needed to request the next level with another call.
                        userDefinedAssessmentInfo.NodeID = Convert.ToString(dataReader["Node_ID"]);
                        userDefinedAssessmentInfo.Name = Convert.ToString(dataReader["name"]);
                        userDefinedAssessmentInfo.NodeData = Convert.ToString(dataReader["NodeData"]);
                        userDefinedAssessmentInfo.ItemType = Convert.ToString(dataReader["ItemType"]);
                        userDefinedAssessmentInfo.ParentPath = Convert.ToString(dataReader["ParentPath"]);
                        userDefinedAssessmentInfo.CensusYear = Convert.ToString(dataReader["CensusYear"]);
                        userDefinedAssessmentInfo.HasChild = Convert.ToString(dataReader["HasChild"]);
                        userDefinedAssessmentAreaList.Add(userDefinedAssessmentInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return userDefinedAssessmentAreaList;
        }

        /// <summary>
        /// Returns dataset of files(tracts) for a area (state,msa,county, etc.) ,filter, theme type and color.
        /// </summary>
        /// <returns></returns>
        public DataTable GetAssessmentAreasFilesInformation(string parentPath, string name, AreaType areaType,
                                                            string filter, string tableName, ThemeType themeType,
                                                            string colValue, string currentFileOption)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            // Same measure normalisation as GetCustomAreasFilesInformation: "Amount" in any case
            // gives "1", everything else including null gives "0".
            if (colValue != null && colValue.ToUpper() == "AMOUNT")
                colValue = "1";
            else if (colValue != null && colValue.ToUpper() == "COUNT")
                colValue = "0";
            else colValue = "0";

            DataSet tractInfoSet = new DataSet();
            try
            {
                string currentLARDB = string.Empty;
                // censusYear stays 0 when no LAR file is loaded and is sent that way as
                // @CensusYear.
                int censusYear = 0;
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                    censusYear = LARMapInfo.LARInfo.CensusYear;
                }
                string lmiIndic = string.Empty;
                var filters = LARMapInfo.Filters;
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = string.Empty;

                // Levels become one-letter codes: Tract "T", County "C", MSA "M", State "S"; any
                // other value falls back to "T", the same as Tract.
                string type = areaType == AreaType.Tract ? "T" :
                              areaType == AreaType.County ? "C" :
                              areaType == AreaType.MSA ? "M" :
                              areaType == AreaType.State ? "S" : "T";

                // Pie themes send "P"; all others send "R".
                string theme = themeType == ThemeType.Pie ? "P" : "R";
                procName = "[Procedures]..[wiz_map_AssessmentArea_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramcurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                // parentPath and name lose trailing whitespace only, e.g. "Branch A  " is sent as
                // "Branch A" while leading spaces stay. A null in either throws inside the try and
                // the method returns null.
                SqlParameter paramparentPath = new SqlParameter("@ParentPath", parentPath.TrimEnd());
                SqlParameter paramname = new SqlParameter("@Name", name.TrimEnd());
                SqlParameter paramType = new SqlParameter("@AreaType", type);
                filter = ReplaceFilerLMI(filter);
                SqlParameter paramFilter = new SqlParameter("@filter", filter);
                // Lower-cased like the custom-area call.
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName.ToLower());
                SqlParameter paramThemeType = new SqlParameter("@themeType", theme);
                SqlParameter param_colValue = new SqlParameter("@colValue", colValue);
                SqlParameter paramCurrenFileType = new SqlParameter("@currentFileOpt", currentFileOption);
                SqlParameter paramCensusYear = new SqlParameter("@CensusYear", censusYear);

                // Parameters are added in a different order from their creation; SqlClient passes
                // stored-procedure parameters by name, so the order has no effect on binding.
                dbCommand.Parameters.Add(paramparentPath);
                dbCommand.Parameters.Add(paramcurrentLARDB);
                dbCommand.Parameters.Add(paramname);
                dbCommand.Parameters.Add(paramType);
                dbCommand.Parameters.Add(paramFilter);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramThemeType);
                dbCommand.Parameters.Add(param_colValue);
                dbCommand.Parameters.Add(paramCurrenFileType);
                dbCommand.Parameters.Add(paramCensusYear);

                tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            // Null when there is no result table, otherwise the first table only.
            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        /// <summary>
        /// A narrower form of GetAssessmentAreasFilesInformation: only the level code, the
        /// converted filter, the lower-cased table name and the theme code are sent, with no path,
        /// name, measure, file option or census year.
        /// </summary>
        public DataTable GetAllTractAssessmentAreasFilesInformation(AreaType areaType, string filter,
                                                                    string tableName, ThemeType themeType)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet tractInfoSet = new DataSet();
            try
            {
                string currentLARDB = string.Empty;
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = string.Empty;

                // Same level-to-letter mapping as the other assessment call, with unknown values
                // treated as Tract.
                string type = areaType == AreaType.Tract ? "T" :
                              areaType == AreaType.County ? "C" :
                              areaType == AreaType.MSA ? "M" :
                              areaType == AreaType.State ? "S" : "T";
                string theme = themeType == ThemeType.Pie ? "P" : "R";
                procName = "[Procedures]..[wiz_map_AllTractAssessmentArea_get]";


                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramType = new SqlParameter("@AreaType", type);
                // The LMI label conversion runs here too, so filters built for either assessment
                // call behave the same.
                filter = ReplaceFilerLMI(filter);
                SqlParameter paramFilter = new SqlParameter("@filter", filter);
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName.ToLower());
                SqlParameter paramThemeType = new SqlParameter("@themeType", theme);

                dbCommand.Parameters.Add(paramType);
                dbCommand.Parameters.Add(paramFilter);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramThemeType);
                // Only four parameters reach the procedure.
                tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        #endregion

        #region Current File

        /// <summary>
        /// This methd will check the MapsChangedByActivityYear
        /// </summary>
        /// <returns></returns>
        public bool IsMapChanged(int activityYear)
        {
            // Same contract as IsCustomAreaMSAMapChanged but for a single year: true only when the
            // scalar is 1.
            bool mapChange = false;

            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_MapChangedByActivityYear_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                // The year is reduced to two digits, e.g. 2012 is sent as 12.
                int Activeyear = activityYear % 100;
                SqlParameter paramActivityYear = new SqlParameter("@ActivityYear", Activeyear);

                dbCommand.Parameters.Add(paramActivityYear);
                object stored = sqlDatabase.ExecuteScalar(dbCommand);

                // A missing row leaves false; a database null throws in Convert.ToInt32 and is
                // handled, also leaving false.
                if (stored != null)
                {
                    if (Convert.ToInt32(stored) == 1)
                    {
                        mapChange = true;
                    }
                    else
                    {
                        mapChange = false;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return mapChange;
        }


        /// <summary>
        /// One procedure covers updating or deleting a current-file node for a user; Mode is passed
        /// through unchanged and this method does not interpret it. Nothing is returned, so the
        /// caller cannot tell whether a row changed.
        /// </summary>
        public void DeleteORModifyCurrentFileInDB(int Userid, string OldName, string NewName, string key, string Value, int Mode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;



                procName = "[Procedures]..[wiz_map_CurrentFileNode_UpdateORdelete]";


                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                // key and Value go with the old and new names; all six are bound by name, so their
                // order in the collection does not matter.
                SqlParameter paramKey = new SqlParameter("@key", key);
                SqlParameter paramOldName = new SqlParameter("@OldName", OldName);
                SqlParameter paramValue = new SqlParameter("@Value", Value);
                SqlParameter paramMode = new SqlParameter("@Mode", Mode);
                SqlParameter paramUserid = new SqlParameter("@Userid", Userid);
                SqlParameter paramNewName = new SqlParameter("@NewName", NewName);

                dbCommand.Parameters.Add(paramKey);
                dbCommand.Parameters.Add(paramOldName);
                dbCommand.Parameters.Add(paramValue);
                dbCommand.Parameters.Add(paramMode);
                dbCommand.Parameters.Add(paramUserid);
                dbCommand.Parameters.Add(paramNewName);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Fetches the area data for the current file at the given level, with the same procedure
        /// choice, measure flag and MSA-only parameter as the custom-area version.
        /// </summary>
        public DataTable GetCurrentFileAreasInformation(AreaType areaType, string filter,
                                                        string tableName, string whereClause, ThemeType themeType, string colValue, string currentFileOption, string nonmsa)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            // "Amount" in any case gives "1"; all other values, null included, give "0".
            if (colValue != null && colValue.ToUpper() == "AMOUNT")
                colValue = "1";
            else if (colValue != null && colValue.ToUpper() == "COUNT")
                colValue = "0";
            else colValue = "0";
            DataSet tractInfoSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string theme = themeType == ThemeType.Pie ? "P" : "R";

                string procName = string.Empty;



                // State, MSA and County have their own procedures; Tract and any other value use
                // the tract procedure.
                if (areaType == AreaType.State)
                    procName = "[Procedures]..[wiz_map_CurrentFileAreaState_get]";
                else if (areaType == AreaType.MSA)
                    procName = "[Procedures]..[wiz_map_CurrentFileAreaMSA_get]";
                else if (areaType == AreaType.County)
                    procName = "[Procedures]..[wiz_map_CurrentFileAreaCounty_get]";
                else
                    procName = "[Procedures]..[wiz_map_CurrentFileAreaTract_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                string currentLARDB = string.Empty;

                if (LARMapInfo.LARInfo != null)
                {
                    // Empty string when no LAR file is loaded.
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                filter = ReplaceFilerLMI(filter);
                SqlParameter paramFilter = new SqlParameter("@filter", filter);
                // Unlike the custom-area call, tableName is sent as given, without lower-casing.
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName);
                SqlParameter paramWhere = new SqlParameter("@whereClause", whereClause);
                SqlParameter paramThemeType = new SqlParameter("@themeType", theme);
                SqlParameter paramColValue = new SqlParameter("@colValue", colValue);
                SqlParameter paramCurrentFileType = new SqlParameter("@currentFileOpt", currentFileOption);
                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramFilter);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramWhere);
                dbCommand.Parameters.Add(paramThemeType);
                dbCommand.Parameters.Add(paramColValue);
                dbCommand.Parameters.Add(paramCurrentFileType);
                // @nonmsa is added only for the MSA procedure.
                if (areaType == AreaType.MSA)
                {
                    SqlParameter paramnonmsa = new SqlParameter("@nonmsa", nonmsa);
                    dbCommand.Parameters.Add(paramnonmsa);
                }

                tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);

                // The procedures report a problem by returning a table whose first column is named
                // "error"; its first cell is shown in a Windows Forms message box and the same
                // table is then returned to the caller.
                if (tractInfoSet.Tables[0].Columns[0].ColumnName == "error")
                {
                    System.Windows.Forms.MessageBox.Show(tractInfoSet.Tables[0].Rows[0][0].ToString());
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        #endregion

        #region Loan Filter

        /// <summary> 
        /// Gets filter dataset
        /// </summary>
        /// <returns></returns>
        public List<LoanVars> GetLoanFilterTable(string DBName, string LARName)
        {
            // Created before the try, so a failure returns the variables read so far.
            List<LoanVars> vars = new List<LoanVars>();
            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_FilterVars_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                // DBName and LARName are taken from the arguments here, not from LARMapInfo.
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", DBName);

                SqlParameter paramCurrentLARtype = new SqlParameter("@CurrentLARtype", LARName);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramCurrentLARtype);

                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        LoanVars varInfo = new LoanVars();
                        // Every field is copied as text, including the VALUEFROM/VALUETO and
                        // DATEFROM/DATETO bounds, so callers must parse them; database nulls
                        // arrive as "".
                        varInfo.PARENTID = Convert.ToString(dataReader["PARENTID"]);
                        varInfo.VARNAME = Convert.ToString(dataReader["VARNAME"]);
                        varInfo.DESCRIPTION = Convert.ToString(dataReader["DESCRIPTION"]);
                        varInfo.CODENAME = Convert.ToString(dataReader["CODENAME"]);
                        varInfo.CODEID = Convert.ToString(dataReader["CODEID"]);
                        varInfo.VALUEFROM = Convert.ToString(dataReader["VALUEFROM"]);
                        varInfo.VALUETO = Convert.ToString(dataReader["VALUETO"]);
                        varInfo.DATEFROM = Convert.ToString(dataReader["DATEFROM"]);
                        varInfo.DATETO = Convert.ToString(dataReader["DATETO"]);
                        varInfo.DETAIL = Convert.ToString(dataReader["DETAIL"]);
                        vars.Add(varInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return vars;
        }
        #endregion

        #region Saved Settings

        /// <summary>
        /// 
        /// </summary>
        /// <param name="value"></param>
        /// <param name="UserID"></param>
        /// <param name="Key"></param>
        /// <param name="Name"></param>
        /// <param name="IsDelete"></param>
        public void SaveUsersSettings(string value, int UserID, string Key, string Name, int IsDelete)
        {
            // Stores one named value for a user under a key; IsDelete is passed through as an int
            // and not interpreted here. SaveCurrentLARInfo writes through the same procedure with
            // serialised XML as the value.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;



                procName = "[Procedures]..[wiz_map_UserSettings_add]";


                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                // All five values are bound by name.
                SqlParameter paramUserId = new SqlParameter("@Userid", UserID);
                SqlParameter paramKey = new SqlParameter("@Key", Key);
                SqlParameter paramValue = new SqlParameter("@Value", value);
                SqlParameter paramName = new SqlParameter("@Name", Name);
                SqlParameter paramIsDelete = new SqlParameter("@IsDelete", IsDelete);

                dbCommand.Parameters.Add(paramUserId);
                dbCommand.Parameters.Add(paramKey);
                dbCommand.Parameters.Add(paramValue);
                dbCommand.Parameters.Add(paramName);
                dbCommand.Parameters.Add(paramIsDelete);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Returns the first table the settings procedure produces for the user and key, or null.
        /// </summary>
        public DataTable GetUserSettings(int UserID, string Key)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet tractInfoSet = new DataSet();
            try
            {
                // With no connection string set, nothing runs and the method returns null, because
                // the DataSet stays empty.
                if (!string.IsNullOrEmpty(ConnectionString))
                {
                    SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                    string procName = string.Empty;
                    procName = "[Procedures]..[wiz_map_UserSettings_get]";
                    DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                    SqlParameter paramUserId = new SqlParameter("@Userid", UserID);
                    SqlParameter paramKey = new SqlParameter("@Key", Key);
                    dbCommand.Parameters.Add(paramUserId);
                    dbCommand.Parameters.Add(paramKey);
                    tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        /// <summary>
        /// Replaces the user's default map settings string; failures are rethrown after the
        /// handler.
        /// </summary>
        public void UpdateDefaultMapSettingsInDB(int userID, string mapSettings)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                Database database = new SqlDatabase(ConnectionString);
                // The procedure is named with an explicit dbo schema here, and the command is
                // disposed by its using block.
                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_DefaultMap_update"))
                {
                    database.AddInParameter(dbCommand, "@userID", System.Data.DbType.Int32, userID);
                    // mapSettings is bound as AnsiString, a non-Unicode varchar parameter.
                    database.AddInParameter(dbCommand, "@itemValue", System.Data.DbType.AnsiString, mapSettings);

                    database.ExecuteNonQuery(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // Unlike the older methods, this one rethrows after the handler, so the caller
                // sees the failure.
                throw;
            }
        }
        #endregion

        #region Private
        /// <summary>
        /// Rewrites the five quoted income labels into codes: 'Low' 1, 'Moderate' 2, 'Middle' 3,
        /// 'Upper' 4, 'NA' 5, but only when all five occur; a filter with just some of them is
        /// returned unchanged. E.g. "Income in ('Low','Moderate','Middle','Upper','NA')" becomes
        /// "Income in (1,2,3,4,5)". Matching is case-sensitive, an empty filter passes through, and
        /// a null filter throws.
        /// </summary>
        private string ReplaceFilerLMI(string filter)
        {
            // Each test uses > 0 rather than >= 0, so every label must appear after the first
            // character, which holds when the labels follow a column name and operator.
            if (filter.IndexOf("'Low'") > 0
                && filter.IndexOf("'Moderate'") > 0
                && filter.IndexOf("'Middle'") > 0
                && filter.IndexOf("'Upper'") > 0
                && filter.IndexOf("'NA'") > 0)
            {
                // Replace changes every occurrence, so a label repeated in the filter is converted
                // each time it appears.
                filter = filter.Replace("'Low'", "1");
                filter = filter.Replace("'Moderate'", "2");
                filter = filter.Replace("'Middle'", "3");
                filter = filter.Replace("'Upper'", "4");
                filter = filter.Replace("'NA'", "5");
            }
            return filter;
        }
        #endregion

        #region LMI
        /// <summary>
        /// Returns dataset of files(tracts) for a area (state,msa,county, etc.) ,filter and theme type .
        /// </summary>
        /// <returns></returns>
        public DataTable GetLMITractInformation(AreaType areaType, string filter,
                                                string tableName, string whereClause, ThemeType themeType)
        {
            // Sends the loaded LAR database, the converted filter, the table name and the where
            // clause, and returns the first result table or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet tractInfoSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string tableFilterNWhere = whereClause.Split('=')[0];
                string lmiTableNFilterNWhere = tableName + "." + whereClause;
                string procName = string.Empty;

                // All four branches name the same procedure, so areaType has no effect on which
                // procedure runs.
                if (areaType == AreaType.State)
                    procName = "[Procedures]..[wiz_map_AreaTract_get]";
                else if (areaType == AreaType.MSA)
                    procName = "[Procedures]..[wiz_map_AreaTract_get]";
                else if (areaType == AreaType.County)
                    procName = "[Procedures]..[wiz_map_AreaTract_get]";
                else
                    procName = "[Procedures]..[wiz_map_AreaTract_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                string currentLARDB = string.Empty;
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }
                // The filter is converted before it is bound, so LMI labels reach the procedure as
                // numeric codes.
                filter = ReplaceFilerLMI(filter);
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter paramFilter = new SqlParameter("@filter", filter);
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName);
                SqlParameter paramWhere = new SqlParameter("@whereClause", whereClause);
                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramFilter);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramWhere);
                tractInfoSet = sqlDatabase.ExecuteDataSet(dbCommand);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            // Null when the procedure gives no table or the call fails.
            if (tractInfoSet.Tables.Count <= 0) return null;
            return tractInfoSet.Tables[0];
        }

        #endregion

        #region Custom Area Time Scale

        #region Common Time Scale Methods

        /// <summary>
        /// Returns the activity years the procedure lists for the current user and a census year,
        /// as strings in an ArrayList.
        /// </summary>
        public System.Collections.ArrayList GetActivityYears(string CensusYear)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            ArrayList ActivityYearArray = new System.Collections.ArrayList();
            // Read before the try block, so anything it throws is not handled here and reaches the
            // caller.
            string userName = MapState.CurrentUser.Name;

             try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = "[Procedures]..[wiz_activity_getYears]";
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);
                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;
                SqlParameter paramusername = new SqlParameter("@username", userName);
                dbCommand.Parameters.Add(paramusername);
                // The census year arrives as text and is parsed here, e.g. "2010" becomes 2010;
                // text that is not a whole number throws FormatException inside the try and the
                // method returns an empty list.
                SqlParameter paramcenus_year = new SqlParameter("@census_year", int.Parse(CensusYear));
                dbCommand.Parameters.Add(paramcenus_year);
                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                       // Only the first column of each row is kept, as a string, so the list holds
                       // values like "2011" rather than ints.
                       ActivityYearArray.Add(dataReader[0].ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return ActivityYearArray;
        }
        #endregion
        #endregion

        #region Manage Maps
        /// <summary>
        /// Returns the procedure's scalar as an int, or -1 when no row comes back. mapType is sent
        /// as the text given, whereas GetSavedMapIDFromDB and InsertSavedMapSettingsIntoDB convert
        /// a SavedMapType to its number text first.
        /// </summary>
        public int IsDuplicate(int parentID, string mapName, string mapType)
        {

            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_IsDuplicate"))
                {
                    database.AddInParameter(dbCommand, "@parentID", System.Data.DbType.Int32, parentID);
                    database.AddInParameter(dbCommand, "@mapName", System.Data.DbType.AnsiString, mapName);
                    database.AddInParameter(dbCommand, "@type", System.Data.DbType.AnsiString, mapType);
                    // Parameters here are added through the database's AddInParameter with
                    // explicit DbTypes instead of SqlParameter objects.
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    // The unboxing cast needs a boxed Int32: a database null or a different
                    // numeric type throws InvalidCastException, which is handled and rethrown.
                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        /// <summary>
        /// Moves a map item under a new parent; failures are rethrown.
        /// </summary>
        public void MoveMapItem(int parentID, int mapID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MoveItem"))
                {
                    database.AddInParameter(dbCommand, "@parentID", System.Data.DbType.Int32, parentID);
                    database.AddInParameter(dbCommand, "@mapID", System.Data.DbType.Int32, mapID);

                    // Run through ExecuteScalar, and any value it returns is discarded.
                    database.ExecuteScalar(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
        }

        /// <summary>
        /// Returns the report-footer text for a census and activity year pair, taken from an output
        /// parameter, or null when the call fails.
        /// </summary>
        public string GetActivityCensusYear(int censusYear, int activityYear)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string footer = null;
            try
            {
                // Output parameter of up to 50 characters that the procedure fills with the footer
                // text.
                SqlParameter p2 = new SqlParameter("@footerCensusYear", SqlDbType.NVarChar, 50);
                p2.Direction = ParameterDirection.Output;

                Database database = new SqlDatabase(ConnectionString);
                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.[dbo].[wiz_reportfooter_censusyear]"))
                {
                    dbCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    // Both years are sent as full values here, not reduced to two digits as the
                    // map-changed checks do.
                    dbCommand.Parameters.Add(new SqlParameter("@census_year", censusYear));
                    dbCommand.Parameters.Add(new SqlParameter("@activity_year", activityYear));
                    dbCommand.Parameters.Add(p2);
                    database.ExecuteNonQuery(dbCommand);
                    // Read once ExecuteNonQuery has returned, when output values are available; a
                    // database null becomes "" through ToString.
                    footer = dbCommand.Parameters["@footerCensusYear"].Value.ToString();

                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return footer;
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Follows the dispose-pattern shape; Dispose(bool) only records the flag, since no
        /// connection or reader is held between calls.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion

        #region Database Manager

        #region Manage Maps 1.0

        /// <summary>
        /// Overload taking two map IDs rather than a year; compares a temporary saved map with the
        /// last saved one through the procedure.
        /// </summary>
        public bool IsMapChanged(int tempSavedMapID, int lastSavedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            bool mapChanged = false;

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_IsMapChanged]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramTempSavedMapID = new SqlParameter("@tempSavedMapID", tempSavedMapID);
                SqlParameter paramLastSavedMapID = new SqlParameter("@lastSavedMapID", lastSavedMapID);

                dbCommand.Parameters.Add(paramTempSavedMapID);
                dbCommand.Parameters.Add(paramLastSavedMapID);

                object stored = sqlDatabase.ExecuteScalar(dbCommand);

                // bool.Parse needs the scalar's text to be "True" or "False" in any case, as a SQL
                // bit column gives; "1" or "0" would throw FormatException, which is handled and
                // leaves false.
                if (stored != null)
                    mapChanged = bool.Parse(stored.ToString());
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return mapChanged;
        }

        /// <summary>
        /// Identifies the saved map by name alone, unlike DeleteSavedMapSettingsFromDB, which uses
        /// the numeric ID; failures are handled and not rethrown.
        /// </summary>
        public bool DeleteMapByMapName(string SavedMap_mapName)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            bool returnStatus = false;

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_DeleteMapByMapName]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramSavedMapName = new SqlParameter("@SavedMapName", SavedMap_mapName);
                dbCommand.Parameters.Add(paramSavedMapName);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return returnStatus;
        }

        public bool SetMapAsTempMap(int mapID, int isTmpMap)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            bool result = false;

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = string.Format("[Procedures]..[wiz_map_SetMapAsTempMap]");

                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);
                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramMapID = new SqlParameter("@SavedMapID", mapID);

                dbCommand.Parameters.Add(paramMapID);

                SqlParameter paramIsTmpMap = new SqlParameter("@IsTmpMap", isTmpMap);
                dbCommand.Parameters.Add(paramIsTmpMap);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return result;
        }

        /// <summary>
        /// Renames a saved map by ID; failures are handled and not rethrown.
        /// </summary>
        public void RenameSavedMap(string mapName, int mapID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Format("[Procedures]..[wiz_map_renameSavedMap]");
                DbCommand dbCommand = sqlDatabase.GetSqlStringCommand(procName);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramMapName = new SqlParameter("@mapName", mapName);
                SqlParameter paramMapID = new SqlParameter("@mapID", mapID);

                dbCommand.Parameters.Add(paramMapName);
                dbCommand.Parameters.Add(paramMapID);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Return list of Saved Maps
        /// </summary>
        /// <param name="parentID"></param>
        /// <param name="userID"></param>
        /// <returns></returns>
        public List<SavedMaps> GetSavedMapListFromDB(int parentID, int userID)
        {
            // Lists the saved maps under a parent for a user, rethrowing any failure.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            List<SavedMaps> savedMaps = new List<SavedMaps>();

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_SavedMapList_get"))
                {
                    database.AddInParameter(dbCommand, "@parentID", System.Data.DbType.Int32, parentID);
                    database.AddInParameter(dbCommand, "@userID", System.Data.DbType.Int32, userID);
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        while (dataReader.Read())
                        {
                            SavedMaps savedMap = new SavedMaps();
                            // Convert.ToInt32 throws on a database null in Id, ParentId or UserId,
                            // and the exception is rethrown, so one bad row fails the whole call.
                            savedMap.ID = Convert.ToInt32(dataReader["Id"]);
                            savedMap.ParentID = Convert.ToInt32(dataReader["ParentId"]);
                            savedMap.MapName = Convert.ToString(dataReader["MapName"]);
                            savedMap.UserID = Convert.ToInt32(dataReader["UserId"]);
                            // InsertSavedMapSettingsIntoDB writes the type as number text, e.g.
                            // "1", which Enum.Parse reads back as the member with that value;
                            // member names parse too. Text that is neither throws
                            // ArgumentException, which is rethrown.
                            savedMap.SavedMapType = (SavedMapType)Enum.Parse(typeof(SavedMapType), Convert.ToString(dataReader["Type"]));
                            savedMaps.Add(savedMap);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return savedMaps;
        }

        /// <summary>
        /// Saved Maps
        /// </summary>
        /// <param name="parentID"></param>
        /// <param name="mapName"></param>
        /// <param name="mapType">User,Public or Temporary</param>
        /// <returns></returns>
        public int GetSavedMapIDFromDB(int parentID, string mapName, SavedMapType mapType)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_SavedMap_get_id"))
                {
                    database.AddInParameter(dbCommand, "@parentID", System.Data.DbType.Int32, parentID);
                    database.AddInParameter(dbCommand, "@mapName", System.Data.DbType.AnsiString, mapName);
                    // The enum is sent as its numeric text, e.g. a member whose value is 2 becomes
                    // "2", bound as fixed-length ANSI.
                    database.AddInParameter(dbCommand, "@type", System.Data.DbType.AnsiStringFixedLength, ((int)mapType).ToString());
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    // Same unboxing rule as IsDuplicate: a scalar that is not a boxed Int32 throws
                    // and the exception is rethrown; no row keeps -1.
                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        /// <summary>
        /// Returns the MapInfo column of the first row for savedID, or "" when nothing matches;
        /// failures are rethrown.
        /// </summary>
        public string GetSavedMapSettingsFromDB(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string returnValue = string.Empty;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_SavedMap_get"))
                {
                    database.AddInParameter(dbCommand, "@ID", System.Data.DbType.Int32, savedID);
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        if (dataReader.Read())
                        {
                            returnValue = Convert.ToString(dataReader["MapInfo"]);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        /// <summary>
        /// True only when ExecuteNonQuery reports exactly one affected row; zero rows, several
        /// rows, or a count the procedure suppresses, which ExecuteNonQuery reports as -1, all give
        /// false.
        /// </summary>
        public bool DeleteSavedMapSettingsFromDB(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_SavedMap_delete"))
                {
                    database.AddInParameter(dbCommand, "@ID", System.Data.DbType.Int32, savedID);
                    return database.ExecuteNonQuery(dbCommand) == 1;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
        }

        /// <summary>
        /// Inserts a saved map and returns the int the procedure selects, or -1 when it returns no
        /// row; failures are rethrown.
        /// </summary>
        public int InsertSavedMapSettingsIntoDB(int parentID, string mapName, string mapSettings, string mapID, int userID, SavedMapType mapType)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_SavedMap_insert"))
                {
                    database.AddInParameter(dbCommand, "@parentID", System.Data.DbType.Int32, parentID);
                    database.AddInParameter(dbCommand, "@mapName", System.Data.DbType.AnsiString, mapName);
                    // mapSettings and mapID are bound as AnsiString, a non-Unicode varchar
                    // parameter.
                    database.AddInParameter(dbCommand, "@mapInfo", System.Data.DbType.AnsiString, mapSettings);
                    database.AddInParameter(dbCommand, "@mapID", System.Data.DbType.AnsiString, mapID);
                    database.AddInParameter(dbCommand, "@userID", System.Data.DbType.Int32, userID);
                    // The type is stored as the enum's number text, the form GetSavedMapListFromDB
                    // parses back.
                    database.AddInParameter(dbCommand, "@type", System.Data.DbType.AnsiStringFixedLength, ((int)mapType).ToString());
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        /// <summary>
        /// Stores a print-layout value for a saved map. layoutKey is sent by its enum member name
        /// through ToString, not its number, so renaming a PrintLayoutKeys member changes the key
        /// written and stops earlier rows from matching on read.
        /// </summary>
        public int InsertPrintLayoutSettingsIntoDB(string layoutSettings, int savedMapID, PrintLayoutKeys layoutKey)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_Layout_insert"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, layoutKey.ToString());
                    database.AddInParameter(dbCommand, "@value", System.Data.DbType.AnsiString, layoutSettings);
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    // Returns the inserted row's scalar as an int, or -1 when none comes back.
                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        /// <summary>
        /// Reads back a value written by InsertPrintLayoutSettingsIntoDB for the same map ID and
        /// key name, or "" when none is stored.
        /// </summary>
        public string GetPrintLayoutSettingsFromDB(int savedMapID, PrintLayoutKeys layoutKey)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string returnValue = string.Empty;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_Layout_get"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, layoutKey.ToString());
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        if (dataReader.Read())
                        {
                            returnValue = Convert.ToString(dataReader["Value"]);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return returnValue;
        }

        /// <summary>
        /// Theme values are keyed by saved map, the key's member name and themeName; themeName is
        /// bound as fixed-length ANSI.
        /// </summary>
        public int InsertMapsThemeSettingsIntoDB(string themeSettings, int savedMapID, MapsThemeKeys themeKey, string themeName)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsThemes_insert"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, themeKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, themeName);
                    database.AddInParameter(dbCommand, "@value", System.Data.DbType.AnsiString, themeSettings);
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the Value column for one map, key and theme name, or "" when no row matches.
        /// </summary>
        public string GetMapsThemeSettingsFromDB(int savedMapID, MapsThemeKeys themeKey, string themeName)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string returnValue = string.Empty;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsThemes_get"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, themeKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, themeName);
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        if (dataReader.Read())
                        {
                            returnValue = Convert.ToString(dataReader["Value"]);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        public IDataReader GetMapsThemeSettingsFromDB(int savedMapID, MapsThemeKeys themeKey)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            IDataReader dataReader = null;
            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsThemes_get"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, themeKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, "");
                    dataReader = database.ExecuteReader(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return dataReader;
        }

        /// <summary>
        /// Layer values follow the same keying as themes: saved map, the key's member name and
        /// layerName.
        /// </summary>
        public int InsertMapsLayerSettingsIntoDB(string layerSettings, int savedMapID, MapsLayerKeys layerKey, string layerName)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            int returnValue = -1;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsLayers_insert"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, layerKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, layerName);
                    database.AddInParameter(dbCommand, "@value", System.Data.DbType.AnsiString, layerSettings);
                    // Same int-or--1 scalar rule as the other insert methods.
                    object _returnValue = database.ExecuteScalar(dbCommand);

                    if (_returnValue != null)
                        returnValue = (int)_returnValue;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the Value column for one map, key and layer name, or "" when no row matches.
        /// </summary>
        public string GetMapsLayerSettingsFromDB(int savedMapID, MapsLayerKeys layerKey, string layerName)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string returnValue = string.Empty;

            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsLayers_get"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, layerKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, layerName);
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        if (dataReader.Read())
                        {
                            returnValue = Convert.ToString(dataReader["Value"]);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }

            return returnValue;
        }

        public IDataReader GetMapsLayerSettingsFromDB(int savedMapID, MapsLayerKeys layerKey)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            IDataReader dataReader = null;
            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapsLayers_get"))
                {
                    database.AddInParameter(dbCommand, "@savedMapID", System.Data.DbType.Int32, savedMapID);
                    database.AddInParameter(dbCommand, "@key", System.Data.DbType.AnsiStringFixedLength, layerKey.ToString());
                    database.AddInParameter(dbCommand, "@name", System.Data.DbType.AnsiStringFixedLength, "");
                    dataReader = database.ExecuteReader(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return dataReader;
        }

        /// <summary>
        /// Returns the PropValue column of the first row for a map ID string and property ID, or ""
        /// when none; failures are rethrown.
        /// </summary>
        public string GetMapPropsValueFromDB(string mapID, int propID)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            string returnValue = string.Empty;
            try
            {
                Database database = new SqlDatabase(ConnectionString);

                using (DbCommand dbCommand = database.GetStoredProcCommand("Procedures.dbo.wiz_map_MapProps_get"))
                {
                    database.AddInParameter(dbCommand, "@ID", System.Data.DbType.Int32, propID);
                    // The map ID travels as fixed-length ANSI text, while the property ID is an
                    // Int32.
                    database.AddInParameter(dbCommand, "@MapID", System.Data.DbType.AnsiStringFixedLength, mapID);
                    using (IDataReader dataReader = database.ExecuteReader(dbCommand))
                    {
                        if (dataReader.Read())
                        {
                            returnValue = Convert.ToString(dataReader["PropValue"]);
                        }

                        dataReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return returnValue;
        }
        #endregion

        #region Save Coordinate 2.5 November2011

        /// <summary>
        /// Save the Current LAR
        /// </summary>
        /// <param name="currentLAR"></param>
        /// <param name="UserID"></param>
        /// <param name="Key"></param>
        /// <param name="Name"></param>
        /// <param name="IsDelete"></param>
        public void SaveCurrentLARInfo(DefaultLarInfo currentLAR, int UserID, string Key, string Name, int IsDelete)
        {
            // Serialises currentLAR to XML in memory, turns the bytes into a string with
            // MapState.UTF8ByteArrayToString and stores it through the same user-settings
            // procedure as SaveUsersSettings; GetSavedCurrenLARFromDB reads it back with the same
            // Key.
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                MemoryStream stream = new MemoryStream();

                // The serializer is built for the runtime type of currentLAR; a null currentLAR
                // throws inside the try and nothing is saved.
                XmlSerializer serializer = new XmlSerializer(currentLAR.GetType());
                serializer.Serialize(stream, currentLAR);

                string xml = MapState.UTF8ByteArrayToString(stream.ToArray());

                // Flush and Close run after ToArray has already copied the bytes, so the string is
                // complete.
                stream.Flush();
                stream.Close();

                string procName = string.Empty;
                // Same procedure and parameter names as SaveUsersSettings, with the XML as @Value.
                procName = "[Procedures]..[wiz_map_UserSettings_add]";


                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramUserId = new SqlParameter("@Userid", UserID);
                SqlParameter paramKey = new SqlParameter("@Key", Key);
                SqlParameter paramValue = new SqlParameter("@Value", xml);
                SqlParameter paramName = new SqlParameter("@Name", Name);
                SqlParameter paramIsDelete = new SqlParameter("@IsDelete", IsDelete);

                dbCommand.Parameters.Add(paramUserId);
                dbCommand.Parameters.Add(paramKey);
                dbCommand.Parameters.Add(paramValue);
                dbCommand.Parameters.Add(paramName);
                dbCommand.Parameters.Add(paramIsDelete);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        public DefaultLarInfo GetSavedCurrenLARFromDB(int UserID, string Key)
        {
            // Starts as a new default object, which is what the caller gets back when any step
            // below throws.
            DefaultLarInfo returnValue = new DefaultLarInfo();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_UserSettings_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramUserId = new SqlParameter("@Userid", UserID);
                SqlParameter paramKey = new SqlParameter("@Key", Key);

                dbCommand.Parameters.Add(paramUserId);
                dbCommand.Parameters.Add(paramKey);
                string layoutSettings = string.Empty;
                MemoryStream xml_stream = null;

                // The cast needs the scalar to be a string or null: no row gives null, which leads
                // to a null result; a database null makes the cast throw, which is handled and
                // leaves the default object as the result.
                layoutSettings = (string)sqlDatabase.ExecuteScalar(dbCommand);

                if (!string.IsNullOrEmpty(layoutSettings))
                {
                    // Every occurrence of the text "&#x1" is removed from the stored XML before it
                    // is parsed.
                    layoutSettings = layoutSettings.Replace("&#x1", "");
                    XmlSerializer serializer = new XmlSerializer(returnValue.GetType());
                    xml_stream = new System.IO.MemoryStream(MapState.StringToUTF8ByteArray(layoutSettings));

                    System.Xml.XmlTextWriter xtw = new System.Xml.XmlTextWriter(xml_stream, System.Text.Encoding.UTF8);

                    // Deserialize reads from the start of the new stream; XML whose root does not
                    // match DefaultLarInfo throws, is handled, and the default object is returned.
                    returnValue = (DefaultLarInfo)serializer.Deserialize(xml_stream);
                    xml_stream.Flush();
                    xml_stream.Close();
                }
                else
                {
                    // No stored value returns null, which differs from the failure path that
                    // returns a new DefaultLarInfo.
                    returnValue = null;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return returnValue;
        }
        #endregion

        #region Branch Code

        /// <summary>
        /// Returns the coloumns of data for the selected LAR File
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <returns></returns>
        public DataTable GetAllLARDataColumnFromDB(string CurrentLARDB)
        {
            // Returns the first table the column procedure gives for the LAR database named by the
            // argument, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet AllLARDataColumnSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CurrentLAR_Column_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                string currentLARDB = string.Empty;
                currentLARDB = CurrentLARDB;

                // Uses the argument here, not LARMapInfo.
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);

                dbCommand.Parameters.Add(paramCurrentLARDB);

                AllLARDataColumnSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (AllLARDataColumnSet.Tables.Count <= 0) return null;

            return AllLARDataColumnSet.Tables[0];
        }

        /// <summary>
        /// Returns the details to all the saved files 
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <param name="BranchFileMode"></param>
        /// <returns></returns>
        public DataTable GetAllCoustomCoordinateFileFromDB(string CurrentLARDB, int BranchFileMode)
        {
            // Returns the saved custom-coordinate files as the first result table, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet FileSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustomCoordinateFile_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                string currentLARDB = string.Empty;

                // @CurrentLARDB comes from LARMapInfo.LARInfo, or "" when no LAR file is loaded;
                // BranchFileMode is sent as given.
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter paramFileMode = new SqlParameter("@BranchFileMode", BranchFileMode);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramFileMode);

                FileSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (FileSet.Tables.Count <= 0) return null;

            return FileSet.Tables[0];
        }

        /// <summary>
        /// Return the details of the selected file.
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public DataTable GetCoustomCoordinateFileFromDB(string filename)
        {
            // Looks up one custom-coordinate file by its name alone and returns its first result
            // table, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet coustomCoordFileSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustomCoordinateFileByName_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                string currentLARDB = string.Empty;

                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }
                SqlParameter paramFileName = new SqlParameter("@CustomCoordinateFileName", filename);

                dbCommand.Parameters.Add(paramFileName);

                coustomCoordFileSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (coustomCoordFileSet.Tables.Count <= 0) return null;

            return coustomCoordFileSet.Tables[0];
        }

        /// <summary>
        /// Returns the data with the selected filters from the Lar Table
        /// </summary>
        /// <param name="CustCoordinateDB"></param>
        /// <param name="LabelColumnName"></param>
        /// <param name="LARFilter"></param>
        /// <param name="GeogFilter"></param>
        /// <param name="AssessmentFilter"></param>
        /// <param name="LARTabAlias"></param>
        /// <param name="GeogTabAlias"></param>
        /// <param name="AssessTabAlias"></param>
        /// <returns></returns>
        public DataTable GetCustCoordFilterPoint(string CustCoordinateDB, string LabelColumnName, string LARFilter, string GeogFilter, string AssessmentFilter,
            string LARTabAlias, string GeogTabAlias, string AssessTabAlias)
        {
            // Returns the custom-coordinate records that match the LAR, geography and assessment
            // filters, which are sent as separate text parameters together with the table aliases
            // bound below.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet fileDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_getCustCoordRecord_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramLabelColumn = new SqlParameter("@LabelColumn", LabelColumnName);
                SqlParameter paramCustomCordDB = new SqlParameter("@customCordDatabase", CustCoordinateDB);
                SqlParameter paramFilterLar = new SqlParameter("@filterLar", LARFilter);
                SqlParameter paramFilterGeog = new SqlParameter("@filterGeog", GeogFilter);
                SqlParameter paramFilterAssess = new SqlParameter("@filterAssess", AssessmentFilter);
                SqlParameter paramLarTabAlias = new SqlParameter("@larTableAlias", LARTabAlias);
                SqlParameter paramAssessTabAlias = new SqlParameter("@assessTableAlias", AssessTabAlias);

                // Seven parameters are added by name for the procedure.
                dbCommand.Parameters.Add(paramLabelColumn);
                dbCommand.Parameters.Add(paramCustomCordDB);
                dbCommand.Parameters.Add(paramFilterLar);
                dbCommand.Parameters.Add(paramFilterGeog);
                dbCommand.Parameters.Add(paramFilterAssess);
                dbCommand.Parameters.Add(paramLarTabAlias);

                dbCommand.Parameters.Add(paramAssessTabAlias);

                fileDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (fileDataSet.Tables.Count <= 0) return null;
            return fileDataSet.Tables[0];
        }

        /// <summary>
        /// Returns the point with matching id from the stored file table
        /// </summary>
        /// <param name="CustCoordID"></param>
        /// <returns></returns>
        public DataTable GetCustCoordPoint(string CustCoordID)
        {
            // Returns the first table for one custom-coordinate ID, which travels as a string, or
            // null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet fileDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustCoordPoint_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCustCordId = new SqlParameter("@CustCordId", CustCoordID);

                dbCommand.Parameters.Add(paramCustCordId);

                fileDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (fileDataSet.Tables.Count <= 0) return null;
            return fileDataSet.Tables[0];
        }

        /// <summary>
        /// Returns the Category for the income bins for the tract.
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <returns></returns>
        public DataTable GetIncometractCategory(string CurrentLARDB)
        {
            // Returns the tract income categories for the LAR database named by the argument, or
            // null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet FileSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_getIncometractCategory]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", CurrentLARDB);

                dbCommand.Parameters.Add(paramCurrentLARDB);

                FileSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (FileSet.Tables.Count <= 0) return null;

            return FileSet.Tables[0];
        }

        /// <summary>
        /// Insert the Points from the dialog box to the table store in customer database
        /// </summary>
        /// <param name="CustCoordPointData"></param>
        public void SaveCoustomCoordinatePointInDB(DataTable CustCoordPointData)
        {
            // Bulk-inserts the given point rows into the points table; failures are handled and
            // not rethrown.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                // SqlBulkCopy here is the type aliased in the using directives, not the
                // System.Data.SqlClient class; it is built from the connection string with the
                // TableLock option.
                SqlBulkCopy objBulkCopy = new SqlBulkCopy(ConnectionString, SqlBulkCopyOptions.TableLock);

                objBulkCopy.DestinationTableName = "[ObjectStore].[dbo].[map_CustCordPoints]";

                // A null or empty table writes nothing and returns quietly.
                if (CustCoordPointData != null && CustCoordPointData.Rows.Count > 0)
                {
                    // Each source column maps to a destination column of the same name, so every
                    // column of CustCoordPointData must exist in map_CustCordPoints.
                    foreach (System.Data.DataColumn column in CustCoordPointData.Columns)
                    {
                        SqlBulkCopyColumnMapping mapping = new SqlBulkCopyColumnMapping(column.ColumnName, column.ColumnName);
                        objBulkCopy.ColumnMappings.Add(mapping);
                    }
                    // The copy's timeout is raised to 180 before the rows are written.
                    objBulkCopy.BulkCopyTimeout = 180;
                    objBulkCopy.WriteToServer(CustCoordPointData);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Update the Name or STyle of the Selected File
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <param name="SeletedFileName"></param>
        /// <param name="StyleString"></param>
        /// <param name="CustCoordID"></param>
        public void UpdateCoustomCoordinateFileInDB(string CurrentLARDB, string SeletedFileName,
            string StyleString, string CustCoordID)
        {
            // Updates the name and style of a custom-coordinate file identified by CustCoordID.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustomCoordinateFile_update]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                string currentLARDB = string.Empty;

                // @CurrentLARDB is taken from LARMapInfo.LARInfo, or "" when no LAR file is
                // loaded.
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }

                SqlParameter param_CurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter param_Style = new SqlParameter("@Style", StyleString);
                SqlParameter param_Name = new SqlParameter("@Name", SeletedFileName);
                SqlParameter param_CustCordId = new SqlParameter("@CustCordId", CustCoordID);

                dbCommand.Parameters.Add(param_CurrentLARDB);
                dbCommand.Parameters.Add(param_Style);
                dbCommand.Parameters.Add(param_Name);
                dbCommand.Parameters.Add(param_CustCordId);
                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Return the infor of the lat column from the customer db to create the points.
        /// </summary>
        /// <param name="LarName"></param>
        /// <param name="isGeocodable"></param>
        /// <returns></returns>
        public DataTable GetCustCoordLarDataInfoFromDB(string LarName, bool isGeocodable)
        {
            // Returns the LAR information the procedure gives for a LAR path and the isGeocodable
            // flag, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet LarDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CustCoord_LARDBInfo_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter param_LarPath = new SqlParameter("@LarPath", LarName);

                // The bool is bound directly, so it reaches the procedure as a bit value.
                SqlParameter param_isGeocodable = new SqlParameter("@IsGeocodable", isGeocodable);

                dbCommand.Parameters.Add(param_LarPath);
                dbCommand.Parameters.Add(param_isGeocodable);

                LarDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (LarDataSet.Tables.Count <= 0) return null;

            return LarDataSet.Tables[0];
        }

        /// <summary>
        /// Delete the Saved File
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <param name="CustCoordID"></param>
        public void DeleteCoustomCoordinateFileInDB(string CurrentLARDB, string CustCoordID)
        {
            // Deletes a custom-coordinate file by ID; failures are handled and not rethrown.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;



                procName = "[Procedures]..[wiz_map_CustomCoordinateFile_delete]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                string currentLARDB = string.Empty;

                // @CurrentLARDB is taken from LARMapInfo.LARInfo, or "" when none is loaded.
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }

                SqlParameter param_CurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter param_CustCordId = new SqlParameter("@CustCordId", CustCoordID);

                dbCommand.Parameters.Add(param_CurrentLARDB);
                dbCommand.Parameters.Add(param_CustCordId);

                sqlDatabase.ExecuteNonQuery(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// This method will check whether the latitude column contains a value or else NotNull value for THe LAr data.
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <param name="Column"></param>
        /// <returns></returns>
        public DataTable CheckCoordinateLARFileInDB(string CurrentLARDB, string Column)
        {
            // Runs the latitude-column check for a LAR database and column name and returns the
            // first result table, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet coordGeocodableLarSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_CheckCordinateLAR_File_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", CurrentLARDB);
                SqlParameter paramLatColumn = new SqlParameter("@LatColumn", Column);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramLatColumn);

                coordGeocodableLarSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (coordGeocodableLarSet.Tables.Count <= 0) return null;

            return coordGeocodableLarSet.Tables[0];
        }

        /// <summary>
        /// This will return the information of the lar data having lat long value.
        /// </summary>
        /// <param name="CurrentLARDB"></param>
        /// <returns></returns>
        public DataTable CreatePointsFromLatLong(string CurrentLARDB)
        {
            // Runs a read procedure for the LAR database and returns its first table, or null; no
            // points are created by this method itself.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet latLongLarSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_LAR_LATLON_Values_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", CurrentLARDB);

                dbCommand.Parameters.Add(paramCurrentLARDB);

                latLongLarSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (latLongLarSet.Tables.Count <= 0) return null;

            return latLongLarSet.Tables[0];
        }
        #endregion

        /// <summary>
        /// Gets single row for demographic by var name and var source.
        /// </summary>
        /// <param name="varName"></param>
        /// <param name="varSource"></param>
        /// <returns></returns>
        public DataTable GetDemogVarInfo(string varName, string varSource)
        {
            // Returns the demographic variable row for a name and source, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet demogVarsSet = new DataSet();
            try
            {
                // With no connection string set, nothing runs and the method returns null.
                if (!string.IsNullOrEmpty(ConnectionString))
                {
                    SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                    string procName = string.Empty;
                    procName = "[Procedures]..[wiz_map_DemogVars_get_by_var]";
                    DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                    SqlParameter paramVarName = new SqlParameter("@VarName", varName);
                    SqlParameter paramVarSource = new SqlParameter("@VarSource", varSource);
                    dbCommand.Parameters.Add(paramVarName);
                    dbCommand.Parameters.Add(paramVarSource);
                    demogVarsSet = sqlDatabase.ExecuteDataSet(dbCommand);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (demogVarsSet.Tables.Count <= 0) return null;
            return demogVarsSet.Tables[0];
        }

        /// <summary>
        /// Returns demographic filter table
        /// </summary>
        /// <returns></returns>
        public DataTable GetDemogVarsAggregateExpr(string VarName, string VarSource)
        {
            // Returns the filter or aggregate table for a demographic variable name and source, or
            // null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet demogVarsSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_DemogVars_Filter_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                SqlParameter paramVarName = new SqlParameter("@VarName", VarName);
                SqlParameter paramVarSource = new SqlParameter("@VarSource", VarSource);

                dbCommand.Parameters.Add(paramVarName);
                dbCommand.Parameters.Add(paramVarSource);

                demogVarsSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (demogVarsSet.Tables.Count <= 0) return null;
            return demogVarsSet.Tables[0];
        }

        /// <summary>
        /// Builds the demographic variable tree under a parent, limited by the current user's
        /// licences and the instance's census and activity years.
        /// </summary>
        public List<DemogVars> GetMapDataTree(string parentID)
        {
            List<DemogVars> mapDataTree = new List<DemogVars>();
            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);
                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_DemogVars_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                SqlParameter paramParentPath = new SqlParameter("@ParentPath", parentID);
                // The three licence flags are bit parameters, filled with 0 or 1 below.
                SqlParameter paramCensusYear = new SqlParameter("@censusYear", SqlDbType.Int);
                SqlParameter paramIsBusLicense = new SqlParameter("@isBusLicense", SqlDbType.Bit);
                SqlParameter paramIsProjLicense = new SqlParameter("@isProjLicense", SqlDbType.Bit);
                SqlParameter paramIsTranLicense = new SqlParameter("@isTranLicense", SqlDbType.Bit);

                // Taken from the instance property, not from an argument, so it must be set before
                // this call.
                paramCensusYear.Value = CensusYear;
                // Each licence held by MapState.CurrentUser becomes 1, otherwise 0.
                if (MapState.CurrentUser.IsBusinessDemogLicensned)
                    paramIsBusLicense.Value = 1;
                else
                    paramIsBusLicense.Value = 0;

                if (MapState.CurrentUser.IsProjectedGeoDemogLicensned)
                    paramIsProjLicense.Value = 1;
                else
                    paramIsProjLicense.Value = 0;

                if (MapState.CurrentUser.IsTransitionalDemogLicensned)
                    paramIsTranLicense.Value = 1;
                else
                    paramIsTranLicense.Value = 0;

                // Only a granted licence is re-checked against the year pair, and the cast works
                // because Value was just set to a boxed int. The transitional licence is not
                // re-checked.
                if ((int)paramIsBusLicense.Value == 1)
                {
                    // E.g. with CensusYear 2010 and ActivityYear 2011 a licensed user still sends
                    // 0, while 2010 and 2012 keep 1.
                    paramIsBusLicense.Value = pIsBusDemogViewableInMap(CensusYear, ActivityYear);
                }
                if ((int)paramIsProjLicense.Value == 1)
                {
                    paramIsProjLicense.Value = pIsProjectedDemogViewableInMap(CensusYear, ActivityYear);
                }

                dbCommand.Parameters.Add(paramParentPath);
                dbCommand.Parameters.Add(paramCensusYear);
                dbCommand.Parameters.Add(paramIsBusLicense);
                dbCommand.Parameters.Add(paramIsProjLicense);
                dbCommand.Parameters.Add(paramIsTranLicense);
                using (IDataReader dataReader = sqlDatabase.ExecuteReader(dbCommand))
                {
                    while (dataReader.Read())
                    {
                        DemogVars varInfo = new DemogVars();
                        // DisplayOrder and IsNumaric go through Convert.ToInt32, which throws on a
                        // database null; the handler then returns the rows read so far.
                        varInfo.DisplayOrder = Convert.ToInt32(dataReader["DisplayOrder"]);
                        varInfo.ParentID = Convert.ToString(dataReader["ParentID"]);
                        varInfo.VarName = Convert.ToString(dataReader["VarName"]);
                        varInfo.FieldName = Convert.ToString(dataReader["FieldName"]);
                        varInfo.AggregateExpr = Convert.ToString(dataReader["AggregateExpr"]);
                        varInfo.Tables = Convert.ToString(dataReader["Tables"]);
                        varInfo.USCensusYear = Convert.ToString(dataReader["USCensusYear"]);
                        varInfo.IsNumaric = Convert.ToInt32(dataReader["IsNumaric"]);
                        varInfo.HasChild = Convert.ToString(dataReader["HasChild"]);
                        mapDataTree.Add(varInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return mapDataTree;
        }

        /// <summary>
        /// Business demographics are withheld (0) for three census/activity pairs: 2000/2012,
        /// 2010/2010 and 2010/2011; every other pair, e.g. 2010/2012 or the defaults 0/0, gives 1.
        /// </summary>
        private int pIsBusDemogViewableInMap(int CensusYear, int ActivityYear)
        {
            if (CensusYear == 2000 && ActivityYear == 2012)
                return 0;
            if (CensusYear == 2010 && ActivityYear == 2010)
                return 0;
            if (CensusYear == 2010 && ActivityYear == 2011)
                return 0;
            return 1;
        }

        /// <summary>
        /// Projected demographics follow exactly the same three exceptions.
        /// </summary>
        private int pIsProjectedDemogViewableInMap(int CensusYear, int ActivityYear)
        {
            return pIsBusDemogViewableInMap(CensusYear, ActivityYear);
        }

        /// <summary>
        /// Returns data from the stored procedure as the 
        /// datatable.
        /// </summary>
        /// <param name="LARDB"></param>
        /// <param name="tableName"></param>
        /// <param name="searchWhere"></param>
        /// <param name="bankType"></param>
        /// <param name="branchAmntOperator"></param>
        /// <param name="branchAmount"></param>
        /// <param name="branchAmntothr"></param>
        /// <param name="branchLocOpt"></param>
        /// <param name="instituteOrHolding"></param>
        /// <returns></returns>
        public DataTable BranchMappingInstitutionData(string LARDB, string tableName, string searchWhere, string bankType,
                                                                 string branchAmntOperator, string branchAmount, string branchAmntothr,
                                                                 int branchLocOpt, string instituteOrHolding, int boolReturnCoord,
                                                                 string instituteIds, string holdingIds, string assessmentString, int boolResturnBin, string groupByColumn)
        {

            // Passes its fifteen arguments, plus the loaded LAR database, through to the
            // institution procedure and returns the first result table, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet branchMappingInstitutionDataSet = new DataSet();

            try
            {
                string currentLARDB = string.Empty;

                // @CurrentLARDB is the loaded LAR database, sent alongside the LARDB argument; it
                // is "" when no LAR file is loaded.
                if (LARMapInfo.LARInfo != null)
                {
                    currentLARDB = LARMapInfo.LARInfo.Database;
                }

                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_BranchMappingInstitution_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                SqlParameter paramLARDB = new SqlParameter("@LARDB", LARDB);
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLARDB", currentLARDB);
                SqlParameter paramTableName = new SqlParameter("@tablename", tableName);
                SqlParameter paramSearchWhere = new SqlParameter("@searchWhere", searchWhere);
                SqlParameter paramBankType = new SqlParameter("@banktype", bankType);
                SqlParameter paramBranchAmntOper = new SqlParameter("@branchamntOperator", branchAmntOperator);
                SqlParameter paramBranchAmount = new SqlParameter("@branchAmnt", branchAmount);
                SqlParameter paramBranchAmountothr = new SqlParameter("@branchAmtothr", branchAmntothr);
                SqlParameter paramBranchLocopt = new SqlParameter("@branchLocation", branchLocOpt);
                SqlParameter paramInstituteOrHolding = new SqlParameter("@instituteOrHolding", instituteOrHolding);
                SqlParameter paramReturnCoord = new SqlParameter("@returnCoord", boolReturnCoord);
                SqlParameter paramInstituteIds = new SqlParameter("@instituteIds", instituteIds);
                SqlParameter paramHoldingIds = new SqlParameter("@holdingIds", holdingIds);
                SqlParameter paramAssessmentString = new SqlParameter("@assessmentString", assessmentString);
                SqlParameter paramReturnBinValue = new SqlParameter("@returnBinValue", boolResturnBin);
                SqlParameter paramGroupByColumn = new SqlParameter("@groupByColumn", groupByColumn);

                dbCommand.Parameters.Add(paramLARDB);
                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramTableName);
                dbCommand.Parameters.Add(paramSearchWhere);
                dbCommand.Parameters.Add(paramBankType);
                dbCommand.Parameters.Add(paramBranchAmntOper);
                dbCommand.Parameters.Add(paramBranchAmount);
                dbCommand.Parameters.Add(paramBranchAmountothr);
                dbCommand.Parameters.Add(paramBranchLocopt);
                dbCommand.Parameters.Add(paramInstituteOrHolding);
                dbCommand.Parameters.Add(paramReturnCoord);
                dbCommand.Parameters.Add(paramInstituteIds);
                dbCommand.Parameters.Add(paramHoldingIds);
                dbCommand.Parameters.Add(paramAssessmentString);
                dbCommand.Parameters.Add(paramReturnBinValue);
                dbCommand.Parameters.Add(paramGroupByColumn);
                // The command timeout comes from ConstantHelper rather than the default used by
                // the other calls here.
                dbCommand.CommandTimeout = ConstantHelper.BranchMappingInstitutionExecution_Timeout;

                branchMappingInstitutionDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // Null when there is no result table, otherwise the first table only.
            if (branchMappingInstitutionDataSet.Tables.Count <= 0) return null;
            return branchMappingInstitutionDataSet.Tables[0];
        }


        /// <summary>
        /// Returns the first table of the branch-mapping data source for a database and table, with
        /// getAgencyCode passed as an int; null when there is none.
        /// </summary>
        public DataTable BranchMappingDataSource(string database, string tableName, int getAgencyCode)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            DataSet branchMappingDataSourceDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_BranchMappingDataSource_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);
                SqlParameter paramGetAgencyCode = new SqlParameter("@getAgencyCode", getAgencyCode);
                SqlParameter paramDatabase = new SqlParameter("@database", database);
                SqlParameter paramTableName = new SqlParameter("@tableName", tableName);

                dbCommand.Parameters.Add(paramGetAgencyCode);
                dbCommand.Parameters.Add(paramDatabase);
                dbCommand.Parameters.Add(paramTableName);

                branchMappingDataSourceDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (branchMappingDataSourceDataSet.Tables.Count <= 0) return null;
            return branchMappingDataSourceDataSet.Tables[0];
        }
        #region TimeScale
        /// <summary>
        /// Returns the time scale date fields.
        /// </summary>
        /// <param name="currentLARDB"></param>
        /// <returns></returns>
        public DataTable TimeScaleDateFieldList(string currentLARDB)
        {
            // Returns the date fields of a LAR database for the time scale, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet timeScaleDateFieldList = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_TimeScaleDateFieldList_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                // The list procedures take @CurrentLarDB, while the LAR data procedures further
                // down take @Current_File_Name.
                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLarDB", currentLARDB);

                dbCommand.Parameters.Add(paramCurrentLARDB);

                timeScaleDateFieldList = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (timeScaleDateFieldList.Tables.Count <= 0) return null;

            return timeScaleDateFieldList.Tables[0];
        }

        /// <summary>
        /// Returns the years
        /// </summary>
        /// <param name="currentLARDB"></param>
        /// <param name="analysisField"></param>
        /// <returns></returns>
        public DataTable TimeScaleYearsList(string currentLARDB, string analysisField)
        {
            // Returns the year values for one date field, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet TimeScaleYearDataset = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_TimeScaleYearValues_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLarDB", currentLARDB);
                SqlParameter paramAnalysisField = new SqlParameter("@analysisField", analysisField);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramAnalysisField);

                TimeScaleYearDataset = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (TimeScaleYearDataset.Tables.Count <= 0) return null;

            return TimeScaleYearDataset.Tables[0];
        }

        /// <summary>
        /// Returns the range of year to show in the range drop down of the Year scale
        /// </summary>
        /// <param name="currentLARDB">The File</param>
        /// <param name="analysisField">The Date Fiedl</param>
        /// <param name="year">Year</param>
        /// <param name="singleYear">Range of years</param>
        /// <returns></returns>
        public DataTable TimeScaleYearInterval(string currentLARDB, string analysisField, int year, int singleYear)
        {
            // Returns the year intervals for the range drop-down, given a start year and the
            // singleYear value, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet TimeScaleYearIntervalDataset = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_TimeScaleYearIntervals_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@CurrentLarDB", currentLARDB);
                SqlParameter paramAnalysisField = new SqlParameter("@analysisField", analysisField);
                SqlParameter paramYear = new SqlParameter("@Year", year);
                SqlParameter paramSingleYears = new SqlParameter("@singleYear", singleYear);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramAnalysisField);
                dbCommand.Parameters.Add(paramYear);
                dbCommand.Parameters.Add(paramSingleYears);

                TimeScaleYearIntervalDataset = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (TimeScaleYearIntervalDataset.Tables.Count <= 0) return null;

            return TimeScaleYearIntervalDataset.Tables[0];
        }

        /// <summary>
        /// Gets the LAR Data for the respective month of respective year.
        /// </summary>
        /// <param name="currentLARDB"></param>
        /// <param name="analysisField"></param>
        /// <param name="month"></param>
        /// <param name="year"></param>
        /// <returns></returns>
        public DataTable TimeScaleLARDataByMonth(string currentLARDB, string analysisField, int month, int year)
        {
            // Returns LAR rows for one month of one year of the analysis field, or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet TimeScaleDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_TimeScaleLARDataByMonth_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                // The data procedures name their inputs @Current_File_Name and
                // @AnalysisField_Name; names must match the procedure exactly, since parameters
                // are bound by name.
                SqlParameter paramCurrentLARDB = new SqlParameter("@Current_File_Name", currentLARDB);
                SqlParameter paramAnalysisField = new SqlParameter("@AnalysisField_Name", analysisField);
                SqlParameter paramMonth = new SqlParameter("@Month", month);
                SqlParameter paramYear = new SqlParameter("@Year", year);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramAnalysisField);
                dbCommand.Parameters.Add(paramMonth);
                dbCommand.Parameters.Add(paramYear);

                TimeScaleDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (TimeScaleDataSet.Tables.Count <= 0) return null;

            return TimeScaleDataSet.Tables[0];
        }

        /// <summary>
        /// Gets the LAR Data for the selected quarter.
        /// </summary>
        /// <param name="currentLARDB"></param>
        /// <param name="analysisField"></param>
        /// <param name="quarter">Quarter 1 or 2 or 3 or 4</param>
        /// <param name="year"></param>
        /// <returns></returns>
        public DataTable TimeScaleLARDataByQuarter(string currentLARDB, string analysisField, int quarter, int year)
        {
            // Returns LAR rows for one quarter of one year; quarter is sent as given, without a
            // range check here.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet TimeScaleDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;

                procName = "[Procedures]..[wiz_map_TimeScaleLARDataByQuarter_get]";
                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@Current_File_Name", currentLARDB);
                SqlParameter paramAnalysisField = new SqlParameter("@AnalysisField_Name", analysisField);
                SqlParameter paramQuarter = new SqlParameter("@Quarter", quarter);
                SqlParameter paramYear = new SqlParameter("@Year", year);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramAnalysisField);
                dbCommand.Parameters.Add(paramQuarter);
                dbCommand.Parameters.Add(paramYear);

                TimeScaleDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (TimeScaleDataSet.Tables.Count <= 0) return null;

            return TimeScaleDataSet.Tables[0];
        }

        /// <summary>
        /// Gets the LAR Data for the selected year.
        /// </summary>
        /// <param name="currentLARDB"></param>
        /// <param name="analysisField"></param>
        /// <returns></returns>
        public DataTable TimeScaleLARData(string currentLARDB, string analysisField)
        {
            // Returns LAR rows for the analysis field with no month, quarter or year limit sent,
            // or null.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataSet TimeScaleDataSet = new DataSet();
            try
            {
                SqlDatabase sqlDatabase = new SqlDatabase(ConnectionString);

                string procName = string.Empty;
                procName = "[Procedures]..[wiz_map_TimeScaleLARData_get]";

                DbCommand dbCommand = sqlDatabase.GetStoredProcCommand(procName);

                SqlParameter paramCurrentLARDB = new SqlParameter("@Current_File_Name", currentLARDB);
                SqlParameter paramAnalysisField = new SqlParameter("@AnalysisField_Name", analysisField);

                dbCommand.Parameters.Add(paramCurrentLARDB);
                dbCommand.Parameters.Add(paramAnalysisField);

                TimeScaleDataSet = sqlDatabase.ExecuteDataSet(dbCommand);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            if (TimeScaleDataSet.Tables.Count <= 0) return null;

            return TimeScaleDataSet.Tables[0];
        }

        #endregion
        #endregion
    }
}
#endregion
