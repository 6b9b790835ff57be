// Stand-in for the host program's context library (namespace WKFS.Wiz.Context): the session context that
// the host keeps for the mapping program. The host is not on this machine: these types hold what the host
// (or a caller) sets and hand it back; nothing here reads a host database or makes up a context.
using System.Collections.ObjectModel;

namespace WKFS.Wiz.Context
{
    /// <summary>
    /// The host's context, reached through static members. SetConnectionInfo keeps the connection details
    /// and returns the context the host has set, which is null while no host has set one; the wait in
    /// seconds is the host's.
    /// </summary>
    public static class ContextManager
    {
        private static CRAWizContext craContextObject;

        public static string DatabaseServer { get; set; }

        public static string DataBaseUserID { get; set; }

        public static string Password { get; set; }

        public static ChangeTracker ChangeTrackerObject { get; } = new ChangeTracker();

        /// <summary>
        /// The current context. Setting it tells the change tracker's handler, as the host does when its
        /// context changes.
        /// </summary>
        public static CRAWizContext CRAContextObject
        {
            get { return craContextObject; }
            set
            {
                craContextObject = value;
                if (ChangeTrackerObject.OnConextChanged != null)
                {
                    ChangeTrackerObject.OnConextChanged(new ChangeInfo());
                }
            }
        }

        public static CRAWizContext SetConnectionInfo(string databaseServer, string userID, int timeout, ref ChangeInfo change)
        {
            DatabaseServer = databaseServer;
            DataBaseUserID = userID;
            return CRAContextObject;
        }

        /// <summary>
        /// The host reloads the context from its database here; with no host, the context stays as set.
        /// </summary>
        public static void GetContextFromDB(ref ChangeInfo change)
        {
        }

        public class ChangeTracker
        {
            public delegate void ContextChangedHandler(ChangeInfo changeInfo);

            public ContextChangedHandler OnConextChanged;
        }
    }

    /// <summary>
    /// What changed in the host's context.
    /// </summary>
    public class ChangeInfo
    {
    }

    /// <summary>
    /// The host's session context. Years are text, as the host keeps them.
    /// </summary>
    public class CRAWizContext
    {
        public UserInfo CurrentUser { get; set; }

        public string CensusYear { get; set; }

        public string ActivityYear { get; set; }

        public LARInfo CurrentLAR { get; set; }

        public string MapDataPath { get; set; }

        public string CRAMapDataPath { get; set; }

        public string CRADataPath { get; set; }

        public Collection<Filter> Filters { get; set; } = new Collection<Filter>();
    }

    /// <summary>
    /// The signed-in user. The licence flags come from Licenses, which only the host sets: a user with no
    /// licences set has none.
    /// </summary>
    public class UserInfo
    {
        public int Id { get; set; }

        public string Name { get; set; }

        public UserLicenses Licenses { get; set; }

        public bool IsPremimumMapLicensned
        {
            get { return Licenses != null && Licenses.PremiumMap; }
        }

        public bool IsBusinessDemogLicensned
        {
            get { return Licenses != null && Licenses.BusinessDemog; }
        }

        public bool IsProjectedGeoDemogLicensned
        {
            get { return Licenses != null && Licenses.ProjectedGeoDemog; }
        }

        public bool IsTransitionalDemogLicensned
        {
            get { return Licenses != null && Licenses.TransitionalDemog; }
        }
    }

    /// <summary>
    /// The user's licences as the host grants them; all false until the host sets them.
    /// </summary>
    public class UserLicenses
    {
        public bool PremiumMap { get; set; }

        public bool BusinessDemog { get; set; }

        public bool ProjectedGeoDemog { get; set; }

        public bool TransitionalDemog { get; set; }
    }

    /// <summary>
    /// The LAR file open in the host.
    /// </summary>
    public class LARInfo
    {
        public string FullPath { get; set; }

        public string Database { get; set; }

        public string LARType { get; set; }

        public int CensusYear { get; set; }
    }

    /// <summary>
    /// A filter as the host and the map exchange it; kept in XML by the map.
    /// </summary>
    public class Filter
    {
        public string Description { get; set; }

        public string TableAlias { get; set; }

        public string WHEREClause { get; set; }

        public FilterType Type { get; set; }
    }

    public enum FilterType
    {
        None,
        Common,
        Named,
        Current,
        Lar,
        Assessment,
        GeogInformation,
        CustomExpression,
        Where
    }

    /// <summary>
    /// A census tract of an assessment area, as the map sends it to the host.
    /// </summary>
    public class Geography
    {
        public int ActivityYear { get; set; }

        public int CensusYear { get; set; }

        public string State { get; set; }

        public string County { get; set; }

        public string CensusTract { get; set; }
    }
}
