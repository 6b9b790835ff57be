/*
 * Tests ConnectionStringBuilder by setting its inputs, then checking the strings and exception
 * messages it returns. Those inputs are the appSettings file beside its DLL, an ODBC driver list
 * and a TLS 1.2 client key in a registry kept in a temp folder, and two private static provider
 * fields. Before each test, the fields are cleared and the driver list and TLS key are reset.
 * After each test, the config file gets its shipped text back. Tests in this fixture must not run
 * in parallel, because they share the config file, the registry and the static fields.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using NUnit.Framework;
using WizConnectionStringBuilder;

namespace CSharpTests
{
    // 005: the connection-string builder reads WizConnectionStringBuilder.dll.config beside its DLL and,
    // under Mono, a registry kept in the folder named by MONO_REGISTRY_PATH.
    [TestFixture, NonParallelizable]
    public class ConnectionStringBuilderTests
    {
        /// <summary>
        /// Tests rewrite this file, so RestoreConfig puts back the text read once in
        /// UseOwnRegistry.
        /// </summary>
        static readonly string ConfigPath = typeof(ConnectionStringBuilder).Assembly.Location + ".config";
        string shippedConfig;

        [OneTimeSetUp]
        public void UseOwnRegistry()
        {
            // A new GUID in "N" form names a fresh folder on each run, so registry keys left from
            // another run are not seen.
            string folder = Path.Combine(Path.GetTempPath(), "wizcsb-registry-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", folder);
            // Read before any test rewrites the file; this is the text each TearDown restores.
            shippedConfig = File.ReadAllText(ConfigPath);
        }

        [SetUp]
        public void ForgetCachedProvider()
        {
            // Resets the builder's cached provider values so that a provider found by an earlier
            // test is not returned. ProviderIsCachedForTheProcess shows that the builder keeps
            // one. GetField returns null if a field name does not match, and SetValue then throws.
            foreach (string name in new[] { "provider", "foxproProvider" })
                typeof(ConnectionStringBuilder).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, string.Empty);
            SetDrivers();
            SetTls12Client(null);
        }

        [TearDown]
        public void RestoreConfig()
        {
            File.WriteAllText(ConfigPath, shippedConfig);
        }

        /// <summary>
        /// Arguments alternate key, value. For example, ("Encryption", "1") adds one &lt;add
        /// key="Encryption" value="1" /&gt; line. An odd count indexes past the end.
        /// </summary>
        static void WriteSettings(params string[] keyValues)
        {
            string adds = "";
            for (int i = 0; i < keyValues.Length; i += 2)
                adds += string.Format("<add key=\"{0}\" value=\"{1}\" />", keyValues[i], keyValues[i + 1]);
            File.WriteAllText(ConfigPath, "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration><appSettings>" + adds + "</appSettings></configuration>");
        }

        static void SetDrivers(params string[] drivers)
        {
            // Passing false lets the delete succeed when the key is absent. With no drivers given,
            // the key is left empty.
            Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers", false);
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"))
                foreach (string driver in drivers)
                    key.SetValue(driver, "Installed");
        }

        static void SetTls12Client(int? enabled)
        {
            const string path = @"SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.2\Client";
            // Null leaves no TLS 1.2 client key at all; 0 writes Enabled=0.
            Registry.LocalMachine.DeleteSubKeyTree(path, false);
            if (enabled.HasValue)
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(path))
                    key.SetValue("Enabled", enabled.Value);
        }

        [Test]
        public void SqlServerStringCarriesTheGivenPartsAndTheSettings()
        {
            // Uses the shipped config with no drivers listed, and expects SQLOLEDB.1 and
            // DataTypeCompatibility=80.
            string s = new ConnectionStringBuilder().GetConnectionString("db1", "user", "pw", "Wiz", "False");
            Assert.AreEqual("Data Source=db1;User ID=user;Password=pw;Initial Catalog=Wiz;Persist Security Info=False;"
                + "Provider=SQLOLEDB.1;DataTypeCompatibility=80;", s);
        }

        [Test]
        public void SettingsOfOneAddTrustAndEncryptAndNoProviderOnRequest()
        {
            WriteSettings("DataTypeCompatibility", "80", "TrustServerCertificate", "1", "Encryption", "1");
            // A null password and null persist flag drop those parts; false drops Provider; a
            // setting of "1" becomes "yes".
            string s = new ConnectionStringBuilder().GetConnectionString("db1", "user", null, "Wiz", null, false);
            Assert.AreEqual("Data Source=db1;User ID=user;Initial Catalog=Wiz;TrustServerCertificate=yes;Encrypt=yes;", s);
        }

        [Test]
        public void FoxProGetsTheOdbcFormWithTheDriverName()
        {
            SetDrivers("SQL Server Native Client 10.0");
            // With the last argument true, the expected result is the ODBC form, whose driver name
            // is the listed native client.
            string s = new ConnectionStringBuilder().GetConnectionString("db1", "user", "pw", "Wiz", "False", true, true);
            Assert.AreEqual("DRIVER={SQL Server Native Client 10.0};SERVER=db1;UID=user;PWD=pw;dATABASE=Wiz;", s);
        }

        [Test]
        public void ProviderFollowsTlsAndInstalledDrivers()
        {
            SetDrivers("SQL Server Native Client 10.0", "SQL Server Native Client 11.0");
            Assert.AreEqual("SQLNCLI11", new ConnectionStringBuilder().GetConnectionStringProvider(false));

            // Clears the provider cached by the first call, so the second case is computed afresh.
            ForgetCachedProvider();
            SetDrivers("SQL Server Native Client 11.0");
            // Even with Native Client 11.0 listed, Enabled=0 is expected to give SQLOLEDB.1.
            SetTls12Client(0);
            Assert.AreEqual("SQLOLEDB.1", new ConnectionStringBuilder().GetConnectionStringProvider(false));
        }

        [Test]
        public void ProviderIsCachedForTheProcess()
        {
            var builder = new ConnectionStringBuilder();
            Assert.AreEqual("SQLOLEDB.1", builder.GetConnectionStringProvider(false));
            // Listing the 11.0 driver after the first call still leaves "SQL Server" as the
            // expected FoxPro provider.
            SetDrivers("SQL Server Native Client 11.0");
            Assert.AreEqual("SQL Server", builder.GetConnectionStringProvider(true));
        }

        [Test]
        public void MissingRequiredSettingIsAConfigurationError()
        {
            // TrustServerCertificate is left out, so the expected failure is a configuration
            // error.
            WriteSettings("DataTypeCompatibility", "80", "Encryption", "0");
            var ex = Assert.Throws<Exception>(() => new ConnectionStringBuilder().GetConnectionString("db1", "user", "pw", "Wiz"));
            Assert.AreEqual("Error reading configuration file.", ex.Message);
        }

        [Test]
        public void Tls12RequestedNeedsANativeClientDriverAndTlsEnabled()
        {
            WriteSettings("DataTypeCompatibility", "80", "TrustServerCertificate", "0", "Encryption", "0", "TLSVersionSupported", "1.2");
            var ex = Assert.Throws<Exception>(() => new ConnectionStringBuilder().GetConnectionStringProvider(false));
            Assert.AreEqual("Your system has TLS 1.2 enabled, but the required ODBC driver is not found in the system", ex.Message);

            // With no TLS key, the first message treats TLS 1.2 as enabled; Enabled=0 gives the
            // other message.
            SetTls12Client(0);
            ex = Assert.Throws<Exception>(() => new ConnectionStringBuilder().GetConnectionStringProvider(false));
            Assert.AreEqual("You requested to use TLS 1.2, but it is not enabled in the system", ex.Message);
        }

        [Test]
        public void CertificateValidationAgainstAServerThatCannotBeReachedFails()
        {
            WriteSettings("DataTypeCompatibility", "80", "TrustServerCertificate", "0", "Encryption", "0", "CertValidation", "1");
            // Port 1 on localhost is used as a server that cannot be reached.
            var ex = Assert.Throws<Exception>(() => new ConnectionStringBuilder().GetConnectionString("localhost,1", "user", "pw", "Wiz"));
            StringAssert.StartsWith("Certificate error: ", ex.Message);
        }
    }
}
