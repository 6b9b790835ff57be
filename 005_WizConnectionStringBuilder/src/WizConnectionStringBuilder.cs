/*
 * Builds database connection strings for COM callers, choosing the provider from a TLS setting in
 * this assembly's own config file, the Windows SCHANNEL protocol keys and the installed ODBC
 * drivers. GetConnectionString first runs an optional encrypted test connection, then asks
 * GetConnectionStringProvider for the provider, then assembles either ODBC-style or ADO-style
 * key/value pairs. The provider choice is cached in two static fields shared by every instance, so
 * registry and config lookups for it happen only until one selection succeeds. All settings come
 * from appSettings through GetConfigValue, which reopens the config file on each call.
 */
using Microsoft.Win32;
using System;
using System.Configuration;
using System.Data.Common;
using System.Data.SqlClient;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;

namespace WizConnectionStringBuilder
{
    /// <summary>
    /// COM clients reach this class by its ProgId, and ClassInterfaceType.None means they see only
    /// the IConnectionStringBuilder members.
    /// </summary>
    [ComVisible(true)]
    [ProgId("WKConnectionStringBuilder.ConnectionStringBuilder")]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("93f294e0-b67c-483f-ae25-077e9db60b45")]
    public class ConnectionStringBuilder : IConnectionStringBuilder
    {
        /// <summary>
        /// Each provider comes as a pair: the short value goes into Provider= for ADO-style
        /// strings, while the name is both the ODBC driver value name that IsDriverInstalled looks
        /// for and the value returned when ForFoxPro is set.
        /// </summary>
        private const string SQLOLEDB_PROVIDER = "SQLOLEDB.1";
        private const string SQLOLEDB_PROVIDER_NAME = "SQL Server";
        private const string SQLNATIVECLIENT11_PROVIDER = "SQLNCLI11";
        private const string SQLNATIVECLIENT11_PROVIDER_NAME = "SQL Server Native Client 11.0";
        private const string SQLNATIVECLIENT10_PROVIDER = "SQLNCLI10";
        private const string SQLNATIVECLIENT10_PROVIDER_NAME = "SQL Server Native Client 10.0";
        /// <summary>
        /// Only these two TLS versions are honoured from config; GetTLSVersionSupported turns
        /// anything else into the star value.
        /// </summary>
        private const string SUPPORTED_TLS_UPPER_VERSION = "1.2";
        private const string SUPPORTED_TLS_LOWER_VERSION = "1.0";
        private const string CONFIGTLSVERSIONSUPPORTED_STAR = "*";

        /// <summary>
        /// Static, so shared across instances for the life of the process; once both are non-empty,
        /// config or registry changes no longer affect the provider.
        /// </summary>
        private static string provider = String.Empty;
        private static string foxproProvider = String.Empty;

        private bool IsTLSEnabled(string supportedTlsVersion)
        {
            try
            {
                // For "1.2" this opens "...\Protocols\TLS 1.2\Client" under HKLM.
                string keyPath = string.Format("SYSTEM\\CurrentControlSet\\Control\\SecurityProviders\\SCHANNEL\\Protocols\\TLS {0}\\Client", supportedTlsVersion);
                using (RegistryKey key = Registry.LocalMachine)
                {
                    using (RegistryKey subKey = key.OpenSubKey(keyPath))
                    {
                        if (subKey == null)
                        {
                            // A missing Client key counts as enabled; an existing key with no
                            // Enabled value counts as disabled, and any exception counts as
                            // disabled.
                            return true;
                        }
                        return Convert.ToBoolean(subKey.GetValue("Enabled", false));
                    }
                }
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Looks for the name among the value names under ODBCINST.INI\ODBC Drivers, ignoring case.
        /// A missing key gives false, while other exceptions propagate to
        /// GetConnectionStringProvider and on to the caller.
        /// </summary>
        private bool IsDriverInstalled(string providerName)
        {
            try
            {
                string keyPath = @"SOFTWARE\ODBC\ODBCINST.INI";
                string[] drivers = null;
                using (RegistryKey key = Registry.LocalMachine)
                {
                    using (RegistryKey subKey = key.OpenSubKey(keyPath + @"\ODBC Drivers"))
                    {
                        if (subKey != null)
                        {
                            drivers = subKey.GetValueNames();
                        }
                    }
                }

                if (drivers == null)
                {
                    return false;
                }

                foreach (var driver in drivers)
                {
                    if (driver.ToLower() == providerName.ToLower())
                    {
                        return true;
                    }
                }
                return false;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// AppendKeyValuePair escapes or quotes the value by ODBC or ADO rules, so a password like
        /// a;b cannot split the pair. Null becomes an empty value, and every pair ends in ';' so
        /// pairs can simply be concatenated.
        /// </summary>
        private static string FormatKeyValuePair(string keyword, string value, bool useOdbcRules)
        {
            StringBuilder builder = new StringBuilder();
            DbConnectionStringBuilder.AppendKeyValuePair(builder, keyword, value ?? string.Empty, useOdbcRules);
            return builder.Append(';').ToString();
        }

        private string GetTrustServerCertificateValue()
        {
            return GetConfigValue("TrustServerCertificate");

        }

        private string GetEncryptionValue()
        {
            return GetConfigValue("Encryption");
        }

        private string GetDataTypeCompatibilityValue()
        {
            return GetConfigValue("DataTypeCompatibility");
        }

        /// <summary>
        /// The path is this assembly's own location, so OpenExeConfiguration reads the .config
        /// beside the library, not the host process's file. A missing key makes Settings[name] null
        /// and .Value throw, so any absent setting surfaces as the generic exception below, with
        /// the original error discarded.
        /// </summary>
        private string GetConfigValue(string settingName)
        {
            try
            {
                string settingValue = ((AppSettingsSection)ConfigurationManager.OpenExeConfiguration(new Uri(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath).
                        GetSection("appSettings")).Settings[settingName].Value;

                return settingValue;
            }
            catch
            {
                throw new Exception("Error reading configuration file.");
            }
        }

        /// <summary>
        /// A missing or unreadable setting, or a value such as "1.1", becomes "*", so this method
        /// never throws.
        /// </summary>
        private string GetTLSVersionSupported()
        {
            try
            {
                string tlsVersionSupported = GetConfigValue("TLSVersionSupported");
                if (tlsVersionSupported == SUPPORTED_TLS_UPPER_VERSION || tlsVersionSupported == SUPPORTED_TLS_LOWER_VERSION)
                {
                    return tlsVersionSupported;
                }
                return CONFIGTLSVERSIONSUPPORTED_STAR;
            }
            catch
            {
                return CONFIGTLSVERSIONSUPPORTED_STAR;
            }
        }

        /// <summary>
        /// Order matters: the certificate test runs first and may throw, then provider selection
        /// may throw, and only then is the string built. The local provider hides the static field
        /// of the same name.
        /// </summary>
        public string GetConnectionString(string DataSource = null, string UserID = null, string Password = null, string InitialCatalog = null,
            string PersistSecurityInfo = null, bool IncludeProvider = true, bool ForFoxPro = false)
        {
            try
            {
                testConnWithCertValidation(DataSource);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            
            string provider = GetConnectionStringProvider(ForFoxPro);
            string dataTypeCompatibility = GetDataTypeCompatibilityValue();
            string odbcSource = string.Empty;

            if (ForFoxPro)
            {
                // In this branch all five keys are always written, with null arguments becoming
                // empty values, and PersistSecurityInfo and IncludeProvider are ignored.
                odbcSource = FormatKeyValuePair("DRIVER", provider, true);
                odbcSource += FormatKeyValuePair("SERVER", DataSource, true);
                odbcSource += FormatKeyValuePair("UID", UserID, true);
                odbcSource += FormatKeyValuePair("PWD", Password, true);
                odbcSource += FormatKeyValuePair("dATABASE", InitialCatalog, true);
            }
            else
            {
                // Null arguments are left out entirely, but an empty string still produces a pair
                // such as "Data Source=;". With DataSource "srv" and UserID null, the output
                // starts "Data Source=srv;".
                odbcSource += DataSource == null ? "" : FormatKeyValuePair("Data Source", DataSource, false);
                odbcSource += UserID == null ? "" : FormatKeyValuePair("User ID", UserID, false);
                odbcSource += Password == null ? "" : FormatKeyValuePair("Password", Password, false);
                odbcSource += InitialCatalog == null ? "" : FormatKeyValuePair("Initial Catalog", InitialCatalog, false);
                odbcSource += PersistSecurityInfo == null ? "" : FormatKeyValuePair("Persist Security Info", PersistSecurityInfo, false);
                // Only the exact string "1" adds the flag; GetConfigValue throws if the setting is
                // absent, so both keys must exist in the config.
                odbcSource += GetTrustServerCertificateValue() != "1" ? "" : string.Format("TrustServerCertificate={0};", "yes");
                odbcSource += GetEncryptionValue() != "1" ? "" : string.Format("Encrypt={0};", "yes");
                // DataTypeCompatibility is written only together with Provider; when
                // IncludeProvider is false, neither appears.
                odbcSource += !IncludeProvider ? "" : FormatKeyValuePair("Provider", provider, false) + FormatKeyValuePair("DataTypeCompatibility", dataTypeCompatibility, false);

            }

            return odbcSource;
        }

        /// <summary>
        /// Selection has three modes. "*" prefers native client 11, then 10, and falls back to
        /// SQLOLEDB when neither is installed or TLS 1.2 is off. "1.2" throws instead of falling
        /// back, and "1.0" uses SQLOLEDB only if TLS 1.0 is enabled.
        /// </summary>
        public string GetConnectionStringProvider(bool ForFoxPro)
        {
            string tlsVersionSupported = string.Empty;
            // Every branch either sets both fields or throws, so after one success this whole
            // block is skipped; a failed attempt leaves both empty and is retried on the next
            // call.
            if (string.IsNullOrEmpty(provider) || string.IsNullOrEmpty(foxproProvider))
            {
                tlsVersionSupported = GetTLSVersionSupported();
                if (tlsVersionSupported == CONFIGTLSVERSIONSUPPORTED_STAR)
                {
                    if (IsTLSEnabled(SUPPORTED_TLS_UPPER_VERSION))
                    {
                        if (IsDriverInstalled(SQLNATIVECLIENT11_PROVIDER_NAME))
                        {
                            provider = SQLNATIVECLIENT11_PROVIDER;
                            foxproProvider = SQLNATIVECLIENT11_PROVIDER_NAME;
                        }
                        else if (IsDriverInstalled(SQLNATIVECLIENT10_PROVIDER_NAME))
                        {
                            provider = SQLNATIVECLIENT10_PROVIDER;
                            foxproProvider = SQLNATIVECLIENT10_PROVIDER_NAME;
                        }
                        else
                        {
                            provider = SQLOLEDB_PROVIDER;
                            foxproProvider = SQLOLEDB_PROVIDER_NAME;
                        }
                    }
                    else
                    {
                        provider = SQLOLEDB_PROVIDER;
                        foxproProvider = SQLOLEDB_PROVIDER_NAME;
                    }
                }
                else if (tlsVersionSupported == SUPPORTED_TLS_UPPER_VERSION)
                {
                    if (IsTLSEnabled(SUPPORTED_TLS_UPPER_VERSION))
                    {
                        if (IsDriverInstalled(SQLNATIVECLIENT11_PROVIDER_NAME))
                        {
                            provider = SQLNATIVECLIENT11_PROVIDER;
                            foxproProvider = SQLNATIVECLIENT11_PROVIDER_NAME;
                        }
                        else if (IsDriverInstalled(SQLNATIVECLIENT10_PROVIDER_NAME))
                        {
                            provider = SQLNATIVECLIENT10_PROVIDER;
                            foxproProvider = SQLNATIVECLIENT10_PROVIDER_NAME;
                        }
                        else
                        {
                            throw new Exception(string.Format("Your system has TLS {0} enabled, but the required ODBC driver is not found in the system", tlsVersionSupported));
                        }
                    }
                    else
                    {
                        throw new Exception(string.Format("You requested to use TLS {0}, but it is not enabled in the system", tlsVersionSupported));
                    }
                }
                else if (tlsVersionSupported == SUPPORTED_TLS_LOWER_VERSION)
                {
                    if (IsTLSEnabled(SUPPORTED_TLS_LOWER_VERSION))
                    {
                        provider = SQLOLEDB_PROVIDER;
                        foxproProvider = SQLOLEDB_PROVIDER_NAME;
                    }
                    else
                    {
                        throw new Exception(string.Format("You requested to use TLS {0}, but it is not enabled in the system", tlsVersionSupported));
                    }
                }
            }

            // ForFoxPro returns the driver name, which GetConnectionString places after DRIVER=;
            // otherwise it returns the short provider value.
            if (ForFoxPro)
            {
                return foxproProvider;
            }

            return provider;
        }


        /// <summary>
        /// check certification if neccesary
        /// </summary>
        private void testConnWithCertValidation(string DataSource)
        {
            // Config errors are swallowed here, so a missing CertValidation setting simply skips
            // the test.
            bool testConn = false;
            string server = string.Empty;
            try
            {
                string checkCert = GetConfigValue("CertValidation");
                server = DataSource;
                // A null DataSource passes the empty-string check, and the null is turned into an
                // empty data source below.
                if (checkCert == "1" && server != string.Empty)
                {                    
                    testConn = true;
                }
            }
            catch
            {
            }

            if (testConn)
            {
                // With Encrypt on and TrustServerCertificate left at its default, SqlClient
                // validates the server certificate while opening.
                var testConnString = new SqlConnectionStringBuilder
                {
                    DataSource = server ?? string.Empty,
                    InitialCatalog = "master",
                    UserID = "YOUR_USER_ID",
                    Password = "YOUR_PASSWORD",
                    Encrypt = true
                }.ConnectionString;
                try
                {
                    using (SqlConnection conn = new SqlConnection(testConnString))
                    {
                        // Opening is the whole test, and the connection is disposed at once. Any
                        // failure, including a failed login, is reported with the "Certificate
                        // error:" prefix.
                        conn.Open();
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("Certificate error: " + ex.Message);
                }
            }
        }
    }

    /// <summary>
    /// A dual interface lets COM clients call these methods either through the vtable or late-bound
    /// through IDispatch.
    /// </summary>
    [ComVisible(true)]
    [Guid("1ed8696f-6268-441c-a7b0-c7f381dee49f")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IConnectionStringBuilder
    {
        string GetConnectionString(string DataSource = null, string UserID = null, string Password = null, string InitialCatalog = null,
            string PersistSecurityInfo = null, bool IncludeProvider = true, bool ForFoxPro = false);

        string GetConnectionStringProvider(bool ForFoxPro);
    }
}
