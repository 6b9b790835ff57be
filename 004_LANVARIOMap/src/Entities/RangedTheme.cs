using System;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Defines the type of Legacy Area
    /// </summary>
    public enum LegacyAreaType
    {
        /// <summary>
        /// Product Reference
        /// </summary>
        Product = 0,
        /// <summary>
        /// Assessment Area
        /// </summary>
        AA = 1,
        /// <summary>
        /// Custom Region
        /// </summary>
        Custom = 2,

        /// <summary>
        /// U.S.Total
        /// </summary>
        US = 3,
        /// <summary>
        /// Metropolitan Statistical Area
        /// </summary>
        MSA = 4
    }

    /// <summary>
    /// Defines Legacy Filter Type
    /// </summary>
    public enum LegacyFilterType
    {
        /// <summary>
        /// Institution Regulatory ID
        /// </summary>
        Institution,
        /// <summary>
        /// Holding Company
        /// </summary>
        HoldingCompany
    }
}
