/*
 * Holds one branch location's census-tract results. Every value, including distances, counts and
 * population, is kept as text.
 */
using System;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// The Serializable attribute lets the runtime's serializers persist or copy whole instances of
    /// this class.
    /// </summary>
    [Serializable()]
    public class BranchLocation
    {
        public string FileName { get; set; }
        public string BranchName { get; set; }
        public string FIPSCode { get; set; }
        public string State { get; set; }
        public string MSA { get; set; }
        public string County { get; set; }
        public string CensusTract { get; set; }
        public string IncomeCategoryoftheCensusTract { get; set; }
        public string NearestLMICensusTract { get; set; }
        public string DistancetoNearestLMICensusTract { get; set; }
        public string NumberofLMITractswithinRadius { get; set; }
        public string LMICensusTractswithRadius { get; set; }
        public string TotalPopulationofLMITractswithinRadius { get; set; }
        public string IncomeCategoryofNearestLMICensusTract { get; set; }
    }
}
