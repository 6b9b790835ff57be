// Stand-in for the host program's services (namespace TALLENEX.CRAWiz.Service) that the mapping program
// hosts with WCF. Only their types are used, to create the service hosts.
namespace TALLENEX.CRAWiz.Service
{
    public class LARService
    {
    }

    public class AAService
    {
    }

    public class VariableService
    {
    }

    public class GeocoderService
    {
    }

    public class MapService
    {
    }
}
