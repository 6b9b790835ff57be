/*
 * Creates five WCF service hosts once, when the class is first used. Start opens each host without
 * blocking the caller, and Stop closes them in array order on the calling thread.
 */
using System.ServiceModel;
using TALLENEX.CRAWiz.Service;
using System.Threading;

namespace MapWiz.Helpers
{
    static class MapWizServiceHost
    {
        private static ServiceHost[] _hosts = new[]
        {
            new ServiceHost(typeof(LARService)),
            new ServiceHost(typeof(AAService)),
            new ServiceHost(typeof(VariableService)),
            new ServiceHost(typeof(GeocoderService)),
            new ServiceHost(typeof(MapService))
        };

        public static void Start()
        {
            foreach (var host in _hosts)
                new Thread(host.Open).Start();
        }

        public static void Stop()
        {
            foreach (var host in _hosts)
                host.Close();
        }

    }
}
