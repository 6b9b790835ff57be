// Stand-in for the host program's services (namespace TALLENEX.CRAWiz.Service) that the mapping program
// hosts with WCF. The host's own contracts are not known: each service is its own contract with one
// operation, the plainest that lets its ServiceHost open on the endpoint that MapWiz.exe.config gives it.
using System.ServiceModel;

namespace TALLENEX.CRAWiz.Service
{
    [ServiceContract]
    public class LARService
    {
        [OperationContract]
        public string Echo(string text) { return text; }
    }

    [ServiceContract]
    public class AAService
    {
        [OperationContract]
        public string Echo(string text) { return text; }
    }

    [ServiceContract]
    public class VariableService
    {
        [OperationContract]
        public string Echo(string text) { return text; }
    }

    [ServiceContract]
    public class GeocoderService
    {
        [OperationContract]
        public string Echo(string text) { return text; }
    }

    [ServiceContract]
    public class MapService
    {
        [OperationContract]
        public string Echo(string text) { return text; }
    }
}
