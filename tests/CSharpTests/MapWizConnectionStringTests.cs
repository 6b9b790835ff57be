using System;
using NUnit.Framework;

namespace CSharpTests
{
    // 003: the connection string that MainWindow hands to the map and the host's dialogs, built by
    // MapWiz.Helpers.CRAWizConnectionString (internal, so reached by its name). Only this part of 003 loads
    // under Mono: the window itself needs WPF.
    [TestFixture]
    public class MapWizConnectionStringTests
    {
        [Test]
        public void WorkstationIdCarriesUserThenCensusYearThenActivityYear()
        {
            Type type = typeof(MapWiz.Program).Assembly.GetType("MapWiz.Helpers.CRAWizConnectionString", true);
            object connectionString = Activator.CreateInstance(type, "sqlhost", "u1", "secret", "2020", "2023");

            Assert.AreEqual("Data Source=sqlhost;User ID=u1;Password=secret;Initial Catalog=master;Workstation ID="
                + Environment.UserName + "20202023", connectionString.ToString());
        }
    }
}
